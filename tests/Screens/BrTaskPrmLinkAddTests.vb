''' <summary>The branch task parameter screen (UL_BrTaskPrmLink_Add): the values of a linked task's parameters.</summary>
Public Class BrTaskPrmLinkAddTests
    ' A task with the parameters BrId (1) and Rate (2), both required, linked to the branch (001 unless given) at the execution time.
    Friend Shared Function LinkedTask(prefix As String, execTime As String, Optional brId As String = "001") As String
        ' The link is saved through a fresh Site; its message names the branch and execution time,
        ' e.g. "Record 001/BOY saved; it awaits authorisation." for the defaults.
        Dim id = TaskBrLinkAddTests.SavedTask(prefix)
        Assert.Equal("Record " & brId & "/" & execTime & " saved; it awaits authorisation.", TaskBrLinkAddTests.NewLink(New Site, execTime, New Dictionary(Of String, String) From {
            {"TXTTaskId", id}, {"TTDStartDt", "01/01/2027"}, {"TTNSeqNo", "1"}}, brId))
        Return id
    End Function

    ''' <summary>
    ''' Starts from a full form of branch, execution time and task id with the single-row fields and
    ''' the grid empty, then overlays the caller's values, so any field the caller does not give is
    ''' posted empty.
    ''' </summary>
    Private Shared Function SaveValues(site As Site, execTime As String, taskId As String, values As Dictionary(Of String, String), Optional brId As String = "001") As String
        Dim all As New Dictionary(Of String, String) From {{"TXTBrId", brId}, {"CBOExecTime", execTime}, {"TXTTaskId", taskId}, {"LBLPrmId", ""}, {"TXTPrmvalue", ""}, {"GRDPrmDet", ""}}
        For Each kv In values
            ' The indexer replaces a default or adds a new key, so callers can also post fields
            ' outside the defaults, such as LBLNote.
            all(kv.Key) = kv.Value
        Next
        site.Toolbar("C", all)
        Return site.Message()
    End Function

    <Fact>
    Public Sub SavesTheValuesOfALinkedTaskAndFetchesThemBack()
        Dim id = LinkedTask("PA", "BOY")
        Dim site As New Site
        site.OpenFromMenu("Branch Task Parameter Link")
        site.Toolbar("N")
        ' The grid gives both parameters by id; the save message extends the key with the task id,
        ' as 001/BOY/<task id>.
        Assert.Equal("Record 001/BOY/" & id & " saved; it awaits authorisation.", SaveValues(site, "BOY", id, New Dictionary(Of String, String) From {
            {"GRDPrmDet", "<ROWS><ROW><PrmId>1</PrmId><Prmvalue>001</Prmvalue></ROW><ROW><PrmId>2</PrmId><Prmvalue>4.5</Prmvalue></ROW></ROWS>"}, {"LBLNote", "rates of the year"}}))
        site.Toolbar("Z")
        ' After Z, toolbar M with the three key fields loads the saved values; an empty message
        ' means the record was found.
        site.Toolbar("M", New Dictionary(Of String, String) From {{"TXTBrId", "001"}, {"CBOExecTime", "BOY"}, {"TXTTaskId", id}})
        Assert.Equal("", site.Message())
        Assert.Equal("Task " & id, site.Field("DTXTTaskId"))
        Assert.Equal("rates of the year", site.Field("LBLNote"))
        Assert.Equal("1", site.Field("HDNTskBrLnk_FK"))
        ' The stored rows come back with a PrmName column added, here Rate for parameter 2.
        Assert.Contains("<PrmId>2</PrmId><PrmName>Rate</PrmName><Prmvalue>4.5</Prmvalue>", site.Field("GRDPrmDet"))
    End Sub

    <Fact>
    Public Sub GetItOpensTheValuesOfALinkInModify()
        ' Branch ADY instead of the default 001, so the branch is seen to flow from LinkedTask
        ' through the save to the GetIt key.
        Dim id = LinkedTask("PG", "BOM", "ADY")
        Dim site As New Site
        site.OpenFromMenu("Branch Task Parameter Link")
        site.Toolbar("N")
        Dim grid = "<ROWS><ROW><PrmId>1</PrmId><Prmvalue>ADY</Prmvalue></ROW><ROW><PrmId>2</PrmId><Prmvalue>6.5</Prmvalue></ROW></ROWS>"
        Assert.Equal("Record ADY/BOM/" & id & " saved; it awaits authorisation.", SaveValues(site, "BOM", id, New Dictionary(Of String, String) From {{"GRDPrmDet", grid}}, "ADY"))
        Dim getIt As New Site
        getIt.OpenFromMenu("Branch Task Parameter Link")
        ' The GetIt key is tilde separated as BTP, M, branch, task id, execution time, a different
        ' order from the branch/time/task form used in the messages.
        getIt.GetIt("BTP~M~ADY~" & id & "~BOM")
        Assert.Equal("", getIt.Message())
        Assert.Contains("<PrmId>2</PrmId><PrmName>Rate</PrmName><Prmvalue>6.5</Prmvalue>", getIt.Field("GRDPrmDet"))
        ' Saving straight after the GetIt load gives the same message, so the loaded values form a
        ' complete record that passes the checks.
        getIt.Toolbar("C")
        Assert.Equal("Record ADY/BOM/" & id & " saved; it awaits authorisation.", getIt.Message())
        ' The same GetIt with an unknown task id is reported as not found under the
        ' branch/time/task key.
        getIt.GetIt("BTP~M~ADY~NOSUCHTASK~BOM")
        Assert.Equal("No record found for ADY/BOM/NOSUCHTASK.", getIt.Message())
    End Sub

    <Fact>
    Public Sub GetItWithAnExecutionTimeNotInTheListStaysOnTheScreen()
        Dim site As New Site
        site.OpenFromMenu("Branch Task Parameter Link")
        ' NOON is not one of the execution time choices; the request must neither leave the page
        ' nor put that value into the drop-down.
        site.GetIt("BTP~M~ADY~NOSUCHTASK~NOON")
        Assert.Contains("/UL_BrTaskPrmLink_Add.aspx", site.Url)
        Assert.Equal("", site.Field("CBOExecTime"))
    End Sub

    <Fact>
    Public Sub RefusesATaskNotLinkedAnUnknownOrRepeatedParameterAndAMissingValue()
        Dim id = LinkedTask("PR", "BOY")
        Dim site As New Site
        site.OpenFromMenu("Branch Task Parameter Link")
        site.Toolbar("N")
        ' The task is linked only at BOY, so EOY is refused before any value is looked at; the
        ' empty dictionary leaves every value field blank.
        Assert.Equal("Task " & id & " is not linked to branch 001 at EOY.", SaveValues(site, "EOY", id, New Dictionary(Of String, String)))
        ' The single-row fields stand in for the grid here; with only parameter 1 given, the
        ' missing value is that of Rate and the message names it.
        Assert.Equal("Enter the value of parameter Rate.", SaveValues(site, "BOY", id, New Dictionary(Of String, String) From {{"LBLPrmId", "1"}, {"TXTPrmvalue", "001"}}))
        ' Parameter id 9 is not among the task's two parameters, so the message names both the id
        ' and the task.
        Assert.Equal("Parameter 9 is not a parameter of task " & id & ".", SaveValues(site, "BOY", id, New Dictionary(Of String, String) From {{"LBLPrmId", "9"}, {"TXTPrmvalue", "x"}}))
        Assert.Equal("Parameter 1 of line 2 is given above.", SaveValues(site, "BOY", id, New Dictionary(Of String, String) From {
            {"GRDPrmDet", "<ROWS><ROW><PrmId>1</PrmId><Prmvalue>a</Prmvalue></ROW><ROW><PrmId>1</PrmId><Prmvalue>b</Prmvalue></ROW></ROWS>"}}))
    End Sub
End Class
