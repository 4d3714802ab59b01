' Code-behind for a view page that runs toolbar actions by clearing or reloading its controls,
' registering client startup scripts and sending the user to other pages. Cancel, Add and Edit set
' the ViewState flags ClrKeyFlds and ClrNonKeyFlds, and ProcClearAction later reads them to decide
' which controls to clear. Each action that leaves the page first calls AsgnEntColintoStorage and
' AsgnDsfldsintoSession, then redirects with ACR, MID, SCR and MPT values. Those values are read
' from positions 1 to 4 of HdnPageQryStrVal, which FnGetIt builds as
' MnuId|ScreenId|MenuPath|AccessRights. Captions come from an XML document and resource lookups
' keyed by the current node id.
Imports System.Xml
Imports System.Web.UI.WebControls
Namespace WELNONO
Partial Public Class UL_TaskEntity_View
    Inherits System.Web.UI.Page

#Region " Generator Code: Event Handler Proc" ''Don't modify this line


#Region "User defined Functions/Procedures"

    ''' <summary>
    ''' Resets the page to its empty state: blanks the four status labels and their matching entity
    ''' columns, hides Xml2 and sets both clear flags to True so that a later ProcClearAction clears
    ''' key and non-key controls alike. Exceptions are rethrown unchanged here and in every other
    ''' routine, so callers handle them.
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
            FnChangeColValues("evRecStatus", "", False)
            FnChangeColValues("evRecModifiedStatus", "", False)
            FnChangeColValues("evModifiedBy", "", False)
            FnChangeColValues("evModifiedDate", "", False)
            Xml2.Visible = False
            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            ViewState("FocusToCtrl") = Nothing
            ' Drops the toolbar mode stored under the screen name (position 2) plus
            ' "PrntTlBarAXN", the same key FnGetIt fills with the target screen's mode.
            Session.Item(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "PrntTlBarAXN") = Nothing
            ' Restores the default task-group script and registers it with IsFromPB True, so it
            ' goes under the "DefaultOMTask" key rather than "OMTask".
            ViewState("OMTaskGroup") = ViewState("DefaultOMTask")
            If ViewState("OMTaskGroup") <> Nothing Then ProcRegStartOMTask(ViewState("OMTaskGroup"), True)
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
    ''' Consumes the flags set by Cancel, Add, Edit and view-open: key controls are cleared only
    ''' when ClrKeyFlds is True, and non-key controls only when ClrNonKeyFlds is True. The dataset
    ''' is always cleared.
    ''' </summary>
    Private Sub ProcClearAction()
        Try
            If ViewState("ClrKeyFlds") = True Then
                FnClearKeyCtls()
                If Not IsChildPage Then FnClearParentFrmKeyCtls()
                ' A script already registered under "focus" (SetFocus uses that key) is kept,
                ' because only one startup script per key is emitted; otherwise focus moves to the
                ' first key control.
                If Not IsStartupScriptRegistered("focus") Then FnFocusToFirstKCtl()
            End If
            If ViewState("ClrNonKeyFlds") = True Then
                FnClearCtls()
                If Not IsChildPage Then FnClearParentFrmCtls()
                If Not IsStartupScriptRegistered("focus") Then FnFocusToFirstCtl()
            End If
            FnClearDataset()
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Proceeds only when FnRetValues returns "-1"; any other result shows the message page for the
    ''' current toolbar code and stops before any data is loaded.
    ''' </summary>
    Private Sub ProcEditAction()
        Try
            Dim strVals As Object
            strVals = FnRetValues()
            If strVals <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim)
                Exit Sub
            End If
            ' For a record whose evRecModifiedStatus is "Y", the toolbar code gets "#D|Y" appended
            ' in HdnDynTlBrChange; for example, a code of "E" becomes "E#D|Y".
            If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                HdnDynTlBrChange.Value = ToolTxt.Value & "#D|Y"
            End If
            FnRetriveFromDs()
            ' Both flags are False, so a following ProcClearAction keeps the keys and the values
            ' just loaded.
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True)
            FnEnableBtnCtls(True)
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Same "-1" guard as ProcEditAction, but the non-key controls are emptied before loading.
    ''' Afterwards ClrKeyFlds is False and ClrNonKeyFlds is True, so a later clear keeps the keys
    ''' and wipes the other fields.
    ''' </summary>
    Private Sub ProcAddAction()
        Try
            Dim strVals As Object
            strVals = FnRetValues()
            If strVals <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim)
                Exit Sub
            End If
            If Not IsChildPage Then FnClearParentFrmCtls()
            FnClearCtls()
            FnRetriveFromDs()
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = True
            FnShowNonKeyFlds(True)
            FnEnableBtnCtls(True)
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Persists entity columns and dataset fields, then redirects to StrOpenPageName. A failed
    ''' FnRetValues check sets DoLdCMenu to "N" instead and stays on the page.
    ''' </summary>
    Private Sub ProcMainPgOpenAction()
        Try
            Dim currNodeId, strScrName, strScrType, strAcr As String, AllVals As Object
            currNodeId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            strScrName = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            strScrType = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            strAcr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            AllVals = FnRetValues()
            If AllVals <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim)
                ViewState("DoLdCMenu") = "N"
                Exit Sub
            End If
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
            ViewState("DoLdCMenu") = "Y"
            If IsChildPage Then
                ' Redirect with endResponse False lets the current request finish normally. For a
                ' hidden value "N1|S1|T1|A1", the query becomes ?ACR=A1&MID=N1&SCR=S1&MPT=T1, with
                ' &CHILD=YES added for child pages.
                Response.Redirect(StrOpenPageName + "?ACR=" + strAcr + "&MID=" + currNodeId + "&SCR=" + strScrName + "&MPT=" + strScrType + "&CHILD=YES", False)
            Else
                Response.Redirect(StrOpenPageName + "?ACR=" + strAcr + "&MID=" + currNodeId + "&SCR=" + strScrName + "&MPT=" + strScrType, False)
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Switches to view mode: ToolTxt is forced to "V" before the toolbar script is built. The
    ''' record is then loaded, and data and sub-controls are disabled while button controls stay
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
    ''' Chooses the screen-type flag passed to the client toolbar. A value in ViewState("ScrType")
    ''' wins; otherwise blnHasChildPage gives "Y" or "N". The flag is stored in HdnScrType and used
    ''' by both objTB calls.
    ''' </summary>
    Private Sub FnChangeToPreTBAction()
        Try
            Dim scrWthChild, strRegStrtUpVar As String
            If ViewState("ScrType") <> Nothing Then
                scrWthChild = CType(ViewState("ScrType"), String)
            ElseIf blnHasChildPage Then
                scrWthChild = "Y"
            Else
                scrWthChild = "N"
            End If
            HdnScrType.Value = Trim(scrWthChild)
            strRegStrtUpVar = "<SCRIPT language='javascript'>objTB.Build('" + Trim(scrWthChild) + "');objTB.fnChangeTBBtn('" + Trim(scrWthChild) + "');</SCRIPT>"
            ' Registered under a fixed key, so the toolbar script is emitted once per response.
            RegisterStartupScript("ChangeToPreTBAction", strRegStrtUpVar)
            Exit Sub
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' ctrl is the client id placed inside getElementById. Using the "focus" key makes
    ''' ProcClearAction leave this focus in place.
    ''' </summary>
    Private Sub SetFocus(ByVal ctrl As String)
        Try
            Dim strFocusinFn As String = "<SCRIPT language='javascript'>document.getElementById(" & "'" & ctrl & "').focus() </SCRIPT>"
            RegisterStartupScript("focus", strFocusinFn)
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' strTaskGroup is raw script text wrapped in script tags. IsFromPB picks the key "OMTask" or
    ''' "DefaultOMTask", so both scripts can be registered in the same response.
    ''' </summary>
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Try
            Dim StrRegStopfnOnModal As String = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"
            If Not IsFromPB Then
                RegisterStartupScript("OMTask", StrRegStopfnOnModal)
            Else
                RegisterStartupScript("DefaultOMTask", StrRegStopfnOnModal)
            End If

        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Blanks the seven control-setting columns of every row in TBLOMTASK while keeping the rows.
    ''' The table is changed in place, and an empty table makes the loop run zero times (0 To -1).
    ''' </summary>
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Try
            Dim iTcount, itemp As Integer
            iTcount = dsFlds.Tables("TBLOMTASK").Rows.Count - 1
            For itemp = 0 To iTcount
                With dsFlds.Tables("TBLOMTASK").Rows(itemp)
                    .Item("CTLID") = ""
                    .Item("ENABLE") = ""
                    .Item("VISIBLE") = ""
                    .Item("READONLY") = ""
                    .Item("ROWHIDE") = ""
                    .Item("CLEARCTL") = ""
                    .Item("FOCUSTOCTRL") = ""
                End With
            Next
            Exit Sub
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Copies each DataView row's Value into the caption of the matching XML table entry. Rows with
    ''' no matching PageCtlName or no PageCtlCaption child are skipped.
    ''' </summary>
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As XmlDocument, _
                              ByVal DView As DataView)
        Try
            Dim itemp As Integer
            Dim strXp, strTSet, strTbl As String
            strTSet = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim xnode As XmlNode
            Dim xds As XmlNodeList
            For itemp = 0 To DView.Count - 1
                ' Name starts with the current node id plus one separator character, which Mid
                ' drops. For node "12", "12_TaskId" yields "TaskId", because Mid starts at
                ' position 4.
                strTbl = Mid(DView.Item(itemp).Item("Name"), strTSet.Length + 2)
                strXp = "DETAIL/Table[PageCtlName='" & strTbl & "']/PageCtlName"
                xnode = xmlDoc.SelectSingleNode(strXp)
                If Not IsNothing(xnode) Then
                    xds = xnode.ParentNode.SelectNodes("PageCtlCaption")
                    If xds.Count > 0 Then
                        xds.Item(0).InnerText = DView.Item(itemp).Item("Value")
                    End If
                End If
            Next
            Exit Sub
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Sets each label's text through FnAsgnCaptn from the XML document, an English default, the
    ''' control key and a CAPTION resource looked up as "&lt;node id&gt;_&lt;key&gt;" in strlang.
    ''' </summary>
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As XmlDocument)
        Try
            Dim CurrNodeId As String
            CurrNodeId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            LTXTPGCaption.Text = FnAsgnCaptn(xmlDoc, "Task Entity Details", "PGCaption", objTdll.FNReadResource(CurrNodeId & "_PGCaption", strlang, "CAPTION"))
            LCHKOptionalPrm.Text = FnAsgnCaptn(xmlDoc, "Optional Parameter", "OptionalPrm", objTdll.FNReadResource(CurrNodeId & "_OptionalPrm", strlang, "CAPTION"))
            LCHKOutputPrm.Text = FnAsgnCaptn(xmlDoc, "Output Parameter", "OutputPrm", objTdll.FNReadResource(CurrNodeId & "_OutputPrm", strlang, "CAPTION"))
            LVLBCompNameSpace.Text = FnAsgnCaptn(xmlDoc, "Namespace Name", "CompNameSpace", objTdll.FNReadResource(CurrNodeId & "_CompNameSpace", strlang, "CAPTION"))
            LVLBCompFnRtnType.Text = FnAsgnCaptn(xmlDoc, "Function Return Type", "CompFnRtnType", objTdll.FNReadResource(CurrNodeId & "_CompFnRtnType", strlang, "CAPTION"))
            LVLBPrmType.Text = FnAsgnCaptn(xmlDoc, "Parameter Type", "PrmType", objTdll.FNReadResource(CurrNodeId & "_PrmType", strlang, "CAPTION"))
            LVLBPrmName.Text = FnAsgnCaptn(xmlDoc, "Parameter Name", "PrmName", objTdll.FNReadResource(CurrNodeId & "_PrmName", strlang, "CAPTION"))
            LVLBCompClass.Text = FnAsgnCaptn(xmlDoc, "Class Name", "CompClass", objTdll.FNReadResource(CurrNodeId & "_CompClass", strlang, "CAPTION"))
            LVLBCompFnName.Text = FnAsgnCaptn(xmlDoc, "Function Name", "CompFnName", objTdll.FNReadResource(CurrNodeId & "_CompFnName", strlang, "CAPTION"))
            LVLBPath.Text = FnAsgnCaptn(xmlDoc, "Component Path", "Path", objTdll.FNReadResource(CurrNodeId & "_Path", strlang, "CAPTION"))
            LVLBCompName.Text = FnAsgnCaptn(xmlDoc, "Component Name", "CompName", objTdll.FNReadResource(CurrNodeId & "_CompName", strlang, "CAPTION"))
            LVLBQryTxt.Text = FnAsgnCaptn(xmlDoc, "SP Name", "QryTxt", objTdll.FNReadResource(CurrNodeId & "_QryTxt", strlang, "CAPTION"))
            LTXTTaskId.Text = FnAsgnCaptn(xmlDoc, "Task Id", "TaskId", objTdll.FNReadResource(CurrNodeId & "_TaskId", strlang, "CAPTION"))
            LVLBTaskName.Text = FnAsgnCaptn(xmlDoc, "Task Name", "TaskName", objTdll.FNReadResource(CurrNodeId & "_TaskName", strlang, "CAPTION"))
            LVLBTaskType.Text = FnAsgnCaptn(xmlDoc, "Task Type", "TaskType", objTdll.FNReadResource(CurrNodeId & "_TaskType", strlang, "CAPTION"))
            Exit Sub
        Catch
            Throw
        End Try
    End Sub
#End Region

#End Region

#Region "Common GHU GU"
    ''' <summary>
    ''' Handles toolbar codes G, H and U with the same pattern; any other code does nothing. Unless
    ''' blnFrmShowMsg is True, an audit entry is written first. When evOprtnTag is "V", the code is
    ''' saved in Session "&lt;screen&gt;CALLED", the tag is set and the user is redirected to
    ''' StrAddPageName. Otherwise the matching action runs on this page and the state is persisted.
    ''' </summary>
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False) As Object
        Try
            'ToolBars Common Code For GHU GU
            Dim currNodeId, strScrName, strScrType, strAcr As String
            currNodeId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            strScrName = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            strScrType = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            strAcr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            If ToolTxt.Value.Trim = "G" Then
                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    ' Session.Add replaces any earlier value under this key, so the add page sees
                    ' only the latest code.
                    Session.Add(strScrName & "CALLED", "G")
                    'Put the BtnTriggered-G, so on opening the page in Add Mode, verify the data and accept the record.
                    FnChangeColValues("evOprtnTag", "G")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName + "?ACR=" + strAcr + "&MID=" + currNodeId + "&SCR=" + strScrName + "&MPT=" + strScrType + "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName + "?ACR=" + strAcr + "&MID=" + currNodeId + "&SCR=" + strScrName + "&MPT=" + strScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "G")
                    ' Persisting after the action stores whatever ProcGetDraftAction loaded for
                    ' the next request.
                    ProcGetDraftAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim = "H" Then
                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(strScrName & "CALLED", "H")
                    'Put the BtnTriggered-H, so on opening the page in Add Mode, verify the data and accept the record.
                    FnChangeColValues("evOprtnTag", "H")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName + "?ACR=" + strAcr + "&MID=" + currNodeId + "&SCR=" + strScrName + "&MPT=" + strScrType + "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName + "?ACR=" + strAcr + "&MID=" + currNodeId + "&SCR=" + strScrName + "&MPT=" + strScrType, False)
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
                    Session.Add(strScrName & "CALLED", "U")
                    'Put the BtnTriggered-U, so on opening the page in Add Mode, verify the data and accept the record.
                    FnChangeColValues("evOprtnTag", "U")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName + "?ACR=" + strAcr + "&MID=" + currNodeId + "&SCR=" + strScrName + "&MPT=" + strScrType + "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName + "?ACR=" + strAcr + "&MID=" + currNodeId + "&SCR=" + strScrName + "&MPT=" + strScrType, False)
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
#End Region

#Region "Common GetIt"
    ''' <summary>
    ''' Looks up the screen typed in txtGetIt (upper-cased) for the current user and job role. A
    ''' Nothing result means the value was rejected, and focus returns to the textbox.
    ''' </summary>
    Private Function FnGetIt()
        Try
            Dim strGetITValue As String
            Dim objItBtnCmp As Collection
            strGetITValue = Request.Form("txtGetIt").ToUpper
            objItBtnCmp = New Collection
            objItBtnCmp = objUIFunctions.FnGetItCommon(strGetITValue, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Session("evUsrId"), Session("evJobRole"))
            If IsNothing(objItBtnCmp) Then 'Invalid GetIt Value..
                SetFocus("txtGetIt")
                Exit Function
            End If
            Dim StrTempVal As String
            Session("BtnTriggered") = "btnGetIt"
            ' Only a HasValues of -1 leads to navigation; any other value leaves the page as it
            ' is.
            If objItBtnCmp.Item("HasValues") = -1 Then
                ' HdnPageQryStrVal is overwritten with the target screen's
                ' MnuId|ScreenId|MenuPath|AccessRights while the target is opened, and restored
                ' from StrTempVal afterwards.
                StrTempVal = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = objItBtnCmp.Item("MnuId") + "|"
                HdnPageQryStrVal.Value += objItBtnCmp.Item("ScreenId") + "|"
                HdnPageQryStrVal.Value += objItBtnCmp.Item("MenuPath") + "|"
                HdnPageQryStrVal.Value += objItBtnCmp.Item("AccessRights")
                ' The target's "CALLED" entry joins acronym, type, mode and key fields with
                ' StrSeperator, in that order.
                Session.Item(objItBtnCmp.Item("ScreenId") & "CALLED") = objItBtnCmp.Item("ScrAcronym") + StrSeperator
                Session.Item(objItBtnCmp.Item("ScreenId") & "CALLED") += objItBtnCmp.Item("ScrType") + StrSeperator
                Session.Item(objItBtnCmp.Item("ScreenId") & "CALLED") += objItBtnCmp.Item("Mode") + StrSeperator
                Session.Item(objItBtnCmp.Item("ScreenId") & "CALLED") += objItBtnCmp.Item("KeyFields")
                Session.Item(objItBtnCmp.Item("ScreenId") & "PrntTlBarAXN") = objItBtnCmp.Item("Mode") 'Screen Title ToolBars
                ' When SplitLength is above 1 and ScrType is "EV" or "N", PageType is emitted as a
                ' startup script. Any other ScrType, or a SplitLength of 1 or less, redirects to
                ' PageType.
                If objItBtnCmp.Item("SplitLength") > 1 Then
                    Select Case UCase(objItBtnCmp.Item("ScrType"))
                        Case "EV"
                            Session.Item("evScrType") = "EV"
                            RegisterStartupScript("OpenNewWindow", CType(objItBtnCmp.Item("PageType"), String))
                        Case "N"
                            RegisterStartupScript("OpenNewWindow", CType(objItBtnCmp.Item("PageType"), String))
                        Case Else
                            Response.Redirect(objItBtnCmp.Item("PageType"), False)
                    End Select
                Else
                    Response.Redirect(objItBtnCmp.Item("PageType"), False)
                End If
                ' Reached even after a redirect because endResponse is False, so the page's own
                ' routing values are always put back.
                HdnPageQryStrVal.Value = StrTempVal
            End If
            Exit Function
        Catch
            Throw
        End Try
    End Function
#End Region

End Class
End Namespace
