''' <summary>The bank payment voucher (UL_MiscTrans_Add_BPV), driven through the site as a user does.</summary>
Public Class MiscTransAddBPVTests
    <Fact>
    Public Sub SavesAVoucherWithItsChequeAndFetchesItBack()
        Dim site As New Site
        site.OpenFromMenu("Bank Payment Voucher")
        ' The cheque fields travel with the voucher: number, a day/month/year date, payee, branch
        ' and a cheque amount equal to the 450 debit.
        Dim no = site.AddRecord(New Dictionary(Of String, String) From {
            {"CBOTxnType", "D"}, {"TXTGlHeadID", "GL300"}, {"TTNDrAmt", "450"}, {"TXTCHQNo", "000123"}, {"TTDCHQDt", "10/12/2026"},
            {"TXTInFavour", "Acme Ltd"}, {"TXTtrBrID", "001"}, {"TTNChquehAmt", "450"}})
        site.OpenRecord("TXTFASTxnID", no)
        Assert.Equal("", site.Message())
        Assert.Equal("GL300", site.Field("TXTGlHeadID"))
        ' The debit comes back as text and is parsed with the invariant culture, so "450" and
        ' "450.00" both compare equal to 450.0.
        Assert.Equal(450.0, Double.Parse(site.Field("TTNDrAmt"), Globalization.CultureInfo.InvariantCulture))
        Assert.Equal("000123", site.Field("TXTCHQNo"))
        ' The cheque date comes back in the same day/month/year text it was entered in.
        Assert.Equal("10/12/2026", site.Field("TTDCHQDt"))
        Assert.Equal("Acme Ltd", site.Field("TXTInFavour"))
    End Sub

    <Fact>
    Public Sub RefusesALineWithoutHeadOrAccountAndAnotherScreensVoucher()
        Dim site As New Site
        ' A voucher saved on the Miscellaneous Business Operation screen supplies a number that
        ' does not belong to the bank payment screen.
        site.OpenFromMenu("Miscellaneous Business Operation")
        site.Toolbar("N")
        site.Toolbar("C", New Dictionary(Of String, String) From {{"CBOTxnType", "C"}, {"TXTGlHeadID", "GL1"}, {"TTNCrAmt", "9"}})
        Dim other = Text.RegularExpressions.Regex.Match(site.Message(), "Record (\d+) saved").Groups(1).Value
        site.OpenFromMenu("Bank Payment Voucher")
        site.Toolbar("N")
        ' The line has neither a GL head nor an account, so the save is refused.
        site.Toolbar("C", New Dictionary(Of String, String) From {{"CBOTxnType", "D"}, {"TTNDrAmt", "5"}})
        Assert.Equal("Enter the GL Head ID or the Account ID of line 1.", site.Message())
        ' The bank payment screen reports the other screen's number as not found, so its lookups
        ' are limited to its own vouchers.
        site.OpenRecord("TXTFASTxnID", other)
        Assert.Equal("No record found for " & other & ".", site.Message())
    End Sub

    <Fact>
    Public Sub ShowsAMessageThatHoldsAnApostrophe()
        Dim site As New Site
        site.OpenFromMenu("Bank Payment Voucher")
        ' The apostrophe comes back unchanged in the message.
        site.OpenRecord("TXTFASTxnID", "O'Neil")
        Assert.Equal("No record found for O'Neil.", site.Message())
    End Sub
End Class
