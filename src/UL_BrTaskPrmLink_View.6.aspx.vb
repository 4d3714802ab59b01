' Handles the toolbar actions of a view screen: cancel, clear, edit, add, view, opening the main
' page, get draft, history and unauthorised, plus a "get it" jump to another screen. The actions
' share state through the ViewState flags ClrKeyFlds and ClrNonKeyFlds; cancel, edit, add and view
' set them, and ProcClearAction later reads them to decide which fields to wipe. Edit, add and
' main-page open each call FnRetValues first and stop with a message page unless it returns "-1".
' Before any redirect, the entity column collection and dataset fields are copied into storage and
' session so the target page can rebuild the screen. Client behaviour is driven by startup scripts
' registered under fixed keys, and a key registered twice in one request keeps only its first
' script.
Imports System.Xml
Imports TagLibrary
Imports WELNONOFRW.FRW
Imports System.Web.HttpContext


Imports System.Web.Configuration
Namespace WELNONO
Partial Public Class UL_BrTaskPrmLink_View
    Inherits System.Web.UI.Page

    'This function is used to clear the screen data if the user clicks cancel button
    Private Sub ProcCancelAction()
        Try
            'Clear the Key and Non key fields
            If Not IsChildPage Then
                FnClearParentFrmCtls()
                FnClearParentFrmKeyCtls()
            End If
            ' Each status-bar span is blanked together with its matching ev column, so the visible
            ' text and the entity collection stay in step.
            sbRecStatus.InnerText = ""
            sbRecModifiedStatus.InnerText = ""
            sbModifiedBy.InnerText = ""
            sbModifiedDate.InnerText = ""
            FnChangeColValues("evRecStatus", "")
            FnChangeColValues("evRecModifiedStatus", "")
            FnChangeColValues("evModifiedBy", "")
            FnChangeColValues("evModifiedDate", "")
            Xml2.Visible = False
            ' Both flags are set True so that a later ProcClearAction wipes key and non-key fields
            ' alike.
            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True

            ViewState("FocusToCtrl") = Nothing
            ' The key is the screen code (second segment of HdnPageQryStrVal) followed by
            ' "PrntTlBarAXN", the same pattern FnGetIt uses when it records the launch mode.
            Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN") = Nothing
            ' Restores the default OM task script; when no default is stored, no script is
            ' registered.
            ViewState("OMTaskGroup") = ViewState("DefaultOMTask")
            If ViewState("OMTaskGroup") <> Nothing Then
                ' Passing True registers the script under "DefaultOMTask" rather than "OMTask", so
                ' it does not collide with a task started elsewhere in the same request.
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
    'This functionis used to clear the screen data if the user clicks clear button
    Private Sub ProcClearAction()
        Try
            'Clear the screen data.
            If ViewState("ClrKeyFlds") = True Then
                FnClearKeyCtls()
                If Not IsChildPage Then
                    FnClearParentFrmKeyCtls()
                End If
                ' Focus moves only if no "focus" script is registered yet in this request, so a
                ' focus set earlier by SetFocus wins.
                If Not IsStartupScriptRegistered("focus") Then
                    FnFocusToFirstKCtl()
                End If
            End If
            If ViewState("ClrNonKeyFlds") = True Then
                FnClearCtls()
                If Not IsChildPage Then
                    FnClearParentFrmCtls()
                End If
                If Not IsStartupScriptRegistered("focus") Then
                    FnFocusToFirstCtl()
                End If
            End If
            ' The dataset is cleared whatever the flags say.
            FnClearDataset()
        Catch
            Throw
        End Try
    End Sub
    'This function is used to enable the edit action.
    Private Sub ProcEditAction()
        Try
            ' Any result other than "-1" is treated as a refusal; the toolbar code in ToolTxt is
            ' passed to the message page and the action stops.
            Dim Retval = FnRetValues()   'Common code between Edit, Add, Open pgms
            If Retval <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            End If
            If FnRtnColValue("evRecModifiedStatus") = "Y" Then       'in edit action
                ' Builds the toolbar change value from the action code, e.g. ToolTxt "E" gives
                ' "E#D|Y"; the empty string adds nothing.
                HdnDynTlBrChange.Value = ToolTxt.Value + "" + "#" + "D" + "|" + "Y"
            End If

            FnRetriveFromDs()
            ViewState("ClrKeyFlds") = False       'so that keyfields will not be cleared
            ViewState("ClrNonKeyFlds") = False       'so that nonkeyfields will not be cleared
            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)
        Catch
            Throw
        End Try
    End Sub
    'This function is used to enable the add action.
    Private Sub ProcAddAction()
        Try
            Dim Retval = FnRetValues()
            If Retval <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            End If


            ' Add reloads from the dataset after clearing non-key controls, so key fields survive
            ' but old non-key values do not.
            If IsChildPage = False Then
                FnClearParentFrmCtls()
            End If
            FnClearCtls()
            FnRetriveFromDs()
            ViewState("ClrKeyFlds") = False      'so that keyfields will not be cleared
            ViewState("ClrNonKeyFlds") = True       'so that nonkeyfields will be cleared
            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)
        Catch
            Throw
        End Try
    End Sub

    'This function is used to change the authorisation mode to savepgm when user clicks main pg
    Private Sub ProcMainPgOpenAction()
        Try
            Dim StrAcr As String
            Dim RetVal As Object
            Dim StrMnuId As String
            Dim StrMnuPath As String
            ' HdnPageQryStrVal holds pipe-separated segments in the order menu id, screen code,
            ' menu path, access rights, the same order FnGetIt writes them.
            StrMnuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim ScrCode As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            StrMnuPath = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            StrAcr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)


            RetVal = FnRetValues()          'Common code between Edit, Add, Open pgms
            If RetVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                ' DoLdCMenu records whether the open went ahead: "N" on refusal, "Y" once state
                ' has been stored.
                ViewState("DoLdCMenu") = "N"
                Exit Sub
            End If
            ' State must be saved before the redirect, because the opened page reads it from
            ' storage and session.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
            ViewState("DoLdCMenu") = "Y"
            'To open the parameterised screen
            If IsChildPage Then

                ' Redirect with False does not end the response at once; the query string carries
                ' ACR, MID, SCR and MPT, and CHILD=YES marks a child page.
                Response.Redirect(StrOpenPageName + "?ACR=" + StrAcr + "&MID=" + StrMnuId + "&SCR=" + ScrCode + "&MPT=" + StrMnuPath + "&CHILD=YES", False)

            Else
                Response.Redirect(StrOpenPageName + "?ACR=" + StrAcr + "&MID=" + StrMnuId + "&SCR=" + ScrCode + "&MPT=" + StrMnuPath, False)
            End If
        Catch
            Throw
        End Try
    End Sub
    'This function is used to enable the view action.
    Private Sub ProcViewPgOpenAction()
        Try
            ' Forces view mode before the toolbar is rebuilt, so the script below draws the
            ' view-mode buttons.
            ToolTxt.Value = "V"
            FnChangeToPreTBAction()
            FnRetriveFromDs()
            ViewState("ClrKeyFlds") = False      'so that keyfields will not be cleared
            ViewState("ClrNonKeyFlds") = False       '  so that nonkeyfields will not be cleared
            ' Fields are shown but disabled, while the buttons stay enabled.
            FnShowNonKeyFlds(True, False)
            FnEnableCtls(False)
            FnEnableSubCtls(False)
            FnEnableBtnCtls(True)
        Catch
            Throw
        End Try
    End Sub

    'This function is to change the toolbar to previous mode
    Private Sub FnChangeToPreTBAction()
        Try
            Dim strTemp As String
            Dim ScrType As String
            ' The screen type comes from ViewState when present, else "Y" if the page has a child
            ' page, else "N"; e.g. with no ViewState value and a child page the script runs
            ' objTB.Build('Y') and objTB.fnChangeTBBtn('Y').
            If ViewState("ScrType") <> Nothing Then
                ScrType = ViewState("ScrType")
            ElseIf blnHasChildPage Then
                ScrType = "Y"
            Else
                ScrType = "N"
            End If
            HdnScrType.Value = Trim(ScrType)
            strTemp = "<SCRIPT language='javascript'>" + "objTB.Build('" + Trim(ScrType) + "');" + "objTB.fnChangeTBBtn('" + Trim(ScrType) + "');" + "</SCRIPT>"
            RegisterStartupScript("ChangeToPreTBAction", strTemp)
        Catch
            Throw
        End Try

    End Sub
    'This function is used to set forcus to a particular control.
    Private Sub SetFocus(ByVal ctrl As String)
        Try
            Dim strFocus As String
            ' The control id is placed into the script as given, so it must match an element id on
            ' the rendered page.
            strFocus = "<SCRIPT language='javascript'>" + "document.getElementById('" + ctrl + "').focus() " + "</SCRIPT>"
            ' Registered under "focus", the key ProcClearAction checks before moving focus itself.
            RegisterStartupScript("focus", strFocus)
        Catch
            Throw
        End Try

    End Sub
    'This function is used to start the om task group.
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Try
            Dim strOMTask As String
            ' strTaskGroup is raw script text; it is only wrapped in script tags.
            strOMTask = "<SCRIPT language='javascript'>" + strTaskGroup + "</SCRIPT>"
            'Start the Event from PB
            If Not IsFromPB Then
                RegisterStartupScript("OMTask", strOMTask)
            Else
                RegisterStartupScript("DefaultOMTask", strOMTask)
            End If
        Catch
            Throw

        End Try

    End Sub
    'To clear the OMTask Ds after the OM process is complete
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Try
            Dim i As Integer
            Dim drowConfig As DataRow
            'Clear all the ds values
            For i = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                drowConfig = dsFlds.Tables("TBLOMTASK").Rows(i)
                drowConfig.Item("CTLID") = ""
                drowConfig.Item("ENABLE") = ""
                drowConfig.Item("VISIBLE") = ""
                drowConfig.Item("READONLY") = ""
                drowConfig.Item("ROWHIDE") = ""
                drowConfig.Item("CLEARCTL") = ""
                drowConfig.Item("FOCUSTOCTRL") = ""
                drowConfig = Nothing
            Next
        Catch
            Throw
        End Try
    End Sub

    'To Assing the Caption values, while clicking the get it button
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal DView As DataView)
        Try
            Dim i As Integer
            ' Resource names carry the menu id plus one separator character as a prefix, so Mid
            ' from length+2 strips it, e.g. menu id "M10" and name "M10_PrmId" give Mid(name, 5) =
            ' "PrmId".
            Dim strTemp As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim selNodes As XmlNodeList
            Dim selNode As XmlNode
            Dim xPath As String
            'To show the caption values based on the resource file and not from the XML
            For i = 0 To DView.Count - 1
                xPath = "DETAIL/Table[PageCtlName='" + Mid(DView.Item(i).Item("Name"), strTemp.Length + 2) + "']/PageCtlName"
                selNode = xmlDoc.SelectSingleNode(xPath)
                If Not IsNothing(selNode) Then
                    ' Only the first PageCtlCaption under the matched node is overwritten with the
                    ' resource value.
                    selNodes = selNode.ParentNode.SelectNodes("PageCtlCaption")
                    If selNodes.Count > 0 Then
                        selNodes.Item(0).InnerText = DView.Item(i).Item("Value")
                    End If
                End If
            Next
        Catch
            Throw
        End Try

    End Sub
    'This function is used to fill the values in the Panel Legend Caption.
    Private Sub ProcAsgnValToCaptn(ByRef XmlDoc As XmlDocument)
        Try
            Dim StrMnuId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            ' Each caption is resolved by FnAsgnCaptn from the default text, the control key and
            ' the resource text stored under menu id + "_" + key in the current language.
            LTXTPGCaption.Text = FnAsgnCaptn(XmlDoc, "Branch Task Parameter Link", "PGCaption", objTdll.FNReadResource(StrMnuId + "_" + "PGCaption", strlang, "CAPTION"))
            LVLBOptionalPrm.Text = FnAsgnCaptn(XmlDoc, "Optional Parameter", "OptionalPrm", objTdll.FNReadResource(StrMnuId + "_" + "OptionalPrm", strlang, "CAPTION"))
            LVLBOutputPrm.Text = FnAsgnCaptn(XmlDoc, "Output Parameter", "OutputPrm", objTdll.FNReadResource(StrMnuId + "_" + "OutputPrm", strlang, "CAPTION"))
            LVLBPrmId.Text = FnAsgnCaptn(XmlDoc, "Parameter Id", "PrmId", objTdll.FNReadResource(StrMnuId + "_" + "PrmId", strlang, "CAPTION"))
            LVLBPrmvalue.Text = FnAsgnCaptn(XmlDoc, "Parameter Value", "Prmvalue", objTdll.FNReadResource(StrMnuId + "_" + "Prmvalue", strlang, "CAPTION"))
            LVLBPrmName.Text = FnAsgnCaptn(XmlDoc, "Parameter Name", "PrmName", objTdll.FNReadResource(StrMnuId + "_" + "PrmName", strlang, "CAPTION"))
            LTXTBrId.Text = FnAsgnCaptn(XmlDoc, "Branch Id", "BrId", objTdll.FNReadResource(StrMnuId + "_" + "BrId", strlang, "CAPTION"))
            LTXTTaskId.Text = FnAsgnCaptn(XmlDoc, "Task Id", "TaskId", objTdll.FNReadResource(StrMnuId + "_" + "TaskId", strlang, "CAPTION"))
            LCBOExecTime.Text = FnAsgnCaptn(XmlDoc, "Execute Time", "ExecTime", objTdll.FNReadResource(StrMnuId + "_" + "ExecTime", strlang, "CAPTION"))
        Catch
            Throw

        End Try

    End Sub


    ''' <summary>
    ''' Handles get draft (G), history (H) and unauthorised (U) in the same way: audit unless called
    ''' from the message page, then, if the page was opened in view mode (evOprtnTag "V"), record
    ''' the mode in session, store state and redirect to the add page; otherwise run the action in
    ''' place. Any other ToolTxt value does nothing, and the function never sets a return value.
    ''' </summary>
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            Dim StrMnuId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim ScrCode As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim StrMnuPath As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim StrAcr As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            If ToolTxt.Value.Trim() = "G" Then   'get draft
                If Not blnFrmShowMsg Then
                    ' The audit entry carries the session's unique id and user id, the menu id,
                    ' today's date in Global_asax.DateFormat and the action name.
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now().Date, Global_asax.DateFormat), "GetDraft")
                End If
                If (FnRtnColValue("evOprtnTag") = "V") Then
                    ' Session.Add overwrites an existing item, so the CALLED key always holds the
                    ' latest mode.
                    Session.Add(ScrCode & "CALLED", "G")
                    FnChangeColValues("evOprtnTag", "G")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName + "?ACR=" + StrAcr + "&MID=" + StrMnuId + "&SCR=" + ScrCode + "&MPT=" + StrMnuPath + "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName + "?ACR=" + StrAcr + "&MID=" + StrMnuId + "&SCR=" + ScrCode + "&MPT=" + StrMnuPath, False)
                    End If
                Else
                    ' Outside view mode the tag is switched first, then the draft is loaded and
                    ' state saved so a later page sees the new tag.
                    FnChangeColValues("evOprtnTag", "G")
                    ProcGetDraftAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim() = "H" Then   ' get history
                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now().Date, Global_asax.DateFormat), "History")
                End If
                If (FnRtnColValue("evOprtnTag") = "V") Then
                    Session.Add(ScrCode & "CALLED", "H")
                    FnChangeColValues("evOprtnTag", "H")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName + "?ACR=" + StrAcr + "&MID=" + StrMnuId + "&SCR=" + ScrCode + "&MPT=" + StrMnuPath + "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName + "?ACR=" + StrAcr + "&MID=" + StrMnuId + "&SCR=" + ScrCode + "&MPT=" + StrMnuPath, False)
                    End If

                Else
                    FnChangeColValues("evOprtnTag", "H")
                    ProcGetHistoryAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim() = "U" Then   ' get unauthorised
                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now().Date, Global_asax.DateFormat), "GetUnauthorised")
                End If
                If (FnRtnColValue("evOprtnTag") = "V") Then
                    Session.Add(ScrCode & "CALLED", "U")
                    FnChangeColValues("evOprtnTag", "U")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName + "?ACR=" + StrAcr + "&MID=" + StrMnuId + "&SCR=" + ScrCode + "&MPT=" + StrMnuPath + "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName + "?ACR=" + StrAcr + "&MID=" + StrMnuId + "&SCR=" + ScrCode + "&MPT=" + StrMnuPath, False)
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

    'This function is used to get the get it values.
    Private Function FnGetIt()
        Try
            Dim getItValue As String
            Dim result As Collection
            Dim urlwithparameters As String
            ' The entry is upper-cased before lookup, so users may type the code in any case.
            getItValue = Request.Form("txtGetIt").ToUpper           '-get the get it value
            result = New Collection
            result = objUIFunctions.FnGetItCommon(getItValue, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Session("evUsrId"), Session("evJobRole"))      'Call fngetit Comman functions
            ' FnGetItCommon returns Nothing for an invalid code; focus goes back to the input and
            ' nothing else changes.
            If IsNothing(result) Then                                                                       'If not valid value
                SetFocus("txtGetIt")                                              'Focus to getit control
                Exit Function
            Else
                'To capture the btn click event
                Session("BtnTriggered") = "btnGetIt"

                ' Only a HasValues of -1 is acted on; any other value falls through without
                ' effect.
                If result("HasValues") = -1 Then                                                    'If its value from zero
                    ' redirecting page 
                    urlwithparameters = HdnPageQryStrVal.Value
                    HdnPageQryStrVal.Value = result("MnuId") + "|"
                    HdnPageQryStrVal.Value = HdnPageQryStrVal.Value + result("ScreenId") + "|"
                    HdnPageQryStrVal.Value = HdnPageQryStrVal.Value + result("MenuPath") + "|"
                    HdnPageQryStrVal.Value = HdnPageQryStrVal.Value + result("AccessRights")

                    ' The CALLED value joins acronym, screen type, mode and key fields with
                    ' StrSeperator, with no separator after the key fields.
                    Session.Item(result("ScreenId") & "CALLED") = result("ScrAcronym") + StrSeperator           ' called value
                    Session.Item(result("ScreenId") & "CALLED") += result("ScrType") + StrSeperator
                    Session.Item(result("ScreenId") & "CALLED") += result("Mode") + StrSeperator
                    Session.Item(result("ScreenId") & "CALLED") += result("KeyFields")                  ' primary key

                    'New session variable created to know which mode the page is launched from Add/modify/view
                    Session(result("ScreenId") & "PrntTlBarAXN") = result("Mode")

                    'Opening a parameterized screen
                    If result("SplitLength") > 1 Then
                        Select Case UCase(result("ScrType"))
                            Case "EV"
                                Session("evScrType") = "EV"
                                RegisterStartupScript("OpenNewWindow", result("PageType"))
                            Case "N"
                                RegisterStartupScript("OpenNewWindow", result("PageType"))
                            Case Else
                                Response.Redirect(result("PageType"), False)
                        End Select
                    Else
                        Response.Redirect(result("PageType"), False)
                    End If

                    HdnPageQryStrVal.Value = urlwithparameters
                    Exit Function
                End If
            End If
        Catch
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Updates every entry of the ColnEntVar array whose NAME equals ItemName, not only the first;
    ''' with no match nothing changes. INNERTEXT is removed and re-added because a Collection item
    ''' cannot be reassigned by key. With Append, old "AB" and new "C" give "ABC".
    ''' </summary>
    Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
        Try
            Dim CCnt As Integer
            Dim strValue As Object
            For CCnt = 0 To UBound(ColnEntVar)
                If ColnEntVar(CCnt).Item("NAME") = ItemName Then
                    strValue = ColnEntVar(CCnt).Item("INNERTEXT")
                    ColnEntVar(CCnt).Remove("INNERTEXT")
                    If Append Then
                        ColnEntVar(CCnt).Add((strValue + ItemValue), "INNERTEXT")
                    Else
                        ColnEntVar(CCnt).Add(ItemValue, "INNERTEXT")
                    End If
                End If

            Next

        Catch
            Throw
        End Try
    End Function


End Class
End Namespace
