''' <summary>The cash payment voucher (UL_MiscTrans_Add_CPV), driven through the site as a user does.</summary>
Public Class MiscTransAddCPVTests
    ''' <summary>
    ''' Takes the toolbar code for the save, so one helper can save with "C" or save a draft with
    ''' "F".
    ''' </summary>
    Private Shared Function NewVoucher(site As Site, code As String, values As Dictionary(Of String, String)) As String
        site.OpenFromMenu("Cash Payment Voucher")
        site.Toolbar("N")
        site.Toolbar(code, values)
        Return site.Message()
    End Function

    <Fact>
    Public Sub SavesAVoucherAndFetchesItBackByNumber()
        Dim site As New Site
        site.OpenFromMenu("Cash Payment Voucher")
        ' 1234567.89 checks that a seven-digit amount with cents comes back exactly as typed, with
        ' no thousands separators, in both the field and the grid.
        Dim no = site.AddRecord(New Dictionary(Of String, String) From {
            {"CBOTxnType", "D"}, {"TXTGlHeadID", "GL200"}, {"TXTAcctID", "ACC2"}, {"TTNDrAmt", "1234567.89"}, {"MULNarration", "Cash paid"}})
        site.OpenRecord("TXTFASTxnID", no)
        Assert.Equal("", site.Message())
        Assert.Equal("D", site.Field("CBOTxnType"))
        Assert.Equal("GL200", site.Field("TXTGlHeadID"))
        Assert.Equal("ACC2", site.Field("TXTAcctID"))
        Assert.Equal("1234567.89", site.Field("TTNDrAmt"))
        Assert.Equal("Cash paid", site.Field("MULNarration"))
        Assert.Contains("<DrAmt>1234567.89</DrAmt>", site.Field("GRDTranDet"))
    End Sub

    <Fact>
    Public Sub ADraftIsOpenedAgainAndConfirmed()
        Dim site As New Site
        Dim msg = NewVoucher(site, "F", New Dictionary(Of String, String) From {{"CBOTxnType", "D"}, {"TXTGlHeadID", "GL201"}, {"TTNDrAmt", "15"}})
        Dim m = Text.RegularExpressions.Regex.Match(msg, "Record (\d+) saved as a draft")
        ' Passing msg makes a failed match show the message that was actually given.
        Assert.True(m.Success, msg)
        ' Opening the draft with "G" loads it for editing; "C" then confirms it, and the message
        ' says it awaits authorisation.
        site.OpenRecord("TXTFASTxnID", m.Groups(1).Value, "G")
        Assert.Equal("GL201", site.Field("TXTGlHeadID"))
        site.Toolbar("C")
        Assert.Equal("Record " & m.Groups(1).Value & " saved; it awaits authorisation.", site.Message())
    End Sub

    <Fact>
    Public Sub RefusesAMissingTypeAnUnknownNumberAndANonPositiveAmount()
        Dim site As New Site
        ' The helper opens the screen itself; with no type selected, the voucher's first line is
        ' refused.
        Assert.Equal("Select the Transaction Type of line 1.", NewVoucher(site, "C", New Dictionary(Of String, String) From {{"TXTGlHeadID", "GL200"}, {"TTNDrAmt", "10"}}))
        site.OpenRecord("TXTFASTxnID", "999999")
        Assert.Equal("No record found for 999999.", site.Message())
        ' "Z" then "N" starts a fresh entry on the same page; a 0 debit then fails the
        ' greater-than-zero rule.
        site.Toolbar("Z")
        site.Toolbar("N")
        site.Toolbar("C", New Dictionary(Of String, String) From {{"CBOTxnType", "D"}, {"TXTGlHeadID", "GL200"}, {"TTNDrAmt", "0"}})
        Assert.Equal("The amount of line 1 must be greater than zero.", site.Message())
    End Sub

    <Fact>
    Public Sub ShowsAMessageThatHoldsAnApostrophe()
        Dim site As New Site
        site.OpenFromMenu("Cash Payment Voucher")
        ' The apostrophe comes back unchanged in the message.
        site.OpenRecord("TXTFASTxnID", "O'Neil")
        Assert.Equal("No record found for O'Neil.", site.Message())
    End Sub
End Class
