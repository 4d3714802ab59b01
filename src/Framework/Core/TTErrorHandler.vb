Imports System.Diagnostics
Imports System.IO
Imports System.Web.Hosting

Namespace WELNONOFRW.FRW.TTErrorHandler
    ''' <summary>The error handler object the screens hold as objErr; they call no member of it.</summary>
    Public Class ErrorHandler
    End Class

    ''' <summary>Keeps a record of every exception a screen catches.</summary>
    Public Class ExceptionManager
        Private Shared ReadOnly LogLock As New Object

        ''' <summary>
        ''' Writes the exception (type, message, stack, inner exceptions) to the trace and, inside the web site, to
        ''' App_Data/FASError.log.
        ''' </summary>
        Public Shared Sub Publish(ByVal objEx As Exception)
            Try
                If objEx Is Nothing Then Exit Sub
                Dim StrEntry As String = Format(Now, "yyyy-MM-dd HH:mm:ss") & " " & objEx.ToString() & Environment.NewLine
                Trace.TraceError(StrEntry)
                If HostingEnvironment.IsHosted Then
                    SyncLock LogLock
                        File.AppendAllText(HostingEnvironment.MapPath("~/App_Data/FASError.log"), StrEntry)
                    End SyncLock
                End If
            Catch
                Throw
            End Try
        End Sub
    End Class

    ''' <summary>Turns a caught error into the text the error page (/Includes/TTErrPage.aspx) shows.</summary>
    Public Class TTException
        ''' <summary>
        ''' The error number and description the screen's Err object holds for the caught exception ("Error n: text");
        ''' the exception's own message when the description is empty. StrLang is the screen's language.
        ''' </summary>
        Public Shared Function GetErrMsg(ByVal IntErrNo As Integer, ByVal StrErrDesc As String, ByVal StrLang As String, ByVal objEx As Exception) As String
            Try
                If StrErrDesc = "" AndAlso Not objEx Is Nothing Then StrErrDesc = objEx.Message
                If IntErrNo = 0 Then Return StrErrDesc
                Return "Error " & IntErrNo & ": " & StrErrDesc
            Catch
                Throw
            End Try
        End Function
    End Class
End Namespace
