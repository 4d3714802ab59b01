''' <summary>The service tax cash payment voucher (UL_ServiceTaxTxn_AddCPV), driven through the site.</summary>
Public Class ServiceTaxTxnAddCPVTests
    <Fact>
    Public Sub SavesAVoucherWithItsTdsFieldsAndFetchesItBack()
        Dim site As New Site
        site.OpenFromMenu("Service Tax Cash Payment Voucher")
        ' 4.72 is 2% of the 236 debit: 236 × 0.02 = 4.72.
        Dim no = site.AddRecord(New Dictionary(Of String, String) From {
            {"CBOTxnType", "D"}, {"TXTAcctID", "AC600"}, {"TTNDrAmt", "236"}, {"TXTTDSApp", "Y"}, {"TTNTDSPercent", "2"},
            {"TTNTDSAmt", "4.72"}, {"TXTStCode", "KA"}, {"MULNarration1", "TDS at 2%"}})
        site.OpenRecord("TXTFASTxnID", no)
        Assert.Equal("", site.Message())
        ' Compared as text, so the TDS amount must come back exactly as "4.72".
        Assert.Equal("4.72", site.Field("TTNTDSAmt"))
        Assert.Equal("KA", site.Field("TXTStCode"))
        Assert.Equal("TDS at 2%", site.Field("MULNarration1"))
        Assert.Contains("<AcctID>AC600</AcctID>", site.Field("GRDTranDet"))
    End Sub

    <Fact>
    Public Sub RefusesANegativeAmountAndAnUnknownNumber()
        Dim site As New Site
        site.OpenFromMenu("Service Tax Cash Payment Voucher")
        site.Toolbar("N")
        ' A negative amount gets the same refusal message as a zero amount.
        site.Toolbar("C", New Dictionary(Of String, String) From {{"CBOTxnType", "D"}, {"TXTAcctID", "A"}, {"TTNDrAmt", "-3"}})
        Assert.Equal("The amount of line 1 must be greater than zero.", site.Message())
        ' An unknown number is tried on the same screen after the refusal.
        site.OpenRecord("TXTFASTxnID", "999999")
        Assert.Equal("No record found for 999999.", site.Message())
    End Sub
End Class
