''' <summary>The cash receipt voucher in bulk (UL_MiscTrans_Add_CRV_bulk): its grid collects the lines before one save.</summary>
Public Class MiscTransAddCRVBulkTests
    <Fact>
    Public Sub SavesTheGridsLinesAsOneVoucherAndRefusesALineWithoutAnAmount()
        Dim site As New Site
        site.OpenFromMenu("Cash Receipt Voucher (Bulk)")
        site.Toolbar("N")
        Dim lines = "<ROWS><ROW ID=""1""><TxnType>C</TxnType><TxnCyID>INR</TxnCyID><GlHeadID>GL100</GlHeadID><CrAmt>300</CrAmt></ROW>" &
                    "<ROW ID=""2""><TxnType>C</TxnType><TxnCyID>USD</TxnCyID><AcctID>AC7</AcctID><CrAmt>0</CrAmt></ROW></ROWS>"
        site.Toolbar("C", New Dictionary(Of String, String) From {{"GRDTranDet", lines}})
        Assert.Equal("The amount of line 2 must be greater than zero.", site.Message())

        site.Toolbar("C", New Dictionary(Of String, String) From {{"CBOPreAdvpay", "A"}, {"CBOEMI", "TENURE"}, {"TTNCashAmt", "345.5"},
                                                                   {"GRDTranDet", lines.Replace("<CrAmt>0</CrAmt>", "<CrAmt>45.5</CrAmt>")}})
        Dim m = Text.RegularExpressions.Regex.Match(site.Message(), "Record (\d+) saved")
        ' Passing the message makes a failed match show the text that was actually given.
        Assert.True(m.Success, site.Message())
        site.OpenRecord("TXTFASTxnID", m.Groups(1).Value)
        Assert.Equal("A", site.Field("CBOPreAdvpay"))
        Assert.Equal("TENURE", site.Field("CBOEMI"))
        Assert.Contains("<TxnCyID>USD</TxnCyID>", site.Field("GRDTranDet"))
        ' The totals XML carries debit 0.00 and credit 345.50, the 300 + 45.5 of both lines, with
        ' two decimals.
        Assert.Equal("<TOTALS><DrAmt>0.00</DrAmt><CrAmt>345.50</CrAmt></TOTALS>", site.Field("GRDTranDet_TotXml"))
        ' The View action opens the voucher on the voucher view.
        site.OpenRecord("TXTFASTxnID", m.Groups(1).Value, "V")
        Assert.Contains("/UL_MiscTrans_View.aspx", site.Url)
        Assert.Equal(m.Groups(1).Value, site.Field("TXTFASTxnID"))
    End Sub

    <Fact>
    Public Sub ShowsTheMessageForANumberWithAnApostrophe()
        Dim site As New Site
        site.OpenFromMenu("Cash Receipt Voucher (Bulk)")
        ' The apostrophe in the number comes back unchanged.
        site.OpenRecord("TXTFASTxnID", "12'3")
        Assert.Equal("No record found for 12'3.", site.Message())
    End Sub
End Class
