''' <summary>The task branch link screen (UL_TaskBrLink_Add): the tasks a branch runs at an execution time.</summary>
Public Class TaskBrLinkAddTests
    ' A task entity saved through its own screen, for the link to name.
    Friend Shared Function SavedTask(prefix As String) As String
        ' Each task is saved through its own fresh Site, separate from the caller's Site.
        Dim site As New Site
        ' The prefix plus the current tick count gives each run its own task id, such as "BL"
        ' followed by the ticks.
        Dim id = prefix & DateTime.Now.Ticks.ToString()
        site.OpenFromMenu("Task Entity")
        site.Toolbar("N")
        ' A stored-procedure task with two parameters, BrId as STRING and Rate as DECIMAL. Its
        ' name is "Task " plus the id, which the link grid later shows as DTaskId.
        site.Toolbar("C", New Dictionary(Of String, String) From {{"TXTTaskId", id}, {"TXTTaskName", "Task " & id}, {"CBOTaskType", "SP"}, {"TXTQryTxt", "usp_Run"},
            {"GRDParamDet", "<ROWS><ROW><PrmName>BrId</PrmName><PrmType>STRING</PrmType></ROW><ROW><PrmName>Rate</PrmName><PrmType>DECIMAL</PrmType></ROW></ROWS>"}})
        ' Asserting the save here makes a failed task save fail the calling test before the link
        ' is tried.
        Assert.Equal("Record " & id & " saved; it awaits authorisation.", site.Message())
        Return id
    End Function

    ' Opens the screen with no link for the branch (001 unless given) at the execution time, and adds one.
    Friend Shared Function NewLink(site As Site, execTime As String, values As Dictionary(Of String, String), Optional brId As String = "001") As String
        site.OpenFromMenu("Task Branch Link")
        ' The D action runs with the link's key, branch plus execution time, before Z and N, so an
        ' earlier run's link for that key doesn't block the add.
        site.Toolbar("D", New Dictionary(Of String, String) From {{"TXTBrId", brId}, {"CBOExecTime", execTime}})
        site.Toolbar("Z")
        site.Toolbar("N")
        ' The key entries go in first, so a value the caller passes for TXTBrId or CBOExecTime
        ' replaces them.
        Dim all As New Dictionary(Of String, String) From {{"TXTBrId", brId}, {"CBOExecTime", execTime}}
        For Each kv In values
            ' Assigning through the indexer overwrites an existing key, where Add would throw.
            all(kv.Key) = kv.Value
        Next
        site.Toolbar("C", all)
        Return site.Message()
    End Function

    <Fact>
    Public Sub LinksTasksToABranchAndFetchesThemBack()
        Dim t1 = SavedTask("BL"), t2 = SavedTask("BL")
        ' Row 1 has an end date and a Success of 2. Row 2 has no end date and names SeqNo 1 as its
        ' Predec.
        Dim grid = "<ROWS><ROW><TaskId>" & t1 & "</TaskId><Purpose>interest</Purpose><StartDt>01/01/2027</StartDt><EndDt>31/12/2027</EndDt><SeqNo>1</SeqNo><Success>2</Success></ROW>" &
                   "<ROW><TaskId>" & t2 & "</TaskId><Purpose>close</Purpose><StartDt>01/01/2027</StartDt><SeqNo>2</SeqNo><Predec>1</Predec></ROW></ROWS>"
        Dim site As New Site
        ' The saved record's key is shown as branch and execution time joined by a slash.
        Assert.Equal("Record 001/BOD saved; it awaits authorisation.", NewLink(site, "BOD", New Dictionary(Of String, String) From {{"GRDTaskDetails", grid}}))
        site.Toolbar("Z")
        ' Z and then M with the key reopen the saved link for change.
        site.Toolbar("M", New Dictionary(Of String, String) From {{"TXTBrId", "001"}, {"CBOExecTime", "BOD"}})
        Assert.Equal("", site.Message())
        Assert.Equal("Head Office", site.Field("DTXTBrId"))
        Dim rows = site.Field("GRDTaskDetails")
        ' The fetched row gains DTaskId, the task's saved name, placed right after TaskId.
        Assert.Contains("<TaskId>" & t1 & "</TaskId><DTaskId>Task " & t1 & "</DTaskId><Purpose>interest</Purpose><StartDt>01/01/2027</StartDt><EndDt>31/12/2027</EndDt><SeqNo>1</SeqNo>", rows)
        Assert.Contains("<TaskId>" & t2 & "</TaskId>", rows)
    End Sub

    <Fact>
    Public Sub GetItOpensTheLinkTheKeyNames()
        Dim site As New Site
        ' The single task is given as flat fields, not as a grid, for branch ADY.
        Assert.Equal("Record ADY/BOY saved; it awaits authorisation.", NewLink(site, "BOY", New Dictionary(Of String, String) From {
            {"TXTTaskId", SavedTask("BG")}, {"TTDStartDt", "01/01/2027"}, {"TTNSeqNo", "1"}}, "ADY"))
        ' GetIt takes a tilde-separated key whose last two parts are the branch and the execution
        ' time.
        site.GetIt("TBL~M~ADY~BOY")
        Assert.Equal("", site.Message())
        Assert.Equal("ADY", site.Field("TXTBrId"))
        Assert.Equal("BOY", site.Field("CBOExecTime"))
        Assert.Contains("<SeqNo>1</SeqNo>", site.Field("GRDTaskDetails"))
        ' C with no values saves the link that GetIt opened, and gives the same saved message.
        site.Toolbar("C")
        Assert.Equal("Record ADY/BOY saved; it awaits authorisation.", site.Message())
        ' The not-found message joins the branch and execution time with a slash.
        site.GetIt("TBL~M~999~EOD")
        Assert.Equal("No record found for 999/EOD.", site.Message())
    End Sub

    <Fact>
    Public Sub FrequencyOpensTheSchedulerAndTheScheduleItGivesIsSavedWithTheLink()
        Dim site As New Site
        ' The same key serves both reopens below.
        Dim key As New Dictionary(Of String, String) From {{"TXTBrId", "001"}, {"CBOExecTime", "BOM"}}
        Assert.Equal("Record 001/BOM saved; it awaits authorisation.", NewLink(site, "BOM", New Dictionary(Of String, String) From {
            {"TXTTaskId", SavedTask("BS")}, {"TTDStartDt", "01/01/2027"}, {"TTNSeqNo", "1"}}))
        site.Toolbar("Z")
        site.Toolbar("M", key)
        ' After M the execution-time select is rendered disabled. The pattern allows other
        ' attributes between its name and the disabled attribute.
        Assert.Matches("<select name=""CBOExecTime""[^>]*disabled", site.Html)
        ' The postback emits script that opens the scheduler with HDNFreqDet's current value and
        ' writes the returned value back into HDNFreqDet.
        site.PostBack("BTNFrequency")
        Assert.Contains("FnShowDialog('/TskSchldr1.aspx', FnGetEl('HDNFreqDet').value, function (v) { FnSetVal('HDNFreqDet', v); });", site.Html)
        ' What the dialog returns for every second week on Monday and Friday at 22:00.
        Dim weekly = "<NewDataSet><Table><ExecWhen>Weekly</ExecWhen><ExecuteTime>22:00</ExecuteTime><ExevWK>2</ExevWK><WK>Monday,Friday</WK><ExecOn>Monday,Friday</ExecOn></Table></NewDataSet>"
        ' The weekly XML is posted directly as HDNFreqDet with the C action.
        site.Toolbar("C", New Dictionary(Of String, String) From {{"HDNFreqDet", weekly}})
        Assert.Equal("Record 001/BOM saved; it awaits authorisation.", site.Message())
        site.Toolbar("Z")
        site.Toolbar("M", key)
        ' The schedule comes back byte for byte as it was posted.
        Assert.Equal(weekly, site.Field("HDNFreqDet"))
    End Sub

    <Fact>
    Public Sub RefusesAnUnknownBranchOrTaskNoTaskATaskTwiceAndBadDates()
        Dim t1 = SavedTask("BR")
        Dim site As New Site
        ' Each call starts from one complete single-task entry for 001/EOM, applies the given
        ' overrides, posts C and returns the message. That way each assertion below changes one
        ' field.
        Dim entry = Function(more As Dictionary(Of String, String))
                        Dim v As New Dictionary(Of String, String) From {{"TXTBrId", "001"}, {"CBOExecTime", "EOM"}, {"TXTTaskId", t1}, {"TTDStartDt", "01/01/2027"}, {"TTDEndDt", ""}, {"TTNSeqNo", "1"}}
                        For Each kv In more
                            v(kv.Key) = kv.Value
                        Next
                        site.Toolbar("C", v)
                        Return site.Message()
                    End Function
        ' A blank task id leaves the link with no task. This NewLink also leaves the new-record
        ' screen open for every entry call that follows.
        Assert.Equal("Add at least one task to the branch.", NewLink(site, "EOM", New Dictionary(Of String, String) From {{"TXTTaskId", ""}}))
        Assert.Equal("Branch 999 does not exist.", entry(New Dictionary(Of String, String) From {{"TXTBrId", "999"}}))
        Assert.Equal("Task NOSUCHTASK of line 1 is not a task entity.", entry(New Dictionary(Of String, String) From {{"TXTTaskId", "NOSUCHTASK"}}))
        Assert.Equal("Enter the Seq.No of task line 1.", entry(New Dictionary(Of String, String) From {{"TTNSeqNo", ""}}))
        ' An end date of 31/12/2026 is before the start date of 01/01/2027.
        Assert.Equal("The End Date of task line 1 is before its Start Date.", entry(New Dictionary(Of String, String) From {{"TTDEndDt", "31/12/2026"}}))
        ' The ISO form "2027-01-01" is refused, because dates must be written dd/mm/yyyy.
        Assert.Equal("The Start Date of task line 1 is not a date (dd/mm/yyyy).", entry(New Dictionary(Of String, String) From {{"TTDStartDt", "2027-01-01"}}))
        Dim twice = "<ROWS><ROW><TaskId>" & t1 & "</TaskId><StartDt>01/01/2027</StartDt><SeqNo>1</SeqNo></ROW><ROW><TaskId>" & t1 & "</TaskId><StartDt>01/01/2027</StartDt><SeqNo>2</SeqNo></ROW></ROWS>"
        Assert.Equal("Task " & t1 & " of line 2 is already linked above.", entry(New Dictionary(Of String, String) From {{"GRDTaskDetails", twice}}))
    End Sub
End Class
