Imports System.Web.UI.WebControls
Imports System.Xml
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web
Imports System.Web.HttpUtility
Imports System.Resources
Imports System.ComponentModel
Imports System.Data
Imports System.Runtime.Serialization.Formatters.Binary

Namespace WELNONO

    Partial Public Class UL_TaskBrLink_View
        Inherits System.Web.UI.Page

#Region "Local Sub Procedures"

        ''' <summary>
        ''' Runs the unshown save-style call and chooses the message by its result: any value other
        ''' than "-1" shows a message keyed by the current toolbar code with the flag False, while
        ''' "-1" first sets HdnErrMsgTxt to "-1" and then shows message "E" with the flag True.
        ''' </summary>
        Private Sub ProcExecuteAction()
            Try
                'Call Attribute Function
                Dim strActRetVal As Object = FnExecuteValues()
                If Not strActRetVal = "-1" Then
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                Else
                    HdnErrMsgTxt.Value = "-1"
                    FnShowMsgPage("E", True)
                End If
            Catch
                ' Catch with a bare Throw rethrows the same exception with its stack trace, so
                ' every handler here leaves error handling to its caller; the same pattern repeats
                ' in each method below.
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Follows the same result test as ProcExecuteAction, but on "-1" it reloads the controls
        ''' from the dataset before setting HdnErrMsgTxt and showing message "N".
        ''' </summary>
        Private Sub ProcDeleteAction()
            Try
                'Call Attribute Function
                Dim strActRetVal = FnDeleteValues()
                If Not strActRetVal = "-1" Then
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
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
        ''' Resets the page to its empty starting state. It blanks the status bar and the matching
        ''' evRec/evModified columns, marks both key and non-key fields for clearing, and restores
        ''' the default OM task script.
        ''' </summary>
        Private Sub ProcCancelAction()
            Try
                ' Parent-frame controls are cleared only when this page is not running as a child
                ' page.
                If Not IsChildPage Then
                    FnClearParentFrmCtls()
                    FnClearParentFrmKeyCtls()
                End If
                sbRecStatus.InnerText = ""
                sbRecModifiedStatus.InnerText = ""
                sbModifiedBy.InnerText = ""
                sbModifiedDate.InnerText = ""
                FnChangeColValues("evRecStatus", "", False)
                FnChangeColValues("evRecModifiedStatus", "", False)
                FnChangeColValues("evModifiedBy", "", False)
                FnChangeColValues("evModifiedDate", "", False)

                Xml2.Visible = False
                ' Setting both flags to True means a later ProcClearAction will wipe key and
                ' non-key controls.
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                ViewState("FocusToCtrl") = Nothing
                ' Removes the parent toolbar action stored under this screen's key, for example
                ' "S1PrntTlBarAXN" when position 2 of HdnPageQryStrVal is "S1"; FnGetIt writes the
                ' same kind of key.
                Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN") = Nothing
                ViewState("OMTaskGroup") = ViewState("DefaultOMTask")
                ' Re-registers the default task script under the "DefaultOMTask" key through the
                ' IsFromPB branch of ProcRegStartOMTask, so it does not collide with a script
                ' registered under "OMTask".
                If Not ViewState("OMTaskGroup") = Nothing Then
                    ProcRegStartOMTask(ViewState("OMTaskGroup"), True)
                End If

                FnChangeColValues("evTaskName", "", False)
                FnClearCtls()
                FnClearDataset()
                FnClearKeyCtls()
                FnShowNonKeyFlds(False)
            Catch
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Clears key and non-key controls according to the ViewState flags set by the Cancel, Edit
        ''' and Add handlers. For example, after Add (keys False, non-keys True) only the non-key
        ''' controls and the dataset are cleared, and after Edit only the dataset is cleared.
        ''' </summary>
        Private Sub ProcClearAction()
            Try
                'Clear Controls based on Key/Non Key Fields
                If ViewState("ClrKeyFlds") = True Then
                    FnClearKeyCtls()
                    If Not IsChildPage Then
                        FnClearParentFrmKeyCtls()
                    End If
                    ' Focus is moved only when no "focus" startup script exists yet, because a
                    ' script already registered under a key is not replaced; a focus set earlier
                    ' in the request, for example by SetFocus, takes precedence.
                    If Not IsStartupScriptRegistered("focus") Then
                        FnFocusToFirstKCtl()
                    End If
                End If
                If ViewState("ClrNonKeyFlds") = True Then
                    FnClearCtls()
                    If Not IsChildPage Then
                        FnClearParentFrmCtls()
                    End If
                    ' If the key-field branch above has already registered a "focus" script, this
                    ' branch leaves it in place.
                    If Not IsStartupScriptRegistered("focus") Then
                        FnFocusToFirstCtl()
                    End If
                End If
                FnClearDataset()
            Catch
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' On a "-1" result it loads the record for editing and sets both clear flags False, so
        ''' ProcClearAction then clears only the dataset; any other result shows the message and
        ''' exits.
        ''' </summary>
        Private Sub ProcEditAction()
            Try
                'Call Attribute Function
                Dim strActRetVal As Object = FnRetValues()
                If Not strActRetVal = "-1" Then
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                    Exit Sub
                Else
                    ' When the record's modified status is "Y", it appends "#D|Y" to the toolbar
                    ' code, so an edit with ToolTxt "E" puts "E#D|Y" into HdnDynTlBrChange.
                    If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                        HdnDynTlBrChange.Value = ToolTxt.Value & "#D|Y"
                    End If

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

        ''' <summary>
        ''' Like ProcEditAction, but it clears the non-key controls before loading from the dataset
        ''' and leaves ClrNonKeyFlds True, so a later Clear keeps the keys but wipes the other
        ''' fields.
        ''' </summary>
        Private Sub ProcAddAction()
            Try
                'Call Attribute Function
                Dim strActRetVal As Object = FnRetValues()
                If Not strActRetVal = "-1" Then
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                    Exit Sub
                Else
                    If Not IsChildPage Then FnClearParentFrmCtls()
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

        ''' <summary>
        ''' Positions 1 to 4 of HdnPageQryStrVal are read as menu id, screen id, menu path and
        ''' access rights. This is the same order in which FnGetIt builds the value,
        ''' MnuId|ScreenId|MenuPath|AccessRights.
        ''' </summary>
        Private Sub ProcMainPgOpenAction()
            Try
                Dim StrMenuID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
                Dim strScrID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                Dim strMenuPath As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                Dim strAccessRights As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
                Dim strActRetVal As Object = FnRetValues()
                ' DoLdCMenu records whether the open went ahead, "N" when the check fails and "Y"
                ' before redirecting.
                If Not strActRetVal = "-1" Then
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                    ViewState("DoLdCMenu") = "N"
                    Exit Sub
                Else
                    ' Entity columns and dataset fields are stored before the redirect so the
                    ' opened page can read them back.
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    ViewState("DoLdCMenu") = "Y"
                    If IsChildPage Then
                        ' With menu id "M1", screen "S1", path "P" and rights "R", the URL is
                        ' StrOpenPageName?ACR=R&MID=M1&SCR=S1&MPT=P, with &CHILD=YES added for a
                        ' child page. Passing False to Redirect does not end the response, so code
                        ' after this call still runs.
                        Response.Redirect(StrOpenPageName & "?ACR=" & strAccessRights & "&MID=" & StrMenuID & "&SCR=" & strScrID & "&MPT=" & strMenuPath & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrOpenPageName & "?ACR=" & strAccessRights & "&MID=" & StrMenuID & "&SCR=" & strScrID & "&MPT=" & strMenuPath, False)
                    End If
                End If
            Catch
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Puts the page into read-only view. ToolTxt is set to "V" before the toolbar script is
        ''' built, the record is loaded, data and sub controls are disabled, and the buttons stay
        ''' enabled.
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
        ''' Chooses the screen type in this order: ViewState("ScrType") if it is set, otherwise "Y"
        ''' when the page has a child page, otherwise "N". It stores the type in HdnScrType and
        ''' emits a startup script that rebuilds the client toolbar with that type.
        ''' </summary>
        Private Sub FnChangeToPreTBAction()
            Try
                Dim PreDVpath As String
                Dim strScrTyp As String
                If ViewState("ScrType") <> Nothing Then
                    strScrTyp = ViewState("ScrType")
                ElseIf blnHasChildPage = True Then
                    strScrTyp = "Y"
                Else
                    strScrTyp = "N"
                End If
                HdnScrType.Value = Trim(strScrTyp)
                PreDVpath = "<SCRIPT language='javascript'>objTB.Build('" & Trim(strScrTyp) & "');objTB.fnChangeTBBtn('" & Trim(strScrTyp) & "');</SCRIPT>"
                ' The "ChangeToPreTBAction" key lets the script be registered only once per
                ' request.
                RegisterStartupScript("ChangeToPreTBAction", PreDVpath)
            Catch
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Emits a client script that focuses the element with the given id. It uses the "focus"
        ''' key that ProcClearAction checks before setting focus itself.
        ''' </summary>
        Private Sub SetFocus(ByVal ctrl As String)
            Try
                Dim strScript As String = "<SCRIPT language='javascript'>document.getElementById('" & ctrl & "').focus() </SCRIPT>"
                RegisterStartupScript("focus", strScript)
            Catch
                Throw
            End Try

        End Sub

        ''' <summary>
        ''' Wraps the given task-group text in a script block. The key is "OMTask" by default or
        ''' "DefaultOMTask" when IsFromPB is True, so one request can carry both scripts.
        ''' </summary>
        Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
            Try
                Dim strScript As String = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"
                If IsFromPB = False Then
                    RegisterStartupScript("OMTask", strScript)
                Else
                    RegisterStartupScript("DefaultOMTask", strScript)
                End If
            Catch
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Blanks the seven control-state columns in every row of TBLOMTASK while keeping the rows.
        ''' An empty table gives a loop from 0 to -1, which runs no iterations.
        ''' </summary>
        Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
            Try
                Dim intOMTaskCount As Integer = dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                For intLP As Integer = 0 To intOMTaskCount
                    With dsFlds.Tables("TBLOMTASK").Rows(intLP)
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
        ''' Copies captions from DView into the XML page definition. Each row's Name starts with the
        ''' screen id plus one separator character, which Mid removes: with screen id "ABC",
        ''' Mid("ABC_Purpose", 5) yields "Purpose".
        ''' </summary>
        Private Sub ProcAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal DView As DataView)
            Dim strScrID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Try
                For introw As Integer = 0 To DView.Count - 1
                    Dim strRepeat As String = "DETAIL/Table[PageCtlName=" & "'" & Mid(DView(introw).Item("Name"), strScrID.Length + 2) & "'" & "]/PageCtlName"
                    ' Looks up the DETAIL/Table entry whose PageCtlName equals the stripped name;
                    ' rows with no matching entry are skipped.
                    Dim nodePageCtlName As XmlNode = xmlDoc.SelectSingleNode(strRepeat)
                    If Not IsNothing(nodePageCtlName) Then
                        Dim node As XmlNodeList = nodePageCtlName.ParentNode.SelectNodes("PageCtlCaption")
                        ' Only the first PageCtlCaption under the matched Table node receives the
                        ' row's Value.
                        If node.Count > 0 Then
                            node.Item(0).InnerText = DView(introw).Item("Value")
                        End If
                    End If
                Next
            Catch
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Sets each label's caption through FnAsgnCaptn, passing the XML document, a default
        ''' English caption, the control key and the resource text read under the key
        ''' screenId_controlKey in the current language.
        ''' </summary>
        Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As XmlDocument)
            Try
                Dim strScrID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
                LTXTPGCaption.Text = FnAsgnCaptn(xmlDoc, "Task Branch Link", "PGCaption", objTdll.FNReadResource(strScrID & "_PGCaption", strlang, "CAPTION"))
                LBTNFrequency.Text = FnAsgnCaptn(xmlDoc, "Frequency", "Frequency", objTdll.FNReadResource(strScrID & "_Frequency", strlang, "CAPTION"))
                LVLBPurpose.Text = FnAsgnCaptn(xmlDoc, "Purpose", "Purpose", objTdll.FNReadResource(strScrID & "_Purpose", strlang, "CAPTION"))
                LVLBSeqNo.Text = FnAsgnCaptn(xmlDoc, "Seq.No", "SeqNo", objTdll.FNReadResource(strScrID & "_SeqNo", strlang, "CAPTION"))
                LVLBPredec.Text = FnAsgnCaptn(xmlDoc, "Predecessor", "Predec", objTdll.FNReadResource(strScrID & "_Predec", strlang, "CAPTION"))
                LVLBSuccess.Text = FnAsgnCaptn(xmlDoc, "Successor", "Success", objTdll.FNReadResource(strScrID & "_Success", strlang, "CAPTION"))
                LVLBTaskId.Text = FnAsgnCaptn(xmlDoc, "Task Id", "TaskId", objTdll.FNReadResource(strScrID & "_TaskId", strlang, "CAPTION"))
                LVLBStartDt.Text = FnAsgnCaptn(xmlDoc, "Start Date", "StartDt", objTdll.FNReadResource(strScrID & "_StartDt", strlang, "CAPTION"))
                LVLBEndDt.Text = FnAsgnCaptn(xmlDoc, "End Date", "EndDt", objTdll.FNReadResource(strScrID & "_EndDt", strlang, "CAPTION"))
                LTXTBrId.Text = FnAsgnCaptn(xmlDoc, "Branch Id", "BrId", objTdll.FNReadResource(strScrID & "_BrId", strlang, "CAPTION"))
                LCBOExecTime.Text = FnAsgnCaptn(xmlDoc, "Execute Time", "ExecTime", objTdll.FNReadResource(strScrID & "_ExecTime", strlang, "CAPTION"))
            Catch
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Handles the Get Draft ("G"), History ("H") and Unauthorised ("U") toolbar codes; any
        ''' other code does nothing. Each branch writes an audit entry unless blnFrmShowMsg is True.
        ''' </summary>
        Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
            Try
                Dim StrMenuID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
                Dim strScrID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                Dim strMenuPath As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                Dim strAccessRights As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

                If ToolTxt.Value.Trim = "G" Then
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    End If
                    ' In view mode (evOprtnTag "V") the action is not run here. The code stores
                    ' the code under screenId & "CALLED", sets the operation tag, saves state, and
                    ' redirects to StrAddPageName. In any other mode it sets the tag, runs the
                    ' draft action in place, and then saves state.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrID & "CALLED", "G")
                        FnChangeColValues("evOprtnTag", "G", False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccessRights & "&MID=" & StrMenuID & "&SCR=" & strScrID & "&MPT=" & strMenuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccessRights & "&MID=" & StrMenuID & "&SCR=" & strScrID & "&MPT=" & strMenuPath, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", "G", False)
                        ProcGetDraftAction()
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                    End If
                ElseIf ToolTxt.Value.Trim = "H" Then
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                    End If
                    ' Same view-mode redirect pattern as the "G" branch, with the tag and session
                    ' marker set to "H" and the history action run in place otherwise.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrID & "CALLED", "H")
                        FnChangeColValues("evOprtnTag", "H", False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccessRights & "&MID=" & StrMenuID & "&SCR=" & strScrID & "&MPT=" & strMenuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccessRights & "&MID=" & StrMenuID & "&SCR=" & strScrID & "&MPT=" & strMenuPath, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", "H", False)
                        ProcGetHistoryAction()
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                    End If
                ElseIf ToolTxt.Value.Trim = "U" Then
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    End If
                    ' Same pattern again for "U", running the unauthorised-records action when not
                    ' in view mode.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrID & "CALLED", "U")
                        FnChangeColValues("evOprtnTag", "U", False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccessRights & "&MID=" & StrMenuID & "&SCR=" & strScrID & "&MPT=" & strMenuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccessRights & "&MID=" & StrMenuID & "&SCR=" & strScrID & "&MPT=" & strMenuPath, False)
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
        ''' Jumps to the screen typed into txtGetIt, uppercased. The lookup uses the current screen
        ''' id, user id and job role.
        ''' </summary>
        Private Function FnGetIt()
            Try
                Dim strScrName As String = Request.Form("txtGetIt").ToUpper
                Dim objCol As New Collection
                objCol = objUIFunctions.FnGetItCommon(strScrName, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Session("evUsrId"), Session("evJobRole"))
                ' When the lookup returns Nothing, focus goes back to the input box and nothing
                ' else happens.
                If IsNothing(objCol) Then
                    SetFocus("txtGetIt")
                    Exit Function
                End If
                Session("BtnTriggered") = "btnGetIt"
                ' Continues only when HasValues is -1.
                If objCol("HasValues") = -1 Then
                    ' HdnPageQryStrVal is temporarily replaced with the target screen's
                    ' pipe-separated values and restored at the end. This works because Redirect
                    ' with False lets execution reach the restore.
                    Dim strThisScrPath As String = HdnPageQryStrVal.Value
                    HdnPageQryStrVal.Value = objCol("MnuId") + "|"
                    HdnPageQryStrVal.Value += objCol("ScreenId") + "|"
                    HdnPageQryStrVal.Value += objCol("MenuPath") + "|"
                    HdnPageQryStrVal.Value += objCol("AccessRights")
                    ' Stores acronym, screen type, mode and key fields joined by StrSeperator
                    ' under the target screen's "CALLED" key, plus the mode as that screen's
                    ' parent toolbar action.
                    Session.Item(objCol("ScreenId") & "CALLED") = objCol("ScrAcronym") + StrSeperator
                    Session.Item(objCol("ScreenId") & "CALLED") += objCol("ScrType") + StrSeperator
                    Session.Item(objCol("ScreenId") & "CALLED") += objCol("Mode") + StrSeperator
                    Session.Item(objCol("ScreenId") & "CALLED") += objCol("KeyFields")
                    Session.Item(objCol("ScreenId") & "PrntTlBarAXN") = objCol("Mode")
                    ' When SplitLength is above 1 and the screen type is "EV" or "N", PageType is
                    ' emitted as a startup script; "EV" also sets evScrType. In every other case
                    ' the browser is redirected to PageType.
                    If objCol("SplitLength") > 1 Then
                        If UCase(objCol("ScrType")) = "EV" Then
                            Session("evScrType") = "EV"
                            RegisterStartupScript("OpenNewWindow", objCol("PageType"))
                        ElseIf UCase(objCol("ScrType")) = "N" Then
                            RegisterStartupScript("OpenNewWindow", objCol("PageType"))
                        Else
                            Response.Redirect(objCol("PageType"), False)
                        End If
                    Else
                        Response.Redirect(objCol("PageType"), False)
                    End If
                    HdnPageQryStrVal.Value = strThisScrPath
                End If
            Catch
                Throw
            End Try
        End Function

#End Region

    End Class

End Namespace
