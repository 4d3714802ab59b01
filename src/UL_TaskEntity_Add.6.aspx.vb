' Handles the toolbar actions of a task entity maintenance page: execute, delete, cancel, clear,
' edit, add, open main or view page, and get draft, history or unauthorised records. Most actions
' call a data routine (FnExecuteValues, FnDeleteValues or FnRetValues) and branch on whether it
' returned the string "-1"; the non "-1" branch always hands off to FnShowMsgPage with the toolbar
' code. Cancel, edit, add and view set the ViewState flags ClrKeyFlds and ClrNonKeyFlds, and
' ProcClearAction reads them to decide which fields to wipe. Client behaviour is driven by startup
' scripts registered under the fixed keys "focus", "OMTask", "DefaultOMTask" and
' "ChangeToPreTBAction", so a second registration under the same key in one response is ignored.
' Page changes redirect with ACR, MID, SCR and MPT values taken from positions 4, 1, 2 and 3 of
' HdnPageQryStrVal, after entity and dataset values are copied into session storage.
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports DAL_FAS
Imports WELNONOFRW.FRW
Imports System.Web.Configuration
Imports System.Xml
Imports WELNONOFRW.FRW.TTDeveloper
Imports WELNONOFRW.FRW.TTAuditTrail


Namespace WELNONO
Partial Public Class UL_TaskEntity_Add
    Inherits System.Web.UI.Page



    ''' <summary>
    ''' For execute, "-1" is the failure result: it sets HdnErrMsgTxt to "-1" and shows message "E"
    ''' as an error, while any other value shows the message page keyed by the current toolbar code.
    ''' </summary>
    Private Sub ProcExecuteAction()
        Try

            '---- Response processing block begin-- 
            Dim objReturnedValue
            ' objReturnedValue is untyped, so the comparison with "-1" is late bound and a numeric
            ' -1 would compare equal as well as the string.
            objReturnedValue = FnExecuteValues()
            If objReturnedValue <> "-1" Then         'Executed Successfully message 
                FnShowMsgPage(ToolTxt.Value.Trim)
            Else
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("E", True)   'Record does not exist -Error message 
            End If

        Catch
            ' Every Catch here only rethrows with the original stack, so errors reach the caller
            ' unchanged.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Delete works like execute, but before the "N" error message it calls FnRetriveFromDs, so
    ''' whatever that routine fills is in place when FnShowMsgPage runs.
    ''' </summary>
    Private Sub ProcDeleteAction()
        Try
            '---- Response processing block begin-- 
            Dim objReturnedValue
            objReturnedValue = FnDeleteValues()
            If objReturnedValue <> "-1" Then        'Deleted Successfully-Normal message
                FnShowMsgPage(ToolTxt.Value.Trim)
            Else
                FnRetriveFromDs()
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("N", True)   'No matching records found-Error message
            End If

        Catch
            Throw
        End Try
    End Sub

    Private Sub ProcCancelAction()
        Try
            '/*Block to indicate the page is child page */
            If IsChildPage = False Then     'For Child page do not clear the key and non key controls from the parent page
                FnClearParentFrmCtls()  'Clearing of controls in parent page
                FnClearParentFrmKeyCtls()    'Clearing of key controls in parent page
            End If

            ' The four status labels and their matching entity collection values are both blanked,
            ' so the screen and the stored values agree after cancel.
            sbRecStatus.InnerText = ""
            sbRecModifiedStatus.InnerText = ""
            sbModifiedBy.InnerText = ""
            sbModifiedDate.InnerText = ""
            FnChangeColValues("evRecStatus", "")
            FnChangeColValues("evRecModifiedStatus", "")
            FnChangeColValues("evModifiedBy", "")
            FnChangeColValues("evModifiedDate", "")

            Xml2.Visible = False
            ' Both flags True make the next ProcClearAction wipe key and non-key fields alike.
            ViewState("ClrKeyFlds") = True                                      'Send Key controls clearing control
            ViewState("ClrNonKeyFlds") = True
            ViewState("FocusToCtrl") = Nothing
            ' The session key is the screen id (hidden value position 2) followed by
            ' "PrntTlBarAXN", so each screen keeps its own entry.
            Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN") = Nothing

            '---- Assigning session value and registration of Task when click cancel
            ViewState("OMTaskGroup") = ViewState("DefaultOMTask")
            ' With late-bound comparison an empty string counts as equal to Nothing, so an empty
            ' default task group also skips registration.
            If ViewState("OMTaskGroup") <> Nothing Then
                ' Passing True registers the script under "DefaultOMTask" instead of "OMTask", so
                ' it does not block a later task script in the same response.
                ProcRegStartOMTask(ViewState("OMTaskGroup"), True)
            End If

            FnChangeColValues("evTaskName", "")
            ' Controls, dataset and key controls are cleared, and then the non-key status fields
            ' are shown with the arguments False, True.
            FnClearCtls()
            FnClearDataset()   'Clearing of data set table
            FnClearKeyCtls()
            FnShowNonKeyFlds(False, True)

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Each clear step depends on the ViewState flags left by the previous action; an unset flag
    ''' compares as False, so nothing is cleared for it.
    ''' </summary>
    Private Sub ProcClearAction()
        Try
            If ViewState("ClrKeyFlds") = True Then
                FnClearKeyCtls()            'Clearing key controls
                If IsChildPage = False Then
                    FnClearParentFrmKeyCtls()    'Clearing of key controls in parent page
                End If

                ' Focus goes to the first key control only if no "focus" script is registered yet,
                ' so a focus set earlier through SetFocus wins.
                If IsStartupScriptRegistered("focus") = False Then
                    FnFocusToFirstKCtl()                        'Focusing to first key control
                End If
            End If

            If ViewState("ClrNonKeyFlds") = True Then
                FnClearCtls()
                If IsChildPage = False Then     'Clearing of controls in parent page
                    FnClearParentFrmCtls()
                End If

                ' The same check guards the non-key focus; if the key-control step already
                ' registered "focus", this one is skipped.
                If IsStartupScriptRegistered("focus") = False Then
                    FnFocusToFirstCtl()   'Focusing to first non key control
                End If
            End If

            ' The dataset table is cleared whatever the flags say.
            FnClearDataset()   'Clearing of dataset table
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' For edit, "-1" is the success result: the record is loaded and both clear flags are set
    ''' False, so a following clear leaves every field in place.
    ''' </summary>
    Private Sub ProcEditAction()
        Try
            Dim objReturnedValue
            objReturnedValue = FnRetValues()
            If objReturnedValue <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim)
            Else
                ' When the record's modified status is "Y", the toolbar gets a change string made
                ' of the tool code plus "#D|Y", e.g. "E" becomes "E#D|Y".
                If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#D|Y"
                End If
                FnRetriveFromDs()

                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(True)  'Showing of non key fields(Rec status, modified by and modified date)
                FnEnableBtnCtls(True)   'enabling of Xn buttons like search and date control 
            End If

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' For add, "-1" is also the success path, but only ClrNonKeyFlds is set True, so a following
    ''' clear wipes the non-key fields and keeps the key fields.
    ''' </summary>
    Private Sub ProcAddAction()
        Try
            Dim ObjReturnValue 'Retrieve values from screen into dataset.
            ObjReturnValue = FnRetValues()

            If ObjReturnValue <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim)
            Else

                '/* Block to indicate the page is child page */
                If IsChildPage = False Then     'For Child page do not clear the controls from the parent page
                    FnClearParentFrmCtls()  'Clearing of controls in parent page
                End If

                ' Controls are cleared before FnRetriveFromDs so only values it fills in remain
                ' visible.
                FnClearCtls()
                FnRetriveFromDs()
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = True
                FnShowNonKeyFlds(True)  'Showing of non key fields(Rec status, modified by and modified date)
                FnEnableBtnCtls(True)   'enabling of Xn buttons like search and date control 

            End If
        Catch
            Throw
        End Try
    End Sub


    Private Sub ProcMainPgOpenAction()
        Try

            Dim strAcr As String
            Dim StrMenuId, StrScrId, StrMnuPath As String
            ' Hidden query value positions: 1 menu id, 2 screen id, 3 menu path, 4 access rights
            ' (ACR).
            StrMenuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            StrScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            StrMnuPath = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            strAcr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            Dim objReturnedValue
            objReturnedValue = FnRetValues()
            ' DoLdCMenu records the outcome: "N" when the message page is shown, "Y" when the page
            ' redirects.
            If objReturnedValue <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim)
                ViewState("DoLdCMenu") = "N"
            Else
                ' Entity values and the dataset go into session before the redirect, because
                ' ViewState does not survive into the next request.
                AsgnEntColintoStorage()
                AsgnDsfldsintoSession()
                ViewState("DoLdCMenu") = "Y"


                If IsChildPage = True Then
                    ' Redirect with False does not end the response at once; nothing follows in
                    ' this method, so the page finishes normally. Child pages add CHILD=YES, e.g.
                    ' "?ACR=a&MID=m&SCR=s&MPT=p&CHILD=YES".
                    Response.Redirect(StrOpenPageName & "?ACR=" & strAcr & "&MID=" & StrMenuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&CHILD=YES", False)
                Else
                    Response.Redirect(StrOpenPageName & "?ACR=" & strAcr & "&MID=" & StrMenuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "", False)
                End If
            End If


        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The view page sets the toolbar code to "V", rebuilds the toolbar, loads the record, disables
    ''' entry and sub controls but leaves button controls enabled, and blocks clearing by setting
    ''' both flags False.
    ''' </summary>
    Private Sub ProcViewPgOpenAction()
        Try
            ToolTxt.Value = "V"
            FnChangeToPreTBAction()
            FnRetriveFromDs()
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True, False) 'Hiding of non key fields(Rec status, modified by and modified date)
            FnEnableCtls(False)
            FnEnableSubCtls(False)
            FnEnableBtnCtls(True)
        Catch
            Throw
        End Try
    End Sub

    Private Sub FnChangeToPreTBAction()
        Try
            Dim strscript As String
            Dim strToolBarType As String
            ' The toolbar type is ViewState ScrType when set (an empty string counts as unset),
            ' else "Y" when the page has a child page, else "N"; e.g. no ScrType with a child page
            ' emits objTB.Build('Y') and objTB.fnChangeTBBtn('Y').
            If ViewState("ScrType") <> Nothing Then
                strToolBarType = ViewState("ScrType")
            ElseIf blnHasChildPage = True Then
                strToolBarType = "Y"
            Else
                strToolBarType = "N"
            End If
            ' The chosen type is also kept in HdnScrType for later postbacks.
            HdnScrType.Value = Trim(strToolBarType)
            strscript = "<SCRIPT language='javascript'>objTB.Build('" & Trim(strToolBarType) & "');objTB.fnChangeTBBtn('" & Trim(strToolBarType) & "');</SCRIPT>"
            RegisterStartupScript("ChangeToPreTBAction", strscript)
        Catch
            Throw
        End Try
    End Sub

    Private Sub SetFocus(ByVal ctrl As String) ''Function to focus control when coming from code behind page
        Try
            Dim strscript As String
            ' The control id is placed straight into the script text, and the "focus" key is the
            ' one ProcClearAction checks before setting its own focus.
            strscript = "<SCRIPT language='javascript'>document.getElementById('" + ctrl + "').focus() </SCRIPT>"
            RegisterStartupScript("focus", strscript)
        Catch
            Throw
        End Try
    End Sub

    '----- Procedure to Register Startup Script for starting the calling Task from JS
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Try
            Dim strscript As String
            ' strTaskGroup is placed as raw script inside the tag, so it must already be valid
            ' JavaScript; IsFromPB only picks which registration key is used.
            strscript = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"
            If IsFromPB = False Then
                RegisterStartupScript("OMTask", strscript)
            Else
                RegisterStartupScript("DefaultOMTask", strscript)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Every TBLOMTASK row is kept, but its seven control-setting columns are set to empty strings;
    ''' the row count does not change, and a dataset without that table fails on the first access.
    ''' </summary>
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Try
            'Loop For Clearing the dataset values
            For intcount As Integer = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                With dsFlds.Tables("TBLOMTASK").Rows(intcount)
                    .Item("CTLID") = ""
                    .Item("ENABLE") = ""
                    .Item("VISIBLE") = ""
                    .Item("READONLY") = ""
                    .Item("ROWHIDE") = ""
                    .Item("CLEARCTL") = ""
                    .Item("FOCUSTOCTRL") = ""
                End With
            Next intcount  ' ''End of Loop
        Catch
            Throw
        End Try
    End Sub

    'Assigning of Captions to Controls in Screen
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal DView As DataView)
        Try

            Dim XmlNodeList As XmlNodeList
            Dim XmlNode As XmlNode
            Dim strXPath As String
            ' The value at hidden position 1 is used only for its length, as the prefix to cut
            ' from each view row's Name.
            Dim strTrimmedCtlName As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim intStartPos As Integer

            For intRowCount As Integer = 0 To DView.Count - 1

                intStartPos = strTrimmedCtlName.Length

                ' Mid skips the prefix and one separator character; e.g. a prefix of length 3 and
                ' Name "ABC_TaskId" give "TaskId", which is matched against PageCtlName under
                ' DETAIL/Table.
                strXPath = "DETAIL/Table[PageCtlName='" & Mid(DView.Item(intRowCount)("Name"), intStartPos + 2) & "']/PageCtlName"

                XmlNode = xmlDoc.SelectSingleNode(strXPath)

                If Not IsNothing(XmlNode) Then

                    XmlNodeList = XmlNode.ParentNode.SelectNodes("PageCtlCaption")

                    ' Only the first PageCtlCaption beside the matched name takes the row's Value;
                    ' rows without a matching node leave the document unchanged.
                    If XmlNodeList.Count > 0 Then
                        XmlNodeList.Item(0).InnerText = DView.Item(intRowCount)("Value")
                    End If

                End If

            Next
        Catch

            Throw
        End Try


    End Sub

    'Assign Value To Caption
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As XmlDocument)
        Try

            Dim StrScrId As String
            ' Resource keys are the value at hidden position 1 plus "_" and the field suffix, e.g.
            ' "_TaskName" for the task name label.
            StrScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            '---- Get Captions Of Fields In Entity Section
            LTXTPGCaption.Text = FnAsgnCaptn(xmlDoc, "Task Entity Details", "PGCaption", objTdll.FNReadResource(StrScrId & "_PGCaption", strlang, "CAPTION"))
            LCHKOptionalPrm.Text = FnAsgnCaptn(xmlDoc, "Optional Parameter", "OptionalPrm", objTdll.FNReadResource(StrScrId & "_OptionalPrm", strlang, "CAPTION"))
            LCHKOutputPrm.Text = FnAsgnCaptn(xmlDoc, "Output Parameter", "OutputPrm", objTdll.FNReadResource(StrScrId & "_OutputPrm", strlang, "CAPTION"))
            LTXTCompNameSpace.Text = FnAsgnCaptn(xmlDoc, "Namespace Name", "CompNameSpace", objTdll.FNReadResource(StrScrId & "_CompNameSpace", strlang, "CAPTION"))
            LCBOCompFnRtnType.Text = FnAsgnCaptn(xmlDoc, "Function Return Type", "CompFnRtnType", objTdll.FNReadResource(StrScrId & "_CompFnRtnType", strlang, "CAPTION"))
            LCBOPrmType.Text = FnAsgnCaptn(xmlDoc, "Parameter Type", "PrmType", objTdll.FNReadResource(StrScrId & "_PrmType", strlang, "CAPTION"))
            LCBOBasedOn.Text = FnAsgnCaptn(xmlDoc, "Based On", "BasedOn", objTdll.FNReadResource(StrScrId & "_BasedOn", strlang, "CAPTION"))
            LTXTPrmName.Text = FnAsgnCaptn(xmlDoc, "Parameter Name", "PrmName", objTdll.FNReadResource(StrScrId & "_PrmName", strlang, "CAPTION"))
            LTXTCompClass.Text = FnAsgnCaptn(xmlDoc, "Class Name", "CompClass", objTdll.FNReadResource(StrScrId & "_CompClass", strlang, "CAPTION"))
            LTXTCompFnName.Text = FnAsgnCaptn(xmlDoc, "Function Name", "CompFnName", objTdll.FNReadResource(StrScrId & "_CompFnName", strlang, "CAPTION"))
            LTXTPath.Text = FnAsgnCaptn(xmlDoc, "Component Path", "Path", objTdll.FNReadResource(StrScrId & "_Path", strlang, "CAPTION"))
            LTXTCompName.Text = FnAsgnCaptn(xmlDoc, "Component Name", "CompName", objTdll.FNReadResource(StrScrId & "_CompName", strlang, "CAPTION"))
            LTXTQryTxt.Text = FnAsgnCaptn(xmlDoc, "SP Name", "QryTxt", objTdll.FNReadResource(StrScrId & "_QryTxt", strlang, "CAPTION"))
            LTXTTaskId.Text = FnAsgnCaptn(xmlDoc, "Task Id", "TaskId", objTdll.FNReadResource(StrScrId & "_TaskId", strlang, "CAPTION"))
            LTXTTaskName.Text = FnAsgnCaptn(xmlDoc, "Task Name", "TaskName", objTdll.FNReadResource(StrScrId & "_TaskName", strlang, "CAPTION"))
            LCBOTaskType.Text = FnAsgnCaptn(xmlDoc, "Task Type", "TaskType", objTdll.FNReadResource(StrScrId & "_TaskType", strlang, "CAPTION"))

        Catch

            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Handles "G", "H" and "U" toolbar codes the same way and returns no value. From a view page
    ''' (operation tag "V") it records the call, sets the tag and redirects to the add page;
    ''' otherwise it sets the tag, runs the matching retrieval in place and then stores the results.
    ''' </summary>
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            Dim StrMenuId, StrScrId, StrMnuPath As String
            Dim strAcr As String
            StrMenuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            StrScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            StrMnuPath = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            strAcr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            If ToolTxt.Value.Trim = "G" Then

                ' The audit row is written only when the call does not come from the message page,
                ' so one action is not logged twice; the action names are "GetDraft", "History"
                ' and "GetUnauthorised".
                If blnFrmShowMsg = False Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                End If

                If FnRtnColValue("evOprtnTag") = "V" Then
                    ' Session.Add overwrites an existing entry, so e.g. screen "S1" keeps only the
                    ' latest code under "S1CALLED".
                    Session.Add(StrScrId & "CALLED", "G")
                    FnChangeColValues("evOprtnTag", "G")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()

                    If IsChildPage = True Then
                        Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & StrMenuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & StrMenuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "", False)
                    End If

                Else
                    FnChangeColValues("evOprtnTag", "G")
                    ' Storage is refreshed after the draft retrieval, so the session holds the
                    ' retrieved values.
                    ProcGetDraftAction()        'call procedure for get draft

                    AsgnEntColintoStorage()                                 'assigning entity controls into session storage.
                    AsgnDsfldsintoSession()                                 'assigning dataset values into Session storage.
                End If
            ElseIf ToolTxt.Value.Trim = "H" Then

                If blnFrmShowMsg = False Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                End If

                ' History follows the same view-page check and redirect pattern as get draft.
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrScrId & "CALLED", "H")
                    FnChangeColValues("evOprtnTag", "H")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage = True Then
                        Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & StrMenuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & StrMenuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "", False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "H")
                    ProcGetHistoryAction()
                    AsgnEntColintoStorage()                                 'assigning entity controls into session storage.
                    AsgnDsfldsintoSession()                                 'assigning dataset values into Session storage.
                End If
            ElseIf ToolTxt.Value.Trim = "U" Then
                If blnFrmShowMsg = False Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                End If

                ' Unauthorised records follow the same pattern, with "U" as the stored code and
                ' operation tag.
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrScrId & "CALLED", "U")
                    FnChangeColValues("evOprtnTag", "U")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage = True Then
                        Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & StrMenuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & StrMenuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "", False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "U")
                    ProcGetUnauthorised()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            End If

        Catch
            Throw
        End Try

    End Function


End Class
End Namespace
