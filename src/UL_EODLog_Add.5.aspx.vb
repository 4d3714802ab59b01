' Code-behind for the EOD Log add screen, handling the task toolbar actions (cancel, clear, edit,
' add, open, view) and the draft, history and unauthorised modes, as well as quick "get it"
' navigation to other screens and the loading of field captions. The hidden field HdnPageQryStrVal
' holds module ID, screen ID, menu path and access rights as positions 1 to 4, which FnGetIt
' writes joined by "|" and the other methods read back through FnRetPageHdnVal. The ViewState
' flags ClrKeyFlds and ClrNonKeyFlds are set by cancel, edit, add and view, and decide what a
' later ProcClearAction wipes. Screen state that moves between pages lives in the ColnEntVar array
' of keyed collections and in Session entries named after the screen ID, and it is saved by
' AsgnEntColintoStorage and AsgnDsfldsintoSession before any redirect.
Imports System.Web.UI
Imports System.Web.UI.Page
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Xml
Imports System.Web.Services
Imports System.Web.Script.Services
Imports System.Web.Script.Serialization
Imports System.Web.Configuration
Imports System.Security.Cryptography

Namespace WELNONO
Partial Public Class UL_EODLog_Add
    Inherits System.Web.UI.Page

    'TASK BUTTON BAR ACTIONS : START
    Private Sub ProcCancelAction()
        ' Returns the screen to its empty key-entry state, then sets both clear flags to True so
        ' that the next ProcClearAction wipes key and non-key fields alike.
        Try
            If IsChildPage = False Then
                FnClearParentFrmCtls()
                FnClearParentFrmKeyCtls()
            End If
            sbRecStatus.InnerText = ""
            sbRecModifiedStatus.InnerText = ""
            sbModifiedBy.InnerText = ""
            sbModifiedDate.InnerText = ""
            FnChangeColValues("evRecStatus", "")
            FnChangeColValues("evRecModifiedStatus", "")
            FnChangeColValues("evModifiedBy", "")
            FnChangeColValues("evModifiedDate", "")
            Xml2.Visible = False
            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            ViewState("FocusToCtrl") = Nothing
            ' Drops the parent toolbar mode that FnGetIt stores under the screen ID, so a
            ' cancelled screen does not reopen in that mode.
            Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN") = Nothing
            ' Restores the default OM task and registers it under the "DefaultOMTask" script key
            ' (IsFromPB True), so it does not collide with a task script registered as "OMTask" in
            ' the same response.
            ViewState("OMTaskGroup") = ViewState("DefaultOMTask")
            If ViewState("OMTaskGroup") <> Nothing Then ProcRegStartOMTask(ViewState("OMTaskGroup").ToString, True)
            FnChangeColValues("evTaskName", "")
            FnClearCtls()
            FnClearDataset()
            FnClearKeyCtls()
            FnShowNonKeyFlds(False)
        Catch
            Throw
        End Try
    End Sub
    Private Sub ProcClearAction()
        ' Which parts are cleared depends on the flags left by the last action; for example, after
        ' an edit both are False and only the dataset is cleared.
        Try
            If ViewState("ClrKeyFlds") = True Then
                FnClearKeyCtls()
                If IsChildPage = False Then FnClearParentFrmKeyCtls()
                ' RegisterStartupScript keeps only the first script for a given key, so a focus
                ' script that is already registered is left in place.
                If IsStartupScriptRegistered("focus") = False Then FnFocusToFirstKCtl()
            End If
            If ViewState("ClrNonKeyFlds") = True Then
                FnClearCtls()
                If IsChildPage = False Then FnClearParentFrmCtls()
                If IsStartupScriptRegistered("focus") = False Then FnFocusToFirstCtl()
            End If
            FnClearDataset()
        Catch
            Throw
        End Try
    End Sub
    Private Sub ProcEditAction()
        ' Loads the record for editing; the non-key clear flag stays False, so a later Clear keeps
        ' the loaded non-key values.
        Try
            Dim Result As Object = FnRetValues()
            ' Any result other than "-1" is treated as a message and goes to the message page,
            ' using the current toolbar code.
            If Result <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim())
            Else
                ' When the record status is "Y", the client is told to change its toolbar, e.g.
                ' toolbar code "E" becomes "E#D|Y".
                If FnRtnColValue("evRecModifiedStatus") = "Y" Then HdnDynTlBrChange.Value = ToolTxt.Value & "#D|Y"
                FnRetriveFromDs()
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(True)
                FnEnableBtnCtls(True)
            End If
        Catch
            Throw
        End Try
    End Sub
    Private Sub ProcAddAction()
        Try
            ' Works like edit, but non-key controls are emptied before the dataset is loaded and
            ' ClrNonKeyFlds is True, so a later Clear keeps only the key fields.
            Dim Result As Object = FnRetValues()
            If Result <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim())
            Else
                If IsChildPage = False Then FnClearParentFrmCtls()
                FnClearCtls()
                FnRetriveFromDs()
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = True
                FnShowNonKeyFlds(True)
                FnEnableBtnCtls(True)
            End If
        Catch
            Throw
        End Try
    End Sub
    Private Sub ProcMainPgOpenAction()
        ' Saves the screen state, then redirects to the open page carrying the four hidden-field
        ' values as ACR, MID, SCR and MPT, and adds CHILD=YES for child pages.
        Try
            Dim ModuleID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim ScreenID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim StrMnuPath As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim StrAcr As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            Dim Result As Object = FnRetValues()
            If Result <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim())
                ViewState("DoLdCMenu") = "N"
            Else
                AsgnEntColintoStorage()
                AsgnDsfldsintoSession()
                ' DoLdCMenu records whether the context menu should load: "N" after a failed
                ' lookup, "Y" before a redirect.
                ViewState("DoLdCMenu") = "Y"
                If IsChildPage = True Then
                    ' With False as the second argument, the response is not ended and no
                    ' ThreadAbortException is raised, so execution continues past the redirect.
                    Response.Redirect(StrOpenPageName & "?ACR=" & StrAcr & "&MID=" & ModuleID & "&SCR=" & ScreenID & "&MPT=" & _
                                   StrMnuPath & "&CHILD=YES", False)
                Else
                    Response.Redirect(StrOpenPageName & "?ACR=" & StrAcr & "&MID=" & ModuleID & "&SCR=" & ScreenID & "&MPT=" & _
                                   StrMnuPath, False)
                End If
            End If
        Catch
            Throw
        End Try
    End Sub
    Private Sub ProcViewPgOpenAction()
        ' ToolTxt is set to "V" first so that the toolbar script and the later steps run in view
        ' mode; fields are shown but disabled, while the buttons remain enabled.
        Try
            ToolTxt.Value = "V"
            FnChangeToPreTBAction()
            FnRetriveFromDs()
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True, False) 'False : tocheck visible property for non key fields
            FnEnableCtls(False)
            FnEnableSubCtls(False)
            FnEnableBtnCtls(True)
        Catch
            Throw
        End Try
    End Sub
    'TASK BUTTON BAR ACTIONS : END

    Private Sub FnChangeToPreTBAction()
        ' Picks the screen type, ViewState "ScrType" if it is set, otherwise "Y" or "N" depending
        ' on whether the page has a child page, and passes it both to HdnScrType and to the client
        ' toolbar's Build and fnChangeTBBtn calls.
        Try
            Dim StrAutoLoadCMenu As String
            Dim strVal As String
            If ViewState("ScrType") <> Nothing Then
                strVal = ViewState("ScrType")
            Else
                If blnHasChildPage = True Then
                    strVal = "Y"
                Else
                    strVal = "N"
                End If
            End If
            HdnScrType.Value = Trim(strVal)
            StrAutoLoadCMenu = "<SCRIPT language='javascript'>objTB.Build('" & Trim(strVal) & "');objTB.fnChangeTBBtn('" & Trim(strVal) & "');" & "</SCRIPT>"
            RegisterStartupScript("ChangeToPreTBAction", StrAutoLoadCMenu)
        Catch
            Throw
        End Try
    End Sub
    Private Sub SetFocus(ByVal ctrl As String)
        Try
            ' The control ID is inserted as is into the script; every focus request shares the key
            ' "focus", so only the first one in a response takes effect.
            Dim FocusStr As String = "<SCRIPT language='javascript'>document.getElementById('" & ctrl & "').focus() </SCRIPT>"
            RegisterStartupScript("focus", FocusStr)
        Catch
            Throw
        End Try
    End Sub
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        ' strTaskGroup is raw JavaScript, which is wrapped in script tags; the key depends on
        ' IsFromPB, so the default task and a regular task can both be emitted in one response.
        Try
            Dim StrAutoLoadOMTask As String = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"
            If IsFromPB = False Then RegisterStartupScript("OMTask", StrAutoLoadOMTask) Else RegisterStartupScript("DefaultOMTask", StrAutoLoadOMTask)
        Catch
            Throw
        End Try
    End Sub
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Try
            Dim intLoop As Integer
            ' Blanks the seven control-state columns of every TBLOMTASK row while keeping the rows
            ' themselves, so the table structure stays intact for reuse.
            For intLoop = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                With dsFlds.Tables("TBLOMTASK").Rows(intLoop)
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
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal DView As DataView)
        ' The module ID from position 1 of the hidden field is the prefix stripped from each view
        ' row's control name.
        Dim strPrntCtl As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
        Try
            Dim xmlNodes As XmlNodeList
            Dim xmlNode As XmlNode
            Dim strPath As String
            Dim i As Integer
            For i = 0 To DView.Count - 1
                ' Mid is 1-based and also skips the one-character separator; e.g. with prefix
                ' "M01" (length 3), name "M01_BrId" gives Mid(name, 5) = "BrId".
                strPath = "DETAIL/Table[PageCtlName='" & Mid(DView(i).Item("Name"), strPrntCtl.Length + 2) & "']/PageCtlName"
                xmlNode = xmlDoc.SelectSingleNode(strPath)
                If Not IsNothing(xmlNode) Then
                    xmlNodes = xmlNode.ParentNode.SelectNodes("PageCtlCaption")
                    ' Only the first PageCtlCaption beside the matched PageCtlName receives the
                    ' view row's Value.
                    If xmlNodes.Count > 0 Then xmlNodes.Item(0).InnerText = DView(i).Item("Value")
                End If
            Next i
        Catch
            Throw
        End Try
    End Sub
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As XmlDocument)
        Try
            ' For each label, FnAsgnCaptn receives the XML document, the default English caption,
            ' the control key, and the resource text under ModuleID & "_" & key for the current
            ' language.
            Dim ModuleID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            LTXTPGCaption.Text = FnAsgnCaptn(xmlDoc, "EOD Log", "PGCaption", objTdll.FNReadResource(ModuleID & "_PGCaption", strlang, "CAPTION"))
            LTXTBrId.Text = FnAsgnCaptn(xmlDoc, "Branch ID", "BrId", objTdll.FNReadResource(ModuleID & "_BrId", strlang, "CAPTION"))
            LCBOExecTime.Text = FnAsgnCaptn(xmlDoc, "Frequency", "ExecTime", objTdll.FNReadResource(ModuleID & "_ExecTime", strlang, "CAPTION"))
            LTTDBusnsDt_TEXT.Text = FnAsgnCaptn(xmlDoc, "Business Date", "BusnsDt", objTdll.FNReadResource(ModuleID & "_BusnsDt", strlang, "CAPTION"))
        Catch
            Throw
        End Try
    End Sub
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional blnFrmShowMsg As Boolean = False)
        ' Handles toolbar codes "G" (draft), "H" (history) and "U" (unauthorised) with the same
        ' pattern; any other code does nothing, and no value is returned.
        Try
            Dim ModuleID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim ScreenID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim StrMnuPath As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim StrAcr As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            If ToolTxt.Value.Trim() = "G" Then
                ' No audit row is written when the call comes back from the message page, so a
                ' single user action is audited only once.
                If blnFrmShowMsg = False Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                End If
                ' In view mode ("V"), the requested mode is stored in Session under ScreenID &
                ' "CALLED", the operation tag is switched, state is saved, and the browser is
                ' redirected to the add page; in any other mode, the action runs in place and the
                ' state is saved afterwards.
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(ScreenID & "CALLED", "G")
                    FnChangeColValues("evOprtnTag", "G")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage = True Then
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & ModuleID & "&SCR=" & ScreenID & "&MPT=" & _
                                       StrMnuPath & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & ModuleID & "&SCR=" & ScreenID & "&MPT=" & _
                                       StrMnuPath, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "G")
                    ProcGetDraftAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim() = "H" Then
                If blnFrmShowMsg = False Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(ScreenID & "CALLED", "H")
                    FnChangeColValues("evOprtnTag", "H")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage = True Then
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & ModuleID & "&SCR=" & ScreenID & "&MPT=" & _
                                       StrMnuPath & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & ModuleID & "&SCR=" & ScreenID & "&MPT=" & _
                                       StrMnuPath, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "H")
                    ProcGetHistoryAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim() = "U" Then
                If blnFrmShowMsg = False Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(ScreenID & "CALLED", "U")
                    FnChangeColValues("evOprtnTag", "U")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage = True Then
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & ModuleID & "&SCR=" & ScreenID & "&MPT=" & _
                                       StrMnuPath & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & ModuleID & "&SCR=" & ScreenID & "&MPT=" & _
                                       StrMnuPath, False)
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
    Private Function FnGetIt()
        ' Looks up the acronym typed into txtGetIt; when the lookup returns Nothing, focus goes
        ' back to the text box and nothing else changes.
        Try
            Dim GetItDetls As Collection
            Dim strScrAcr As String = Request.Form("txtGetIt").ToUpper
            GetItDetls = New Collection
            GetItDetls = objUIFunctions.FnGetItCommon(strScrAcr, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Session("evUsrId"), Session("evJobRole"))
            If IsNothing(GetItDetls) Then
                SetFocus("txtGetIt")
                Exit Function
            End If
            Session("BtnTriggered") = "btnGetIt"
            ' A HasValues of -1 marks a successful lookup; the hidden field is rebuilt in the same
            ' order that FnRetPageHdnVal reads, e.g. "MnuId|ScreenId|MenuPath|AccessRights".
            If GetItDetls("HasValues") = -1 Then
                HdnPageQryStrVal.Value = GetItDetls("MnuId") + "|"
                HdnPageQryStrVal.Value += GetItDetls("ScreenId") + "|"
                HdnPageQryStrVal.Value += GetItDetls("MenuPath") + "|"
                HdnPageQryStrVal.Value += GetItDetls("AccessRights")
                ' The target screen's CALLED entry holds acronym, screen type, mode and key fields
                ' joined by StrSeperator, and PrntTlBarAXN holds the mode alone.
                Session(GetItDetls("ScreenId") & "CALLED") = GetItDetls("ScrAcronym") + StrSeperator
                Session(GetItDetls("ScreenId") & "CALLED") += GetItDetls("ScrType") + StrSeperator
                Session(GetItDetls("ScreenId") & "CALLED") += GetItDetls("Mode") + StrSeperator
                Session(GetItDetls("ScreenId") & "CALLED") += GetItDetls("KeyFields")
                Session(GetItDetls("ScreenId") & "PrntTlBarAXN") = GetItDetls("Mode")
                ' With a SplitLength above 1, screen types "EV" and "N" have PageType emitted as a
                ' startup script to open a new window, and any other type is a redirect; with a
                ' SplitLength of 1 or less, the code always redirects.
                If GetItDetls("SplitLength") > 1 Then
                    Select Case UCase(GetItDetls("ScrType"))
                        Case "EV"
                            Session("evScrType") = "EV"
                            RegisterStartupScript("OpenNewWindow", GetItDetls("PageType"))
                        Case "N"
                            RegisterStartupScript("OpenNewWindow", GetItDetls("PageType"))
                        Case Else
                            Response.Redirect(GetItDetls("PageType"), False)

                    End Select
                Else
                    Response.Redirect(GetItDetls("PageType"), False)
                End If
            End If
        Catch
            Throw
        End Try
    End Function
