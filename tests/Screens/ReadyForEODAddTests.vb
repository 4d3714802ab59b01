''' <summary>Ready for EOD (UL_ReadyForEOD_Add): a branch made ready for a day end, driven through the site.</summary>
Public Class ReadyForEODAddTests
    Private Shared ReadOnly Rnd As New Random

    ''' <summary>A business date no earlier run is likely to have used (the data store outlives a run).</summary>
    Public Shared Function NewBusnsDt() As String
        SyncLock Rnd
            Return New DateTime(1900, 1, 1).AddDays(Rnd.Next(0, 40000)).ToString("dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture)
        End SyncLock
    End Function

    ''' <summary>Opens the screen from the menu, adds a record (N, then C) and returns the message.</summary>
    Public Shared Function MakeReady(site As Site, brId As String, freq As String, busnsDt As String) As String
        site.OpenFromMenu("Ready for EOD")
        site.Toolbar("N")
        site.Toolbar("C", New Dictionary(Of String, String) From {{"TXTBrID", brId}, {"CBOFreq", freq}, {"LBLBusnsDt", busnsDt}})
        Return site.Message()
    End Function

    <Fact>
    Public Sub MakesABranchReadyAndFetchesItBack()
        Dim site As New Site
        Dim dt = NewBusnsDt()
        Assert.Equal("Record 001/" & dt & "/EOD saved; it awaits authorisation.", MakeReady(site, "001", "EOD", dt))
        site.Toolbar("Z")
        site.Toolbar("M", New Dictionary(Of String, String) From {{"TXTBrID", "001"}, {"CBOFreq", "EOD"}, {"LBLBusnsDt", dt}})
        Assert.Equal("", site.Message())
        Assert.Equal("001", site.Field("TXTBrID"))
        Assert.Equal("EOD", site.Field("CBOFreq"))
        Assert.Equal(dt, site.Field("LBLBusnsDt"))
        Assert.Equal("Head Office", site.Field("DTXTBrID"))
    End Sub

    <Fact>
    Public Sub RefusesAnUnknownBranchAMissingFrequencyAndATwice()
        Dim site As New Site
        Dim dt = NewBusnsDt()
        Assert.Equal("No branch XXX.", MakeReady(site, "XXX", "EOD", dt))
        Assert.Equal("Branch ID, Business Date, Frequency is required.", MakeReady(site, "001", "", dt))
        MakeReady(site, "001", "EOM", dt)
        Assert.Equal("Record 001/" & dt & "/EOM already exists.", MakeReady(site, "001", "EOM", dt))
    End Sub

    <Fact>
    Public Sub ShowsAMessageThatHoldsAnApostrophe()
        Assert.Equal("No branch D'SA.", MakeReady(New Site, "D'SA", "EOD", NewBusnsDt()))
    End Sub
End Class
