''' <summary>View EOD Status (UL_ViewEODStatus_Add): the list of the EOD log its query names (branch ADY, EOD, 31-12-2005).</summary>
Public Class ViewEODStatusAddTests
    <Fact>
    Public Sub ListsTheDayEndTheEODLogRanAndRefusesRecordActions()
        Dim site As New Site
        ' The day end the list names, made ready and run through the other two screens (once a data store: later runs are refused).
        ReadyForEODAddTests.MakeReady(site, "ADY", "EOD", "31/12/2005")
        site.OpenFromMenu("EOD Log")
        site.Toolbar("E", New Dictionary(Of String, String) From {{"TXTBrId", "ADY"}, {"CBOExecTime", "EOD"}, {"TTDBusnsDt", "31/12/2005"}})
        site.OpenFromMenu("View EOD Status")
        Assert.Contains("data-values=""ADY|EOD|31/12/2005|Completed|admin|", site.Html)
        site.Toolbar("N")
        Assert.Equal("This action is not available on this screen.", site.Message())
    End Sub
End Class
