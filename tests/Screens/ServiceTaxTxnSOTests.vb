''' <summary>The service tax voucher of a standing order (UL_ServiceTaxTxn_SO), driven through the site.</summary>
Public Class ServiceTaxTxnSOTests
    <Fact>
    Public Sub SavesAVoucherWithItsTaxGlAndFetchesItBack()
        Dim site As New Site
        site.OpenFromMenu("Service Tax Voucher (Standing Order)")
        ' A 590 credit with a 90 tax amount and a separate tax GL with its own amount. The
        ' narration carries an ampersand.
        Dim no = site.AddRecord(New Dictionary(Of String, String) From {
            {"CBOTxnType", "C"}, {"TXTGlHeadID", "GL700"}, {"TTNCrAmt", "590"}, {"TTNSTAmt", "90"},
            {"TXTLtaxGL", "GL901"}, {"TXTLtaxGLamt", "12"}, {"MULNarration1", "Rent & GST"}})
        site.OpenRecord("TXTFASTxnID", no)
        Assert.Equal("", site.Message())
        ' The tax amount comes back as the text "90", while the grid amount below is formatted
        ' "590.00".
        Assert.Equal("90", site.Field("TTNSTAmt"))
        Assert.Equal("GL901", site.Field("TXTLtaxGL"))
        Assert.Equal("Rent & GST", site.Field("MULNarration1"))
        Assert.Contains("<CrAmt>590.00</CrAmt>", site.Field("GRDTranDet"))
    End Sub

    <Fact>
    Public Sub RefusesALineWithoutGlHeadOrAccountAndAnUnknownNumber()
        Dim site As New Site
        site.OpenFromMenu("Service Tax Voucher (Standing Order)")
        site.Toolbar("N")
        ' The line has a type and an amount, but neither a GL head nor an account.
        site.Toolbar("C", New Dictionary(Of String, String) From {{"CBOTxnType", "C"}, {"TTNCrAmt", "3"}})
        Assert.Equal("Enter the GL Head ID or the Account ID of line 1.", site.Message())
        site.OpenRecord("TXTFASTxnID", "999999")
        Assert.Equal("No record found for 999999.", site.Message())
    End Sub
End Class
