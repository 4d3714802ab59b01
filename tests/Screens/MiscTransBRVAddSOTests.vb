''' <summary>The bank receipt voucher of a standing order (UL_MiscTrans_BRV_AddSO), driven through the site.</summary>
Public Class MiscTransBRVAddSOTests
    <Fact>
    Public Sub SavesAVoucherWithItsInstrumentAndFetchesItBack()
        Dim site As New Site
        site.OpenFromMenu("Bank Receipt Voucher (Standing Order)")
        ' Besides the credit line, it sends the instrument type, instrument number and drawee
        ' bank, which are read back below.
        Dim no = site.AddRecord(New Dictionary(Of String, String) From {
            {"CBOTxnType", "C"}, {"TXTGlHeadID", "GL300"}, {"TTNCrAmt", "750"}, {"CBOInstrTypCd", "DD"}, {"TTNInstrNo", "4455"}, {"TXTDrawnBnk", "SBI"}})
        site.OpenRecord("TXTFASTxnID", no)
        Assert.Equal("", site.Message())
        Assert.Equal("DD", site.Field("CBOInstrTypCd"))
        Assert.Equal("4455", site.Field("TTNInstrNo"))
        Assert.Equal("SBI", site.Field("TXTDrawnBnk"))
        ' The grid holds the amount with two decimals, so "750" comes back as "750.00".
        Assert.Contains("<CrAmt>750.00</CrAmt>", site.Field("GRDTranDet"))
    End Sub

    <Fact>
    Public Sub RefusesANonPositiveAmountAndAnUnknownNumber()
        Dim site As New Site
        site.OpenFromMenu("Bank Receipt Voucher (Standing Order)")
        site.Toolbar("N")
        ' A zero amount on a credit line is refused with the line-1 message.
        site.Toolbar("C", New Dictionary(Of String, String) From {{"CBOTxnType", "C"}, {"TXTGlHeadID", "GL1"}, {"TTNCrAmt", "0"}})
        Assert.Equal("The amount of line 1 must be greater than zero.", site.Message())
        ' An unknown number is tried on the same screen after the refusal.
        site.OpenRecord("TXTFASTxnID", "999999")
        Assert.Equal("No record found for 999999.", site.Message())
    End Sub
End Class
