Imports System.Net

''' <summary>The IBT miscellaneous voucher (UL_IBTMiscTran_Add), driven through the site as a user does.</summary>
Public Class IBTMiscTranAddTests
    ''' <summary>
    ''' Opens the voucher screen, sends N then C with the values and returns the message; Friend
    ''' Shared so other test classes can create vouchers too.
    ''' </summary>
    Friend Shared Function NewVoucher(site As Site, values As Dictionary(Of String, String)) As String
        site.OpenFromMenu("IBT Miscellaneous Business Operation")
        site.Toolbar("N")
        site.Toolbar("C", values)
        Return site.Message()
    End Function

    <Fact>
    Public Sub SavesAVoucherWithItsIBTNumberAndFetchesItBack()
        Dim site As New Site
        site.OpenFromMenu("IBT Miscellaneous Business Operation")
        ' AddRecord returns the transaction id used below; the narration holds markup characters
        ' that must come back unescaped.
        Dim no = site.AddRecord(New Dictionary(Of String, String) From {
            {"TXTIBTNo", "IBT-77"}, {"CBOTxnType", "D"}, {"TXTGlHeadID", "GL200"}, {"TTNDrAmt", "750"}, {"MULNarration", "To branch <002> & back"}})
        ' After Z the IBT number field is empty, so the values seen after M come from the stored
        ' record.
        site.Toolbar("Z")
        Assert.Equal("", site.Field("TXTIBTNo"))
        site.Toolbar("M", New Dictionary(Of String, String) From {{"TXTFASTxnID", no}})
        Assert.Equal("", site.Message())
        Assert.Equal("IBT-77", site.Field("TXTIBTNo"))
        Assert.Equal("D", site.Field("CBOTxnType"))
        Assert.Equal("GL200", site.Field("TXTGlHeadID"))
        Assert.Equal(750.0, Double.Parse(site.Field("TTNDrAmt"), Globalization.CultureInfo.InvariantCulture))
        Assert.Equal("To branch <002> & back", site.Field("MULNarration"))
        ' The debit of 750 also appears in the detail grid, with two decimals.
        Assert.Contains("<DrAmt>750.00</DrAmt>", site.Field("GRDTranDet"))
    End Sub

    <Fact>
    Public Sub RefusesAMissingTypeAnUnknownNumberAndACashVouchersNumber()
        Dim site As New Site
        Assert.Equal("Select the Transaction Type of line 1.", NewVoucher(site, New Dictionary(Of String, String) From {{"TXTIBTNo", "IBT-1"}, {"TXTGlHeadID", "GL200"}, {"TTNDrAmt", "10"}}))
        site.OpenRecord("TXTFASTxnID", "999999")
        Assert.Equal("No record found for 999999.", site.Message())
        ' GLSEED3 is listed as a posting by the GL enquiry, yet this screen does not find it.
        site.OpenRecord("TXTFASTxnID", "GLSEED3")
        Assert.Equal("No record found for GLSEED3.", site.Message())
    End Sub

    <Fact>
    Public Sub ShowsTheMessageForANumberWithAnApostrophe()
        Dim site As New Site
        site.OpenFromMenu("IBT Miscellaneous Business Operation")
        ' The apostrophe must reach the message unchanged and must not break the lookup.
        site.OpenRecord("TXTFASTxnID", "O'NEIL1")
        Assert.Equal("No record found for O'NEIL1.", site.Message())
    End Sub
End Class
