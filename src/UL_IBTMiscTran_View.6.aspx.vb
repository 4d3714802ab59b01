' Code-behind for an ASP.NET page that shows an IBT miscellaneous transaction and relays its field
' values to a server-side manager object. FnExecuteValues, FnPrintValues, FnUIEventRtnFuncs and
' FnPageInitFuncs all follow one round trip. They stamp evDateTime, turn ColnEntVar and dsFlds
' into XML, and pass that XML to objOMan. They then parse the XML that comes back into the same
' two collections. Each one ends with FnExecuteTask, which reads evTaskName from that refreshed
' data and turns its pipe-separated task names into client script and server task calls.
' FnXMLforCaption supplies a fixed control-to-caption XML.
Imports TTSelector
Imports System.Data.SqlClient
Imports WELNONOFRW.FRW.TTSession
Imports WELNONOFRW.FRW.WebFormManager
Imports WELNONOFRW.FRW.TTTrace
Imports WELNONOFRW.FRW.TTXMLMessage

Namespace WELNONO
Partial Public Class UL_IBTMiscTran_View
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Focus goes to TXTIBTNo, but only while it is enabled, and the IsChildPage test does not
    ''' change the target.
    ''' </summary>
    Public Function FnFocusToFirstKCtl() As Object
        Try

            If IsChildPage Then

                If TXTIBTNo.Enabled = True Then SetFocus("TXTIBTNo")

            Else
                If TXTIBTNo.Enabled = True Then SetFocus("TXTIBTNo")
            End If
        Catch
            Throw

        End Try
    End Function

    Public Function FnExecuteValues() As Object

        Try

            FnAssignToDataset()
            ' The timestamp is the date in Global_asax.DateFormat, two spaces, then TimeSpan text
            ' such as "14:05:09.1234567".
            FnChangeColValues("evDateTime", Format(DateTime.Now.Date, Global_asax.DateFormat) & "  " & DateTime.Now.TimeOfDay.ToString, False)
            ' RetnMessage(1) must hold the returned XML and RetnMessage(0) the message handed back
            ' to the caller.
            Dim RetnMessage() As String = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            ' The reply is parsed back into ColnEntVar and dsFlds, so FnExecuteTask below sees the
            ' updated evTaskName.
            objXmlMsg.FuncGetXMLString(RetnMessage(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnExecuteValues = RetnMessage(0)
            ' Task execution runs only after the reply has been merged, because it reads
            ' evTaskName from the refreshed data.
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function
    Public Function FnPrintValues() As Object

        Try

            ' Same save round trip as FnExecuteValues, and the return value comes from the first
            ' element of the reply.
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(DateTime.Now.Date, Global_asax.DateFormat) & "  " & DateTime.Now.TimeOfDay.ToString, False)
            Dim RetnMessage() As String = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(RetnMessage(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPrintValues = RetnMessage(0)
            FnExecuteTask()
        Catch
            Throw
        End Try


    End Function

    Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try

            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(DateTime.Now.Date, Global_asax.DateFormat) & "  " & (DateTime.Now.TimeOfDay.ToString), False)
            ' The control name and event name go along with the XML, so the manager can run the
            ' handler for that UI event.
            Dim RetnMessage() As String = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString( _
                                                ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName, blnAllowOverride)
            objXmlMsg.FuncGetXMLString(RetnMessage(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnUIEventRtnFuncs = RetnMessage(0)
            FnExecuteTask()
            Exit Function
        Catch
            Throw
        End Try
    End Function

    ' This function calls the page level function of the current page
    Public Function FnPageInitFuncs() As String

        Try

            ' FnAssignToDataset is not called here, so only the values already held are sent when
            ' the page initialises.
            FnChangeColValues("evDateTime", Format(DateTime.Now.Date, Global_asax.DateFormat) & "  " & _
                       (DateTime.Now.TimeOfDay.ToString), False)

            Dim RetnMessage() As String = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, ((dsFlds)), StrErrMsg), blnAllowOverride)

            objXmlMsg.FuncGetXMLString(RetnMessage(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnPageInitFuncs = RetnMessage(0)
            FnExecuteTask()

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' With a function name this builds script text. For Value "A|B" and FnName "FnExecuteTasks" it
    ''' returns "FnExecuteTasks('A');FnExecuteTasks('B');". With an empty FnName it passes each task
    ''' name to FnExeCuteServerTasks instead and returns Nothing.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String

        Try


            Dim StrTask() As String
            Dim RtnString As String

            StrTask = Split(Value, "|")

            For StrCntr As Integer = 0 To (StrTask.Length - 1)
                If FnName <> "" Then
                    RtnString &= FnName & "('" & StrTask(StrCntr) & "');"
                Else

                    FnExeCuteServerTasks(StrTask(StrCntr))
                End If

            Next
            Return RtnString

        Catch
            Throw
        End Try
    End Function
    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Dim TaskScriptString As String

        Try
            ' The task name is kept in ViewState so the value read from the latest reply is the
            ' one used for both script and server tasks.
            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")

            'Added for function being invoked through Push button click

            If ViewState("ScrTaskName") <> "" Then
                ' Each task in the pipe-separated list becomes a client-side FnExecuteTasks call,
                ' wrapped in a script block.
                TaskScriptString = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(ViewState("ScrTaskName"), "FnExecuteTasks") & "</SCRIPT>"
                If IsFromPB = False Then
                    ' The two keys differ so that a push-button call and an ordinary call each
                    ' register their own startup script. ASP.NET emits only one script per key.
                    RegisterStartupScript("ExecuteTask", TaskScriptString)
                Else
                    RegisterStartupScript("DefaultExecuteTask", TaskScriptString)
                End If
                ' This second pass with an empty function name runs each task on the server after
                ' the client script is registered.
                FnSplitTaskGrp(ViewState("ScrTaskName"), "")
                ' This is reached only when a task name was present, and it runs after the server
                ' tasks.
                AsgnEntColintoStorage()
            End If

        Catch
            Throw

        End Try
    End Function

    ' Below function is added newly for the Control Caption.
    Public Function FnXMLforCaption() As String
        Try
            ' Entries with an empty PageCtlCaption element have no caption text. PGCaption carries
            ' the page title.
            FnXMLforCaption = "<DETAIL>  <Table>    <PageCtlName>AcctID</PageCtlName>    <PageCtlCaption>Account ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>BOID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>BrID</PageCtlName>    <PageCtlCaption>Branch ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>BusnDt</PageCtlName>    <PageCtlCaption>Business Date</PageCtlCaption>  </Table>  <Table>    <PageCtlName>CrAmt</PageCtlName>    <PageCtlCaption>Credit Txn. Amount</PageCtlCaption>  </Table>  <Table>    <PageCtlName>DrAmt</PageCtlName>    <PageCtlCaption>Debit Txn. Amount</PageCtlCaption>  </Table>  <Table>    <PageCtlName>FASTxnID</PageCtlName>    <PageCtlCaption>Transaction ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>GlHeadID</PageCtlName>    <PageCtlCaption>GL Head ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>IBTNo</PageCtlName>    <PageCtlCaption>IBT Number</PageCtlCaption>  </Table>  <Table>    <PageCtlName>InsGrpID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>Narration</PageCtlName>    <PageCtlCaption>Narration</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OprBrID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>OptnID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>OptnType</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>OptnTypeID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>PGCaption</PageCtlName>    <PageCtlCaption>IBT Miscellaneous Business Operation</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PrdID</PageCtlName>    <PageCtlCaption>Product ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>TranDet</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>TxnCyID</PageCtlName>    <PageCtlCaption>Currency ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>TxnIDHdr</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>TxnInsGrpSlNo</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>TxnType</PageCtlName>    <PageCtlCaption>Transaction Type</PageCtlCaption>  </Table>  <Table>    <PageCtlName>ValueDt</PageCtlName>    <PageCtlCaption>Value Date</PageCtlCaption>  </Table></DETAIL>"
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' FnSplitTaskGrp calls this once for every task name when it is given no function name.
    ''' </summary>
    Private Function FnExeCuteServerTasks(ByVal TaskName As String) As Object

    End Function
    
End Class
End Namespace
