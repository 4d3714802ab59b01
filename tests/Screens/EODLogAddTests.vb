''' <summary>The EOD log (UL_EODLog_Add): a branch's day end executed from the toolbar (E) and its log shown again.</summary>
Public Class EODLogAddTests
    ''' <summary>
    ''' Posts toolbar action E with the branch, the frequency (the CBOExecTime field) and the
    ''' business date, and returns the message.
    ''' </summary>
    Private Shared Function Execute(site As Site, brId As String, freq As String, busnsDt As String) As String
        site.Toolbar("E", New Dictionary(Of String, String) From {{"TXTBrId", brId}, {"CBOExecTime", freq}, {"TTDBusnsDt", busnsDt}})
        Return site.Message()
    End Function

    <Fact>
    Public Sub ExecutesTheDayEndOfAReadyBranchAndShowsItsLog()
        Dim site As New Site
        ' MakeReady prepares the branch for that frequency and date before the log screen is
        ' opened.
        Dim dt = ReadyForEODAddTests.NewBusnsDt()
        ReadyForEODAddTests.MakeReady(site, "001", "BOD", dt)
        site.OpenFromMenu("EOD Log")
        Assert.Equal("BOD of " & dt & " executed for branch 001.", Execute(site, "001", "BOD", dt))
        ' Posting btnHidden brings up the log listing, whose rows carry pipe-separated data-values
        ' beginning with branch, frequency, date, status and user.
        site.PostBack("btnHidden")
        Assert.Contains("data-values=""001|BOD|" & dt & "|Completed|admin|", site.Html)
        ' Running the same branch, frequency and date a second time is refused.
        Assert.Equal("BOD of " & dt & " has already run for branch 001.", Execute(site, "001", "BOD", dt))
    End Sub

    ' A task entity of the type given, with one text parameter, saved through its screen.
    Private Shared Function NewTask(site As Site, prefix As String, values As Dictionary(Of String, String)) As String
        ' The current time's ticks make the id unique per call; the save message is asserted
        ' before the id is returned.
        Dim id = prefix & DateTime.Now.Ticks.ToString()
        site.OpenFromMenu("Task Entity")
        site.Toolbar("N")
        ' The caller's dictionary is changed in place, which is why the callers below pass fresh
        ' copies of cm.
        values("TXTTaskId") = id
        values("TXTTaskName") = "Task " & id
        values("GRDParamDet") = "<ROWS><ROW><PrmName>Value</PrmName><PrmType>STRING</PrmType></ROW></ROWS>"
        site.Toolbar("C", values)
        Assert.Equal("Record " & id & " saved; it awaits authorisation.", site.Message())
        Return id
    End Function

    <Fact>
    Public Sub RunsTheBranchsTasksListsThoseThatFailAndLogsWhetherTheDayEndCompleted()
        Dim site As New Site
        ' Two different business dates are needed, so the loop draws again until d2 differs from
        ' d1.
        Dim d1 = ReadyForEODAddTests.NewBusnsDt(), d2 = ReadyForEODAddTests.NewBusnsDt()
        Do While d2 = d1 : d2 = ReadyForEODAddTests.NewBusnsDt() : Loop
        ' Two component tasks of a framework function (it reads the XML it is given) and a stored procedure task, linked
        ' to ADY at EOM; the second component and the procedure only on d1.
        Dim cm As New Dictionary(Of String, String) From {{"CBOTaskType", "CM"}, {"TXTCompName", "WELNONO"}, {"TXTCompNameSpace", "WELNONOFRW.FRW.TTDeveloper"}, {"TXTCompClass", "StrManip"}, {"TXTCompFnName", "FnXMLToDS"}}
        ' good and bad each get their own copy of cm, since NewTask writes the id, name and grid
        ' into the dictionary it is given.
        Dim good = NewTask(site, "EG", New Dictionary(Of String, String)(cm)), bad = NewTask(site, "EB", New Dictionary(Of String, String)(cm))
        Dim sp = NewTask(site, "ES", New Dictionary(Of String, String) From {{"CBOTaskType", "SP"}, {"TXTQryTxt", "FAS_pPostInterest"}})
        ' Builds one row of the link grid; bad and sp start and end on d1, while good starts
        ' 01/01/1900 with no end date.
        Dim task = Function(id As String, seq As String, startDt As String, endDt As String) "<ROW><TaskId>" & id & "</TaskId><StartDt>" & startDt & "</StartDt><EndDt>" & endDt & "</EndDt><SeqNo>" & seq & "</SeqNo></ROW>"
        Assert.Equal("Record ADY/EOM saved; it awaits authorisation.", TaskBrLinkAddTests.NewLink(site, "EOM", New Dictionary(Of String, String) From {
            {"GRDTaskDetails", "<ROWS>" & task(good, "1", "01/01/1900", "") & task(bad, "2", d1, d1) & task(sp, "3", d1, d1) & "</ROWS>"}}, "ADY"))
        site.OpenFromMenu("Branch Task Parameter Link")
        ' good is given the escaped text of an empty NewDataSet element, bad text that is not XML,
        ' and sp the branch id; the escaping keeps the grid's own XML well formed.
        For Each kv In New Dictionary(Of String, String) From {{good, "&lt;NewDataSet/&gt;"}, {bad, "no XML"}, {sp, "ADY"}}
            ' Z then N before each save, so each task gets its own record ADY/EOM/<task id>.
            site.Toolbar("Z")
            site.Toolbar("N")
            site.Toolbar("C", New Dictionary(Of String, String) From {{"TXTBrId", "ADY"}, {"CBOExecTime", "EOM"}, {"TXTTaskId", kv.Key}, {"LBLPrmId", ""}, {"TXTPrmvalue", ""},
                {"GRDPrmDet", "<ROWS><ROW><PrmId>1</PrmId><Prmvalue>" & kv.Value & "</Prmvalue></ROW></ROWS>"}})
            Assert.Equal("Record ADY/EOM/" & kv.Key & " saved; it awaits authorisation.", site.Message())
        Next
        ' Both dates are made ready before the log screen is opened.
        ReadyForEODAddTests.MakeReady(site, "ADY", "EOM", d1)
        ReadyForEODAddTests.MakeReady(site, "ADY", "EOM", d2)
        site.OpenFromMenu("EOD Log")
        ' On d1 bad and sp fail, giving the count 2; GRDFailedTsk lists them by task name with the
        ' XML parser's error and SQLite's rejection of the EXEC call.
        Assert.Equal("EOM of " & d1 & " executed for branch ADY: 2 task(s) failed.", Execute(site, "ADY", "EOM", d1))
        Assert.Equal("<ROWS><ROW><TaskName>Task " & bad & "</TaskName><Status>Data at the root level is invalid. Line 1, position 1.</Status></ROW>" &
                     "<ROW><TaskName>Task " & sp & "</TaskName><Status>SQLite error near ""EXEC"": syntax error</Status></ROW></ROWS>", site.Field("GRDFailedTsk"))
        site.PostBack("btnHidden")
        ' Any failed task marks the log row Failed rather than Completed.
        Assert.Contains("data-values=""ADY|EOM|" & d1 & "|Failed|admin|", site.Html)
        ' On d2 only good is linked, so the run completes and the failed list is empty.
        Assert.Equal("EOM of " & d2 & " executed for branch ADY.", Execute(site, "ADY", "EOM", d2))
        Assert.Equal("", site.Field("GRDFailedTsk"))
        site.PostBack("btnHidden")
        Assert.Contains("data-values=""ADY|EOM|" & d2 & "|Completed|admin|", site.Html)
    End Sub

    <Fact>
    Public Sub RefusesAMissingBranchAnUnknownBranchAndABranchNotReady()
        Dim site As New Site
        site.OpenFromMenu("EOD Log")
        ' Each case leaves one earlier rule satisfied: branch required, then frequency required,
        ' then branch existence, then readiness.
        Assert.Equal("Branch ID is required.", Execute(site, "", "EOD", "31/12/2005"))
        Assert.Equal("Frequency is required.", Execute(site, "001", "", "31/12/2005"))
        Assert.Equal("No branch XXX.", Execute(site, "XXX", "EOD", "31/12/2005"))
        ' Branch 001 exists but was never made ready for EOY on 01/01/1900.
        Assert.Equal("Branch 001 is not ready for EOY of 01/01/1900.", Execute(site, "001", "EOY", "01/01/1900"))
    End Sub
End Class
