Imports Cylaza.Sysatro.CAS.Domain
Imports System.IO
Imports System.Web
Imports System.Data
Imports System.Text

Public Class MRD_missingchart_printpreview
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Each call rechecks the session through GenFunction and then picks a report from the Page
    ''' query value, which is compared after upper-casing, so "missingchartlist" and
    ''' "MissingChartList" both select the first case.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The report is built only on the first request, and nothing here rebuilds it on a
        ' postback.
        If Not IsPostBack Then
            Dim objGen As New GenFunction
            objGen.CheckSession()
            Dim ListType As String = Request("Page").ToUpper
            ' Any Page value other than the two listed does nothing, so the print area keeps
            ' whatever the markup holds.
            Select Case ListType
                Case "MISSINGCHARTLIST"
                    divPeriod.Visible = False
                    LoadMissingchartlist()
                Case "MISSINGCHARTLISTSELDOC"
                    divPeriod.Visible = False
                    LoadMissingchartlistseldoc()
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Builds the doctor-filtered missing chart report. It fills the shared Missingchart.htm
    ''' template with a row table built from GetMissingChartSeldocList and writes the result into
    ''' PrintAreaDiv.
    ''' </summary>
    Private Sub LoadMissingchartlistseldoc()
        Dim sHTML As String = ""
        Dim objGen As New GenFunction()
        Try
            spTitle.InnerText = "Missing Chart List"
            Dim strPath As String = Server.MapPath("~") + "\html\"
            Dim objFileInfo As New FileInfo(strPath + "Missingchart.htm")
            Dim sr As StreamReader = objFileInfo.OpenText()
            ' The template is HTML-decoded before the placeholders are replaced, so any
            ' entity-encoded markup in the file becomes live markup.
            sHTML = Server.HtmlDecode(sr.ReadToEnd())
            sr.Close()

            ' The raw query text is kept for the header, while the parsed dates below go to the
            ' data layer.
            Dim sFDate As String = Request("Fromdate")
            Dim sTdate As String = Request("Todate")
            Dim objBLLMRD As New MRDBLL
            Dim dtData As New DataTable
            Dim sbDetail As New StringBuilder
            Dim iSl As Integer = 0
            Dim dFromdate As New Date
            Dim dTodate As New Date
            ' Both dates are parsed with the day-first dd/MM/yyyy pattern, so the text must be
            ' written day first.
            objGen.ConvertToDate(Request("Fromdate"), dFromdate, "dd/MM/yyyy")
            objGen.ConvertToDate(Request("Todate"), dTodate, "dd/MM/yyyy")
            ' The doctor code, OP/IP value and sort settings all come straight from the query
            ' string, so the caller decides the row order.
            dtData = objBLLMRD.GetMissingChartSeldocList(dFromdate, dTodate, Request("DoCode"), Request("OpIp"), Request("SortOrder"), Request("SortColumn"))
            ' On an empty result, the date placeholders stay unreplaced, hospital details are not
            ' filled, and [Details] becomes an empty string.
            If dtData.Rows.Count > 0 Then
                ' The header shows the dates exactly as typed in the query, HTML-encoded, rather
                ' than re-formatted from the parsed values.
                sHTML = sHTML.Replace("[StartDate]", Server.HtmlEncode(sFDate))
                sHTML = sHTML.Replace("[EndDate]", Server.HtmlEncode(sTdate))
                objGen.HospitalInformation(sHTML, "")
                sbDetail.AppendLine(("<table class='TableData' style='width:100%;border: 1px solid gray;overflow:scroll;'>"))
                sbDetail.AppendLine(("<tr style='border-bottom: 1px solid gray;'>"))

                sbDetail.AppendLine(("<th class='TableHead' align='left' style='width:15px;'>Sl#</th>"))
                sbDetail.AppendLine(("<th class='TableHead' align='left' style='width:auto;'>Out Date Time</th>"))
                sbDetail.AppendLine(("<th class='TableHead' align='left' >Type</th>"))
                sbDetail.AppendLine(("<th class='TableHead' align='left' >Patient ID</th>"))
                sbDetail.AppendLine(("<th class='TableHead' align='left' >Name</th>"))
                sbDetail.AppendLine(("<th class='TableHead' align='left'>Doctor/Description</th>"))
                sbDetail.AppendLine(("<th class='TableHead' align='left'>Reason</th>"))


                sbDetail.AppendLine(("</tr>"))
                ' iSl numbers the rows from 1 in result order, so the third row returned shows Sl#
                ' 3.
                For Each dtRow As DataRow In dtData.Rows
                    iSl += 1
                    sbDetail.AppendLine(("<tr>"))
                    sbDetail.AppendLine("<td class='TableData' style='width:2%;'>" & iSl & "</td>")
                    ' The chart-out time is formatted on a 12-hour clock with an AM/PM marker.
                    sbDetail.AppendLine("<td class='TableData' style='height:20px; width:auto;width:12%;'>" & objGen.GetDateString(dtRow("chd_out"), "dd/MM/yyyy hh:mm:ss tt") & "</td>")
                    sbDetail.AppendLine("<td class='TableData' style='width:12%;'>" & Server.HtmlEncode(dtRow("typ").ToString) & "</td>")
                    sbDetail.AppendLine("<td class='TableData' style='width:12%;'>" & Server.HtmlEncode(dtRow("pt_no").ToString) & "</td>")
                    sbDetail.AppendLine("<td class='TableData' style='width:22%;'>" & Server.HtmlEncode(dtRow("ptc_ptname").ToString) & "</td>")
                    ' The doctor name and the description share one cell and are encoded
                    ' separately. A DBNull doctor renders as an empty string, which leaves the
                    ' cell starting with ", ".
                    sbDetail.AppendLine("<td class='TableData' style='width:20%;'>" & Server.HtmlEncode(dtRow("dctr_name").ToString) & ", " & Server.HtmlEncode(dtRow("descr").ToString) & "</td>")
                    sbDetail.AppendLine("<td class='TableData' style='width:20%;'>" & Server.HtmlEncode(dtRow("RSC_DESC").ToString) & "</td>")
                Next
                sbDetail.AppendLine(("   </table>"))
            End If
            ' [Details] is replaced on every path, so an empty result shows the template with no
            ' table.
            sHTML = sHTML.Replace("[Details]", sbDetail.ToString)
            PrintAreaDiv.InnerHtml = sHTML
        Catch ex As Exception
            ' Any failure is logged with the method name and the raw URL and then swallowed, for
            ' example a missing template, a bad query or an absent column. The page still renders,
            ' with PrintAreaDiv left unset.
            objGen.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Builds the unfiltered missing chart report from the same template and follows the same steps
    ''' as LoadMissingchartlistseldoc. The differences are that it filters only by the OP/IP value
    ''' and has no doctor column.
    ''' </summary>
    Private Sub LoadMissingchartlist()
        Dim sHTML As String = ""
        Dim objGen As New GenFunction()
        Try
            spTitle.InnerText = "Missing Chart List"
            Dim strPath As String = Server.MapPath("~") + "\html\"
            Dim objFileInfo As New FileInfo(strPath + "Missingchart.htm")
            Dim sr As StreamReader = objFileInfo.OpenText()
            sHTML = Server.HtmlDecode(sr.ReadToEnd())
            sr.Close()

            Dim dFromdate As New Date
            Dim dTodate As New Date
            objGen.ConvertToDate(Request("Fromdate"), dFromdate, "dd/MM/yyyy")
            objGen.ConvertToDate(Request("Todate"), dTodate, "dd/MM/yyyy")
            Dim objBLLMRD As New MRDBLL
            Dim dtData As New DataTable
            Dim sbDetail As New StringBuilder
            Dim iSl As Integer = 0

            ' No sort arguments are passed here, so rows keep the order the data layer returns.
            dtData = objBLLMRD.GetMissingChartList(dFromdate, dTodate, Request("OpIp"))
            If dtData.Rows.Count > 0 Then
                ' Unlike the doctor-filtered report, the header shows the parsed dates
                ' re-formatted as dd/MM/yyyy. A day typed as "5" therefore prints as "05".
                sHTML = sHTML.Replace("[StartDate]", objGen.GetDateString(dFromdate, "dd/MM/yyyy"))
                sHTML = sHTML.Replace("[EndDate]", objGen.GetDateString(dTodate, "dd/MM/yyyy"))
                objGen.HospitalInformation(sHTML, "")
                sbDetail.AppendLine(("<table class='TableData' style='width:100%;overflow:scroll;'>"))
                sbDetail.AppendLine(("<tr style='border-bottom: 1px solid gray;'>"))
                sbDetail.AppendLine(("<th class='TableHead' align='left' style='width:5px;'>Sl#</th>"))
                sbDetail.AppendLine(("<th class='TableHead' align='left' style='width:auto;'>Out Date Time</th>"))
                sbDetail.AppendLine(("<th class='TableHead' align='left' >Type</th>"))
                sbDetail.AppendLine(("<th class='TableHead' align='left' >Patient ID</th>"))
                sbDetail.AppendLine(("<th class='TableHead' align='left' >Name</th>"))
                sbDetail.AppendLine(("<th class='TableHead' align='left'>Description</th>"))
                sbDetail.AppendLine(("<th class='TableHead' align='left'>Reason</th>"))
                sbDetail.AppendLine(("</tr>"))
                For Each dtRow As DataRow In dtData.Rows
                    iSl += 1
                    sbDetail.AppendLine(("<tr>"))
                    sbDetail.AppendLine("<td class='TableData' style='width:2%;'>" & iSl & "</td>")
                    sbDetail.AppendLine("<td class='TableData' style='height:20px; width:12%;'>" & objGen.GetDateString(dtRow("chd_out"), "dd/MM/yyyy hh:mm:ss tt") & "</td>")
                    sbDetail.AppendLine("<td class='TableData' style='width:12%;'>" & Server.HtmlEncode(dtRow("typ").ToString) & "</td>")
                    sbDetail.AppendLine("<td class='TableData' style='width:12%;'>" & Server.HtmlEncode(dtRow("pt_no").ToString) & "</td>")
                    ' The name cell allows wrapping, so long patient names break inside the 22%
                    ' column instead of widening the table.
                    sbDetail.AppendLine("<td class='TableData' style='white-space: normal; word-break: break-word;width:22%;'>" & Server.HtmlEncode(dtRow("ptc_ptname").ToString) & "</td>")
                    sbDetail.AppendLine("<td class='TableData' style='width:20%;'>" & Server.HtmlEncode(dtRow("descr").ToString) & "</td>")
                    ' A DBNull reason produces an empty cell, so every row still has one cell per
                    ' header column.
                    If Not IsDBNull(dtRow("reason")) Then
                        sbDetail.AppendLine("<td class='TableData' style='width:20%;'>" & Server.HtmlEncode(dtRow("reason").ToString) & "</td>")
                    Else
                        sbDetail.AppendLine("<td class='TableData' style='width:20%;'></td>")
                    End If
                Next
                sbDetail.AppendLine(("   </table>"))
            End If
            ' The detail table, or an empty string when no rows came back, is placed into the
            ' template before the whole page goes to PrintAreaDiv.
            sHTML = sHTML.Replace("[Details]", sbDetail.ToString)
            PrintAreaDiv.InnerHtml = sHTML
        Catch ex As Exception
            ' Errors are handled as in LoadMissingchartlistseldoc: logged and swallowed, leaving
            ' the print area empty.
            objGen.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
End Class
