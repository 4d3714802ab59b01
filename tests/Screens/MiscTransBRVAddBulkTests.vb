''' <summary>The bank receipt voucher in bulk (UL_MiscTrans_BRV_Add_bulk): its grid collects the lines before one save.</summary>
Public Class MiscTransBRVAddBulkTests
    ''' <summary>
    ''' Builds one grid row with an ID attribute and a fixed INR currency, and appends cols raw,
    ''' without escaping. For example, Row(2, "&lt;DrAmt&gt;300&lt;/DrAmt&gt;") gives &lt;ROW
    ''' ID="2"&gt;&lt;TxnCyID&gt;INR&lt;/TxnCyID&gt;&lt;DrAmt&gt;300&lt;/DrAmt&gt;&lt;/ROW&gt;.
    ''' </summary>
    Private Shared Function Row(id As Integer, cols As String) As String
        Return "<ROW ID=""" & id & """><TxnCyID>INR</TxnCyID>" & cols & "</ROW>"
    End Function

    <Fact>
    Public Sub SavesTheGridsLinesAsOneVoucherAndRefusesALineWithoutAHead()
        Dim site As New Site
        site.OpenFromMenu("Bank Receipt Voucher (Bulk)")
        site.Toolbar("N")
        site.Toolbar("C", New Dictionary(Of String, String) From {{"CBOInstrTypCd", "CHQ"}, {"GRDTranDet", "<ROWS>" &
            Row(1, "<TxnType>C</TxnType><GlHeadID>GL100</GlHeadID><CrAmt>300</CrAmt>") & Row(2, "<TxnType>D</TxnType><DrAmt>300</DrAmt>") & "</ROWS>"}})
        Assert.Equal("Enter the GL Head ID or the Account ID of line 2.", site.Message())

        ' A second C on the same screen, with no new N, after the refusal. This time both lines
        ' are complete and each carries its own EMICHG value.
        site.Toolbar("C", New Dictionary(Of String, String) From {{"CBOInstrTypCd", "CHQ"}, {"CBOPreAdvpay", "A"}, {"TTNChequeNo", "1212"}, {"GRDTranDet", "<ROWS>" &
            Row(1, "<TxnType>C</TxnType><GlHeadID>GL100</GlHeadID><CrAmt>300</CrAmt><EMICHG>EMI</EMICHG>") &
            Row(2, "<TxnType>D</TxnType><AcctID>AC7</AcctID><DrAmt>300</DrAmt><EMICHG>TENURE</EMICHG>") & "</ROWS>"}})
        ' The regex pulls the voucher number out of the save message, and the failure text of the
        ' assertion shows the whole message.
        Dim m = Text.RegularExpressions.Regex.Match(site.Message(), "Record (\d+) saved")
        Assert.True(m.Success, site.Message())
        site.OpenRecord("TXTFASTxnID", m.Groups(1).Value)
        Assert.Equal("A", site.Field("CBOPreAdvpay"))
        Assert.Equal("1212", site.Field("TTNChequeNo"))
        Dim grid = site.Field("GRDTranDet")
        Assert.Contains("<GlHeadID>GL100</GlHeadID>", grid)
        ' Amounts come back with two decimals, so "300" is stored and shown as "300.00".
        Assert.Contains("<AcctID>AC7</AcctID><DrAmt>300.00</DrAmt>", grid)
        Assert.Contains("<EMICHG>TENURE</EMICHG>", grid)
        ' Totals sum each side of the grid. The single 300 credit and the single 300 debit give
        ' 300.00 on each side.
        Assert.Equal("<TOTALS><DrAmt>300.00</DrAmt><CrAmt>300.00</CrAmt></TOTALS>", site.Field("GRDTranDet_TotXml"))
    End Sub
End Class
