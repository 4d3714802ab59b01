''' <summary>The cash payment voucher UL_MiscTrans_Add_CPVST (its OM is the cash payment voucher's), driven through the site.</summary>
Public Class MiscTransAddCPVSTTests
    ''' <summary>
    ''' Takes the menu name as a parameter, unlike the other helpers; here it is only ever given the
    ''' ST screen.
    ''' </summary>
    Private Shared Function NewVoucher(site As Site, menuName As String, values As Dictionary(Of String, String)) As String
        site.OpenFromMenu(menuName)
        site.Toolbar("N")
        site.Toolbar("C", values)
        Return site.Message()
    End Function

    <Fact>
    Public Sub SavesAVoucherFetchesItBackAndDeletesIt()
        Dim site As New Site
        site.OpenFromMenu("Cash Payment Voucher (ST)")
        Dim no = site.AddRecord(New Dictionary(Of String, String) From {
            {"CBOTxnType", "D"}, {"TXTGlHeadID", "GL400"}, {"TTNDrAmt", "61"}, {"MULNarration", "Stationery"}})
        site.OpenRecord("TXTFASTxnID", no)
        Assert.Equal("", site.Message())
        Assert.Equal("GL400", site.Field("TXTGlHeadID"))
        Assert.Equal(61.0, Double.Parse(site.Field("TTNDrAmt"), Globalization.CultureInfo.InvariantCulture))
        Assert.Equal("Stationery", site.Field("MULNarration"))
        ' Opening with "D" deletes the voucher in one step, and the message names its number.
        site.OpenRecord("TXTFASTxnID", no, "D")
        Assert.Equal("Record " & no & " deleted.", site.Message())
        site.Toolbar("Z")
        ' After "Z", the same page saves another voucher whose number must be greater than the
        ' deleted one; both are compared as Long, so 100 > 99 holds where a string comparison
        ' would fail.
        Assert.True(CLng(site.AddRecord(New Dictionary(Of String, String) From {{"CBOTxnType", "D"}, {"TXTGlHeadID", "GL400"}, {"TTNDrAmt", "62"}})) > CLng(no))
    End Sub

    <Fact>
    Public Sub OpensAVoucherOfTheCashPaymentScreen()
        ' The voucher is saved on a separate Site through the plain Cash Payment Voucher screen.
        Dim other As New Site
        other.OpenFromMenu("Cash Payment Voucher")
        Dim no = other.AddRecord(New Dictionary(Of String, String) From {
            {"CBOTxnType", "D"}, {"TXTGlHeadID", "GL401"}, {"TTNDrAmt", "9"}})
        Dim site As New Site
        site.OpenFromMenu("Cash Payment Voucher (ST)")
        ' Toolbar "M" with that number is expected to open it on the ST screen, showing its GL401
        ' head.
        site.Toolbar("M", New Dictionary(Of String, String) From {{"TXTFASTxnID", no}})
        Assert.Equal("GL401", site.Field("TXTGlHeadID"))
    End Sub

    <Fact>
    Public Sub RefusesAnAmountOnTheWrongSideAndAnUnknownNumber()
        Dim site As New Site
        ' A D line that carries its amount only in TTNCrAmt is refused with the positive-amount
        ' message.
        Assert.Equal("The amount of line 1 must be greater than zero.", NewVoucher(site, "Cash Payment Voucher (ST)", New Dictionary(Of String, String) From {
            {"CBOTxnType", "D"}, {"TXTGlHeadID", "GL400"}, {"TTNCrAmt", "10"}}))
        site.OpenRecord("TXTFASTxnID", "999999")
        Assert.Equal("No record found for 999999.", site.Message())
    End Sub

    <Fact>
    Public Sub ShowsTheMessageForANumberWithAnApostrophe()
        Dim site As New Site
        site.OpenFromMenu("Cash Payment Voucher (ST)")
        ' The apostrophe in the middle of the number comes back unchanged.
        site.OpenRecord("TXTFASTxnID", "12'3")
        Assert.Equal("No record found for 12'3.", site.Message())
    End Sub
End Class
