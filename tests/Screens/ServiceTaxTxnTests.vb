''' <summary>The service tax voucher (UL_ServiceTaxTxn), driven through the site.</summary>
Public Class ServiceTaxTxnTests
    <Fact>
    Public Sub SavesAVoucherWithItsTaxFieldsAndFetchesItBack()
        Dim site As New Site
        site.OpenFromMenu("Service Tax Voucher")
        ' 180 is 18% of 1000, and the 1180 debit is 1000 plus that 180. The narration holds <, >,
        ' % and & to test that markup-like characters survive.
        Dim no = site.AddRecord(New Dictionary(Of String, String) From {
            {"CBOTxnType", "D"}, {"TXTGlHeadID", "GL500"}, {"TTNDrAmt", "1180"}, {"TXTSTApp", "Y"}, {"TTNSTPercent", "18"},
            {"TTNSTAmt", "180"}, {"TXTGSTNo", "29ABCDE1234F1Z5"}, {"MULNarration1", "GST <18%> & TDS"}})
        site.OpenRecord("TXTFASTxnID", no)
        Assert.Equal("", site.Message())
        Assert.Equal("18", site.Field("TTNSTPercent"))
        Assert.Equal("180", site.Field("TTNSTAmt"))
        Assert.Equal("29ABCDE1234F1Z5", site.Field("TXTGSTNo"))
        ' The narration must return verbatim, with its angle brackets and ampersand unchanged.
        Assert.Equal("GST <18%> & TDS", site.Field("MULNarration1"))
        Assert.Contains("<DrAmt>1180.00</DrAmt>", site.Field("GRDTranDet"))
    End Sub

    <Fact>
    Public Sub RefusesAMissingTypeAndAnUnknownNumber()
        Dim site As New Site
        site.OpenFromMenu("Service Tax Voucher")
        site.Toolbar("N")
        site.Toolbar("C", New Dictionary(Of String, String) From {{"TXTGlHeadID", "GL1"}, {"TTNDrAmt", "5"}})
        Assert.Equal("Select the Transaction Type of line 1.", site.Message())
        site.OpenRecord("TXTFASTxnID", "999999")
        Assert.Equal("No record found for 999999.", site.Message())
    End Sub
End Class
