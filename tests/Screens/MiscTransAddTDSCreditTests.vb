Imports System.IO

''' <summary>The TDS credit voucher (UL_MiscTrans_Add_TDSCredit), driven through the site as a user does.</summary>
Public Class MiscTransAddTDSCreditTests
    ''' <summary>
    ''' Opens the screen from the menu, issues the N and then the C toolbar actions with the given
    ''' values, and returns the screen's message. The refusal test reads that message as the
    ''' validation text, and then keeps using the same open screen.
    ''' </summary>
    Private Shared Function NewVoucher(site As Site, values As Dictionary(Of String, String)) As String
        site.OpenFromMenu("TDS Credit Voucher")
        site.Toolbar("N")
        site.Toolbar("C", values)
        Return site.Message()
    End Function

    <Fact>
    Public Sub SavesAVoucherWithItsOfficeNoteAndRenamesTheNoteWhenApproved()
        Dim site As New Site
        ' Guid format "N" gives 32 hex digits with no hyphens, and the first 8 are kept, so each
        ' run uploads a fresh name such as "tds3f9a0c1b.pdf".
        Dim note = "tds" & Guid.NewGuid().ToString("N").Substring(0, 8) & ".pdf"
        site.Get("/Attachment.aspx")
        ' Posts the upload form with btnupload and a minimal PDF body, a header line and an EOF
        ' marker, as Txt_fileupload. The match that follows replaces note with the name found in
        ' the returned script, or with an empty string when that script line is absent.
        Dim page = site.Submit(New Dictionary(Of String, String) From {{"btnupload", "Upload"}},
                    New Dictionary(Of String, Tuple(Of String, String, Byte())) From {{"Txt_fileupload", Tuple.Create(note, "application/pdf", Text.Encoding.ASCII.GetBytes("%PDF-1.4" & vbLf & "%%EOF" & vbLf))}})
        ' The upload page hands the voucher's lblfilename the name that the note is stored under.
        note = Text.RegularExpressions.Regex.Match(page, "'lblfilename'\)\.value = '([^']*)'").Groups(1).Value
        site.OpenFromMenu("TDS Credit Voucher")
        ' AddRecord returns the new voucher number, and every later OpenRecord uses it as the
        ' TXTFASTxnID key.
        Dim id = site.AddRecord(New Dictionary(Of String, String) From {
            {"CBOTxnType", "C"}, {"TXTGlHeadID", "GLTDS"}, {"TXTBrID", "001"}, {"TTNCrAmt", "120"}, {"MULNarration", "TDS for Q3"}, {"lblfilename", note}})
        site.OpenRecord("TXTFASTxnID", id)
        Assert.Equal("GLTDS", site.Field("TXTGlHeadID"))
        ' Parsed with the invariant culture, so a stored "120" or "120.00" both compare as the
        ' number 120 on any machine culture.
        Assert.Equal(120.0, Double.Parse(site.Field("TTNCrAmt"), Globalization.CultureInfo.InvariantCulture))
        Assert.Equal("TDS for Q3", site.Field("MULNarration"))
        Assert.Equal(note, site.Field("lblfilename"))

        ' Built before approval from the record's business date, with slashes turned to hyphens.
        ' For example, LBLBusnDt "05/03/2027" and id 42 give "001_05-03-2027_42.pdf".
        Dim renamed = "001_" & site.Field("LBLBusnDt").Replace("/", "-") & "_" & id & ".pdf"
        site.OpenRecord("TXTFASTxnID", id, "U")
        site.Toolbar("A")
        Assert.Equal("Record " & id & " authorised.", site.Message())
        ' Reopened after approval so the assertion reads the file name the record now holds.
        site.OpenRecord("TXTFASTxnID", id)
        Assert.Equal(renamed, site.Field("lblfilename"))
        ' FAS_ROOT must name the site's root folder; if it is unset, Path.Combine receives Nothing
        ' and throws ArgumentNullException.
        Dim folder = Path.Combine(Environment.GetEnvironmentVariable("FAS_ROOT"), "Attachments")
        Assert.True(File.Exists(Path.Combine(folder, renamed)))
        ' The uploaded name must be gone from the folder, so approval moved the file rather than
        ' copying it.
        Assert.False(File.Exists(Path.Combine(folder, note)))
        ' Removes the renamed file so repeated runs don't leave attachments behind.
        File.Delete(Path.Combine(folder, renamed))
    End Sub

    <Fact>
    Public Sub RefusesALineWithoutCurrencyAndAnUnknownNumber()
        Dim site As New Site
        ' CBOTxnCyID is sent as an empty string to blank the currency, while the other fields form
        ' a valid credit line.
        Assert.Equal("Select the Currency ID of line 1.", NewVoucher(site, New Dictionary(Of String, String) From {
            {"CBOTxnType", "C"}, {"CBOTxnCyID", ""}, {"TXTGlHeadID", "GLTDS"}, {"TTNCrAmt", "5"}}))
        ' Runs on the same screen that NewVoucher left open after the refusal.
        site.OpenRecord("TXTFASTxnID", "999999")
        Assert.Equal("No record found for 999999.", site.Message())
    End Sub

    <Fact>
    Public Sub ShowsTheMessageForANumberWithAnApostrophe()
        Dim site As New Site
        site.OpenFromMenu("TDS Credit Voucher")
        ' The apostrophe in the key must come back unchanged inside the message text.
        site.OpenRecord("TXTFASTxnID", "12'3")
        Assert.Equal("No record found for 12'3.", site.Message())
    End Sub
End Class
