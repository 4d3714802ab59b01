' Supplies the ledger enquiry page with a fixed XML list mapping each page control name to its
' display caption, and routes named server tasks through a Select Case on the task name; both
' functions pass any exception on to their caller.
Imports System.Data.SqlClient
Imports System.Web.UI
Imports TTExceptionHandler
Imports TL = WELNONO.clsTrace
Imports System.Math
Imports System.Web.UI.WebControls
Imports BS = WELNONO.CLSDTTable.BusinessServices
Imports System.Web
Imports FA = DAL_FAS.CLSTrnFaAcntBal.DataAccessServices
Imports FC = OM_FAS.CLSTrnFaAcntBal.FrameworkComponents
Imports FD = DAL_FAS.CLSTrnFaDayEndDtl.DataAccessServices
Imports FCD = OM_FAS.CLSTrnFaDayEndDtl.FrameworkComponents

Namespace WELNONO
Partial Public Class UL_LedgerEnquiry_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The string has one DETAIL root with a Table element per control, pairing PageCtlName with
    ''' its caption; entries run in alphabetical order of control name, and ValDt maps to "From
    ''' Date" while AvalDt maps to "To Date", so the two dates read as a range.
    ''' </summary>
    Function FnXMLforCaption() As String
        Try
            Return "<DETAIL>" & _
              "  <Table>" & _
                "    <PageCtlName>AcctID</PageCtlName>" & _
                "    <PageCtlCaption>AccountID</PageCtlCaption>" & _
              "  </Table>" & _
              "  <Table>" & _
                "    <PageCtlName>AvalDt</PageCtlName>" & _
                "    <PageCtlCaption>To Date</PageCtlCaption>" & _
              "  </Table>" & _
              "  <Table>" & _
                "    <PageCtlName>BrID</PageCtlName>" & _
                "    <PageCtlCaption>BranchID</PageCtlCaption>" & _
              "  </Table>" & _
              "  <Table>" & _
                "    <PageCtlName>GLHeadID</PageCtlName>" & _
                "    <PageCtlCaption>GLHeadID</PageCtlCaption>" & _
              "  </Table>" & _
              "  <Table>" & _
                "    <PageCtlName>OprtngBrID</PageCtlName>" & _
                "    <PageCtlCaption>OprBranchID</PageCtlCaption>" & _
              "  </Table>" & _
              "  <Table>" & _
                "    <PageCtlName>Option</PageCtlName>" & _
                "    <PageCtlCaption>Option</PageCtlCaption>" & _
              "  </Table>" & _
              "  <Table>" & _
                "    <PageCtlName>PGCaption</PageCtlName>" & _
                "    <PageCtlCaption>LedgerEnquiry</PageCtlCaption>" & _
              "  </Table>" & _
              "  <Table>" & _
                "    <PageCtlName>PrdID</PageCtlName>" & _
                "    <PageCtlCaption>ProductID</PageCtlCaption>" & _
              "  </Table>" & _
              "  <Table>" & _
                "    <PageCtlName>ValDt</PageCtlName>" & _
                "    <PageCtlCaption>From Date</PageCtlCaption>" & _
              "  </Table>" & _
            "</DETAIL>"
        Catch

            ' A bare Throw rethrows the caught exception with its original stack trace intact.
            Throw

        End Try
    End Function

    ''' <summary>
    ''' TaskName is matched against four fixed names, a hide and a visible task each for account and
    ''' GL enquiry; a name matching none falls through the Select without raising an error.
    ''' </summary>
    Private Function FnExeCuteServerTasks(ByVal TaskName As String) As Object
        Try
            Select Case TaskName
                Case "TskACEnqHide"
                Case "TskACEnqVisible"
                Case "TskGLEnqHide"
                Case "TskGLEnqVisible"
            End Select
        Catch

            ' Any exception from the dispatch reaches the caller unchanged, as in FnXMLforCaption.
            Throw

        End Try
    End Function

End Class
End Namespace