#Region " UL Column Vale Manipulation "
    Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
        ' ColnEntVar must already be set, since UBound is called without a check; every entry
        ' whose NAME matches is updated, not just the first.
        Try
            Dim intLoop As Integer
            Dim strRtn As Object
            For intLoop = 0 To UBound(ColnEntVar)
                If ColnEntVar(intLoop).Item("NAME") = ItemName Then
                    strRtn = ColnEntVar(intLoop).Item("INNERTEXT")
                    ' A VB Collection item cannot be replaced, so INNERTEXT is removed and added
                    ' again under the same key; with Append, the new text goes after the old, e.g.
                    ' "AB" plus "C" gives "ABC".
                    ColnEntVar(intLoop).Remove("INNERTEXT")
                    If Append = True Then
                        ColnEntVar(intLoop).Add(strRtn + ItemValue, "INNERTEXT")
                    Else
                        ColnEntVar(intLoop).Add(ItemValue, "INNERTEXT")
                    End If
                End If
            Next
        Catch
            Throw
        End Try
    End Function
    Public Function FnRtnColValue(ByVal ItemName As String) As String
        ' Returns the INNERTEXT of the first entry whose NAME matches, and "" when ColnEntVar is
        ' Nothing or no entry matches.
        Try
            Dim intLoop As Integer
            Dim strRtn As String = ""
            Dim Ub As Integer
            If Not (ColnEntVar Is Nothing) Then
                Ub = UBound(ColnEntVar)
                For intLoop = 0 To Ub
                    If ColnEntVar(intLoop).Item("NAME") = ItemName Then
                        strRtn = ColnEntVar(intLoop).Item("INNERTEXT")
                        Exit For
                    End If
                Next
            End If
            Return strRtn
        Catch
            Throw
        End Try
    End Function
#End Region

End Class
End Namespace
