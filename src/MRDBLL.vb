Namespace Cylaza.Sysatro.CAS.Domain
    Public Class MRDBLL
        Private Const sMissingChartSQL As String = " FROM chart_detail c JOIN patient p ON p.pt_no = c.pt_no" &
            " LEFT JOIN doctor d ON d.do_code = c.do_code LEFT JOIN reason r ON r.rsc_code = c.rsc_code" &
            " WHERE c.chd_in IS NULL AND c.chd_out >= @fromdate AND c.chd_out < @todate AND (@opip = '' OR c.typ = @opip)"
        ''' <summary>
        ''' ORDER BY cannot take a parameter, so only a name from this list is ever written into the
        ''' SQL.
        ''' </summary>
        Private ReadOnly arrSortColumns As String() = {"chd_out", "typ", "pt_no", "ptc_ptname", "dctr_name", "descr", "RSC_DESC"}

        Public Function GetMissingChartList(ByVal dFromdate As Date, ByVal dTodate As Date, ByVal sOpIp As String) As DataTable
            Dim sSQL As String = "SELECT c.chd_out, c.typ, c.pt_no, p.ptc_ptname, c.descr, r.rsc_desc AS reason" + sMissingChartSQL + " ORDER BY c.chd_out"
            Return GetMissingCharts(sSQL, dFromdate, dTodate, "", sOpIp)
        End Function

        Public Function GetMissingChartSeldocList(ByVal dFromdate As Date, ByVal dTodate As Date, ByVal sDoCode As String, ByVal sOpIp As String, ByVal sSortOrder As String, ByVal sSortColumn As String) As DataTable
            ' Case-insensitive match that returns the list's own spelling, or Nothing:
            ' "PTC_PTNAME" becomes "ptc_ptname", while "chd_out;DROP TABLE patient" matches
            ' nothing and sorting falls back to chd_out. Only "DESC", in any case, gives
            ' descending order.
            Dim sColumn As String = Array.Find(arrSortColumns, Function(sName) String.Equals(sName, sSortColumn, StringComparison.OrdinalIgnoreCase))
            Dim sSQL As String = "SELECT c.chd_out, c.typ, c.pt_no, p.ptc_ptname, d.dctr_name, c.descr, r.rsc_desc AS RSC_DESC" + sMissingChartSQL +
                " AND c.do_code = @docode ORDER BY " + If(sColumn, "chd_out") + If(UCase(sSortOrder) = "DESC", " DESC", "")
            Return GetMissingCharts(sSQL, dFromdate, dTodate, sDoCode, sOpIp)
        End Function

        Private Function GetMissingCharts(ByVal sSQL As String, ByVal dFromdate As Date, ByVal dTodate As Date, ByVal sDoCode As String, ByVal sOpIp As String) As DataTable
            Dim dtData As New DataTable
            ' Anything other than OP or IP, including Nothing, becomes "" and so selects both
            ' types.
            Dim sType As String = UCase(sOpIp)
            Using objCon As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("MRD").ConnectionString)
                Dim objCmd As New NpgsqlCommand(sSQL, objCon)
                objCmd.Parameters.AddWithValue("fromdate", dFromdate.Date)
                ' The end date's time is dropped and one day added, so the whole last day counts:
                ' Todate 10/03/2001 gives < 2001-03-11 00:00, which keeps 23:30 on the 10th and
                ' excludes midnight on the 11th.
                objCmd.Parameters.AddWithValue("todate", dTodate.Date.AddDays(1))
                objCmd.Parameters.AddWithValue("opip", If(sType = "OP" OrElse sType = "IP", sType, ""))
                objCmd.Parameters.AddWithValue("docode", If(sDoCode, ""))
                Dim objAdapter As New NpgsqlDataAdapter(objCmd)
                ' Fill opens the closed connection and closes it again; Using disposes it even if
                ' the query throws.
                objAdapter.Fill(dtData)
            End Using
            Return dtData
        End Function
    End Class
End Namespace
