''' <summary>The cash payment voucher UL_MiscTrans_Add_CPVSO, driven through the site as a user does.</summary>
Public Class MiscTransAddCPVSOTests
    ''' <summary>
    ''' Opens a new entry and saves it with "C", returning the message; the refusal test relies on
    ''' it opening the screen by itself.
    ''' </summary>
    Private Shared Function NewVoucher(site As Site, values As Dictionary(Of String, String)) As String
        site.OpenFromMenu("Cash Payment Voucher (SO)")
        site.Toolbar("N")
        site.Toolbar("C", values)
        Return site.Message()
    End Function

    <Fact>
    Public Sub SavesAVoucherFetchesItBackAndRejectsIt()
        Dim site As New Site
        site.OpenFromMenu("Cash Payment Voucher (SO)")
        ' "Paid & settled" checks that an ampersand survives the save and the fetch.
        Dim no = site.AddRecord(New Dictionary(Of String, String) From {
            {"CBOTxnType", "D"}, {"TXTGlHeadID", "GL300"}, {"TTNDrAmt", "42.50"}, {"MULNarration", "Paid & settled"}})
        site.OpenRecord("TXTFASTxnID", no)
        Assert.Equal("", site.Message())
        Assert.Equal("D", site.Field("CBOTxnType"))
        Assert.Equal("GL300", site.Field("TXTGlHeadID"))
        Assert.Equal(42.5, Double.Parse(site.Field("TTNDrAmt"), Globalization.CultureInfo.InvariantCulture))
        Assert.Equal("Paid & settled", site.Field("MULNarration"))
        ' Reopening with "U" loads the voucher in the state where "R" acts on it, and the message
        ' names the rejected number.
        site.OpenRecord("TXTFASTxnID", no, "U")
        site.Toolbar("R")
        Assert.Equal("Record " & no & " rejected.", site.Message())
    End Sub

    <Fact>
    Public Sub RefusesALineWithoutGLHeadOrAccountAndAnUnknownNumber()
        Dim site As New Site
        ' The line has a debit of 10 but neither a GL head nor an account.
        Assert.Equal("Enter the GL Head ID or the Account ID of line 1.", NewVoucher(site, New Dictionary(Of String, String) From {{"CBOTxnType", "D"}, {"TTNDrAmt", "10"}}))
        site.OpenRecord("TXTFASTxnID", "999999")
        Assert.Equal("No record found for 999999.", site.Message())
    End Sub

    <Fact>
    Public Sub ShowsAMessageThatHoldsAnApostrophe()
        Dim site As New Site
        site.OpenFromMenu("Cash Payment Voucher (SO)")
        ' The apostrophe comes back unchanged in the message.
        site.OpenRecord("TXTFASTxnID", "O'Neil")
        Assert.Equal("No record found for O'Neil.", site.Message())
    End Sub
End Class
