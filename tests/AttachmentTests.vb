Imports System.Text

Public Class AttachmentTests
    ''' <summary>
    ''' A minimal PDF (header, one empty object, trailer and end marker) as ASCII bytes; the view
    ''' test checks that its first eight bytes, exactly "%PDF-1.4", come back unchanged.
    ''' </summary>
    Private Shared ReadOnly Pdf As Byte() = Encoding.ASCII.GetBytes("%PDF-1.4" & vbLf & "1 0 obj<<>>endobj" & vbLf & "trailer<<>>" & vbLf & "%%EOF" & vbLf)

    ''' <summary>
    ''' Loads the attachment page first so the upload posts back from it, then submits the upload
    ''' button with one file field carrying the name, content type and bytes, and returns the
    ''' resulting page.
    ''' </summary>
    Private Shared Function Upload(site As Site, name As String, type As String, data As Byte()) As String
        site.Get("/Attachment.aspx")
        Return site.Submit(New Dictionary(Of String, String) From {{"btnupload", "Upload"}},
                           New Dictionary(Of String, Tuple(Of String, String, Byte())) From {{"Txt_fileupload", Tuple.Create(name, type, data)}})
    End Function

    <Fact>
    Public Sub UploadedPdfOpensAgainFromView()
        Dim site As New Site
        site.Get("/Attachment.aspx")
        Assert.Contains("Upload a file first", site.Submit(New Dictionary(Of String, String) From {{"btnview", "View"}}))
        ' The first eight hex digits of a new GUID in "N" format make a name such as
        ' "note3f9a0c1b.pdf", unlikely to clash with files from earlier runs.
        Dim name = "note" & Guid.NewGuid().ToString("N").Substring(0, 8) & ".pdf"
        Assert.Contains("File uploaded!", Upload(site, name, "application/pdf", Pdf))
        ' Another user's upload of the same file name keeps this one.
        Assert.Contains("File uploaded!", Upload(New Site, name, "application/pdf", Encoding.ASCII.GetBytes("%PDF-1.7 other")))
        Dim page = site.Submit(New Dictionary(Of String, String) From {{"btnview", "View"}})
        ' The view page names the stored file inside an openWindow('...') call; group 1 captures
        ' that relative address, which is then fetched from the site root.
        Dim m = Text.RegularExpressions.Regex.Match(page, "openWindow\('([^']*)'\)")
        Assert.True(m.Success, page)
        site.Get("/" & m.Groups(1).Value)
        Assert.StartsWith("application/pdf", site.ContentType)
        Assert.Equal("%PDF-1.4", Encoding.ASCII.GetString(site.Bytes, 0, 8))
    End Sub

    <Fact>
    Public Sub NonPdfIsRefused()
        Dim site As New Site
        Dim page = Upload(site, "note.txt", "text/plain", Encoding.ASCII.GetBytes("plain text"))
        Assert.Contains("Only PDF Files are allowed", page)
        ' FAS_ROOT must point at the site root for this path to be right; a refused upload must
        ' leave no file of that name under Attachments.
        Assert.False(IO.File.Exists(IO.Path.Combine(Environment.GetEnvironmentVariable("FAS_ROOT"), "Attachments", "note.txt")))
    End Sub

    <Fact>
    Public Sub OpenAttachmentStaysInsideItsFolder()
        Dim site As New Site
        ' The name is escaped so "../Web.config" reaches the page as one parameter value; the
        ' assertion fails if the config file's text is returned.
        site.Get("/UI_OpenAttachment.aspx?filename=" & Uri.EscapeDataString("../Web.config"))
        Assert.DoesNotContain("configuration", site.Html)
    End Sub
End Class
