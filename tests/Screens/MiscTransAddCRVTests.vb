Imports System.Net
Imports System.Text.RegularExpressions

''' <summary>The cash receipt voucher (UL_MiscTrans_Add_CRV), driven through the site as a user does.</summary>
Public Class MiscTransAddCRVTests
    ''' <summary>
    ''' Opens a new entry from the menu, saves it with "C" and returns the message the save leaves.
    ''' </summary>
    Private Shared Function NewVoucher(site As Site, values As Dictionary(Of String, String)) As String
        site.OpenFromMenu("Cash Receipt Voucher")
        site.Toolbar("N")
        site.Toolbar("C", values)
        Return site.Message()
    End Function

    <Fact>
    Public Sub SavesAVoucherAndFetchesItBackByNumber()
        Dim site As New Site
        site.OpenFromMenu("Cash Receipt Voucher")
        ' The narration holds "<" and "&" to check that markup characters survive the save and the
        ' fetch.
        Dim no = site.AddRecord(New Dictionary(Of String, String) From {
            {"CBOTxnType", "C"}, {"TXTGlHeadID", "GL100"}, {"TXTAcctID", "ACC1"}, {"TTNCrAmt", "1250.50"}, {"MULNarration", "Cash <received> & kept"}})
        site.OpenRecord("TXTFASTxnID", no)
        Assert.Equal("", site.Message())
        Assert.Equal("C", site.Field("CBOTxnType"))
        Assert.Equal("GL100", site.Field("TXTGlHeadID"))
        Assert.Equal("ACC1", site.Field("TXTAcctID"))
        Assert.Equal(1250.5, Double.Parse(site.Field("TTNCrAmt"), Globalization.CultureInfo.InvariantCulture))
        ' The narration comes back exactly as typed, with no HTML entities.
        Assert.Equal("Cash <received> & kept", site.Field("MULNarration"))
        Assert.Contains("<CrAmt>1250.50</CrAmt>", site.Field("GRDTranDet"))
    End Sub

    <Fact>
    Public Sub RefusesAMissingTypeAnUnknownNumberAndANonPositiveAmount()
        Dim site As New Site
        ' With no type selected, the voucher's first line is refused.
        Assert.Equal("Select the Transaction Type of line 1.", NewVoucher(site, New Dictionary(Of String, String) From {{"TXTGlHeadID", "GL100"}, {"TTNCrAmt", "10"}}))
        site.OpenRecord("TXTFASTxnID", "999999")
        Assert.Equal("No record found for 999999.", site.Message())
        ' "Z" then "N" starts a fresh entry on the same page; a 0 credit then fails the
        ' greater-than-zero rule.
        site.Toolbar("Z")
        site.Toolbar("N")
        site.Toolbar("C", New Dictionary(Of String, String) From {{"CBOTxnType", "C"}, {"TXTGlHeadID", "GL100"}, {"TTNCrAmt", "0"}})
        Assert.Equal("The amount of line 1 must be greater than zero.", site.Message())
    End Sub

    <Fact>
    Public Sub PrintOpensTheReportOfTheOpenVoucherWithItsLines()
        Dim site As New Site
        site.OpenFromMenu("Cash Receipt Voucher")
        ' "P" with no voucher open is refused with the transaction ID message.
        site.Toolbar("P")
        Assert.Equal("Transaction ID is required.", site.Message())
        ' The voucher is saved from the grid alone: two INR lines with no ROW IDs, a 640.75 debit
        ' to GL100 and a 640.75 credit to GL300.
        Dim no = site.AddRecord(New Dictionary(Of String, String) From {{"GRDTranDet",
            "<ROWS><ROW><TxnType>D</TxnType><TxnCyID>INR</TxnCyID><GlHeadID>GL100</GlHeadID><DrAmt>640.75</DrAmt><Narration>Fee in cash</Narration></ROW>" &
            "<ROW><TxnType>C</TxnType><TxnCyID>INR</TxnCyID><GlHeadID>GL300</GlHeadID><CrAmt>640.75</CrAmt><Narration>Fee booked</Narration></ROW></ROWS>"}})
        ' The voucher is opened with "V" first so that it is the open voucher when print is
        ' pressed.
        site.OpenRecord("TXTFASTxnID", no, "V")
        site.Toolbar("P")
        ' Print writes a window.open call into the page; the regex takes its first quoted
        ' argument, the report URL, up to the next quote, and the test fetches that page with
        ' site.Get.
        Dim report = site.Get(Regex.Match(site.Html, "window\.open\('([^']*)','OpenReport'").Groups(1).Value)
        Assert.Contains("<h3 id=""LBLCaption"">Cash Receipt Voucher</h3>", report)
        ' The header row shows the voucher number followed by its CRV type.
        Assert.Contains("<td>" & no & "</td><td>CRV</td>", report)
        ' Each line row starts with the voucher number, the line index 1 or 2 and the line type.
        Assert.Contains("<td>" & no & "</td><td>1</td><td>D</td>", report)
        ' The first line shows the 640.75 debit and a 0 credit before its narration.
        Assert.Contains("<td>640.75</td><td>0</td><td>Fee in cash</td>", report)
        Assert.Contains("<td>" & no & "</td><td>2</td><td>C</td>", report)
        Assert.Contains("<td>Fee booked</td>", report)
    End Sub

    <Fact>
    Public Sub ARoleWithoutTheMenuIsRefused()
        Dim site As New Site
        ' Signs in as the clerk role in place of the session the Site starts with.
        site.SignIn("clerk", "clerk123")
        ' The screen's URL is requested directly with its query string instead of through the
        ' menu, so the refusal comes from the page's own role check.
        site.Get("/UL_MiscTrans_Add_CRV.aspx?MID=FAS101&SCR=UL_MiscTrans_Add_CRV&MPT=FAS&ACR=N")
        Assert.Equal("You are not allowed to open this screen.", site.Message())
    End Sub
End Class
