''' <summary>The miscellaneous transaction voucher (UL_MiscTrans_Add), driven through the site as a user does.</summary>
Public Class MiscTransAddTests
    <Fact>
    Public Sub SavesAVoucherWithItsOfficeNoteAndFetchesItBack()
        Dim site As New Site
        site.OpenFromMenu("Miscellaneous Business Operation")
        Dim no = site.AddRecord(New Dictionary(Of String, String) From {
            {"CBOTxnType", "D"}, {"TXTGlHeadID", "GL200"}, {"TXTAcctID", "AC9"}, {"TTNDrAmt", "300"}, {"MULNarration", "misc paid"}, {"lblfilename", "note.pdf"}})
        site.OpenRecord("TXTFASTxnID", no)
        Assert.Equal("", site.Message())
        Assert.Equal("D", site.Field("CBOTxnType"))
        Assert.Equal("GL200", site.Field("TXTGlHeadID"))
        Assert.Equal(300.0, Double.Parse(site.Field("TTNDrAmt"), Globalization.CultureInfo.InvariantCulture))
        Assert.Equal("misc paid", site.Field("MULNarration"))
        Assert.Equal("note.pdf", site.Field("lblfilename"))
    End Sub

    <Fact>
    Public Sub RefusesAMissingTypeAndAnUnknownNumber()
        Dim site As New Site
        site.OpenFromMenu("Miscellaneous Business Operation")
        site.Toolbar("N")
        site.Toolbar("C", New Dictionary(Of String, String) From {{"TXTGlHeadID", "GL200"}, {"TTNDrAmt", "5"}})
        Assert.Equal("Select the Transaction Type of line 1.", site.Message())
        site.OpenRecord("TXTFASTxnID", "999999")
        Assert.Equal("No record found for 999999.", site.Message())
    End Sub
End Class
