Imports System.IO

''' <summary>The standing order voucher (UL_MiscTrans_SO_Add), driven through the site.</summary>
Public Class MiscTransSOAddTests
    ''' <summary>
    ''' Opens the screen, issues N and then C with the given values, and returns the message, which
    ''' is either the save text or the refusal text.
    ''' </summary>
    Private Shared Function NewVoucher(site As Site, values As Dictionary(Of String, String)) As String
        site.OpenFromMenu("Standing Order Voucher")
        site.Toolbar("N")
        site.Toolbar("C", values)
        Return site.Message()
    End Function

    <Fact>
    Public Sub SavesAVoucherWithItsOfficeNoteAndFetchesItBack()
        Dim site As New Site
        site.OpenFromMenu("Standing Order Voucher")
        ' lblfilename "so.pdf" names no file on disk; this test only checks that the name
        ' round-trips.
        Dim no = site.AddRecord(New Dictionary(Of String, String) From {
            {"CBOTxnType", "D"}, {"TXTGlHeadID", "GL400"}, {"TTNDrAmt", "99.5"}, {"MULNarration", "Monthly SO"}, {"lblfilename", "so.pdf"}})
        site.OpenRecord("TXTFASTxnID", no)
        Assert.Equal("", site.Message())
        Assert.Equal("so.pdf", site.Field("lblfilename"))
        Assert.Equal("Monthly SO", site.Field("MULNarration"))
        ' "99.5" is stored with two decimals, as "99.50".
        Assert.Contains("<DrAmt>99.50</DrAmt>", site.Field("GRDTranDet"))
    End Sub

    <Fact>
    Public Sub ApprovalRenamesTheAttachedNoteAfterBranchDateAndNumber()
        Dim folder = Path.Combine(Environment.GetEnvironmentVariable("FAS_ROOT"), "Attachments")
        Dim note = "so" & Guid.NewGuid().ToString("N") & ".pdf"
        ' The note is written directly into the attachment folder, so the voucher names an
        ' existing file.
        File.WriteAllText(Path.Combine(folder, note), "%PDF-1.4")
        Dim site As New Site
        ' Group 1 captures the saved number. If the message doesn't match, the group is an empty
        ' string and every later use of it carries that empty value.
        Dim m = Text.RegularExpressions.Regex.Match(NewVoucher(site, New Dictionary(Of String, String) From {
            {"CBOTxnType", "D"}, {"TXTGlHeadID", "GL400"}, {"TTNDrAmt", "10"}, {"lblfilename", note}}), "Record (\d+) saved")
        site.OpenRecord("TXTFASTxnID", m.Groups(1).Value, "U")
        site.Toolbar("A")
        Assert.Equal("Record " & m.Groups(1).Value & " authorised.", site.Message())
        ' The expected name joins 001, the fixed text 14122026 and the saved number with
        ' underscores.
        Dim renamed = Path.Combine(folder, "001_14122026_" & m.Groups(1).Value & ".pdf")
        Assert.True(File.Exists(renamed))
        ' The renamed file is removed once found, before the check that the original name has
        ' gone.
        File.Delete(renamed)
        Assert.False(File.Exists(Path.Combine(folder, note)))
        site.OpenRecord("TXTFASTxnID", m.Groups(1).Value)
        ' GetFileName strips the folder, because the record stores only the file name.
        Assert.Equal(Path.GetFileName(renamed), site.Field("lblfilename"))
    End Sub

    <Fact>
    Public Sub RefusesALineWithoutGlHeadOrAccount()
        ' A fresh Site is passed inline. The line has a debit amount but neither a GL head nor an
        ' account.
        Assert.Equal("Enter the GL Head ID or the Account ID of line 1.", NewVoucher(New Site, New Dictionary(Of String, String) From {{"CBOTxnType", "D"}, {"TTNDrAmt", "5"}}))
    End Sub
End Class
