Imports System.Net

''' <summary>The IBT voucher view (UL_IBTMiscTran_View): it shows what UL_IBTMiscTran_Add saved.</summary>
Public Class IBTMiscTranViewTests
    Private Shared Function SavedVoucher(site As Site) As String
        site.OpenFromMenu("IBT Miscellaneous Business Operation")
        Return site.AddRecord(New Dictionary(Of String, String) From {
            {"TXTIBTNo", "IBT-9"}, {"CBOTxnType", "C"}, {"TXTAcctID", "ACC42"}, {"TTNCrAmt", "320.25"}, {"MULNarration", "from branch 003"}})
    End Function

    <Fact>
    Public Sub ShowsAVoucherTheEntryScreenSavedFromItsMenuRowAndFromTheEntryScreensView()
        Dim site As New Site
        Dim id = SavedVoucher(site)
        site.OpenFromMenu("IBT Miscellaneous Business Operation View")
        ' Passes the saved number through toolbar code "H" before opening it with "V", so the
        ' credit amount is read back on that path as well; the second pass below opens the voucher
        ' straight from the toolbar instead.
        site.Toolbar("H", New Dictionary(Of String, String) From {{"TXTFASTxnID", id}})
        site.OpenRecord("TXTFASTxnID", id, "V")
        Assert.Equal(320.25, Double.Parse(site.Field("VLBCrAmt"), Globalization.CultureInfo.InvariantCulture))
        site.OpenFromMenu("IBT Miscellaneous Business Operation View")
        site.Toolbar("V", New Dictionary(Of String, String) From {{"TXTFASTxnID", id}})
        ' An empty message means the view found the voucher; the refusal test below shows the text
        ' a miss produces.
        Assert.Equal("", site.Message())
        Assert.Contains("/UL_IBTMiscTran_View.aspx", site.Url)
        Assert.Equal("IBT-9", site.Field("TXTIBTNo"))
        Assert.Equal("C", site.Field("VLBTxnType"))
        Assert.Equal("ACC42", site.Field("VLBAcctID"))
        Assert.Equal(320.25, Double.Parse(site.Field("VLBCrAmt"), Globalization.CultureInfo.InvariantCulture))
        Assert.Equal("from branch 003", site.Field("MULNarration"))
        ' The grid field holds the voucher lines as XML, and the saved "320.25" comes back inside
        ' its CrAmt element.
        Assert.Contains("<CrAmt>320.25</CrAmt>", site.Field("GRDTranDet"))

        ' The same number, used from the entry screen's own toolbar, is expected to land on the
        ' view page rather than stay on the entry page.
        site.OpenFromMenu("IBT Miscellaneous Business Operation")
        site.Toolbar("V", New Dictionary(Of String, String) From {{"TXTFASTxnID", id}})
        Assert.Contains("/UL_IBTMiscTran_View.aspx", site.Url)
        Assert.Equal("ACC42", site.Field("VLBAcctID"))
    End Sub

    <Fact>
    Public Sub RefusesAnUnknownNumberAndACashVouchersNumber()
        Dim site As New Site
        site.OpenFromMenu("IBT Miscellaneous Business Operation View")
        ' Both the made-up number and the seeded number give the same "No record found" text, so
        ' this view finds only vouchers of its own kind.
        site.Toolbar("V", New Dictionary(Of String, String) From {{"TXTFASTxnID", "999999"}})
        Assert.Equal("No record found for 999999.", site.Message())
        site.Toolbar("V", New Dictionary(Of String, String) From {{"TXTFASTxnID", "GLSEED1"}})
        Assert.Equal("No record found for GLSEED1.", site.Message())
    End Sub
End Class
