' Code-behind for an ASP.NET page that links task parameters to branches. It answers toolbar
' actions (cancel, clear, edit, add, view, get-draft, history, unauthorised, and a typed menu
' jump) by clearing or refilling controls, moving data between the page's entity-variable
' collection, the dataset and Session, and redirecting or queuing startup scripts. The
' pipe-delimited hidden field HdnPageQryStrVal carries menu id, screen id, menu path and
' mode/access rights in positions 1 to 4, read through FnRetPageHdnVal. The ViewState flags
' ClrKeyFlds and ClrNonKeyFlds are set by each action and read by ProcClearAction on the next
' clear.
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.UI
Imports System.Xml
Namespace WELNONO
Partial Public Class UL_BrTaskPrmLink_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Resets the screen to its empty starting state. Both clear flags are set True here, so the
    ''' next ProcClearAction wipes key and non-key fields.
    ''' </summary>
    Private Sub ProcCancelAction()
        Try
            If Not IsChildPage Then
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
            'clear key fields
            ViewState("ClrKeyFlds") = True
            'Clear Non key fields
            ViewState("ClrNonKeyFlds") = True
            'Focusing to a Control after Exceution of javascript 
            ViewState("FocusToCtrl") = Nothing
            ' The session key is the screen id (field 2) plus "PrntTlBarAXN", the same key FnGetIt
            ' fills with the requested mode, so the pending parent toolbar action is dropped.
            Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN") = Nothing
            ' Restores the default task group. The True argument registers it under the
            ' "DefaultOMTask" script key rather than "OMTask".
            ViewState("OMTaskGroup") = ViewState("DefaultOMTask")
            ' ViewState values are Object, so this comparison is late-bound and treats Nothing and
            ' an empty string alike. An empty default task registers no script.
            If ViewState("OMTaskGroup") <> Nothing Then
                ProcRegStartOMTask(ViewState("OMTaskGroup"), True)
            End If
            FnChangeColValues("evTaskName", "")
            FnClearCtls()
            FnClearDataset()
            FnClearKeyCtls()
            FnShowNonKeyFlds(False, True)
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Clears only what the last action asked for through the ViewState flags, then always clears
    ''' the dataset.
    ''' </summary>
    Private Sub ProcClearAction()
        Try
            If ViewState("ClrKeyFlds") = True Then
                FnClearKeyCtls()
                If Not IsChildPage Then
                    FnClearParentFrmKeyCtls()
                End If
                ' Focus goes to the first key control only if no "focus" script was queued this
                ' request. A focus request made earlier, for example by SetFocus, wins.
                If Not IsStartupScriptRegistered("focus") Then FnFocusToFirstKCtl()
            End If
            If ViewState("ClrNonKeyFlds") = True Then
                FnClearCtls()

                If Not IsChildPage Then
                    FnClearParentFrmCtls()
                End If
                If Not IsStartupScriptRegistered("focus") Then FnFocusToFirstCtl()
            End If
            FnClearDataset()
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Loads the record for editing. Any status from FnRetValues other than "-1" shows the message
    ''' page with the current toolbar code and stops.
    ''' </summary>
    Private Sub ProcEditAction()
        Try
            Dim strStatus As Object
            strStatus = FnRetValues()
            If strStatus <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim())
                Exit Sub
            End If
            If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                ' Marks a modified record for the client toolbar. With toolbar code "E" the hidden
                ' value becomes "E#D|Y".
                HdnDynTlBrChange.Value = ToolTxt.Value & "#D" & "|" & "Y"
            End If
            FnRetriveFromDs()
            ' Both flags False, so a following clear keeps the loaded key and non-key values.
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True)
            FnEnableBtnCtls(True)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Loads the record for a new entry after the same status check as edit. The key flag is False
    ''' and the non-key flag True, so the next clear keeps the key and empties the rest.
    ''' </summary>
    Private Sub ProcAddAction()
        Try
            Dim strStatus As Object
            strStatus = FnRetValues()
            If strStatus <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim())
                Exit Sub
            End If
            If Not IsChildPage Then
                'clear parent page's fields
                FnClearParentFrmCtls()
            End If
            FnClearCtls()
            FnRetriveFromDs()
            'next iteration of clear
            ViewState("ClrKeyFlds") = False
            'next iteration of clear
            ViewState("ClrNonKeyFlds") = True
            FnShowNonKeyFlds(True)
            FnEnableBtnCtls(True)
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Hands control to the main page. On a failed status it sets DoLdCMenu to "N" and stays here.
    ''' Otherwise it saves entity values and dataset fields, then redirects with the four
    ''' query-string values.
    ''' </summary>
    Private Sub ProcMainPgOpenAction()
        Try
            Dim StrMnuId, StrScreenId, StrMenuPath, StrMode As String
            Dim strStatus As Object
            StrMnuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            StrScreenId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            StrMenuPath = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            StrMode = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            strStatus = FnRetValues()
            If strStatus <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim())
                ViewState("DoLdCMenu") = "N"
                Exit Sub
            End If
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
            ' ''Assigning Values from Child screen to Parent page
            ViewState("DoLdCMenu") = "Y"
            If IsChildPage Then
                ' The False argument lets the current request finish instead of ending it at the
                ' redirect. CHILD=YES is appended only when this page runs as a child.
                Response.Redirect(StrOpenPageName & "?ACR=" & StrMode & "&MID=" & StrMnuId & "&SCR=" & StrScreenId & "&MPT=" & StrMenuPath & "&CHILD=YES", False)
            Else
                Response.Redirect(StrOpenPageName & "?ACR=" & StrMode & "&MID=" & StrMnuId & "&SCR=" & StrScreenId & "&MPT=" & StrMenuPath, False)
            End If
        Catch
            Throw
        End Try


    End Sub
    ''' <summary>
    ''' Opens the record read-only. It forces toolbar code "V", rebuilds the toolbar for it, loads
    ''' the data, then disables the main and sub controls while leaving the buttons enabled.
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
    ''' Picks the toolbar type. An explicit ViewState ScrType comes first; otherwise "Y" if the page
    ''' has a child page, else "N". The value goes both to a hidden field and to a startup script
    ''' that calls objTB.Build and objTB.fnChangeTBBtn with it.
    ''' </summary>
    Private Sub FnChangeToPreTBAction()
        Try
            Dim ReturnValue As String
            Dim blnAction As String
            If ViewState("ScrType") <> Nothing Then
                blnAction = ViewState("ScrType")
            ElseIf blnHasChildPage Then
                blnAction = "Y"
            Else
                blnAction = "N"
            End If

            HdnScrType.Value = Trim(blnAction)
            ReturnValue = "<SCRIPT language='javascript'>" & "objTB.Build('" & Trim(blnAction) & "')" & ";" & "objTB.fnChangeTBBtn('" & Trim(blnAction) & "');" & "</SCRIPT>"
            RegisterStartupScript("ChangeToPreTBAction", ReturnValue)
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Queues client focus on the control with the given id under the script key "focus", which
    ''' ProcClearAction checks before queuing its own focus.
    ''' </summary>
    Private Sub SetFocus(ByVal ctrl As String)
        Try
            Dim strstring As String
            strstring = "<SCRIPT language='javascript'>" & "document.getElementById('" & ctrl & "').focus() " & "</SCRIPT>"
            RegisterStartupScript("focus", strstring)
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Wraps the task-group text unchanged in a script block. The two keys let a default task
    ''' script and a regular one both be queued in one response.
    ''' </summary>
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Try
            Dim sb As String

            sb = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"
            If Not IsFromPB Then
                RegisterStartupScript("OMTask", sb)
            Else
                RegisterStartupScript("DefaultOMTask", sb)
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Blanks the seven control-behaviour columns in every row of the TBLOMTASK table while keeping
    ''' the rows. An empty table leaves nothing to do.
    ''' </summary>
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Try
            Dim rowTsk As DataRow

            For j As Integer = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                rowTsk = dsFlds.Tables("TBLOMTASK").Rows(j)
                rowTsk("CTLID") = ""
                rowTsk("ENABLE") = ""
                rowTsk("VISIBLE") = ""
                rowTsk("READONLY") = ""
                rowTsk("ROWHIDE") = ""
                rowTsk("CLEARCTL") = ""
                rowTsk("FOCUSTOCTRL") = ""
                rowTsk = Nothing
            Next
        Catch
            Throw
        End Try


    End Sub
    ''' <summary>
    ''' Copies caption overrides from the view into the page's caption XML. Each row's Name starts
    ''' with the menu id plus one separator character, which Mid strips.
    ''' </summary>
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal DView As DataView)
        Dim TbNm As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
        Try
            Dim xmlnodelist As System.Xml.XmlNodeList
            Dim xmlnode As System.Xml.XmlNode
            Dim CtlName As String
            Dim nCount As Integer
            For nCount = 0 To DView.Count - 1
                ' With menu id "M01" (length 3), Name "M01_PrmName" is read from position 5,
                ' giving "PrmName", which is matched against PageCtlName.
                CtlName = "DETAIL/Table[PageCtlName='" & Mid(DView(nCount)("Name"), TbNm.Length + 2) & "']/PageCtlName"
                xmlnode = xmlDoc.SelectSingleNode(CtlName)
                ' Rows with no matching control node, or whose node has no PageCtlCaption sibling,
                ' are skipped without error.
                If Not IsNothing(xmlnode) Then
                    xmlnodelist = xmlnode.ParentNode.SelectNodes("PageCtlCaption")
                    If xmlnodelist.Count > 0 Then
                        xmlnodelist.Item(0).InnerText = DView(nCount)("Value")
                    End If
                End If
            Next
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Sets each label's caption through FnAsgnCaptn. Each call passes the English default, the
    ''' control key, and the resource text stored under menu id + "_" + key for the current
    ''' language.
    ''' </summary>
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As XmlDocument)
        Try
            Dim StrMnuId As String
            StrMnuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)

            LTXTPGCaption.Text = FnAsgnCaptn(xmlDoc, "Branch Task Parameter Link", "PGCaption", objTdll.FNReadResource(StrMnuId & "_PGCaption", strlang))
            LLBLNote.Text = FnAsgnCaptn(xmlDoc, "Note :", "Note", objTdll.FNReadResource(StrMnuId & "_Note", strlang))
            LLBLOutputPrm.Text = FnAsgnCaptn(xmlDoc, "Output Parameter", "OutputPrm", objTdll.FNReadResource(StrMnuId & "_OutputPrm", strlang))
            LCBOExecTime.Text = FnAsgnCaptn(xmlDoc, "Execute Time", "ExecTime", objTdll.FNReadResource(StrMnuId & "_ExecTime", strlang))
            LTXTPrmvalue.Text = FnAsgnCaptn(xmlDoc, "Parameter Value", "Prmvalue", objTdll.FNReadResource(StrMnuId & "_Prmvalue", strlang))
            LLBLPrmName.Text = FnAsgnCaptn(xmlDoc, "Parameter Name", "PrmName", objTdll.FNReadResource(StrMnuId & "_PrmName", strlang))
            LLBLOptionalPrm.Text = FnAsgnCaptn(xmlDoc, "Optional Parameter", "OptionalPrm", objTdll.FNReadResource(StrMnuId & "_OptionalPrm", strlang))
            LTXTBrId.Text = FnAsgnCaptn(xmlDoc, "Branch Id", "BrId", objTdll.FNReadResource(StrMnuId & "_BrId", strlang))
            LTXTTaskId.Text = FnAsgnCaptn(xmlDoc, "Task Id", "TaskId", objTdll.FNReadResource(StrMnuId & "_TaskId", strlang))
            LLBLPrmId.Text = FnAsgnCaptn(xmlDoc, "Parameter Id", "PrmId", objTdll.FNReadResource(StrMnuId & "_PrmId", strlang))

        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Handles the get-draft (G), history (H) and unauthorised (U) toolbar codes the same way;
    ''' other codes do nothing. The audit row is skipped when called from the message page. In view
    ''' mode ("V") the request is sent to the add page; otherwise the action runs here.
    ''' </summary>
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            Dim StrMnuId, StrScreenId, StrMenuPath, StrMode, StrAcr As String
            StrMnuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            StrScreenId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            StrMenuPath = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            StrAcr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            If ToolTxt.Value.Trim = "G" Then
                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                End If
                ' In view mode, the screen id + "CALLED" session entry records which action to
                ' run, and entity values and dataset fields are saved before the redirect.
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrScreenId & "CALLED", "G")
                    FnChangeColValues("evOprtnTag", "G")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()

                    ' ''Assigning Values from Child screen to Parent page
                    If IsChildPage Then

                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScreenId & "&MPT=" & StrMenuPath & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScreenId & "&MPT=" & StrMenuPath, False)
                    End If
                Else
                    ' Outside view mode the operation tag is set first, the draft is loaded, and
                    ' then the results are saved.
                    FnChangeColValues("evOprtnTag", "G")
                    ProcGetDraftAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim = "H" Then

                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrScreenId & "CALLED", "H")
                    FnChangeColValues("evOprtnTag", "H")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    ' ''Assigning Values from Child screen to Parent page
                    If IsChildPage Then

                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScreenId & "&MPT=" & StrMenuPath & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScreenId & "&MPT=" & StrMenuPath, False)
                    End If

                Else
                    FnChangeColValues("evOprtnTag", "H")
                    ProcGetHistoryAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim = "U" Then
                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrScreenId & "CALLED", "U")
                    FnChangeColValues("evOprtnTag", "U")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    ' ''Assigning Values from Child screen to Parent page
                    If IsChildPage Then

                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScreenId & "&MPT=" & StrMenuPath & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScreenId & "&MPT=" & StrMenuPath, False)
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
    ''' <summary>
    ''' Jumps to the screen named in the posted txtGetIt box, upper-cased. A Nothing result from
    ''' FnGetItCommon means no match, and focus returns to the box.
    ''' </summary>
    Private Function FnGetIt()
        Try
            Dim strGetIt As String
            Dim ClickedMnu As Collection

            strGetIt = Request.Form("txtGetIt").ToUpper
            ClickedMnu = New Collection
            ClickedMnu = objUIFunctions.FnGetItCommon(strGetIt, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Session("evUsrId"), Session("evJobRole"))
            If IsNothing(ClickedMnu) Then
                SetFocus("txtGetIt")
                Exit Function
            End If

            Session("BtnTriggered") = "btnGetIt"

            ' HdnPageQryStrVal is rewritten in the same MnuId|ScreenId|MenuPath|AccessRights order
            ' read by FnRetPageHdnVal. It is restored to the saved copy after the redirect or
            ' script is queued.
            If ClickedMnu("HasValues") = -1 Then
                Dim StrHidden As String
                StrHidden = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = ClickedMnu("MnuId") + "|"
                HdnPageQryStrVal.Value += ClickedMnu("ScreenId") + "|"
                HdnPageQryStrVal.Value += ClickedMnu("MenuPath") + "|"
                HdnPageQryStrVal.Value += ClickedMnu("AccessRights")
                ' The target screen's CALLED entry is ScrAcronym, ScrType, Mode and KeyFields
                ' joined by StrSeperator.
                Session(ClickedMnu("ScreenId") & "CALLED") = ClickedMnu("ScrAcronym") + StrSeperator
                Session(ClickedMnu("ScreenId") & "CALLED") += ClickedMnu("ScrType") + StrSeperator
                Session(ClickedMnu("ScreenId") & "CALLED") += ClickedMnu("Mode") + StrSeperator
                Session(ClickedMnu("ScreenId") & "CALLED") += ClickedMnu("KeyFields")

                Session(ClickedMnu("ScreenId") & "PrntTlBarAXN") = ClickedMnu("Mode")
                ' ''''''This is for new window open functionality from main to add page '''''
                If ClickedMnu("SplitLength") > 1 Then
                    ' When SplitLength is above 1, screen types EV and N get PageType registered
                    ' as an OpenNewWindow startup script. Every other case redirects to PageType
                    ' as a URL.
                    If UCase(ClickedMnu("ScrType")) = "EV" Then
                        Session("evScrType") = "EV"
                        RegisterStartupScript("OpenNewWindow", ClickedMnu("PageType"))
                    ElseIf UCase(ClickedMnu("ScrType")) = "N" Then
                        RegisterStartupScript("OpenNewWindow", ClickedMnu("PageType"))
                    Else
                        Response.Redirect(ClickedMnu("PageType"), False)
                    End If
                Else
                    Response.Redirect(ClickedMnu("PageType"), False)
                End If
                HdnPageQryStrVal.Value = StrHidden
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Sets the INNERTEXT item of every entry in ColnEntVar whose NAME equals ItemName, or appends
    ''' to it when Append is True. A name with no match changes nothing.
    ''' </summary>
    Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
        Try


        Dim i As Integer
        Dim strtempInnerText As Object
            For i = 0 To UBound(ColnEntVar)
                If ColnEntVar(i)("NAME") = ItemName Then
                    strtempInnerText = ColnEntVar(i)("INNERTEXT")
                    ' Collection items cannot be reassigned by key, so the old text is removed and
                    ' re-added. With Append, "AB" and "C" give "ABC".
                    ColnEntVar(i).Remove("INNERTEXT")
                    If Append Then
                        ColnEntVar(i).Add(strtempInnerText + ItemValue, "INNERTEXT")
                    Else
                        ColnEntVar(i).Add(ItemValue, "INNERTEXT")
                    End If

                End If

            Next
        Catch
            Throw
        End Try
    End Function


End Class
End Namespace
