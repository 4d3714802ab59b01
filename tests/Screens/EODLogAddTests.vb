''' <summary>The EOD log (UL_EODLog_Add): a branch's day end executed from the toolbar (E) and its log shown again.</summary>
Public Class EODLogAddTests
    Private Shared Function Execute(site As Site, brId As String, freq As String, busnsDt As String) As String
        site.Toolbar("E", New Dictionary(Of String, String) From {{"TXTBrId", brId}, {"CBOExecTime", freq}, {"TTDBusnsDt", busnsDt}})
        Return site.Message()
    End Function

    <Fact>
    Public Sub ExecutesTheDayEndOfAReadyBranchAndShowsItsLog()
        Dim site As New Site
        Dim dt = ReadyForEODAddTests.NewBusnsDt()
        ReadyForEODAddTests.MakeReady(site, "001", "BOD", dt)
        site.OpenFromMenu("EOD Log")
        Assert.Equal("BOD of " & dt & " executed for branch 001.", Execute(site, "001", "BOD", dt))
        site.PostBack("btnHidden")
        Assert.Contains("data-values=""001|BOD|" & dt & "|Completed|admin|", site.Html)
        Assert.Equal("BOD of " & dt & " has already run for branch 001.", Execute(site, "001", "BOD", dt))
    End Sub

    <Fact>
    Public Sub RefusesAMissingBranchAnUnknownBranchAndABranchNotReady()
        Dim site As New Site
        site.OpenFromMenu("EOD Log")
        Assert.Equal("Branch ID is required.", Execute(site, "", "EOD", "31/12/2005"))
        Assert.Equal("Frequency is required.", Execute(site, "001", "", "31/12/2005"))
        Assert.Equal("No branch XXX.", Execute(site, "XXX", "EOD", "31/12/2005"))
        Assert.Equal("Branch 001 is not ready for EOY of 01/01/1900.", Execute(site, "001", "EOY", "01/01/1900"))
    End Sub
End Class
