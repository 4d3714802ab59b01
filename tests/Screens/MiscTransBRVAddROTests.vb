Imports System.IO

''' <summary>The bank receipt voucher with an office note (UL_MiscTrans_BRV_AddRO), driven through the site.</summary>
Public Class MiscTransBRVAddROTests
    <Fact>
    Public Sub SavesAVoucherWithItsNoteAndRenamesTheNoteOnApproval()
        ' The note is written straight into the attachment folder, not uploaded, so lblfilename
        ' names a file that already exists.
        Dim dir = Path.Combine(Environment.GetEnvironmentVariable("FAS_ROOT"), "Attachments")
        ' The full 32-hex-digit Guid keeps the note's name unique across runs.
        Dim note = "ro_" & Guid.NewGuid().ToString("N") & ".pdf"
        File.WriteAllText(Path.Combine(dir, note), "office note")
        Dim site As New Site
        site.OpenFromMenu("Bank Receipt Voucher with Office Note")
        site.Toolbar("N")
        ' A zero credit amount is refused before any save.
        site.Toolbar("C", New Dictionary(Of String, String) From {{"CBOTxnType", "C"}, {"TXTGlHeadID", "GL100"}, {"TTNCrAmt", "0"}, {"CBOInstrTypCd", "CHQ"}})
        Assert.Equal("The amount of line 1 must be greater than zero.", site.Message())
        ' A corrected entry on the same screen after the refusal: a debit to account AC9 with a
        ' cheque number, naming the note.
        site.Toolbar("C", New Dictionary(Of String, String) From {
            {"CBOInstrTypCd", "CHQ"}, {"TTNChequeNo", "4455"}, {"CBOTxnType", "D"}, {"TXTAcctID", "AC9"}, {"TTNDrAmt", "75"}, {"lblfilename", note}})
        ' When the message has no "Record n saved", the group is empty, and the next assertion
        ' fails on that empty id.
        Dim id = Text.RegularExpressions.Regex.Match(site.Message(), "Record (\d+) saved").Groups(1).Value
        Assert.NotEqual("", id)
        site.OpenRecord("TXTFASTxnID", id)
        Assert.Equal(note, site.Field("lblfilename"))
        ' The business date is read before approval, because it feeds the expected renamed file.
        Dim busnDt = site.Field("LBLBusnDt").Replace("/", "-")
        Assert.Equal("4455", site.Field("TTNChequeNo"))
        Assert.Equal("AC9", site.Field("TXTAcctID"))

        site.OpenRecord("TXTFASTxnID", id, "U")
        site.Toolbar("A")
        Assert.Equal("Record " & id & " authorised.", site.Message())
        ' For example, busnDt "05-03-2027" and id 42 give "001_05-03-2027_42.pdf".
        Dim renamed = "001_" & busnDt & "_" & id & ".pdf"
        Assert.True(File.Exists(Path.Combine(dir, renamed)))
        Assert.False(File.Exists(Path.Combine(dir, note)))
        ' The file is deleted before the final reopen, since that reopen checks only the stored
        ' name, not the file.
        File.Delete(Path.Combine(dir, renamed))
        site.OpenRecord("TXTFASTxnID", id)
        Assert.Equal(renamed, site.Field("lblfilename"))
    End Sub

    <Fact>
    Public Sub ApprovesTheVoucherOnceAndKeepsTheApproveAction()
        Dim site As New Site
        site.OpenFromMenu("Bank Receipt Voucher with Office Note")
        ' Saved without a note, so this approval involves no file to rename.
        Dim id = site.AddRecord(New Dictionary(Of String, String) From {
            {"CBOInstrTypCd", "CHQ"}, {"TTNChequeNo", "4457"}, {"CBOTxnType", "D"}, {"TXTAcctID", "AC9"}, {"TTNDrAmt", "8"}})
        site.OpenRecord("TXTFASTxnID", id, "U")
        site.Toolbar("A")
        Assert.Equal("Record " & id & " authorised.", site.Message())
        ' After approval the screen's ToolTxt still holds "A".
        Assert.Equal("A", site.Field("ToolTxt"))
    End Sub
End Class
