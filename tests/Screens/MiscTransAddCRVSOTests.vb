''' <summary>The cash receipt voucher UL_MiscTrans_Add_CRVSO, driven through the site as a user does.</summary>
Public Class MiscTransAddCRVSOTests
    ''' <summary>
    ''' Takes the toolbar code for the save, so one helper can save with "C" or save a draft with
    ''' "F".
    ''' </summary>
    Private Shared Function NewVoucher(site As Site, code As String, values As Dictionary(Of String, String)) As String
        site.OpenFromMenu("Cash Receipt Voucher (SO)")
        site.Toolbar("N")
        site.Toolbar(code, values)
        Return site.Message()
    End Function

    <Fact>
    Public Sub SavesAVoucherAndFetchesItBackByNumber()
        Dim site As New Site
        site.OpenFromMenu("Cash Receipt Voucher (SO)")
        ' The line carries an account only, with no GL head.
        Dim no = site.AddRecord(New Dictionary(Of String, String) From {
            {"CBOTxnType", "C"}, {"TXTAcctID", "AC9"}, {"TTNCrAmt", "310"}, {"MULNarration", "Received at counter"}})
        site.OpenRecord("TXTFASTxnID", no)
        Assert.Equal("", site.Message())
        Assert.Equal("C", site.Field("CBOTxnType"))
        Assert.Equal("AC9", site.Field("TXTAcctID"))
        Assert.Equal(310.0, Double.Parse(site.Field("TTNCrAmt"), Globalization.CultureInfo.InvariantCulture))
        Assert.Equal("Received at counter", site.Field("MULNarration"))
    End Sub

    <Fact>
    Public Sub ADraftNeedsNoAmountButAConfirmedVoucherDoes()
        Dim site As New Site
        ' A draft saved with "F" is accepted with no amount at all.
        Dim msg = NewVoucher(site, "F", New Dictionary(Of String, String) From {{"CBOTxnType", "C"}, {"TXTGlHeadID", "GL500"}})
        Assert.Matches("Record \d+ saved as a draft\.", msg)
        ' Confirming the same draft with "C" right after applies the amount rule that the draft
        ' skipped.
        site.Toolbar("C")
        Assert.Equal("The amount of line 1 must be greater than zero.", site.Message())
        ' The refused confirmation leaves the page usable for a lookup, which fails for the
        ' unknown number.
        site.OpenRecord("TXTFASTxnID", "999999")
        Assert.Equal("No record found for 999999.", site.Message())
    End Sub

    <Fact>
    Public Sub ShowsTheMessageForANumberWithAnApostrophe()
        Dim site As New Site
        site.OpenFromMenu("Cash Receipt Voucher (SO)")
        site.OpenRecord("TXTFASTxnID", "12'3")
        ' The apostrophe in the number comes back unchanged.
        Assert.Equal("No record found for 12'3.", site.Message())
    End Sub
End Class
