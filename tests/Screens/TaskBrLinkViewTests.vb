''' <summary>The task branch link view (UL_TaskBrLink_View): shows what the task branch link screen saved.</summary>
Public Class TaskBrLinkViewTests
    <Fact>
    Public Sub ShowsALinkSavedByTheAddScreenFromTheMenuAndFromTheAddScreensView()
        ' The task the link points at is saved by the add screen's tests, and its id is what the
        ' view's task fields are checked against below.
        Dim t1 = TaskBrLinkAddTests.SavedTask("BV")
        Dim site As New Site
        ' NewLink is expected to answer with the saved-and-awaiting-authorisation message for the
        ' branch and execution time, so a refusal fails the test here.
        Assert.Equal("Record 001/EOD saved; it awaits authorisation.", TaskBrLinkAddTests.NewLink(site, "EOD", New Dictionary(Of String, String) From {
            {"TXTTaskId", t1}, {"TXTPurpose", "interest"}, {"TTDStartDt", "01/01/2027"}, {"TTNSeqNo", "1"}}))
        ' Toolbar V on the add screen, keyed by branch and execution time, carries the session on
        ' to the view page, as the Url check confirms.
        site.Toolbar("V", New Dictionary(Of String, String) From {{"TXTBrId", "001"}, {"CBOExecTime", "EOD"}})
        Assert.Contains("/UL_TaskBrLink_View.aspx", site.Url)
        Assert.Equal(t1, site.Field("VLBTaskId"))

        ' A second, fresh session opens the view from the menu, so the record is read back with no
        ' state left over from the add screen.
        Dim viewer As New Site
        viewer.OpenFromMenu("Task Branch Link View")
        viewer.Toolbar("V", New Dictionary(Of String, String) From {{"TXTBrId", "001"}, {"CBOExecTime", "EOD"}})
        Assert.Equal("", viewer.Message())
        Assert.Equal("Head Office", viewer.Field("DTXTBrId"))
        Assert.Equal(t1, viewer.Field("VLBTaskId"))
        Assert.Equal("interest", viewer.Field("VLBPurpose"))
        Assert.Equal("01/01/2027", viewer.Field("VLBStartDt"))
        ' The task details grid field holds XML in which each row pairs the task id with its
        ' description.
        Assert.Contains("<TaskId>" & t1 & "</TaskId><DTaskId>Task " & t1 & "</DTaskId>", viewer.Field("GRDTaskDetails"))
    End Sub

    <Fact>
    Public Sub RefusesABranchWithNoLink()
        Dim site As New Site
        site.OpenFromMenu("Task Branch Link View")
        site.Toolbar("V", New Dictionary(Of String, String) From {{"TXTBrId", "999"}, {"CBOExecTime", "EOD"}})
        Assert.Equal("No record found for 999/EOD.", site.Message())
    End Sub
End Class
