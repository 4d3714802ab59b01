''' <summary>The voucher view (UL_MiscTrans_View): the vouchers the voucher screens saved, driven through the site as a user does.</summary>
Public Class MiscTransViewTests
    ''' <summary>
    ''' Saves a credit line on the Cash Receipt Voucher screen and returns the number AddRecord
    ''' gives. The view tests then look that voucher up from a different screen.
    ''' </summary>
    Private Shared Function SaveCashReceipt(site As Site, glHead As String, amount As String) As String
        site.OpenFromMenu("Cash Receipt Voucher")
        Return site.AddRecord(New Dictionary(Of String, String) From {{"CBOTxnType", "C"}, {"TXTGlHeadID", glHead}, {"TTNCrAmt", amount}, {"MULNarration", "for the view"}})
    End Function

    <Fact>
    Public Sub FindsAnotherScreensVoucherAndOpensItBackForChange()
        Dim site As New Site
        Dim no = SaveCashReceipt(site, "GL410", "61.25")
        site.OpenFromMenu("Voucher View")
        ' The V action, with TXTFASTxnID set, loads that voucher onto the view.
        site.Toolbar("V", New Dictionary(Of String, String) From {{"TXTFASTxnID", no}})
        Assert.Equal("", site.Message())
        Assert.Equal(no, site.Field("TXTFASTxnID"))
        ' On the view, the line fields use the VLB-prefixed names.
        Assert.Equal("C", site.Field("VLBTxnType"))
        Assert.Equal("GL410", site.Field("VLBGlHeadID"))
        ' Parsed with the invariant culture, so "61.25" compares as 61.25 on any machine culture.
        Assert.Equal(61.25, Double.Parse(site.Field("VLBCrAmt"), Globalization.CultureInfo.InvariantCulture))
        Assert.Equal("for the view", site.Field("MULNarration"))
        Assert.Contains("<CrAmt>61.25</CrAmt>", site.Field("GRDTranDet"))
        ' Modify on the view opens the voucher on the voucher screen, ready for change.
        site.Toolbar("M")
        ' After M, the site is on the voucher entry page itself, not on the view.
        Assert.Contains("/UL_MiscTrans_Add.aspx", site.Url)
        Assert.Equal(no, site.Field("TXTFASTxnID"))
        Assert.Equal("GL410", site.Field("TXTGlHeadID"))
        ' ToolTxt "M" shows that the entry screen is in modify mode for the loaded voucher.
        Assert.Equal("M", site.Field("ToolTxt"))
    End Sub

    <Fact>
    Public Sub AVoucherScreensViewActionOpensItWithTheRecord()
        Dim site As New Site
        Dim no = SaveCashReceipt(site, "GL411", "7")
        ' Called while the Cash Receipt screen from SaveCashReceipt is still open. The "V" action
        ' moves the site to the view with the record loaded.
        site.OpenRecord("TXTFASTxnID", no, "V")
        Assert.Contains("/UL_MiscTrans_View.aspx", site.Url)
        Assert.Equal(no, site.Field("TXTFASTxnID"))
        Assert.Equal("GL411", site.Field("VLBGlHeadID"))
    End Sub

    <Fact>
    Public Sub RefusesAnUnknownNumber()
        Dim site As New Site
        site.OpenFromMenu("Voucher View")
        ' The view gives the same unknown-number message as the entry screens.
        site.Toolbar("V", New Dictionary(Of String, String) From {{"TXTFASTxnID", "999999"}})
        Assert.Equal("No record found for 999999.", site.Message())
    End Sub
End Class
