Namespace Cylaza.Sysatro.CAS.Domain
    Public Class GenFunction

        ''' <summary>
        ''' Without a UserID in session the request is sent to the sign-in page, with the current
        ''' path and query URL-encoded as ReturnUrl so sign-in can come back to it; a session that
        ''' has one passes through unchanged.
        ''' </summary>
        Public Sub CheckSession()
            Dim objContext As HttpContext = HttpContext.Current
            If objContext.Session("UserID") Is Nothing Then
                objContext.Response.Redirect("~/Login.aspx?ReturnUrl=" + HttpUtility.UrlEncode(objContext.Request.RawUrl))
            End If
        End Sub

        ''' <summary>
        ''' Parses exactly against sFormat with the invariant culture, so "31/02/2001" with
        ''' "dd/MM/yyyy" returns False. On failure dDate keeps whatever the caller passed in, so
        ''' callers must check the result rather than the date.
        ''' </summary>
        Public Function ConvertToDate(ByVal sDate As String, ByRef dDate As Date, ByVal sFormat As String) As Boolean
            Dim dParsed As Date
            If Date.TryParseExact(sDate, sFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, dParsed) Then
                dDate = dParsed
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Nothing and DBNull give "", so empty database columns print as blank cells. Any other
        ''' value goes through CDate, so a value that is not a date throws. With "dd/MM/yyyy
        ''' hh:mm:ss tt", 2001-03-01 09:00 gives "01/03/2001 09:00:00 AM".
        ''' </summary>
        Public Function GetDateString(ByVal oDate As Object, ByVal sFormat As String) As String
            If oDate Is Nothing OrElse IsDBNull(oDate) Then Return ""
            Return CDate(oDate).ToString(sFormat, CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' Both placeholders are filled from app settings, HTML-encoded so markup characters in a
        ''' setting show as text; sHTML is ByRef and is rewritten in the caller.
        ''' </summary>
        Public Sub HospitalInformation(ByRef sHTML As String, ByVal sBranchCode As String)
            sHTML = sHTML.Replace("[HospitalName]", HttpUtility.HtmlEncode(ConfigurationManager.AppSettings("HospitalName")))
            sHTML = sHTML.Replace("[HospitalAddress]", HttpUtility.HtmlEncode(ConfigurationManager.AppSettings("HospitalAddress")))
        End Sub

        ''' <summary>
        ''' Each call appends one timestamped message line and then the exception text to
        ''' App_Data/ErrorLog.txt; CreateDirectory does nothing when the folder already exists.
        ''' </summary>
        Public Sub AddToLogFile(ByVal sMessage As String, ByVal ex As Exception, ByVal sUserID As String, ByVal sPageName As String)
            Dim sFolder As String = HttpContext.Current.Server.MapPath("~/App_Data")
            Directory.CreateDirectory(sFolder)
            File.AppendAllText(Path.Combine(sFolder, "ErrorLog.txt"), Date.Now.ToString("yyyy-MM-dd HH:mm:ss") + " " + sMessage + Environment.NewLine + ex.ToString() + Environment.NewLine)
        End Sub
    End Class
End Namespace
