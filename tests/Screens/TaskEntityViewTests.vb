''' <summary>The task entity view (UL_TaskEntity_View): shows what the task entity screen saved.</summary>
Public Class TaskEntityViewTests
    ''' <summary>
    ''' Saves a CM task with one parameter through the add screen and returns its id, failing at
    ''' once if the save message differs. The ticks keep the id unique for each run.
    ''' </summary>
    Private Shared Function SavedTask(site As Site) As String
        Dim id = "TV" & DateTime.Now.Ticks.ToString()
        site.OpenFromMenu("Task Entity")
        site.Toolbar("N")
        site.Toolbar("C", New Dictionary(Of String, String) From {
            {"TXTTaskId", id}, {"TXTTaskName", "Nightly batch"}, {"CBOTaskType", "CM"}, {"TXTCompName", "Batch.dll"}, {"TXTCompClass", "Nightly"},
            {"TXTCompFnName", "Run"}, {"TXTPrmName", "BrId"}, {"CBOPrmType", "STRING"}})
        Assert.Equal("Record " & id & " saved; it awaits authorisation.", site.Message())
        Return id
    End Function

    <Fact>
    Public Sub ShowsATaskSavedByTheAddScreenFromTheMenuAndFromTheAddScreensView()
        Dim site As New Site
        Dim id = SavedTask(site)
        ' With the record still on the add screen, Toolbar V hands the id on to the view page.
        site.Toolbar("V", New Dictionary(Of String, String) From {{"TXTTaskId", id}})
        Assert.Contains("/UL_TaskEntity_View.aspx", site.Url)
        Assert.Equal("Nightly batch", site.Field("VLBTaskName"))

        ' A new session opens the view straight from the menu and reads the same record, checking
        ' the type, class and parameter grid the add screen saved.
        Dim viewer As New Site
        viewer.OpenFromMenu("Task Entity View")
        viewer.Toolbar("V", New Dictionary(Of String, String) From {{"TXTTaskId", id}})
        Assert.Equal("", viewer.Message())
        Assert.Equal("Nightly batch", viewer.Field("VLBTaskName"))
        Assert.Equal("CM", viewer.Field("VLBTaskType"))
        Assert.Equal("Nightly", viewer.Field("VLBCompClass"))
        Assert.Contains("<PrmName>BrId</PrmName><PrmType>STRING</PrmType>", viewer.Field("GRDParamDet"))
    End Sub

    <Fact>
    Public Sub RefusesAnUnknownTaskId()
        Dim site As New Site
        site.OpenFromMenu("Task Entity View")
        site.Toolbar("V", New Dictionary(Of String, String) From {{"TXTTaskId", "NOSUCHTASK"}})
        Assert.Equal("No record found for NOSUCHTASK.", site.Message())
    End Sub

    <Fact>
    Public Sub ShowsAMessageThatHoldsAnApostrophe()
        Dim site As New Site
        site.OpenFromMenu("Task Entity View")
        ' The apostrophe in the key goes into the FnDispMsg script string, and Message unescapes
        ' it, so the text comes back with the apostrophe intact.
        site.Toolbar("V", New Dictionary(Of String, String) From {{"TXTTaskId", "O'NEIL"}})
        Assert.Equal("No record found for O'NEIL.", site.Message())
    End Sub
End Class
