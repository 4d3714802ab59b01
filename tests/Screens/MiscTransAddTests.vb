''' <summary>The miscellaneous transaction voucher (UL_MiscTrans_Add), driven through the site as a user does.</summary>
Public Class MiscTransAddTests
    <Fact>
    Public Sub SavesAVoucherWithItsOfficeNoteAndKeepsTheNoteUnderItsNewNameWhenApproved()
        Dim site As New Site
        ' The first 8 hex digits of a new Guid keep each run's upload name unique.
        Dim note = "misc" & Guid.NewGuid().ToString("N").Substring(0, 8) & ".pdf"
        site.Get("/Attachment.aspx")
        ' Uploads a minimal PDF body through the attachment page. The stored name is then taken
        ' from the page's script, or left empty when no match is found.
        Dim page = site.Submit(New Dictionary(Of String, String) From {{"btnupload", "Upload"}},
                    New Dictionary(Of String, Tuple(Of String, String, Byte())) From {{"Txt_fileupload", Tuple.Create(note, "application/pdf", Text.Encoding.ASCII.GetBytes("%PDF-1.4" & vbLf & "%%EOF" & vbLf))}})
        ' The upload page hands the voucher's lblfilename the name that the note is stored under.
        note = Text.RegularExpressions.Regex.Match(page, "'lblfilename'\)\.value = '([^']*)'").Groups(1).Value
        site.OpenFromMenu("Miscellaneous Business Operation")
        ' AddRecord returns the saved voucher number, which serves as the key for the reopen, the
        ' approval and the final fetch.
        Dim no = site.AddRecord(New Dictionary(Of String, String) From {
            {"CBOTxnType", "D"}, {"TXTGlHeadID", "GL200"}, {"TXTBrID", "001"}, {"TXTAcctID", "AC9"}, {"TTNDrAmt", "300"}, {"MULNarration", "misc paid"}, {"lblfilename", note}})
        site.OpenRecord("TXTFASTxnID", no)
        ' An empty message shows that the open raised no error text.
        Assert.Equal("", site.Message())
        Assert.Equal("D", site.Field("CBOTxnType"))
        Assert.Equal("GL200", site.Field("TXTGlHeadID"))
        ' Compared as a number through an invariant-culture parse, so a trailing ".00" does not
        ' matter.
        Assert.Equal(300.0, Double.Parse(site.Field("TTNDrAmt"), Globalization.CultureInfo.InvariantCulture))
        Assert.Equal("misc paid", site.Field("MULNarration"))
        Assert.Equal(note, site.Field("lblfilename"))

        ' Get Unauthorised, Approve: the note is renamed after the branch, date and voucher, and kept.
        Dim renamed = "001_" & site.Field("LBLBusnDt").Replace("/", "-") & "_" & no & ".pdf"
        site.OpenRecord("TXTFASTxnID", no, "U")
        site.Toolbar("A")
        Assert.Equal("Record " & no & " authorised.", site.Message())
        ' Reopened after approval to read the name the record stores now.
        site.OpenRecord("TXTFASTxnID", no)
        Assert.Equal(renamed, site.Field("lblfilename"))
        ' The name is escaped for the query string. StartsWith accepts a content type that carries
        ' a charset or other suffix after "application/pdf".
        site.Get("/UI_OpenAttachment.aspx?filename=" & Uri.EscapeDataString(renamed))
        Assert.StartsWith("application/pdf", site.ContentType)
        ' Cleanup of the renamed file. IO is qualified here because this file imports no
        ' namespaces.
        IO.File.Delete(IO.Path.Combine(Environment.GetEnvironmentVariable("FAS_ROOT"), "Attachments", renamed))
    End Sub

    <Fact>
    Public Sub RefusesAMissingTypeAndAnUnknownNumber()
        Dim site As New Site
        site.OpenFromMenu("Miscellaneous Business Operation")
        site.Toolbar("N")
        ' CBOTxnType is left out entirely, so the first line has no transaction type.
        site.Toolbar("C", New Dictionary(Of String, String) From {{"TXTGlHeadID", "GL200"}, {"TTNDrAmt", "5"}})
        Assert.Equal("Select the Transaction Type of line 1.", site.Message())
        site.OpenRecord("TXTFASTxnID", "999999")
        Assert.Equal("No record found for 999999.", site.Message())
    End Sub

    <Fact>
    Public Sub ShowsTheMessageForANumberWithAnAmpersand()
        Dim site As New Site
        site.OpenFromMenu("Miscellaneous Business Operation")
        ' The ampersand must survive the round trip into the message unchanged.
        site.OpenRecord("TXTFASTxnID", "R&D7")
        Assert.Equal("No record found for R&D7.", site.Message())
    End Sub
End Class
