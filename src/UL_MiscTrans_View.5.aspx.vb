' Code-behind for a page that exchanges its field values with a server-side object manager as XML
' and then runs any tasks named in the reply. Each public entry point stamps the evDateTime column
' and serializes ColnEntVar and dsFlds through objXmlMsg. It sends that XML to objOMan and loads
' the returned XML back into the same collection and dataset. It then calls FnExecuteTask, which
' reads evTaskName from the refreshed fields and turns each pipe-separated task into a client
' startup script call and a server-side task call.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.TTXMLMessage
Imports System
Imports System.Data
Imports System.Object
Imports System.Data.SqlClient
Imports System.Xml.Serialization
Imports System.Xml.XPath
Imports System.DateTime
Imports WELNONO.FAS.OM
Imports Pagebase


Namespace WELNONO
Partial Public Class UL_MiscTrans_View : Inherits System.Web.UI.Page
    ''' <summary>
    ''' FnAssignToDataset runs first so dsFlds holds the current values before they are stamped and
    ''' serialized. FnSetToDB returns an array whose element 0 is handed back to the caller and
    ''' whose element 1 is the reply XML. That XML is loaded into the fields before FnExecuteTask,
    ''' so the task check sees evTaskName from the reply.
    ''' </summary>
    Public Function FnExecuteValues()

        Try
            FnAssignToDataset()
            ' The stamp is the current date in Global_asax.DateFormat, two spaces, then the
            ' TimeSpan text of the time of day, for example "14:05:09.1234567".
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & Space(2) & Now.TimeOfDay.ToString, False)
            Dim strVals() As String
            strVals = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strVals(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnExecuteValues = strVals(0)
            FnExecuteTask()

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Runs exactly the same sequence and FnSetToDB call as FnExecuteValues.
    ''' </summary>
    Public Function FnPrintValues()

        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & Space(2) & Now.TimeOfDay.ToString, False)
            Dim strVals() As String
            strVals = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strVals(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPrintValues = strVals(0)
            FnExecuteTask()

        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Follows the same sequence, but passes the control and event names to FnCallFrmUIEvent so the
    ''' manager can respond to that specific UI event.
    ''' </summary>
    Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String

        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & Space(2) & Now.TimeOfDay.ToString, False)
            Dim strVals() As String
            strVals = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName, blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strVals(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnUIEventRtnFuncs = strVals(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Unlike the other entry points, this one skips FnAssignToDataset, so the fields are
    ''' serialized as they already stand.
    ''' </summary>
    Public Function FnPageInitFuncs() As String

        Try
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & Space(2) & Now.TimeOfDay.ToString, False)
            Dim strVals() As String
            strVals = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strVals(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPageInitFuncs = strVals(0)
            FnExecuteTask()

        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Has two modes. With a function name, "A|B" and "FnExecuteTasks" give
    ''' "FnExecuteTasks('A');FnExecuteTasks('B');". With an empty name, each task goes to
    ''' FnExeCuteServerTasks and no script text is built. A value without "|" yields one task.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Try
            Dim I As Integer
            Dim strGrp() As String
            Dim srtGrpCnt As Integer
            Dim strScript As String
            strGrp = Split(Value, "|")
            srtGrpCnt = strGrp.Length - 1
            For I = 0 To srtGrpCnt
                If FnName <> "" Then
                    strScript = strScript & FnName & "('" & strGrp(I) & "');"
                Else
                    Me.FnExeCuteServerTasks(strGrp(I))
                End If
            Next
            Return strScript
        Catch
            Throw
        End Try
    End Function
    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String

        Try
            ' The task string is kept in ViewState so it survives postbacks with the page.
            Me.ViewState("ScrTaskName") = FnRtnColValue("evTaskName")

            ' An empty evTaskName means no script is emitted and no server tasks are run.
            If Me.ViewState("ScrTaskName") <> "" Then
                Dim strScript As String
                strScript = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(Me.ViewState("ScrTaskName"), "FnExecuteTasks") & "</SCRIPT>"
                ' The two keys keep a task script raised from PB (IsFromPB True) separate from one
                ' raised by the other entry points. Registering a second script under the same key
                ' in one request would not add it.
                If IsFromPB = False Then
                    RegisterStartupScript("ExecuteTask", strScript)
                Else
                    RegisterStartupScript("DefaultExecuteTask", strScript)
                End If
                ' The same task list is then split again with an empty function name, which routes
                ' each task to the server-side handler. After that the entity collection is
                ' stored.
                Me.FnSplitTaskGrp(Me.ViewState("ScrTaskName"), "")
                AsgnEntColintoStorage()
            End If

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns fixed XML pairing each page control name with its display caption; an empty
    ''' PageCtlCaption element means that control has no caption.
    ''' </summary>
    Public Function FnXMLforCaption() As String

        Try
            Return "<DETAIL>  <Table>    <PageCtlName>AcctID</PageCtlName>    <PageCtlCaption>Account ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>BOID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>BrID</PageCtlName>    <PageCtlCaption>Branch ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>BusnDt</PageCtlName>    <PageCtlCaption>Business Date</PageCtlCaption>  </Table>  <Table>    <PageCtlName>CrAmt</PageCtlName>    <PageCtlCaption>Credit Txn.Amount</PageCtlCaption>  </Table>  <Table>    <PageCtlName>DrAmt</PageCtlName>    <PageCtlCaption>Debit Txn.Amount</PageCtlCaption>  </Table>  <Table>    <PageCtlName>FASTxnID</PageCtlName>    <PageCtlCaption>Transaction ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>GlHeadID</PageCtlName>    <PageCtlCaption>GL Head ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>InsGrpID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>Narration</PageCtlName>    <PageCtlCaption>Narration</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OprBrID</PageCtlName>    <PageCtlCaption>OprBrID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OptnID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>OptnType</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>OptnTypeID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>PGCaption</PageCtlName>    <PageCtlCaption>Miscellaneous Business Operation</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PrdID</PageCtlName>    <PageCtlCaption>Product ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>TranDet</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>TxnCyID</PageCtlName>    <PageCtlCaption>Currency ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>TxnIDHdr</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>TxnInsGrpSlNo</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>TxnType</PageCtlName>    <PageCtlCaption>Transaction Type</PageCtlCaption>  </Table>  <Table>    <PageCtlName>ValueDt</PageCtlName>    <PageCtlCaption>Value Date</PageCtlCaption>  </Table></DETAIL>"
        Catch
            Throw
        End Try
    End Function
    Private Function FnExeCuteServerTasks(ByVal TaskName As String)

    End Function

End Class
End Namespace
