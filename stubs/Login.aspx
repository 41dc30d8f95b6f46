<%@ Page Language="vb" %>
<%-- Stand-in for the hospital system's sign-in page: it checks no password, keeps the user name it is given in the session and returns to ReturnUrl. --%>
<script runat="server">
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        If Request("UserName") <> "" Then
            Session("UserID") = Request("UserName")
            Response.Redirect(If(Request("ReturnUrl"), "~/"))
        End If
    End Sub
</script>
<!DOCTYPE html>
<html>
<body>
    <form method="get">
        User name <input type="text" name="UserName" />
        <input type="hidden" name="ReturnUrl" value="<%= Server.HtmlEncode(Request("ReturnUrl")) %>" />
        <input type="submit" value="Sign in" />
    </form>
</body>
</html>
