' Backs a page that links a branch, a task and a parameter, keeping the screen's values in the
' tables of dsFlds and exchanging them with objOMan as XML. FnExecuteValues, FnUIEventRtnFuncs and
' FnPageInitFuncs follow one sequence: stamp evDateTime, serialize dsFlds, call objOMan, parse the
' reply back into dsFlds, then call FnExecuteTask. FnExecuteTask reads the task list from
' evTaskName, which the reply may have set. It emits that list as a client startup script and also
' hands each task to FnExeCuteServerTasks. FnClearDataset resets the row values, and
' FnShowNonKeyFlds switches editing between key and non-key fields.
Namespace WELNONO
Partial Public Class UL_BrTaskPrmLink_View
    Inherits System.Web.UI.Page

#Region "Page Level Variable Declaration"
#End Region

    '-----------------------------------------------------------------------------------------
    'Purpose				: To Clear all the controls.
    '-----------------------------------------------------------------------------------------
    Function FnClearDataset()
        ' Each table first gets a row if it has none, because the Rows(0) access below would throw
        ' on an empty table.
        Try
            ' Page Table Record Creation
            If dsFlds.Tables("FAS_tTaskPrmLink").Rows.Count <= 0 Then
                Dim drpgtabRec As DataRow
                drpgtabRec = dsFlds.Tables("FAS_tTaskPrmLink").NewRow()
                dsFlds.Tables("FAS_tTaskPrmLink").Rows.Add(drpgtabRec)
            End If
            ' Only row 0 is reset, so any further rows in the table keep their values.
            With dsFlds.Tables("FAS_tTaskPrmLink").Rows(0)
                .Item("DBrId") = ""
                .Item("BrId") = ""
                .Item("DTaskId") = ""
                .Item("TaskId") = ""
                .Item("ExecTime") = ""
                .Item("PrmId") = ""
                .Item("Prmvalue") = ""
                .Item("TskBrLnk_FK") = ""
            End With
            ' Control table Record Creation
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                Dim drCtlTabRec As DataRow
                drCtlTabRec = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(drCtlTabRec)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("PrmDet_GrdXml") = ""
                .Item("PrmDet_TotXml") = ""
                .Item("PrmDet_DelRows") = ""
                ' The record count is reset to the number 0 rather than an empty string like the
                ' other control fields.
                .Item("PrmDet_GridRecCnt") = 0
                .Item("OprBrID") = ""
            End With
            ' Grid Table Record Creation
            If dsFlds.Tables("FAS_tTaskPrmEntity").Rows.Count <= 0 Then
                Dim drGrdTabRec As DataRow
                drGrdTabRec = dsFlds.Tables("FAS_tTaskPrmEntity").NewRow()
                dsFlds.Tables("FAS_tTaskPrmEntity").Rows.Add(drGrdTabRec)
            End If
            ' Only the first grid row is blanked, and further grid rows are left as they are.
            With dsFlds.Tables("FAS_tTaskPrmEntity").Rows(0)
                .Item("PrmName") = ""
                .Item("OptionalPrm") = ""
                .Item("OutputPrm") = ""
            End With
            'For implementing lock control
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then

                Dim drCtlDefTabRec As DataRow
                drCtlDefTabRec = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drCtlDefTabRec)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
            End With
            'OMTask table record Creation
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                Dim drOMTaskTabRec As DataRow
                drOMTaskTabRec = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(drOMTaskTabRec)
            End If
            ProcClearOMTaskDS(dsFlds)
        Catch
            ' A bare Throw rethrows the original exception with its stack intact, so the caller
            ' sees where it really failed.
            Throw
        End Try
    End Function
    '-----------------------------------------------------------------------------------------
    'Purpose			: To show All the NonKey Fields and Hide all the Key Fields.
    'Arguments			: ByVal ShwNonKeyflds As Boolean
    'Modifications		: Checked for the child page
    '-----------------------------------------------------------------------------------------
    Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True)
        Try
            ' On a child page every parent control is disabled whatever the flag is, while on a
            ' normal page the parent's key and non-key controls are set opposite to each other.
            If IsChildPage = True Then
                FnEnableParentFrmCtls(False)
                FnEnableParentFrmSubCtls(False)
                FnEnableParentFrmKeyCtls(False)
                FnEnableParentFrmSubKeyCtls(False)
            Else
                FnEnableParentFrmCtls(ShwNonKeyflds)
                FnEnableParentFrmSubCtls(ShwNonKeyflds)
                FnEnableParentFrmKeyCtls(Not ShwNonKeyflds)
                FnEnableParentFrmSubKeyCtls(Not ShwNonKeyflds)
            End If
            ' The page's own controls follow the flag on both page types: with ShwNonKeyflds =
            ' True, non-key controls are enabled and key controls disabled, and False gives the
            ' reverse.
            FnEnableCtls(ShwNonKeyflds)
            FnEnableSubCtls(ShwNonKeyflds)
            FnEnableKeyCtls(Not ShwNonKeyflds)
            FnEnableSubKeyCtls(Not ShwNonKeyflds)

            If IsSetFocus = True Then 'To avoid focus from autopostback event
                ' Focus goes to whichever group was just enabled.
                If ShwNonKeyflds = True Then
                    FnFocusToFirstCtl()
                Else
                    FnFocusToFirstKCtl()
                End If
            End If
        Catch
            Throw
        End Try
    End Function
    '-----------------------------------------------------------------------------------------
    'Purpose					: This Function is used to Set the focus on Firstkey control.
    '-----------------------------------------------------------------------------------------
    Function FnFocusToFirstKCtl()
        Try

            ' Focus moves to TXTBrId only when it is enabled, and otherwise stays where it is.
            If IsChildPage = True Then
                If Me.TXTBrId.Enabled = True Then SetFocus("TXTBrId")
            Else
                If Me.TXTBrId.Enabled = True Then SetFocus("TXTBrId")
            End If

        Catch
            Throw
        End Try
    End Function
    '-----------------------------------------------------------------------------------------
    'Purpose				: To Assign the DataSet value to Object.
    '-----------------------------------------------------------------------------------------
    Function FnExecuteValues()
        Try
            Dim strMsg() As String
            ' Control values are copied into dsFlds first, so the XML sent to the object carries
            ' the user's current input.
            FnAssignToDataset()

            ' The stamp is the date in Global_asax.DateFormat, two spaces, then the TimeSpan text,
            ' which at 14:05:09.5 reads "14:05:09.5000000".
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            ' strMsg(0) is the result message, and strMsg(1) is the reply XML that the next line
            ' parses back into dsFlds, replacing what was sent.
            strMsg = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strMsg(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            ' FnExecuteTask runs after the reply is loaded, so it sees any evTaskName the object
            ' set.
            FnExecuteValues = strMsg(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function
    '-----------------------------------------------------------------------------------------
    'Purpose				: To pass the UI event of a control to the Object.
    '-----------------------------------------------------------------------------------------
    Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try
            Dim strMsg() As String
            FnAssignToDataset()

            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            ' The control and event names go with the data, so the object decides how to handle
            ' that event.
            strMsg = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName)
            objXmlMsg.FuncGetXMLString(strMsg(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnUIEventRtnFuncs = strMsg(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function
    '-----------------------------------------------------------------------------------------
    'Purpose				: To call the Object's page initialisation.
    '-----------------------------------------------------------------------------------------
    Function FnPageInitFuncs() As String
        Try
            Dim strMsg() As String

            ' Unlike the other two calls, no control values are copied in first, so the object
            ' gets dsFlds as it currently stands.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            strMsg = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(strMsg(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPageInitFuncs = strMsg(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function
    '-----------------------------------------------------------------
    'Function to Split TaskGroup and return the tasks for calling by Screen  
    ' This is common for FnExecuteTask and FnUIEventRtnFuncs
    'Parameters Value - TaskGroup , FnName - Function name to call for FnExecuteTask:'FnExecuteTasks' for UIEventRtnFuncs:''
    '-----------------------------------------------------------------
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Try
            Dim ValArr() As String
            Dim ExecuteScript As String : Dim Iterator As Integer : Dim IterateEnd As Integer = -1

            ' The task group is pipe-separated, so "A|B" gives two tasks. An empty string still
            ' yields one empty element.
            ValArr = Split(Value, "|")
            IterateEnd = ValArr.Length - 1          'To Set the End value for Iterator 

            For Iterator = 0 To IterateEnd    'Iterating Task for script tasks
                If FnName <> "" Then          'Concatenating the Function When calling from FnExecuteTask
                    ' With FnName "FnExecuteTasks" and "A|B", the loop builds
                    ' "FnExecuteTasks('A');FnExecuteTasks('B');". The string starts as Nothing,
                    ' which VB concatenates as empty.
                    ExecuteScript = ExecuteScript & FnName & "('" & ValArr(Iterator) & "');"
                Else                      'calling the Iterated Value for Server Tasks from FnUIEventRtnFuncs
                    ' When FnName is empty, no script is built and the return value is Nothing.
                    FnExeCuteServerTasks(ValArr(Iterator))
                End If

            Next
            Return ExecuteScript

        Catch
            Throw
        End Try
    End Function
    '-----------------------------------------------------------------
    'Function Execute Task
    '-----------------------------------------------------------------
    Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Try
            Dim voScript As String
            ' The task group read back from the returned data is kept in ViewState for later use.
            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            ' An empty task name skips the script, the server tasks and the storage step.
            If ViewState("ScrTaskName") <> "" Then
                ' The script wraps one client call per task inside a single script block.
                voScript = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(ViewState("ScrTaskName"), "FnExecuteTasks") & "</SCRIPT>"

                ' Separate keys let the default path and the normal path each register a script,
                ' because a second registration under the same key is ignored.
                If IsFromPB = False Then
                    RegisterStartupScript("ExecuteTask", voScript) ' Registered as a startup script for rendering the page with client scripts.
                Else
                    RegisterStartupScript("DefaultExecuteTask", voScript)
                End If

                ' This second pass with an empty function name runs each task on the server, and
                ' its return value is discarded.
                FnSplitTaskGrp(ViewState("ScrTaskName"), "")
                ' Entity values are stored only after the server tasks have had a chance to change
                ' them.
                AsgnEntColintoStorage()
            End If
        Catch
            Throw
        End Try
    End Function
    '-----------------------------------------------------------------------------------------
    'Purpose					: To Return the xml for the Page Caption.
    '-----------------------------------------------------------------------------------------
    Function FnXMLforCaption() As String
        Try
            ' Maps each control name to its display caption. PrmDet and TskBrLnk_FK carry empty
            ' captions, and PGCaption holds the page title.
            Return "<DETAIL>  <Table>    <PageCtlName>BrId</PageCtlName>    <PageCtlCaption>Branch Id</PageCtlCaption>  </Table>  <Table>    <PageCtlName>ExecTime</PageCtlName>    <PageCtlCaption>Execute Time</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OprBrID</PageCtlName>    <PageCtlCaption>OprBrID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OptionalPrm</PageCtlName>    <PageCtlCaption>Optional Parameter</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OutputPrm</PageCtlName>    <PageCtlCaption>Output Parameter</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PGCaption</PageCtlName>    <PageCtlCaption>Branch Task Parameter Link</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PrmDet</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>PrmId</PageCtlName>    <PageCtlCaption>Parameter Id</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PrmName</PageCtlName>    <PageCtlCaption>Parameter Name</PageCtlCaption>  </Table>  <Table>    <PageCtlName>Prmvalue</PageCtlName>    <PageCtlCaption>Parameter Value</PageCtlCaption>  </Table>  <Table>    <PageCtlName>TaskId</PageCtlName>    <PageCtlCaption>Task Id</PageCtlCaption>  </Table>  <Table>    <PageCtlName>TskBrLnk_FK</PageCtlName>    <PageCtlCaption />  </Table></DETAIL>"
        Catch
            Throw
        End Try
    End Function
    '----------------------------------------------------------------------------------------------------
    'Private Function for the Developer to execute the server tasks..
    '----------------------------------------------------------------------------------------------------
    Private Function FnExeCuteServerTasks(ByVal TaskName As String)


    End Function



End Class
End Namespace
