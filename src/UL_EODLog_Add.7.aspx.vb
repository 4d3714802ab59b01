' Supplies caption text for a web page as a fixed XML string, in which each Table element pairs a
' page control name with the caption shown for it.
Imports System
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web
Imports System.Web.Services
Namespace WELNONO
Partial Public Class UL_EODLog_Add
    Inherits System.Web.UI.Page
#Region " Function for Page Caption creation "
    ''' <summary>
    ''' Builds the XML only by concatenating string literals, so every call returns the same
    ''' document with five Table entries under a DETAIL root.
    ''' </summary>
    Public Function FnXMLforCaption() As String
        Try
            ' FailedTsk is listed with a self-closing, empty PageCtlCaption, so its entry carries
            ' a name but no caption text.
            Return "<DETAIL>" & _
                   "  <Table>" & _
                   "    <PageCtlName>BrId</PageCtlName>" & _
                   "    <PageCtlCaption>Branch ID</PageCtlCaption>" & _
                   "  </Table>" & _
                   "  <Table>" & _
                   "    <PageCtlName>BusnsDt</PageCtlName>" & _
                   "    <PageCtlCaption>Business Date</PageCtlCaption>" & _
                   "  </Table>" & _
                   "  <Table>" & _
                   "    <PageCtlName>ExecTime</PageCtlName>" & _
                   "    <PageCtlCaption>Frequency</PageCtlCaption>" & _
                   "  </Table>" & _
                   "  <Table>" & _
                   "    <PageCtlName>FailedTsk</PageCtlName>" & _
                   "    <PageCtlCaption />" & _
                   "  </Table>" & _
                   "  <Table>" & _
                   "    <PageCtlName>PGCaption</PageCtlName>" & _
                   "    <PageCtlCaption>EOD Log</PageCtlCaption>" & _
                   "  </Table>" & _
                   "</DETAIL>"
        Catch
            ' A bare Throw rethrows with the original stack trace intact, so this Try block adds
            ' no handling of its own.
            Throw
        End Try
    End Function
#End Region
    Private Function FnExeCuteServerTasks(ByVal TaskName As String)
    End Function
End Class
End Namespace
