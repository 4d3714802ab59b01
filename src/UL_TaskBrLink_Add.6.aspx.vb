' Runs the toolbar actions of a data-entry page: execute, delete, cancel, clear, edit, add, view,
' opening the main page, get draft, history, unauthorised, and a jump to another screen. Most
' actions load values through a helper, then refill controls from the dataset, set flags and show
' or enable fields. The pipe-separated hidden field HdnPageQryStrVal is read by position: 1 is the
' module, 2 the screen, 3 the menu path and 4 the ACR value. The ViewState flags ClrKeyFlds and
' ClrNonKeyFlds are set by cancel, edit, add and view, and ProcClearAction reads them later to
' decide which controls to wipe. Session keys built from a screen id plus "CALLED" or
' "PrntTlBarAXN" carry state to the page that is opened next.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Xml
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports System.Web.Configuration
Imports Ajax = System.Web.UI
Imports TTSelector
Imports TTDataAccess.TTConnectionManager.TTCMConnection
Imports TTDataAccess.TTCMDataSet.TTCMDataTable
Imports TTDataAccess.TTCMDataSet
Imports TTDataAccess.TTCMDataTable
Imports TTDataAccess.TTCMDataReader
Imports TTDataAccess
Imports TTtext.TTEXT
Imports WELNONOFRW.FRW
Imports OM_FAS.SerializationOM
Imports DAL_FAS.DALBSTaskBrLink
Imports DAL_FAS.FRW
Imports TTDateWeb.DateWeb
Imports WELNONOFRW.EncrDecr
Imports OM_FAS.OMBSTaskBrLink
Imports DAL_FAS
Imports OM_FAS


Namespace WELNONO
Partial Public Class UL_TaskBrLink_Add
    Inherits System.Web.UI.Page

