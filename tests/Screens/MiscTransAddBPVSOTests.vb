''' <summary>The bank payment voucher of a standing order (UL_MiscTrans_Add_BPVSO), driven through the site.</summary>
Public Class MiscTransAddBPVSOTests
    <Fact>
    Public Sub SavesAVoucherWithItsChequeAndFetchesItBack()
        Dim site As New Site
        site.OpenFromMenu("Bank Payment Voucher (Standing Order)")
        Dim no = site.AddRecord(New Dictionary(Of String, String) From {
            {"CBOTxnType", "D"}, {"TXTGlHeadID", "GL200"}, {"TTNDrAmt", "500"}, {"TXTCHQNo", "123456"}, {"TXTInFavour", "Acme Ltd"}})
        ' Opening by number alone, with no action code, shows the saved voucher with an empty
        ' message.
        site.OpenRecord("TXTFASTxnID", no)
        Assert.Equal("", site.Message())
        Assert.Equal("123456", site.Field("TXTCHQNo"))
        Assert.Equal("Acme Ltd", site.Field("TXTInFavour"))
        Assert.Equal("GL200", site.Field("TXTGlHeadID"))
        ' The grid XML carries the entered "500" as 500.00.
        Assert.Contains("<DrAmt>500.00</DrAmt>", site.Field("GRDTranDet"))
    End Sub

    <Fact>
    Public Sub RefusesAMissingTypeAndAnUnknownNumber()
        Dim site As New Site
        site.OpenFromMenu("Bank Payment Voucher (Standing Order)")
        site.Toolbar("N")
        ' No CBOTxnType is given, so the check on the type of the voucher's first line stops the
        ' save.
        site.Toolbar("C", New Dictionary(Of String, String) From {{"TXTGlHeadID", "GL1"}, {"TTNDrAmt", "5"}})
        Assert.Equal("Select the Transaction Type of line 1.", site.Message())
        ' The refused save leaves the page usable for a lookup, which fails for the unknown
        ' number.
        site.OpenRecord("TXTFASTxnID", "999999")
        Assert.Equal("No record found for 999999.", site.Message())
    End Sub
End Class
