Imports System.IO
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic
Imports FAS
Imports TTSelector
Imports System.Data.SqlClient
Imports DAL_FAS
Imports System.Configuration
Imports TTDataAccess
Imports System.Net
Imports System.Net.Mail

Namespace WELNONO
''' <summary>
''' Lets a user upload one PDF, pass its stored name back to the window that opened this page, and
''' later open it in a viewer page.
''' </summary>
Public Class Attachment
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    ''' <summary>
    ''' Does nothing unless a file was posted; any exception while saving is shown in StatusLabel
    ''' instead of being thrown.
    ''' </summary>
    Protected Sub btnupload_Click(sender As Object, e As System.EventArgs) Handles btnupload.Click
        If Txt_fileupload.HasFile Then
            Try
                ' Both the browser-reported content type and the extension must say PDF, with the
                ' extension compared case-insensitively; "Report.PDF" sent as application/pdf
                ' passes.
                If Txt_fileupload.PostedFile.ContentType = "application/pdf" AndAlso String.Equals(System.IO.Path.GetExtension(System.IO.Path.GetFileName(Txt_fileupload.FileName)), ".pdf", StringComparison.OrdinalIgnoreCase) Then
                    ' A 32-hex-digit GUID prefix keeps stored names distinct, so two uploads of
                    ' "a.pdf" never overwrite each other.
                    Dim filename As String = Guid.NewGuid().ToString("N") & "_" & System.IO.Path.GetFileName(Txt_fileupload.FileName)
                    Dim SavePath As String
                    ' The folder from the first OfficeNoteAttach setting is joined to the name
                    ' with plain concatenation, so it must end with a separator.
                    Dim Path As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("OfficeNoteAttach")(0)
                    SavePath = Server.MapPath(Path & filename)

                    Txt_fileupload.SaveAs(SavePath)
                    lblfilename.Text = filename
                    StatusLabel.Text = "Upload status: File uploaded!"
                    ' Puts the JavaScript-encoded stored name into the opener's lblfilename and
                    ' filename elements, then closes this popup.
                    Response.Write("<script language=javascript>" + _
                                   "window.opener.document.getElementById('lblfilename').value = '" & HttpUtility.JavaScriptStringEncode(lblfilename.Text) & "'" + _
                                  ";window.opener.document.getElementById('filename').innerHTML = '" & HttpUtility.JavaScriptStringEncode(lblfilename.Text) & "'" + _
                                    ";window.close();</script>")
                Else
                    Response.Write("Only PDF Files are allowed")
                End If
            Catch ex As Exception
                StatusLabel.Text = "Upload status: The file could not be uploaded. The following error occured: " & ex.Message
            End Try
        End If
    End Sub

    Protected Sub btnview_Click(sender As Object, e As EventArgs) Handles btnview.Click
        Dim Client As New WebClient
        Dim FilePath As String
        Dim SavePath As String
        ' An empty label means no upload has happened on this page yet.
        If lblfilename.Text = "" Then
            StatusLabel.Text = "View status: Upload a file first."
            Exit Sub
        End If
        Dim Path As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("OfficeNoteAttach")(0)
        SavePath = Server.MapPath(Path & lblfilename.Text)
        ' Nothing here catches the error if the file is missing at the mapped path.
        Dim rawFile As Byte() = Client.DownloadData(SavePath)
        FilePath = SavePath
        ' The viewer page gets the physical path from session, while only the URL-encoded name
        ' goes in its query string.
        Session("Filepath") = FilePath
        ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), "rates" & FilePath, "openWindow('UI_OpenAttachment.aspx?filename=" & HttpUtility.UrlEncode(lblfilename.Text) & "');", True)
    End Sub
End Class
End Namespace
