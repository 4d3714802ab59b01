' Sends the page's field values to a server-side manager as an XML message, reads the reply back
' into the same field collection and dataset, and turns any returned task names into client
' script. The four public entry points share one sequence. They stamp evDateTime, serialize
' ColnEntVar and dsFlds with objXmlMsg.FuncSetXMLString, and call an objOMan method. They then
' load element 1 of the returned array back into those same fields, return element 0, and finally
' call FnExecuteTask. FnExecuteTask reads evTaskName only after the reply has been loaded. It
' splits that value on "|" into task names, emits one FnExecuteTasks call per name as a startup
' script, and passes each name to FnExeCuteServerTasks. FnXMLforCaption supplies a fixed table
' mapping control names to display captions.
Imports System
Imports System.Data
Imports System.Web.HttpContext
Imports System.Math
Imports TTUtils.CommonUtils
Imports TTUtils.CommonFilter
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Globalization.CultureInfo
Imports System.Web.Security
Imports WELNONO.FAS.OM
Imports WELNONOFRW.FRW

Namespace WELNONO
Partial Public Class UL_BOEntry_Add
    Inherits System.Web.UI.Page

#Region " Global Declarations "

#End Region

#Region " Generated Code "

    Public Function FnExecuteValues() As Object
        Try
            FnAssignToDataset()
            ' The stamp is the date in Global_asax.DateFormat, then two spaces, then
            ' TimeOfDay.ToString; for example, 14:05:09.5 gives a time part of "14:05:09.5000000".
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

            Dim StrRtnMessage() As String
            ' Element 0 of the reply becomes the method's result, and element 1 is XML that
            ' FuncGetXMLString writes back into ColnEntVar and dsFlds.
            StrRtnMessage = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrRtnMessage(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnExecuteValues = StrRtnMessage(0)
            ' This must come after FuncGetXMLString, because FnExecuteTask reads evTaskName from
            ' the values just loaded from the reply.
            FnExecuteTask()

        Catch
            ' The bare Throw rethrows the original exception with its stack intact; no cleanup or
            ' logging happens here.
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The steps are the same as in FnExecuteValues, including the FnSetToDB call; only the
    ''' function name differs.
    ''' </summary>
    Public Function FnPrintValues() As Object
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

            Dim StrRtnMessage() As String
            StrRtnMessage = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrRtnMessage(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPrintValues = StrRtnMessage(0)
            FnExecuteTask()

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same sequence as the save path, but the call goes to FnCallFrmUIEvent and passes the names
    ''' of the control and event that triggered it.
    ''' </summary>
    Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

            Dim StrRtnMessage() As String
            StrRtnMessage = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName, blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrRtnMessage(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnUIEventRtnFuncs = StrRtnMessage(0)
            FnExecuteTask()

        Catch
            Throw
        End Try
    End Function

    Public Function FnPageInitFuncs() As String
        Try
            ' FnAssignToDataset is not called here, so the message is built from whatever
            ' ColnEntVar and dsFlds already hold.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim StrRtnMessage() As String
            StrRtnMessage = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrRtnMessage(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPageInitFuncs = StrRtnMessage(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function
    
#End Region


#Region " Function/Sub supporting for built of Task Group"


    ''' <summary>
    ''' Works in two modes. With a non-empty FnName it only builds script: Value "A|B" with FnName
    ''' "FnExecuteTasks" returns "FnExecuteTasks('A');FnExecuteTasks('B');". With an empty FnName it
    ''' calls FnExeCuteServerTasks once per name and returns Nothing, because StrRtnTask is never
    ''' assigned.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Dim i, iCount As Integer
        Dim StrServerTask() As String
        Dim StrRtnTask As String
        Try
            ' A value with no "|" yields a one-element array, so a single task name still runs
            ' once.
            StrServerTask = Split(Value, "|")
            iCount = StrServerTask.Length - 1
            For i = 0 To iCount
                If FnName <> "" Then
                    StrRtnTask = StrRtnTask & FnName & "('" & StrServerTask(i) & "');"
                Else
                    FnExeCuteServerTasks(StrServerTask(i))
                End If
            Next
            FnSplitTaskGrp = StrRtnTask
        Catch
            Throw
        End Try
    End Function

    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Dim StrScriptBlk As String
        Try
            ' The task name is kept in ViewState, so it is carried in the page across the
            ' postback.
            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            ' When the task name is empty, the method registers no script, runs no server tasks
            ' and does not call AsgnEntColintoStorage.
            If ViewState("ScrTaskName") <> "" Then
                StrScriptBlk = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(CType(ViewState("ScrTaskName"), String), "FnExecuteTasks") & "</SCRIPT>"
                ' The two keys are distinct because RegisterStartupScript keeps only the first
                ' block registered under a given key. This lets a call flagged IsFromPB add its
                ' script alongside one already registered in the same request.
                If IsFromPB = False Then
                    RegisterStartupScript("ExecuteTask", StrScriptBlk)
                Else
                    RegisterStartupScript("DefaultExecuteTask", StrScriptBlk)
                End If
                ' This is a second pass over the same task list, this time running each task on
                ' the server instead of building script.
                FnSplitTaskGrp(CStr(ViewState("ScrTaskName")), "")
                AsgnEntColintoStorage()
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns a DETAIL document with one Table per control, pairing PageCtlName with
    ''' PageCtlCaption. For entries whose caption repeats the control name, the name itself is what
    ''' is displayed.
    ''' </summary>
    Public Function FnXMLforCaption() As String
        Try
            FnXMLforCaption = "<DETAIL>" & _
  "  <Table>" & _
  "    <PageCtlName>BusnDt</PageCtlName>" & _
  "    <PageCtlCaption>BusnDt</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
  "    <PageCtlName>ChequeDt</PageCtlName>" & _
  "    <PageCtlCaption>ChequeDt</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
  "    <PageCtlName>ChequeNo</PageCtlName>" & _
  "    <PageCtlCaption>ChequeNo</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
  "    <PageCtlName>CommAmount</PageCtlName>" & _
  "    <PageCtlCaption>Exchange Amount</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
  "    <PageCtlName>DDAmount</PageCtlName>" & _
  "    <PageCtlCaption>Txn Amount</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
  "    <PageCtlName>DrawnBr</PageCtlName>" & _
  "    <PageCtlCaption>Payable Branch</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
  "    <PageCtlName>Favouring</PageCtlName>" & _
  "    <PageCtlCaption>Favouring</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
  "    <PageCtlName>HeadType</PageCtlName>" & _
  "    <PageCtlCaption>HeadType</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
  "    <PageCtlName>InsGrpID</PageCtlName>" & _
  "    <PageCtlCaption>Transaction ID</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
  "    <PageCtlName>InstrDt</PageCtlName>" & _
  "    <PageCtlCaption>Instrument Date</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
  "    <PageCtlName>InstrNo</PageCtlName>" & _
  "    <PageCtlCaption>Instrument No</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
  "    <PageCtlName>Narration</PageCtlName>" & _
  "    <PageCtlCaption>Narration</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
  "    <PageCtlName>OppAcctId</PageCtlName>" & _
  "    <PageCtlCaption>Account ID</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
  "    <PageCtlName>OppBrId</PageCtlName>" & _
  "    <PageCtlCaption>Branch ID</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
  "    <PageCtlName>OppOprID</PageCtlName>" & _
  "    <PageCtlCaption>BO ID</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
  "    <PageCtlName>OppositeA/cDetails</PageCtlName>" & _
  "    <PageCtlCaption>OppositeA/cDetails</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
  "    <PageCtlName>OppPrdId</PageCtlName>" & _
  "    <PageCtlCaption>Product ID</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
  "    <PageCtlName>PGCaption</PageCtlName>" & _
  "    <PageCtlCaption>Business Operation</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
  "    <PageCtlName>ServiceTax</PageCtlName>" & _
  "    <PageCtlCaption>Service Tax</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
  "    <PageCtlName>Transactions</PageCtlName>" & _
  "    <PageCtlCaption>Transactions</PageCtlCaption>" & _
  "  </Table>" & _
  "</DETAIL>"
        Catch
            Throw
        End Try
    End Function
#End Region

#Region " Function to Register User Defined Functions "

    ''' <summary>
    ''' FnSplitTaskGrp calls this once per task name when no client function name is given, and it
    ''' ignores the return value.
    ''' </summary>
    Private Function FnExeCuteServerTasks(ByVal TaskName As String) As Object
    End Function

#End Region

End Class

End Namespace
