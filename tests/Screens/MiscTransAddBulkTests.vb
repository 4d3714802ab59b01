Imports System.IO

''' <summary>The miscellaneous transaction in bulk (UL_MiscTrans_Add_bulk): its grid collects the lines before one save.</summary>
Public Class MiscTransAddBulkTests
    <Fact>
    Public Sub SavesTheGridsLinesRefusesALineWithoutATypeAndRenamesTheNoteOnApproval()
        ' FAS_ROOT must be set and its Attachments folder must already exist, because the approval
        ' renames a real file there.
        Dim dir = Path.Combine(Environment.GetEnvironmentVariable("FAS_ROOT"), "Attachments")
        ' A GUID in the name keeps each run's note apart from files left behind by earlier runs.
        Dim note = "mt_" & Guid.NewGuid().ToString("N") & ".pdf"
        File.WriteAllText(Path.Combine(dir, note), "office note")
        Dim site As New Site
        site.OpenFromMenu("Miscellaneous Transaction (Bulk)")
        site.Toolbar("N")
        Dim line2 = "<ROW ID=""2""><TxnCyID>INR</TxnCyID><AcctID>AC7</AcctID><DrAmt>300</DrAmt><EMICHG>TENURE</EMICHG></ROW>"
        Dim lines = "<ROWS><ROW ID=""1""><TxnType>C</TxnType><TxnCyID>INR</TxnCyID><GlHeadID>GL100</GlHeadID><CrAmt>300</CrAmt><EMICHG>EMI</EMICHG></ROW>" & line2 & "</ROWS>"
        site.Toolbar("C", New Dictionary(Of String, String) From {{"GRDTranDet", lines}})
        Assert.Equal("Select the Transaction Type of line 2.", site.Message())

        site.Toolbar("C", New Dictionary(Of String, String) From {{"CBOPreAdvpay", "P"}, {"lblfilename", note}, {"GRDTranDet", lines.Replace("<ROW ID=""2"">", "<ROW ID=""2""><TxnType>D</TxnType>")}})
        Dim id = Text.RegularExpressions.Regex.Match(site.Message(), "Record (\d+) saved").Groups(1).Value
        Assert.NotEqual("", id)
        site.OpenRecord("TXTFASTxnID", id)
        Assert.Equal("P", site.Field("CBOPreAdvpay"))
        Assert.Equal(note, site.Field("lblfilename"))
        ' The business date is read while the voucher is open, with "/" turned into "-" to match
        ' the renamed file.
        Dim busnDt = site.Field("LBLBusnDt").Replace("/", "-")
        ' The grid returns the 300 as 300.00 and keeps the line's EMICHG value.
        Assert.Contains("<AcctID>AC7</AcctID><DrAmt>300.00</DrAmt>", site.Field("GRDTranDet"))
        Assert.Contains("<EMICHG>TENURE</EMICHG>", site.Field("GRDTranDet"))

        site.OpenRecord("TXTFASTxnID", id, "U")
        site.Toolbar("A")
        Assert.Equal("Record " & id & " authorised.", site.Message())
        ' After approval the note is expected in the same folder as 001_, the business date, the
        ' number and .pdf; the test deletes it so the folder does not keep growing.
        Dim renamed = Path.Combine(dir, "001_" & busnDt & "_" & id & ".pdf")
        Assert.True(File.Exists(renamed))
        File.Delete(renamed)
        ' The View action opens the voucher on the voucher view.
        site.OpenRecord("TXTFASTxnID", id, "V")
        Assert.Contains("/UL_MiscTrans_View.aspx", site.Url)
        ' The view shows the same voucher number that was opened.
        Assert.Equal(id, site.Field("TXTFASTxnID"))
    End Sub
End Class