#Region "Page Level Action Methods"

    ''' <summary>
    ''' Calls FnExecuteValues and treats "-1" as the success result: it sets HdnErrMsgTxt to "-1"
    ''' and shows message "E" with True. Any other result shows the message keyed by the trimmed
    ''' toolbar action with False, and nothing else happens.
    ''' </summary>
    Private Sub ProcExecuteAction()
        Try
            Dim strTmpErrString As Object

            strTmpErrString = FnExecuteValues()
            If strTmpErrString <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            Else
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("E", True)
            End If
        Catch
            ' Each Catch here rethrows the exception unchanged, so errors reach the caller with
            ' their original stack.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Same result check as ProcExecuteAction, but on success the controls are refilled from the
    ''' dataset before message "N" is shown.
    ''' </summary>
    Private Sub ProcDeleteAction()
        Try
            Dim strTmpErrString As Object

            strTmpErrString = FnDeleteValues()
            If strTmpErrString <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            Else
                FnRetriveFromDs()
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("N", True)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Puts the page back in its starting state: status labels and their columns are blanked, Xml2
    ''' is hidden, and both clear flags are set to True so the next ProcClearAction wipes key and
    ''' non-key controls.
    ''' </summary>
    Private Sub ProcCancelAction()
        Try
            ' Controls on the parent frame are cleared only when this page is not hosted as a
            ' child.
            If IsChildPage = False Then
                FnClearParentFrmCtls()
                FnClearParentFrmKeyCtls()
            End If
            sbRecStatus.InnerText = ""
            sbRecModifiedStatus.InnerText = ""
            sbModifiedBy.InnerText = ""
            sbModifiedDate.InnerText = ""

            ' The columns are blanked as well as the labels, so later reads such as the
            ' evRecModifiedStatus check in ProcEditAction don't see the old record.
            FnChangeColValues("evRecStatus", "", False)
            FnChangeColValues("evRecModifiedStatus", "", False)
            FnChangeColValues("evModifiedBy", "", False)
            FnChangeColValues("evModifiedDate", "", False)

            Xml2.Visible = False

            'Remove the Action from the Session while CancelAction. So that on Back the Add Page will not come.
            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            ViewState("FocusToCtrl") = Nothing
            ' The key is the screen id (position 2) plus "PrntTlBarAXN", the same pattern FnGetIt
            ' uses when it sets the mode for a target screen.
            Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN") = Nothing
            ViewState("OMTaskGroup") = ViewState("DefaultOMTask")

            ' If no default task group was stored, no task script is registered.
            If ViewState("OMTaskGroup") <> Nothing Then
                ' Passing True registers under the key "DefaultOMTask" instead of "OMTask", so
                ' both task scripts can appear in one response. RegisterStartupScript ignores a
                ' second script with the same key.
                ProcRegStartOMTask(ViewState("OMTaskGroup"), True)
            End If

            FnChangeColValues("evTaskName", "", False)
            FnClearCtls()
            FnClearDataset()
            FnClearKeyCtls()
            FnShowNonKeyFlds(False, True)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Reads the flags left by cancel, edit, add or view. Key controls are cleared only when
    ''' ClrKeyFlds is True and non-key controls only when ClrNonKeyFlds is True. The dataset is
    ''' cleared every time.
    ''' </summary>
    Private Sub ProcClearAction()
        Try
            If ViewState("ClrKeyFlds") = True Then
                'Clear all key ctrls
                FnClearKeyCtls()
                If IsChildPage = False Then
                    FnClearParentFrmKeyCtls()
                End If
                ' Focus moves only if no script is already registered under "focus", for example
                ' by SetFocus, so an earlier focus request keeps priority.
                If IsStartupScriptRegistered("focus") = False Then
                    FnFocusToFirstKCtl()
                End If
            End If

            If ViewState("ClrNonKeyFlds") = True Then
                'Clear all non key ctrls

                FnClearCtls()
                If IsChildPage = False Then
                    FnClearParentFrmCtls()
                End If
                If IsStartupScriptRegistered("focus") = False Then
                    FnFocusToFirstCtl()
                End If
            End If
            FnClearDataset()
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Loads the record through FnRetValues and stops with a message on any result other than "-1".
    ''' Both flags are then set to False, so a later clear keeps every field.
    ''' </summary>
    Private Sub ProcEditAction()
        Try
            Dim strTmpErrString As Object
            strTmpErrString = FnRetValues()
            If strTmpErrString <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            End If
            ' When the record is marked modified, "#D|Y" is added to the toolbar action for the
            ' client. For example, action "E" becomes "E#D|Y".
            If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                HdnDynTlBrChange.Value = ToolTxt.Value + "#D|Y"
            End If
            FnRetriveFromDs()
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Works like edit, but clears the non-key controls before refilling from the dataset. It sets
    ''' ClrNonKeyFlds to True, so a later clear removes non-key entries and keeps the key fields.
    ''' </summary>
    Private Sub ProcAddAction()
        Try
            Dim strTmpErrString As Object
            strTmpErrString = FnRetValues()
            If strTmpErrString <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            End If
            If IsChildPage = False Then
                FnClearParentFrmCtls()
            End If
            FnClearCtls()
            FnRetriveFromDs()
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = True

            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Loads values and, on "-1", saves column and dataset state, sets DoLdCMenu to "Y" and
    ''' redirects to StrOpenPageName. On failure, DoLdCMenu is "N" and there is no redirect.
    ''' </summary>
    Private Sub ProcMainPgOpenAction()
        Dim ModuleId As String
        Dim ScrId As String
        Dim StrMnuPath As String
        Dim ScrAcr As String
        Dim skipForm As Object

        Try

            ModuleId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            ScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            StrMnuPath = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            ScrAcr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            skipForm = FnRetValues()
            If skipForm <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                ViewState("DoLdCMenu") = "N"
                Exit Sub
            End If
            ' State is saved only on the success path, before the redirect is issued.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()

            ViewState("DoLdCMenu") = "Y"

            If IsChildPage Then
                ' Example target: StrOpenPageName?ACR=a&MID=m&SCR=s&MPT=p&CHILD=YES. Passing False
                ' to Redirect lets the rest of the request run instead of ending it.
                Response.Redirect(StrOpenPageName & "?ACR=" & ScrAcr & "&MID=" & ModuleId & "&SCR=" & ScrId & "&MPT=" & StrMnuPath & "&CHILD=YES", False)
            Else
                Response.Redirect(StrOpenPageName & "?ACR=" & ScrAcr & "&MID=" & ModuleId & "&SCR=" & ScrId & "&MPT=" & StrMnuPath, False)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Switches to view mode: sets ToolTxt to "V", rebuilds the client toolbar and refills the
    ''' fields. Controls and sub-controls are disabled while the buttons stay enabled, and both
    ''' clear flags are False.
    ''' </summary>
    Private Sub ProcViewPgOpenAction()
        Try

            ToolTxt.Value = "V"
            FnChangeToPreTBAction()
            FnRetriveFromDs()
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True, False)
            FnEnableCtls(False)
            FnEnableSubCtls(False)
            FnEnableBtnCtls(True)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Chooses the screen type: ViewState("ScrType") when it is set, else "Y" when the page has a
    ''' child page, else "N". The choice is stored in HdnScrType and passed to objTB.Build and
    ''' objTB.fnChangeTBBtn in a startup script.
    ''' </summary>
    Private Sub FnChangeToPreTBAction()
        Try
            Dim strScript As String
            Dim ScrType As String
            If ViewState("ScrType") <> Nothing Then
                ScrType = ViewState("ScrType")
            ElseIf blnHasChildPage Then
                ScrType = "Y"
            Else
                ScrType = "N"
            End If
            HdnScrType.Value = Trim(ScrType)

            strScript = "<SCRIPT language='javascript'>objTB.Build('" & Trim(ScrType) & "');objTB.fnChangeTBBtn('" & Trim(ScrType) & "');</" & "SCRIPT>"
            Me.RegisterStartupScript("ChangeToPreTBAction", strScript)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Registers under the key "focus", which ProcClearAction checks. A later SetFocus in the same
    ''' request is ignored because the key is already used.
    ''' </summary>
    Private Sub SetFocus(ctrl As String)
        Try
            Dim scriptString As String
            scriptString = "<SCRIPT language='javascript'>document.getElementById('" + ctrl + "').focus() </SCRIPT>"
            RegisterStartupScript("focus", scriptString)
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' strTaskGroup is placed as the script body exactly as given, so it must already be valid
    ''' JavaScript.
    ''' </summary>
    Private Sub ProcRegStartOMTask(strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Try
            Dim scriptString As String
            scriptString = "<SCRIPT language='javascript'>" + strTaskGroup + "</SCRIPT>"
            If IsFromPB = False Then
                Me.RegisterStartupScript("OMTask", scriptString)
            Else
                Me.RegisterStartupScript("DefaultOMTask", scriptString)
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Blanks seven control columns in every row of TBLOMTASK but keeps the rows. If the table is
    ''' missing, Tables returns Nothing and the loop throws a NullReferenceException.
    ''' </summary>
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Try
            Dim Cnt As Integer

            For Cnt = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1 Step 1
                With dsFlds.Tables("TBLOMTASK").Rows(Cnt)
                    .Item("CTLID") = ""
                    .Item("ENABLE") = ""
                    .Item("VISIBLE") = ""
                    .Item("READONLY") = ""
                    .Item("ROWHIDE") = ""
                    .Item("CLEARCTL") = ""
                    .Item("FOCUSTOCTRL") = ""
                End With
            Next
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' For each view row, removes the module prefix plus one separator from Name, finds the
    ''' matching PageCtlName under DETAIL/Table, and writes the row's Value into the first sibling
    ''' PageCtlCaption. Rows with no match are skipped.
    ''' </summary>
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal DView As Data.DataView)
        Dim strPrefix As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
        Try
            Dim Cnt As Integer

            For Cnt = 0 To DView.Count - 1 Step 1
                Dim ctrlPGCtlName As String
                ' Example: prefix "M01" and Name "M01_TaskId" give Mid from position 5, which is
                ' "TaskId".
                ctrlPGCtlName = "DETAIL/Table[PageCtlName='" & Mid(DView(Cnt)("Name"), strPrefix.Length + 2) & "']/PageCtlName"
                Dim xmlElement As XmlNode
                xmlElement = xmlDoc.SelectSingleNode(ctrlPGCtlName)
                If Not IsNothing(xmlElement) Then
                    Dim xElCapt As XmlNodeList
                    xElCapt = xmlElement.ParentNode.SelectNodes("PageCtlCaption")
                    If xElCapt.Count > 0 Then
                        xElCapt.Item(0).InnerText = DView(Cnt)("Value")
                    End If
                End If
            Next
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' For each label, passes FnAsgnCaptn the document, an English default, a key suffix, and the
    ''' resource text read for ModuleId_suffix in strlang.
    ''' </summary>
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As XmlDocument)
        Try
            Dim ModuleId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)

            LTXTPGCaption.Text = FnAsgnCaptn(xmlDoc, "Task Branch Link", "PGCaption", objTdll.FNReadResource(ModuleId & "_PGCaption", strlang, "CAPTION"))
            LTTNPredec.Text = FnAsgnCaptn(xmlDoc, "Predecessor", "Predec", objTdll.FNReadResource(ModuleId & "_Predec", strlang, "CAPTION"))
            LTTNSuccess.Text = FnAsgnCaptn(xmlDoc, "Successor", "Success", objTdll.FNReadResource(ModuleId & "_Success", strlang, "CAPTION"))
            LCBOExecTime.Text = FnAsgnCaptn(xmlDoc, "Execute Time", "ExecTime", objTdll.FNReadResource(ModuleId & "_ExecTime", strlang, "CAPTION"))
            LTXTPurpose.Text = FnAsgnCaptn(xmlDoc, "Purpose", "Purpose", objTdll.FNReadResource(ModuleId & "_Purpose", strlang, "CAPTION"))
            LTTDEndDt_TEXT.Text = FnAsgnCaptn(xmlDoc, "End Date", "EndDt", objTdll.FNReadResource(ModuleId & "_EndDt", strlang, "CAPTION"))
            LTTNSeqNo.Text = FnAsgnCaptn(xmlDoc, "Seq.No", "SeqNo", objTdll.FNReadResource(ModuleId & "_SeqNo", strlang, "CAPTION"))
            LBTNFrequency.Text = FnAsgnCaptn(xmlDoc, "Frequency", "Frequency", objTdll.FNReadResource(ModuleId & "_Frequency", strlang, "CAPTION"))
            LTXTBrId.Text = FnAsgnCaptn(xmlDoc, "Branch Id", "BrId", objTdll.FNReadResource(ModuleId & "_BrId", strlang, "CAPTION"))
            LTXTTaskId.Text = FnAsgnCaptn(xmlDoc, "Task Id", "TaskId", objTdll.FNReadResource(ModuleId & "_TaskId", strlang, "CAPTION"))
            LTTDStartDt_TEXT.Text = FnAsgnCaptn(xmlDoc, "Start Date", "StartDt", objTdll.FNReadResource(ModuleId & "_StartDt", strlang, "CAPTION"))


        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Handles toolbar actions G, H and U the same way: it writes an audit entry unless called from
    ''' the message page. In view mode (evOprtnTag "V"), it saves state and redirects to
    ''' StrAddPageName. Otherwise it runs the action in place and then saves.
    ''' </summary>
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            Dim ModuleId As String
            Dim ScrId As String
            Dim StrMnuPath As String
            Dim ScrAcr As String

            ModuleId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            ScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            StrMnuPath = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            ScrAcr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)


            If ToolTxt.Value.Trim() = "G" Then
                'For TransAudit Trial
                If (blnFrmShowMsg = False) Then
                    ' The audit date is today's date formatted with Global_asax.DateFormat, and
                    ' the last argument names the action.
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    ' The action letter stored under the screen id plus "CALLED" is set before the
                    ' tag changes and before the redirect.
                    Session.Add(ScrId & "CALLED", "G")
                    FnChangeColValues("evOprtnTag", "G", False)
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName & "?ACR=" & ScrAcr & "&MID=" & ModuleId & "&SCR=" & ScrId & "&MPT=" & StrMnuPath & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & ScrAcr & "&MID=" & ModuleId & "&SCR=" & ScrId & "&MPT=" & StrMnuPath, False)
                    End If

                Else
                    FnChangeColValues("evOprtnTag", "G", False)
                    ' The draft action runs before the save, so the stored state includes its
                    ' results.
                    ProcGetDraftAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim() = "H" Then
                'For TransAudit Trial
                If (blnFrmShowMsg = False) Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(ScrId & "CALLED", "H")
                    FnChangeColValues("evOprtnTag", "H", False)
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName & "?ACR=" & ScrAcr & "&MID=" & ModuleId & "&SCR=" & ScrId & "&MPT=" & StrMnuPath & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & ScrAcr & "&MID=" & ModuleId & "&SCR=" & ScrId & "&MPT=" & StrMnuPath, False)
                    End If

                Else
                    FnChangeColValues("evOprtnTag", "H", False)
                    ProcGetHistoryAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim() = "U" Then
                'For TransAudit Trial
                If (blnFrmShowMsg = False) Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(ScrId & "CALLED", "U")
                    FnChangeColValues("evOprtnTag", "U", False)
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName & "?ACR=" & ScrAcr & "&MID=" & ModuleId & "&SCR=" & ScrId & "&MPT=" & StrMnuPath & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & ScrAcr & "&MID=" & ModuleId & "&SCR=" & ScrId & "&MPT=" & StrMnuPath, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "U", False)
                    ProcGetUnauthorised()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Looks up the screen typed in txtGetIt, upper-cased, for the current screen, user and job
    ''' role. If the lookup returns Nothing, focus goes back to the box. If HasValues is -1, the
    ''' page opens the target screen.
    ''' </summary>
    Private Function FnGetIt()
        Try
            Dim strModifiedCtlTxt As String
            ' If the form has no txtGetIt field, Request.Form returns Nothing and ToUpper throws.
            strModifiedCtlTxt = Request.Form("txtGetIt").ToUpper()
            Dim aColMenuDets As New Collection
            aColMenuDets = objUIFunctions.FnGetItCommon(strModifiedCtlTxt, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Session("evUsrId"), Session("evJobRole"))
            If IsNothing(aColMenuDets) Then
                SetFocus("txtGetIt")
                Exit Function
            End If
            ' BtnTriggered is set for any non-Nothing lookup, even when HasValues is not -1.
            Session("BtnTriggered") = "btnGetIt"
            If aColMenuDets.Item("HasValues") = -1 Then
                Dim CToPStr As String
                CToPStr = HdnPageQryStrVal.Value
                ' The hidden field is rewritten to the target's module|screen|path|rights, for
                ' example "M1|S2|P|R", so the position-based reads match the target screen.
                HdnPageQryStrVal.Value = aColMenuDets.Item("MnuId") + "|"
                HdnPageQryStrVal.Value += aColMenuDets.Item("ScreenId") + "|"
                HdnPageQryStrVal.Value += aColMenuDets.Item("MenuPath") + "|"
                HdnPageQryStrVal.Value += aColMenuDets.Item("AccessRights")
                ' Builds acronym, type, mode and key fields joined by StrSeperator. For example,
                ' with separator "~" the value is "A~EV~M~K".
                Session.Item(aColMenuDets.Item("ScreenId") & "CALLED") = aColMenuDets.Item("ScrAcronym") + StrSeperator
                Session.Item(aColMenuDets.Item("ScreenId") & "CALLED") += aColMenuDets.Item("ScrType") + StrSeperator
                Session.Item(aColMenuDets.Item("ScreenId") & "CALLED") += aColMenuDets.Item("Mode") + StrSeperator
                Session.Item(aColMenuDets.Item("ScreenId") & "CALLED") += aColMenuDets.Item("KeyFields")
                Session.Item(aColMenuDets.Item("ScreenId") & "PrntTlBarAXN") = aColMenuDets.Item("Mode")


                ' When SplitLength is more than 1, types EV and N register PageType as a startup
                ' script under "OpenNewWindow", and EV also sets evScrType. Other types, and any
                ' SplitLength of 1 or less, redirect to PageType as a URL.
                If aColMenuDets.Item("SplitLength") > 1 Then
                    Select Case UCase(aColMenuDets.Item("ScrType"))
                        Case "EV"
                            Session.Item("evScrType") = "EV"
                            Me.RegisterStartupScript("OpenNewWindow", aColMenuDets.Item("PageType"))
                        Case "N"
                            Me.RegisterStartupScript("OpenNewWindow", aColMenuDets.Item("PageType"))
                        Case Else
                            Response.Redirect(aColMenuDets.Item("PageType"), False)
                    End Select
                Else
                    Response.Redirect(aColMenuDets.Item("PageType"), False)
                End If
                ' Restored after the redirect call, which doesn't stop the request because it was
                ' given False, so this page keeps its own screen values.
                HdnPageQryStrVal.Value = CToPStr
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

End Class
End Namespace
