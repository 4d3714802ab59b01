''' <summary>The branch task parameter view (UL_BrTaskPrmLink_View): shows what the branch task parameter screen saved.</summary>
Public Class BrTaskPrmLinkViewTests
    <Fact>
    Public Sub ShowsValuesSavedByTheAddScreenFromTheMenuAndFromTheAddScreensView()
        ' A task linked to branch 001 at EOY with no values yet; the add screen then saves its
        ' values.
        Dim id = BrTaskPrmLinkAddTests.LinkedTask("PV", "EOY")
        Dim key As New Dictionary(Of String, String) From {{"TXTBrId", "001"}, {"CBOExecTime", "EOY"}, {"TXTTaskId", id}}
        Dim site As New Site
        site.OpenFromMenu("Branch Task Parameter Link")
        site.Toolbar("N")
        ' The copy constructor starts from the key fields and the initializer adds the grid,
        ' leaving the key dictionary itself unchanged for reuse by both views below.
        Dim values As New Dictionary(Of String, String)(key) From {{"GRDPrmDet", "<ROWS><ROW><PrmId>1</PrmId><Prmvalue>001</Prmvalue></ROW><ROW><PrmId>2</PrmId><Prmvalue>7.25</Prmvalue></ROW></ROWS>"}}
        site.Toolbar("C", values)
        Assert.Equal("Record 001/EOY/" & id & " saved; it awaits authorisation.", site.Message())
        ' V on the add screen moves to the view page, whose single-row fields show the first
        ' parameter, BrId.
        site.Toolbar("V", key)
        Assert.Contains("/UL_BrTaskPrmLink_View.aspx", site.Url)
        Assert.Equal("BrId", site.Field("VLBPrmName"))

        ' A separate Site opens the view from its own menu, so what it shows comes from the saved
        ' record and not from the add screen's last page.
        Dim viewer As New Site
        viewer.OpenFromMenu("Branch Task Parameter Link View")
        viewer.Toolbar("V", key)
        Assert.Equal("", viewer.Message())
        Assert.Equal("Task " & id, viewer.Field("DTXTTaskId"))
        ' The single-row fields show parameter 1 and its value 001, while the grid lists each row
        ' with its name.
        Assert.Equal("1", viewer.Field("VLBPrmId"))
        Assert.Equal("001", viewer.Field("VLBPrmvalue"))
        Assert.Contains("<PrmId>2</PrmId><PrmName>Rate</PrmName><Prmvalue>7.25</Prmvalue>", viewer.Field("GRDPrmDet"))
    End Sub

    <Fact>
    Public Sub RefusesATaskWithNoValues()
        Dim site As New Site
        site.OpenFromMenu("Branch Task Parameter Link View")
        ' NOSUCHTASK has no saved values, so the view reports not found under the branch/time/task
        ' key.
        site.Toolbar("V", New Dictionary(Of String, String) From {{"TXTBrId", "001"}, {"CBOExecTime", "EOY"}, {"TXTTaskId", "NOSUCHTASK"}})
        Assert.Equal("No record found for 001/EOY/NOSUCHTASK.", site.Message())
    End Sub
End Class
