' Asks the page served by start.sh for charts that each test puts into the mrd database.
Public Class MissingChartPageTests
    Private Const sBaseUrl As String = "http://127.0.0.1:8080/"
    ''' <summary>
    ''' Day-first dates covering 1 to 10 March 2001.
    ''' </summary>
    Private Const sPeriod As String = "&Fromdate=01/03/2001&Todate=10/03/2001"
    ''' <summary>
    ''' The cookie container carries the sign-in session cookie into the redirected request; xUnit
    ''' builds a new instance per test, so each test starts signed out.
    ''' </summary>
    Private ReadOnly objClient As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer})

    Public Sub New()
        Using objCon As New NpgsqlConnection("Host=127.0.0.1;Database=mrd;Username=mrd;Password=mrd")
            objCon.Open()
            ' The deletes first clear rows left by earlier runs, matching "T" plus one character.
            ' Of the inserted charts, T3 is already back and T4 goes out just after the period, so
            ' only T1, T2 and T5 qualify; T5's name and description carry angle brackets to check
            ' encoding.
            Dim objCmd As New NpgsqlCommand("DELETE FROM chart_detail WHERE pt_no LIKE 'T_'; DELETE FROM patient WHERE pt_no LIKE 'T_';" &
                " DELETE FROM doctor WHERE do_code LIKE 'TD_'; DELETE FROM reason WHERE rsc_code = 'TR1';" &
                " INSERT INTO patient VALUES ('T1', 'Evan'), ('T2', 'Alan'), ('T3', 'Bob'), ('T4', 'Dina'), ('T5', 'Carol <Jr>');" &
                " INSERT INTO doctor VALUES ('TD1', 'Dr One'), ('TD2', 'Dr Two'); INSERT INTO reason VALUES ('TR1', 'Ward round');" &
                " INSERT INTO chart_detail (pt_no, typ, do_code, descr, rsc_code, chd_out, chd_in) VALUES" &
                " ('T1', 'OP', 'TD1', 'Clinic', 'TR1', '2001-03-01 09:00', NULL), ('T2', 'IP', 'TD2', 'Ward', NULL, '2001-03-10 23:30', NULL)," &
                " ('T3', 'OP', 'TD1', 'Back', NULL, '2001-03-05 10:00', '2001-03-06 10:00'), ('T4', 'OP', 'TD1', 'Late', NULL, '2001-03-11 00:00', NULL)," &
                " ('T5', 'IP', 'TD1', 'Theatre <2>', NULL, '2001-03-07 15:00', NULL)", objCon)
            objCmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Function GetSignedIn(ByVal sQuery As String) As String
        ' The handler follows redirects, so the returned HTML is whatever the last page in the
        ' chain sends.
        Dim sReturnUrl As String = Uri.EscapeDataString("/missingchart_printpreview.aspx?" & sQuery)
        Return objClient.GetStringAsync(sBaseUrl & "Login.aspx?UserName=tester&ReturnUrl=" & sReturnUrl).Result
    End Function

    Private Function Rows(ByVal sHTML As String) As String
        ' Lists the patient numbers of "'>T#</td>" cells in page order, for example "T1,T5,T2".
        Return String.Join(",", Regex.Matches(sHTML, "'>(T\d)</td>").Cast(Of Match).Select(Function(objMatch) objMatch.Groups(1).Value))
    End Function

    <Fact>
    Public Sub MissingChartList_ShowsChartsOutInThePeriodAndNotReturned()
        Dim sHTML As String = GetSignedIn("Page=MissingChartList" & sPeriod)
        ' Ordered by out time: 1, 7 and 10 March.
        Assert.Equal("T1,T5,T2", Rows(sHTML))
        Assert.Contains("<h2>General Hospital</h2>", sHTML)
        Assert.Contains("Period: 01/03/2001 to 10/03/2001", sHTML)
        Assert.Contains("01/03/2001 09:00:00 AM", sHTML)
        Assert.Contains("'>Ward round</td>", sHTML)
        Assert.Contains("'>Carol &lt;Jr&gt;</td>", sHTML)
    End Sub

    <Fact>
    Public Sub MissingChartList_KeepsOnlyTheChosenType()
        Assert.Equal("T5,T2", Rows(GetSignedIn("Page=MissingChartList&OpIp=IP" & sPeriod)))
    End Sub

    <Fact>
    Public Sub SelectedDoctorList_ShowsOnlyThatDoctorsCharts()
        Dim sHTML As String = GetSignedIn("Page=MissingChartListSelDoc&DoCode=TD1" & sPeriod)
        ' Of TD1's charts, T3 is returned and T4 is outside the period.
        Assert.Equal("T1,T5", Rows(sHTML))
        Assert.Contains("Period: 01/03/2001 to 10/03/2001", sHTML)
        Assert.Contains("'>Dr One, Theatre &lt;2&gt;</td>", sHTML)
    End Sub

    <Theory>
    <InlineData("ptc_ptname", "", "T5,T1")>
    <InlineData("PTC_PTNAME", "DESC", "T1,T5")>
    <InlineData("chd_out;DROP TABLE patient", "DESC", "T5,T1")>
    Public Sub SelectedDoctorList_SortsByANamedColumnElseByOutTime(ByVal sColumn As String, ByVal sOrder As String, ByVal sExpected As String)
        Dim sQuery As String = "Page=MissingChartListSelDoc&DoCode=TD1&SortColumn=" & Uri.EscapeDataString(sColumn) & "&SortOrder=" & sOrder
        Assert.Equal(sExpected, Rows(GetSignedIn(sQuery & sPeriod)))
    End Sub

    <Fact>
    Public Sub Page_WithoutSignIn_SendsToTheSignInPage()
        Dim objResponse As HttpResponseMessage = objClient.GetAsync(sBaseUrl & "missingchart_printpreview.aspx?Page=MissingChartList" & sPeriod).Result
        ' RequestMessage holds the last request after redirects, so this is the page the client
        ' landed on.
        Assert.StartsWith(sBaseUrl & "Login.aspx?ReturnUrl=", objResponse.RequestMessage.RequestUri.ToString())
        Assert.DoesNotContain("T1", objResponse.Content.ReadAsStringAsync().Result)
    End Sub

    <Fact>
    Public Sub Page_WithABadOrMissingDate_ShowsNoRowsAndNoError()
        ' 31 February does not exist and Fromdate is absent, yet the page must still render its
        ' print area with no rows.
        Dim sHTML As String = GetSignedIn("Page=MissingChartListSelDoc&DoCode=TD1&Todate=31/02/2001")
        Assert.Contains("id=""PrintAreaDiv""", sHTML)
        Assert.Equal("", Rows(sHTML))
    End Sub

    <Fact>
    Public Sub Page_WhenTheListFailsToLoad_LogsTheFailure()
        ' Climbs from the test output folder to the source tree that the running site serves.
        Dim sSrc As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../src/")
        Dim sMarker As String = Guid.NewGuid().ToString("N")
        ' Hiding the page template makes loading fail; Finally puts it back even when the request
        ' throws.
        File.Move(sSrc & "html/Missingchart.htm", sSrc & "html/Missingchart.htm.off")
        Try
            GetSignedIn("Page=MissingChartList&Run=" & sMarker & sPeriod)
        Finally
            File.Move(sSrc & "html/Missingchart.htm.off", sSrc & "html/Missingchart.htm")
        End Try
        ' The unique marker in the query picks out this run's line among earlier log entries.
        Dim sLine As String = File.ReadAllLines(sSrc & "App_Data/ErrorLog.txt").First(Function(sText) sText.Contains(sMarker))
        Assert.Contains("Method : LoadMissingchartlist", sLine)
    End Sub
End Class
