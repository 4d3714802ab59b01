Imports System.Globalization
Imports System.Text.RegularExpressions

''' <summary>The GL enquiry (UL_GLEnquiryFT_Add): it lists what the voucher screens posted, with their totals.</summary>
Public Class GLEnquiryFTAddTests
    ''' <summary>The listed rows (the selector's data-values), the totals row last.</summary>
    Friend Shared Function Rows(site As Site) As List(Of String())
        ' Each listed row carries its columns in a data-values attribute; the value is
        ' HTML-decoded before splitting on "|", so an encoded &amp; comes back as &.
        Return Regex.Matches(site.Html, "data-values=""([^""]*)""").Cast(Of Match)().Select(Function(m) Net.WebUtility.HtmlDecode(m.Groups(1).Value).Split("|"c)).ToList()
    End Function

    ''' <summary>
    ''' drCol and crCol are zero-based indexes; the last row must read "Total" in the column just
    ''' before drCol, and its debit and credit must equal the sums over all other rows.
    ''' </summary>
    Friend Shared Sub AssertTotals(rows As List(Of String()), drCol As Integer, crCol As Integer)
        Dim lines = rows.Take(rows.Count - 1).ToList()
        Assert.Equal("Total", rows.Last()(drCol - 1))
        ' Precision 2 rounds both sides to two decimals before comparing, so a sum of 5750.249
        ' still matches a total of 5750.25.
        Assert.Equal(lines.Sum(Function(r) Double.Parse(r(drCol), CultureInfo.InvariantCulture)), Double.Parse(rows.Last()(drCol), CultureInfo.InvariantCulture), 2)
        Assert.Equal(lines.Sum(Function(r) Double.Parse(r(crCol), CultureInfo.InvariantCulture)), Double.Parse(rows.Last()(crCol), CultureInfo.InvariantCulture), 2)
    End Sub

    ''' <summary>
    ''' Posts toolbar V with the given filter fields and returns the message; an empty message means
    ''' the listing was produced.
    ''' </summary>
    Private Shared Function Enquire(site As Site, values As Dictionary(Of String, String)) As String
        site.Toolbar("V", values)
        Return site.Message()
    End Function

    <Fact>
    Public Sub ListsTheSeededPostingsOfAPeriodWithTheirTotals()
        Dim site As New Site
        site.OpenFromMenu("GL Enquiry")
        ' The screen opens with the business date 14/12/2026 already filled in.
        Assert.Equal("14/12/2026", site.Field("TTDBusnsDt"))
        ' Choosing P in CBOCboDate posts back before the enquiry; the period 01/11/2026 to
        ' 30/11/2026 is then given explicitly.
        site.PostBack("CBOCboDate", New Dictionary(Of String, String) From {{"CBOCboDate", "P"}})
        Assert.Equal("", Enquire(site, New Dictionary(Of String, String) From {
            {"TXTGLHeadID", "GL300"}, {"TTDFromDate", "01/11/2026"}, {"TTDToDate", "30/11/2026"}}))
        Dim rows = GLEnquiryFTAddTests.Rows(site)
        ' Column 4 holds the voucher id: only GLSEED1 and GLSEED3 post to GL300 in that period,
        ' and the totals row's column 9 is 5750.25.
        Assert.Equal({"GLSEED1", "GLSEED3"}, rows.Take(rows.Count - 1).Select(Function(r) r(4)).ToArray())
        Assert.Equal("5750.25", rows.Last()(9))
        Assert.Equal("Commission Income", site.Field("DTXTGLHeadID"))
        ' The head range GL000 to GL300 lists six posting rows plus the totals row.
        Assert.Equal("", Enquire(site, New Dictionary(Of String, String) From {
            {"TXTGLHeadID", "GL000"}, {"TXTGLHeadTo", "GL300"}, {"TTDFromDate", "01/11/2026"}, {"TTDToDate", "30/11/2026"}}))
        rows = GLEnquiryFTAddTests.Rows(site)
        Assert.Equal(7, rows.Count)
        ' Columns 8 and 9 hold debit and credit, so "Total" sits in column 7 of the last row.
        AssertTotals(rows, 8, 9)
    End Sub

    <Fact>
    Public Sub FindsAVoucherTheCashReceiptScreenSaved()
        Dim site As New Site
        ' The time to the millisecond plus three random digits gives a head id unused by earlier
        ' runs.
        Dim head = "E" & DateTime.Now.ToString("HHmmssfff") & New Random().Next(100, 999)
        site.OpenFromMenu("GL Head Code")
        site.Toolbar("N")
        site.Toolbar("C", New Dictionary(Of String, String) From {{"TXTGLHeadId", head}, {"TXTHeadName", "Fees"}, {"CBOHeadType", "C"}, {"CBOHeadCatg", "I"}})
        site.OpenFromMenu("Cash Receipt Voucher")
        site.Toolbar("N")
        site.Toolbar("C", New Dictionary(Of String, String) From {{"CBOTxnType", "C"}, {"TXTGlHeadID", head}, {"TTNCrAmt", "321.50"}})
        ' The voucher number is taken from the save message "Record <n> saved".
        Dim voucher = Regex.Match(site.Message(), "Record (\d+) saved").Groups(1).Value
        site.OpenFromMenu("GL Enquiry")
        ' With only the head given, the listing holds the one voucher row and the totals row, both
        ' showing the 321.50 credit in column 9.
        Assert.Equal("", Enquire(site, New Dictionary(Of String, String) From {{"TXTGLHeadID", head}}))
        Dim rows = GLEnquiryFTAddTests.Rows(site)
        Assert.Equal(2, rows.Count)
        Assert.Equal(voucher, rows(0)(4))
        Assert.Equal("321.50", rows(0)(9))
        Assert.Equal("321.50", rows(1)(9))
    End Sub

    <Fact>
    Public Sub RefusesAnUnknownHeadAReversedRangeReversedDatesAndAnUnknownBranch()
        Dim site As New Site
        site.OpenFromMenu("GL Enquiry")
        Assert.Equal("GLHeadID From is required.", Enquire(site, New Dictionary(Of String, String) From {{"TXTGLHeadID", ""}}))
        ' An unknown head gives not found; each case sends only the fields it needs and relies on
        ' the ones the form already holds.
        Assert.Equal("No record found for GL999.", Enquire(site, New Dictionary(Of String, String) From {{"TXTGLHeadID", "GL999"}}))
        ' GL300 as the start and GL100 as the end are out of order, and the message names both
        ' heads.
        Assert.Equal("GL Head GL300 comes after GL Head GL100: enter the range in order.", Enquire(site, New Dictionary(Of String, String) From {{"TXTGLHeadID", "GL300"}, {"TXTGLHeadTo", "GL100"}}))
        ' TXTGLHeadTo is blanked so the range rule cannot fire; only the unknown branch 009
        ' remains.
        Assert.Equal("Branch 009 does not exist.", Enquire(site, New Dictionary(Of String, String) From {{"TXTGLHeadID", "GL100"}, {"TXTGLHeadTo", ""}, {"TXTBrID", "009"}}))
        ' The P postback also posts branch 001, which exists, so the next case reaches the date
        ' rule.
        site.PostBack("CBOCboDate", New Dictionary(Of String, String) From {{"CBOCboDate", "P"}, {"TXTBrID", "001"}})
        Assert.Equal("From Date 30/11/2026 is after To Date 01/11/2026.", Enquire(site, New Dictionary(Of String, String) From {{"TTDFromDate", "30/11/2026"}, {"TTDToDate", "01/11/2026"}}))
        Assert.Equal("", Enquire(site, New Dictionary(Of String, String) From {{"TXTGLHeadID", "GL300"}, {"TTDFromDate", "01/11/2026"}, {"TTDToDate", "30/11/2026"}}))
        Assert.NotEmpty(Rows(site))
        Assert.Equal("Branch 002 does not exist.", Enquire(site, New Dictionary(Of String, String) From {{"TXTBrID", "002"}}))
        ' A refused enquiry shows no rows, though the enquiry before it had listed some.
        Assert.Empty(Rows(site))
    End Sub
End Class
