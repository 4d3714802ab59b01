' Streams a file named by the "filename" query string from the folder set by the OfficeNoteAttach
' app setting, shown inline in the browser. The requested name is joined to that folder,
' normalised to a full path, and dropped unless it still lies inside the folder. The bytes are
' then read, and only a ".pdf" extension is written back with a PDF content type; any other
' extension gets a text message instead. Any exception's message is written to the response.
Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Net
Imports System.Configuration
Imports System.IO
Imports System.Web
Namespace WELNONO
Partial Class UI_OpenAttachment
    Inherits System.Web.UI.Page
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Dim sFile As [String] = ""
            ' An empty filename ends the request with an empty response, while a missing key makes
            ' ToString throw and the Catch writes the error text.
            If Request.QueryString("filename").ToString() = "" Then
                Return
            Else
                sFile = Request.QueryString("filename").ToString()
            End If
            Dim File As String = ""
            Dim DataFile As Byte() = Nothing

            Dim ApplicationUrl = System.Configuration.ConfigurationSettings.AppSettings.GetValues("OfficeNoteAttach")(0)
            Dim BasePath As String = Path.GetFullPath(Server.MapPath(ApplicationUrl))
            ' Adds a trailing separator when the setting names a folder, so the prefix test below
            ' cannot accept a sibling folder whose name merely starts the same way, such as
            ' AttachOld next to Attach.
            If (ApplicationUrl = "" OrElse ApplicationUrl.EndsWith("/") OrElse ApplicationUrl.EndsWith("\")) AndAlso Not BasePath.EndsWith(Path.DirectorySeparatorChar.ToString()) Then
                BasePath &= Path.DirectorySeparatorChar
            End If
            ' GetFullPath resolves ".." segments before the prefix check, so a name like
            ' "../web.config" ends up outside BasePath and the request returns with nothing
            ' written.
            File = Path.GetFullPath(Server.MapPath(ApplicationUrl & sFile))
            If Not File.StartsWith(BasePath, StringComparison.OrdinalIgnoreCase) Then
                Return
            End If

            Using client As New WebClient
                DataFile = client.DownloadData(File)
            End Using
            Dim DataInfo As New FileInfo(File)
            Dim Ext = DataInfo.Extension
            If System.IO.File.Exists(File) Then

                ' The comparison is case-sensitive, so "report.PDF" gets the refusal message.
                If Ext = ".pdf" Then
                    If DataFile IsNot Nothing Then
                        Select Case Ext
                            Case ".pdf"
                                Response.ContentType = "application/pdf"
                            Case ".swf"
                                Response.ContentType = "application/x-shockwave-flash"
                            Case ".gif"
                                Response.ContentType = "image/gif"
                            Case ".jpeg"
                                Response.ContentType = "image/jpg"
                            Case ".jpg"
                                Response.ContentType = "image/jpg"
                            Case ".png"
                                Response.ContentType = "image/png"
                            Case ".mp4"
                                Response.ContentType = "video/mp4"
                            Case ".mpeg"
                                Response.ContentType = "video/mpeg"
                            Case ".mov"
                                Response.ContentType = "video/quicktime"
                            Case ".wmv", ".avi"
                                Response.ContentType = "video/x-ms-wmv"
                            Case Else
                                Response.ContentType = "application/octet-stream"
                        End Select
                    End If
                Else
                    Response.Write("Only PDF Extension Files are Allowed")
                    Return
                End If
                ' "Inline" asks the browser to display the PDF rather than save it as a download.
                Response.AddHeader("Content-Disposition", "Inline")
                Response.BinaryWrite(DataFile)
            End If
        Catch ex As Exception
            Response.Write(ex.Message)
        End Try
    End Sub
    Public Sub uploaddata()

    End Sub
End Class
End Namespace
