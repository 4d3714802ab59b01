' Backs a page that edits a task-to-branch link held in the shared dataset dsFlds. The dataset can
' be reset to one blank row per table, switched between key-entry and detail-entry modes, and sent
' as XML to objOMan for a save, a control event or page start-up; the XML that comes back is
' loaded into dsFlds again. After each round trip, the task names returned in evTaskName become
' browser startup script and are also run on the server one by one. Changes must go into dsFlds
' before serializing, and FnExecuteTask must run only after the reply is loaded, because it reads
' evTaskName from that reply.
Imports System.Data
Imports System.Math
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports WELNONO.FAS.OM
Imports System.Web.Services

Namespace WELNONO

    Partial Public Class UL_TaskBrLink_View
        Inherits System.Web.UI.Page

#Region " Variables"


#End Region

        Function FnEnableParentFrmSubCtls(ByVal Enabled As Boolean)
            ''for parent page subgrid controls to be disabled
            Try

            Catch
                Throw
            End Try
        End Function
        Function FnEnableSubCtls(ByVal Enabled As Boolean)
            Try

            Catch
                Throw
            End Try
        End Function
        Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
            Try
                If SetXml Then
                    ' Copies one cell from the first row of the named table into the hidden field.
                    ' The table must already hold a row, or the indexing error is rethrown. When
                    ' SetXml is False, nothing happens.
                    Hdnxml.Value = dsFlds.Tables(TableName).Rows(0).Item(CtlName)
                End If

            Catch
                ' A bare Throw rethrows the caught exception with its stack trace intact, so
                ' callers see the original failure.
                Throw
            End Try

        End Function
        Function FnClearDataset() As Object
            Try
                ' Each table gets a blank row only when it is empty, so row 0 always exists for
                ' the With blocks below. Rows past the first are left as they are.
                Dim FASTTaskBrLinkDR As DataRow
                Dim TBLCONTROLDR As DataRow
                Dim TBLCONTROLDEFDR As DataRow
                Dim TBLOMTASKDR As DataRow

                If dsFlds.Tables("FAS_tTaskBrLink").Rows.Count <= 0 Then
                    FASTTaskBrLinkDR = dsFlds.Tables("FAS_tTaskBrLink").NewRow()
                    dsFlds.Tables("FAS_tTaskBrLink").Rows.Add(FASTTaskBrLinkDR)
                End If
                With dsFlds.Tables("FAS_tTaskBrLink").Rows(0)
                    .Item("DBrId") = ""
                    .Item("BrId") = ""
                    .Item("ExecTime") = ""
                    .Item("TaskId") = ""
                    .Item("Purpose") = ""
                    .Item("StartDt") = ""
                    .Item("EndDt") = ""
                    .Item("SeqNo") = ""
                    .Item("Predec") = ""
                    .Item("Success") = ""
                End With
                If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                    TBLCONTROLDR = dsFlds.Tables("TBLCONTROL").NewRow()
                    dsFlds.Tables("TBLCONTROL").Rows.Add(TBLCONTROLDR)
                End If
                With dsFlds.Tables("TBLCONTROL").Rows(0)
                    .Item("TaskDetails_GrdXml") = "" 'TBLCONTROL
                    .Item("TaskDetails_TotXml") = "" 'TBLCONTROL
                    .Item("TaskDetails_DelRows") = "" 'TBLCONTROL
                    ' The grid record count is reset to the number 0 rather than an empty string,
                    ' unlike the other TBLCONTROL fields.
                    .Item("TaskDetails_GridRecCnt") = 0 'TBLCONTROL
                    .Item("FreqDet") = "" 'TBLCONTROL
                    .Item("OprBrID") = "" 'TBLCONTROL
                End With
                If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                    TBLCONTROLDEFDR = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                    dsFlds.Tables("TBLCONTROLDEF").Rows.Add(TBLCONTROLDEFDR)
                End If

                With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                    .Item("HDU_PK_ID") = "" 'TBLCONTROLDEF
                End With

                If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                    TBLOMTASKDR = dsFlds.Tables("TBLOMTASK").NewRow()
                    dsFlds.Tables("TBLOMTASK").Rows.Add(TBLOMTASKDR)
                End If
                ' The TBLOMTASK row is only created here; blanking its fields is left to
                ' ProcClearOMTaskDS.
                Call ProcClearOMTaskDS(dsFlds)
            Catch
                Throw
            End Try
        End Function

        Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True) As Object

            ''this page can be child page of some other page
            ''to disable / enable controls of parent page and other key controls in child page a call to the aspx page
            ''containing the user control will be necessary like FnEnableParentFrmCtls,FnEnableParentFrmKeyCtls

            Try

                ' On a child page, every parent control group is disabled whatever the flag says.
                ' On a standalone page, the parent's non-key controls follow the flag and its key
                ' controls take the opposite state.
                If IsChildPage Then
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

                ' Non-key and key controls always take opposite states. For example, ShwNonKeyflds
                ' True enables the detail fields, locks TXTBrId and the other key fields, and,
                ' with IsSetFocus, puts focus on the first detail control.
                FnEnableCtls(ShwNonKeyflds)
                FnEnableSubCtls(ShwNonKeyflds)
                FnEnableKeyCtls(Not ShwNonKeyflds)
                FnEnableSubKeyCtls(Not ShwNonKeyflds)

                If IsSetFocus Then
                    If ShwNonKeyflds Then
                        FnFocusToFirstCtl()
                    Else
                        FnFocusToFirstKCtl()
                    End If
                End If

            Catch
                Throw
            End Try

        End Function

        Function FnFocusToFirstKCtl()
            Try


                ' In both branches, focus moves to TXTBrId only when it is enabled; a disabled box
                ' gets no focus call.
                If IsChildPage Then
                    If TXTBrId.Enabled = True Then
                        SetFocus("TXTBrId")
                    End If
                Else
                    If TXTBrId.Enabled = True Then
                        SetFocus("TXTBrId")
                    End If
                End If
            Catch
                Throw
            End Try
        End Function

        Public Function FnExecuteValues() As Object
            Try
                ' Values from the controls are copied into dsFlds first, so the XML sent includes
                ' the user's latest edits.
                Call FnAssignToDataset()
                ' evDateTime is stamped as the date in Global_asax.DateFormat, then two spaces,
                ' then the time of day with fractional seconds, such as "14:05:09.1234567".
                Call FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

                Dim objRsltArr() As String
                ' The reply array holds the caller's result in element 0 and the updated dataset
                ' as XML in element 1. blnAllowOverride is passed along with the save.
                objRsltArr = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)

                ' The returned XML is loaded back into dsFlds before FnExecuteTask reads
                ' evTaskName from it.
                objXmlMsg.FuncGetXMLString(objRsltArr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
                FnExecuteValues = objRsltArr(0)
                Call FnExecuteTask()

            Catch
                Throw
            End Try
        End Function
        Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
            Try
                Call FnAssignToDataset()
                Call FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

                Dim objRsltArr() As String
                ' Works like FnExecuteValues, but sends the triggering control and event names to
                ' the event handler instead of saving.
                objRsltArr = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName)

                objXmlMsg.FuncGetXMLString(objRsltArr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
                FnUIEventRtnFuncs = objRsltArr(0)
                Call FnExecuteTask()
            Catch
                Throw
            End Try
        End Function
        Public Function FnPageInitFuncs() As String
            Try
                ' Unlike the other round trips, page start-up does not call FnAssignToDataset, so
                ' dsFlds is sent as it currently stands.
                Call FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

                Dim objRsltArr() As String

                objRsltArr = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))

                objXmlMsg.FuncGetXMLString(objRsltArr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
                FnPageInitFuncs = objRsltArr(0)
                Call FnExecuteTask()

            Catch
                Throw
            End Try
        End Function
        Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String

            Try

                ' Value is a pipe-separated list of task names. For "A|B" with FnName
                ' "FnExecuteTasks", the result is "FnExecuteTasks('A');FnExecuteTasks('B');". With
                ' an empty FnName, each name goes to FnExeCuteServerTasks and no string is built.
                Dim sSplitText() As String = Split(Value, "|")
                For i As Integer = 0 To sSplitText.Length - 1
                    If FnName <> "" Then
                        FnSplitTaskGrp = FnSplitTaskGrp & FnName & "('" & sSplitText(i) & "');"
                    Else
                        FnExeCuteServerTasks(sSplitText(i))
                    End If
                Next

            Catch
                Throw
            End Try


        End Function
        Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String

            Try
                ' The task list is kept in ViewState so it is still available after the postback.
                ' An empty value skips both script registration and server dispatch.
                Me.ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
                If (Me.ViewState("ScrTaskName") <> "") Then

                    ' The split-out calls are wrapped in a script block, so the browser runs each
                    ' task as the page loads.
                    Dim CloseScript As String = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(Me.ViewState("ScrTaskName"), "FnExecuteTasks") & "</SCRIPT>"
                    If Not IsFromPB Then
                        ' Startup scripts are keyed; a second registration under the same key in
                        ' one request is ignored. The separate key for the IsFromPB path keeps its
                        ' script from being dropped when the other key has already been used.
                        RegisterStartupScript("ExecuteTask", CloseScript)
                    Else
                        RegisterStartupScript("DefaultExecuteTask", CloseScript)
                    End If
                    ' The same task list is run on the server after the client script is queued.
                    ' Afterwards, AsgnEntColintoStorage is called to store the entity columns.
                    FnSplitTaskGrp(Me.ViewState("ScrTaskName"), "")

                    Call AsgnEntColintoStorage()

                End If


            Catch
                Throw
            End Try
        End Function
        Function FnXMLforCaption() As String
            Try
                ' Returns fixed XML that pairs each page control name with its display caption,
                ' one Table element per control, listed alphabetically. FreqDet has an empty
                ' caption element, and the PGCaption entry holds the page title.
                Return "<DETAIL>" & _
                            "  <Table>" & _
                            "    <PageCtlName>BrId</PageCtlName>" & _
                            "    <PageCtlCaption>Branch Id</PageCtlCaption>" & _
                            "  </Table>" & _
                            "  <Table>" & _
                            "    <PageCtlName>EndDt</PageCtlName>" & _
                            "    <PageCtlCaption>End Date</PageCtlCaption>" & _
                            "  </Table>" & _
                            "  <Table>" & _
                            "    <PageCtlName>ExecTime</PageCtlName>" & _
                            "    <PageCtlCaption>Execute Time</PageCtlCaption>" & _
                            "  </Table>" & _
                            "  <Table>" & _
                            "    <PageCtlName>FreqDet</PageCtlName>" & _
                            "    <PageCtlCaption />" & _
                            "  </Table>" & _
                            "  <Table>" & _
                            "    <PageCtlName>Frequency</PageCtlName>" & _
                            "    <PageCtlCaption>Frequency</PageCtlCaption>" & _
                            "  </Table>" & _
                            "  <Table>" & _
                            "    <PageCtlName>OprBrID</PageCtlName>" & _
                            "    <PageCtlCaption>OprBrID</PageCtlCaption>" & _
                            "  </Table>" & _
                            "  <Table>" & _
                            "    <PageCtlName>PGCaption</PageCtlName>" & _
                            "    <PageCtlCaption>Task Branch Link</PageCtlCaption>" & _
                            "  </Table>" & _
                            "  <Table>" & _
                            "    <PageCtlName>Predec</PageCtlName>" & _
                            "    <PageCtlCaption>Predecessor</PageCtlCaption>" & _
                            "  </Table>" & _
                            "  <Table>" & _
                            "    <PageCtlName>Purpose</PageCtlName>" & _
                            "    <PageCtlCaption>Purpose</PageCtlCaption>" & _
                            "  </Table>" & _
                            "  <Table>" & _
                            "    <PageCtlName>SeqNo</PageCtlName>" & _
                            "    <PageCtlCaption>Seq.No</PageCtlCaption>" & _
                            "  </Table>" & _
                            "  <Table>" & _
                            "    <PageCtlName>StartDt</PageCtlName>" & _
                            "    <PageCtlCaption>Start Date</PageCtlCaption>" & _
                            "  </Table>" & _
                            "  <Table>" & _
                            "    <PageCtlName>Success</PageCtlName>" & _
                            "    <PageCtlCaption>Successor</PageCtlCaption>" & _
                            "  </Table>" & _
                "  <Table>" & _
                            "    <PageCtlName>TaskDetails</PageCtlName>" & _
                            "    <PageCtlCaption>TaskDetails</PageCtlCaption>" & _
                            "  </Table>" & _
                "  <Table>" & _
                            "    <PageCtlName>TaskId</PageCtlName>" & _
                            "    <PageCtlCaption>Task Id</PageCtlCaption>" & _
                            "  </Table>" & _
                            "</DETAIL>"
            Catch
                Throw
            End Try

        End Function
        Private Function FnExeCuteServerTasks(ByVal TaskName As String)

        End Function

    End Class

End Namespace
