Imports System.Text.RegularExpressions

''' <summary>The ledger enquiry (UL_LedgerEnquiry_Add): a GL head's or an account's postings, with their totals.</summary>
Public Class LedgerEnquiryAddTests
    ''' <summary>
    ''' Runs the enquiry with the given field values and returns the screen message; an empty string
    ''' means the enquiry ran and the grid was filled.
    ''' </summary>
    Private Shared Function Enquire(site As Site, values As Dictionary(Of String, String)) As String
        site.Toolbar("V", values)
        Return site.Message()
    End Function

    <Fact>
    Public Sub ListsAHeadsSeededLedgerAndAnAccountTheCashReceiptScreenPosted()
        Dim site As New Site
        site.OpenFromMenu("Ledger Enquiry")
        ' The screen opens on option "G", the GL head path, which is why the first enquiry fills
        ' TXTGLHeadID.
        Assert.Equal("G", site.Field("CBOOption"))
        Assert.Equal("", Enquire(site, New Dictionary(Of String, String) From {{"TXTGLHeadID", "GL100"}, {"TTDValDt", "01/11/2026"}, {"TTDAvalDt", "30/11/2026"}}))
        ' The test treats the last row of the grid as the totals row, which is why the postings
        ' are taken as every row but the last.
        Dim rows = GLEnquiryFTAddTests.Rows(site)
        ' Column 4 carries the voucher number; three seeded postings are expected in this date
        ' range, in this order.
        Assert.Equal({"GLSEED1", "GLSEED2", "GLSEED3"}, rows.Take(rows.Count - 1).Select(Function(r) r(4)).ToArray())
        Assert.Equal({"5750.25", "1200.00"}, {rows.Last()(8), rows.Last()(9)})
        ' Hands columns 8 and 9, the same columns read from the last row above, to the shared
        ' totals check together with all rows.
        GLEnquiryFTAddTests.AssertTotals(rows, 8, 9)
        Assert.Equal("Cash in Hand", site.Field("DTXTGLHeadID"))

        ' Builds the account id from the time down to milliseconds plus a three-digit random
        ' number, e.g. "AC" then "142530123" then "457", so each run posts to an account with no
        ' earlier postings and the two-row count below holds.
        Dim acct = "AC" & DateTime.Now.ToString("HHmmssfff") & New Random().Next(100, 999)
        site.OpenFromMenu("Cash Receipt Voucher")
        site.Toolbar("N")
        site.Toolbar("C", New Dictionary(Of String, String) From {{"CBOTxnType", "C"}, {"TXTGlHeadID", "GL200"}, {"TXTAcctID", acct}, {"TTNCrAmt", "88.40"}})
        ' The number is cut from the "Record n saved" message; if the save failed, the group is an
        ' empty string and the later row comparison fails.
        Dim voucher = Regex.Match(site.Message(), "Record (\d+) saved").Groups(1).Value
        site.OpenFromMenu("Ledger Enquiry")
        ' Switching the option to "A" is a postback; the page answers with a script call that
        ' brings up the account fields, which the next assertion looks for in the raw HTML.
        site.PostBack("CBOOption", New Dictionary(Of String, String) From {{"CBOOption", "A"}})
        Assert.Contains("FnExecuteTasks('TskACEnqVisible')", site.Html)
        Assert.Equal("", Enquire(site, New Dictionary(Of String, String) From {{"TXTAcctID", acct}}))
        rows = GLEnquiryFTAddTests.Rows(site)
        ' One posting row plus the totals row, both carrying the 88.40 receipt in column 9.
        Assert.Equal(2, rows.Count)
        Assert.Equal({voucher, "88.40"}, {rows(0)(4), rows(0)(9)})
        Assert.Equal("88.40", rows(1)(9))
    End Sub

    <Fact>
    Public Sub RefusesAnUnknownLedgerProductOrBranchAndReversedDates()
        Dim site As New Site
        site.OpenFromMenu("Ledger Enquiry")
        ' The checks run one after another on one page, and the test relies on fields not named in
        ' a call keeping their earlier values: GL100 stays once the product is cleared, and branch
        ' 001 stays for the date check.
        Assert.Equal("GLHeadID is required.", Enquire(site, New Dictionary(Of String, String) From {{"TXTGLHeadID", ""}}))
        Assert.Equal("No record found for GL999.", Enquire(site, New Dictionary(Of String, String) From {{"TXTGLHeadID", "GL999"}}))
        Assert.Equal("Product XX does not exist.", Enquire(site, New Dictionary(Of String, String) From {{"TXTGLHeadID", "GL100"}, {"TXTPrdID", "XX"}}))
        Assert.Equal("Branch 777 does not exist.", Enquire(site, New Dictionary(Of String, String) From {{"TXTPrdID", ""}, {"TXTOprtngBrID", "777"}}))
        ' Dates are day/month/year, so 31/12/2026 falls after 30/11/2026 and the enquiry stops
        ' with a message naming both.
        Assert.Equal("From Date 31/12/2026 is after To Date 30/11/2026.", Enquire(site, New Dictionary(Of String, String) From {{"TXTOprtngBrID", "001"}, {"TTDValDt", "31/12/2026"}, {"TTDAvalDt", "30/11/2026"}}))
        site.PostBack("CBOOption", New Dictionary(Of String, String) From {{"CBOOption", "A"}})
        ' The from date is cleared here so that only the unknown account is left to report.
        Assert.Equal("No record found for NOACC.", Enquire(site, New Dictionary(Of String, String) From {{"TXTAcctID", "NOACC"}, {"TTDValDt", ""}}))
    End Sub

    <Fact>
    Public Sub ShowsNoRowsOfAnEarlierGLEnquiry()
        Dim site As New Site
        site.OpenFromMenu("GL Enquiry")
        ' On GL Enquiry the date option "P" is posted back first, and the from and to dates are
        ' filled only after that.
        site.PostBack("CBOCboDate", New Dictionary(Of String, String) From {{"CBOCboDate", "P"}})
        Assert.Equal("", Enquire(site, New Dictionary(Of String, String) From {{"TXTGLHeadID", "GL300"}, {"TTDFromDate", "01/11/2026"}, {"TTDToDate", "30/11/2026"}}))
        Assert.NotEmpty(GLEnquiryFTAddTests.Rows(site))
        site.OpenFromMenu("Ledger Enquiry")
        site.PostBack("CBOOption", New Dictionary(Of String, String) From {{"CBOOption", "A"}})
        ' The GL enquiry's rows are not carried into the ledger enquiry in the same session; after
        ' switching to "A" without running an enquiry, the grid is empty.
        Assert.Empty(GLEnquiryFTAddTests.Rows(site))
    End Sub

    <Fact>
    Public Sub ShowsTheMessageForAHeadWhoseIdHasAnAmpersand()
        Dim site As New Site
        site.OpenFromMenu("Ledger Enquiry")
        ' The "&" in the id comes back unchanged in the message, not as an HTML entity.
        Assert.Equal("No record found for R&D.", Enquire(site, New Dictionary(Of String, String) From {{"TXTGLHeadID", "R&D"}}))
    End Sub
End Class
