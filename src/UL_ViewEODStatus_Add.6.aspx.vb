' Code-behind for a page that shows EOD status records, driven by the one-letter toolbar action
' held in ToolTxt. Each Proc...Action routine fills or resets the controls and sets the ViewState
' flags ClrKeyFlds and ClrNonKeyFlds, which ProcClearAction reads on a later call to decide which
' control groups to empty. Entity values live in the ColnEntVar array of collections and are read
' and written by name through FnRtnColValue and FnChangeColValues. Before moving to another page,
' the routines store those values and the dataset fields, then redirect with the MID, SCR, MPT and
' ACR values taken from HdnPageQryStrVal. Focus, toolbar rebuilding and task scripts are queued as
' startup scripts, and a script already registered under "focus" keeps the clear routine from
' moving focus again.
Imports WELNONOFRW.FRW
Imports WELNONO.ClientFunctions
Imports System.Xml.Xsl
Imports System.Math
Imports WELNONOFRW.FRW.TTDeveloper

Namespace WELNONO
Partial Public Class UL_ViewEODStatus_Add
    Inherits System.Web.UI.Page


#Region "Variables"

#End Region

#Region "Controls"
#End Region

    ''' <summary>
    ''' Returns the page to its starting state: it blanks the four record status labels and their
    ''' entity columns, hides Xml2, and arms both clear flags so the next ProcClearAction empties
    ''' key and non-key controls. Parent-frame controls are cleared only when this is not a child
    ''' page.
    ''' </summary>
    Private Sub ProcCancelAction()
        Try
            If Not IsChildPage Then FnClearParentFrmCtls()
            If Not IsChildPage Then FnClearParentFrmKeyCtls()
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
            ' The key is the screen id followed by "PrntTlBarAXN", the same key FnGetIt fills with
            ' the target mode, so this drops any toolbar mode stored for this screen.
            Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.SCR) + "PrntTlBarAXN") = Nothing
            ' The default task is registered with IsFromPB True, so it goes under the
            ' "DefaultOMTask" script key; when no default is stored, nothing is registered.
            ViewState("OMTaskGroup") = ViewState("DefaultOMTask")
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
    ''' Clears only the groups the previous action marked. After ProcAddAction only non-key controls
    ''' are cleared (ClrKeyFlds False, ClrNonKeyFlds True), after ProcEditAction or
    ''' ProcViewPgOpenAction neither group is, and after ProcCancelAction both are. The dataset is
    ''' cleared in every case.
    ''' </summary>
    Private Sub ProcClearAction()
        Try
            If ViewState("ClrKeyFlds") = True Then
                FnClearKeyCtls()
                If Not IsChildPage Then FnClearParentFrmKeyCtls()
                ' Focus moves only if no script is registered yet under "focus" in this request,
                ' so a focus request such as SetFocus made earlier is kept.
                If Not IsStartupScriptRegistered("focus") Then
                    FnFocusToFirstKCtl()
                End If
            End If
            If ViewState("ClrNonKeyFlds") = True Then
                FnClearCtls()
                If Not IsChildPage Then FnClearParentFrmCtls()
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
    ''' Runs only when FnRetValues returns "-1"; any other result shows the message page for the
    ''' current toolbar action and stops. Both clear flags end False, so a later clear keeps every
    ''' field that was loaded.
    ''' </summary>
    Private Sub ProcEditAction()
        Dim strMsgType As Object
        Try
            strMsgType = FnRetValues()
            If strMsgType <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If

            ' For a record whose evRecModifiedStatus is "Y", "#D|Y" is appended to the toolbar
            ' code, so action "E" is written as "E#D|Y".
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
    ''' Uses the same FnRetValues gate as edit, but empties the current controls (and parent-frame
    ''' controls on a non-child page) before loading from the dataset. It leaves ClrNonKeyFlds True,
    ''' so a later clear empties the non-key fields while the key fields stay.
    ''' </summary>
    Private Sub ProcAddAction()
        Dim strMsgType As Object
        Try
            strMsgType = FnRetValues()
            If strMsgType <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            If Not IsChildPage Then FnClearParentFrmCtls()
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
    ''' The four query values are read before the FnRetValues check. On failure, DoLdCMenu is set to
    ''' "N" and no redirect happens. On success, entity columns and dataset fields are stored first,
    ''' so the opened page can read them.
    ''' </summary>
    Private Sub ProcMainPgOpenAction()
        Dim strMsgType As Object
        Dim StrpageModuleId, StrpageScrId, StrpageMnuPath, StrpageAcr As String
        Try
            StrpageModuleId = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.MID)
            StrpageScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.SCR)
            StrpageMnuPath = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.MPT)
            StrpageAcr = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.ACR)
            strMsgType = FnRetValues()

            If strMsgType <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                ViewState("DoLdCMenu") = "N"
                Exit Sub
            End If
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
            ViewState("DoLdCMenu") = "Y"
            If IsChildPage = True Then
                ' Builds a URL such as StrOpenPageName?ACR=a&MID=m&SCR=s&MPT=p&CHILD=YES. The
                ' False argument lets the request finish instead of aborting the thread, so the
                ' Catch does not see an abort exception.
                Response.Redirect(StrOpenPageName + "?ACR=" + StrpageAcr + "&MID=" + StrpageModuleId + "&SCR=" + StrpageScrId + "&MPT=" + StrpageMnuPath + "&CHILD=YES", False)
            Else
                Response.Redirect(StrOpenPageName + "?ACR=" + StrpageAcr + "&MID=" + StrpageModuleId + "&SCR=" + StrpageScrId + "&MPT=" + StrpageMnuPath, False)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Forces the action to "V" and rebuilds the client toolbar before loading. Edit controls and
    ''' sub-controls are then disabled, while the button controls stay enabled.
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
    ''' Picks the toolbar mode: ViewState ScrType when set, otherwise "Y" when blnHasChildPage is
    ''' True, else "N". The mode is stored in HdnScrType and passed to objTB.Build and
    ''' objTB.fnChangeTBBtn under one script key, so a second call in the same request adds nothing.
    ''' </summary>
    Private Sub FnChangeToPreTBAction()
        Try
            Dim strClientScript, Status As String
            If ViewState("ScrType") <> Nothing Then
                Status = ViewState("ScrType")
            Else
                If blnHasChildPage = True Then
                    Status = "Y"
                Else
                    Status = "N"
                End If
            End If
            HdnScrType.Value = Trim(Status)
            strClientScript = "<SCRIPT language='javascript'>objTB.Build('" & Trim(Status) & "');objTB.fnChangeTBBtn('" & Trim(Status) & "');</SCRIPT>"
            RegisterStartupScript("ChangeToPreTBAction", strClientScript)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' ctrl is the rendered element id, for example "txtGetIt". Registering under the key "focus"
    ''' is what ProcClearAction checks, so a call made before clearing keeps this focus.
    ''' </summary>
    Private Sub SetFocus(ByVal ctrl As String)
        Try
            Dim sScript As String
            sScript = "<SCRIPT language='javascript'>document.getElementById('" + ctrl + "').focus() </SCRIPT>"
            RegisterStartupScript("focus", sScript)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' strTaskGroup must already be JavaScript source; it is only wrapped in a script tag. The
    ''' separate keys "OMTask" and "DefaultOMTask" let an ordinary task and the default task both be
    ''' registered in one request.
    ''' </summary>
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Try
            Dim strClientScript As String
            strClientScript = "<SCRIPT language='javascript'>" + strTaskGroup + "</SCRIPT>"
            If Not IsFromPB Then
                RegisterStartupScript("OMTask", strClientScript)
            Else
                RegisterStartupScript("DefaultOMTask", strClientScript)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Blanks the seven control-setting columns of every row in TBLOMTASK, leaving the row count
    ''' and other columns unchanged. If the table is missing, Tables returns Nothing and the
    ''' resulting NullReferenceException is rethrown.
    ''' </summary>
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Dim intPos As Integer
        Dim dtrow As DataRow
        Try
            For intPos = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                dtrow = dsFlds.Tables("TBLOMTASK").Rows(intPos)
                dtrow("CTLID") = ""
                dtrow("ENABLE") = ""
                dtrow("VISIBLE") = ""
                dtrow("READONLY") = ""
                dtrow("ROWHIDE") = ""
                dtrow("CLEARCTL") = ""
                dtrow("FOCUSTOCTRL") = ""
            Next
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Copies captions from the view into the page XML. Each row's Name loses the module-id prefix
    ''' plus one more character: with MID "AB", Mid("AB_Field1", 4) gives "Field1". That text is
    ''' matched against DETAIL/Table/PageCtlName, and the first PageCtlCaption sibling receives the
    ''' row's Value. Rows without a matching node are skipped.
    ''' </summary>
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As Xml.XmlDocument, ByVal DView As DataView)
        Dim strTblPrefix As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.MID)
        Dim NewXmlNode As Xml.XmlNode
        Dim TmpXmlNodeLst As Xml.XmlNodeList
        Dim StrFldId As String
        Dim intPos As Integer
        Try
            For intPos = 0 To DView.Count - 1
                StrFldId = "DETAIL/Table[PageCtlName='" & Mid(DView(intPos).Item("Name"), strTblPrefix.Length + 2) & "']/PageCtlName"
                NewXmlNode = xmlDoc.SelectSingleNode(StrFldId)
                If IsNothing(NewXmlNode) = False Then
                    TmpXmlNodeLst = NewXmlNode.ParentNode.SelectNodes("PageCtlCaption")
                    If TmpXmlNodeLst.Count > 0 Then
                        TmpXmlNodeLst.Item(0).InnerText = DView(intPos).Item("Value")
                    End If
                End If
            Next
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' StrScrId holds the MID value. "Viewing EOD Status" is passed with the "PGCaption" key
    ''' alongside the resource text read for MID_PGCaption in the current language.
    ''' </summary>
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As Xml.XmlDocument)
        Dim StrScrId As String
        Try
            StrScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.MID)
            LTXTPGCaption.Text = FnAsgnCaptn(xmlDoc, "Viewing EOD Status", "PGCaption", objTdll.FNReadResource(StrScrId & "_PGCaption", strlang, "CAPTION"))
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Handles the G, H and U toolbar actions in the same way, and any other letter does nothing.
    ''' An audit entry is written unless blnFrmShowMsg is True. The function never assigns a result,
    ''' so it returns Nothing.
    ''' </summary>
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False) As Object
        Try
            Dim StrpageModuleId, StrpageScrId, StrpageMnuPath, StrpageAcr As String
            StrpageModuleId = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.MID)
            StrpageScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.SCR)
            StrpageMnuPath = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.MPT)
            StrpageAcr = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.ACR)

            If ToolTxt.Value.Trim = "G" Then
                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.MID), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                End If
                ' When the current operation tag is "V", the letter is kept in session under
                ' screen id + "CALLED" and the request is redirected to StrAddPageName. For
                ' example, "G" while viewing sends the user to the add page, which then finds "G"
                ' there.
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrpageScrId + "CALLED", "G")
                    FnChangeColValues("evOprtnTag", "G")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage = True Then
                        Response.Redirect(StrAddPageName + "?ACR=" + StrpageAcr + "&MID=" + StrpageModuleId + "&SCR=" + StrpageScrId + "&MPT=" + StrpageMnuPath + "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName + "?ACR=" + StrpageAcr + "&MID=" + StrpageModuleId + "&SCR=" + StrpageScrId + "&MPT=" + StrpageMnuPath, False)
                    End If
                Else
                    ' On any other page state, the draft is fetched here, and the values are
                    ' stored afterward so the stored copy includes what ProcGetDraftAction loaded.
                    FnChangeColValues("evOprtnTag", "G")
                    ProcGetDraftAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim = "H" Then
                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.MID), Format(Now.Date, Global_asax.DateFormat), "History")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrpageScrId + "CALLED", "H")
                    FnChangeColValues("evOprtnTag", "H")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage = True Then
                        Response.Redirect(StrAddPageName + "?ACR=" + StrpageAcr + "&MID=" + StrpageModuleId + "&SCR=" + StrpageScrId + "&MPT=" + StrpageMnuPath + "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName + "?ACR=" + StrpageAcr + "&MID=" + StrpageModuleId + "&SCR=" + StrpageScrId + "&MPT=" + StrpageMnuPath, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "H")
                    ProcGetHistoryAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim = "U" Then
                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.MID), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrpageScrId + "CALLED", "U")
                    FnChangeColValues("evOprtnTag", "U")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage = True Then
                        Response.Redirect(StrAddPageName + "?ACR=" + StrpageAcr + "&MID=" + StrpageModuleId + "&SCR=" + StrpageScrId + "&MPT=" + StrpageMnuPath + "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName + "?ACR=" + StrpageAcr + "&MID=" + StrpageModuleId + "&SCR=" + StrpageScrId + "&MPT=" + StrpageMnuPath, False)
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
    ''' Looks up the upper-cased txtGetIt text for this screen, user and job role. When the lookup
    ''' returns Nothing, focus goes back to txtGetIt and nothing else changes.
    ''' </summary>
    Private Function FnGetIt() As Object
        Try
            Dim colGetIt As Collection
            Dim strGetIt As String = Request.Form("txtGetIt").ToUpper
            colGetIt = New Collection
            colGetIt = objUIFunctions.FnGetItCommon(strGetIt, FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.SCR), Session("evUsrId"), Session("evJobRole"))
            Dim strPrevQryStr As String
            If IsNothing(colGetIt) Then
                SetFocus("txtGetIt")
                Exit Function
            End If
            Session("BtnTriggered") = "btnGetIt"
            ' HdnPageQryStrVal is temporarily rewritten as MnuId|ScreenId|MenuPath|AccessRights
            ' for the target screen. Its CALLED session entry joins acronym, type, mode and key
            ' fields with StrSeperator, and the mode is also kept under PrntTlBarAXN.
            If colGetIt("HasValues") = -1 Then
                strPrevQryStr = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = colGetIt("MnuId") + "|"
                HdnPageQryStrVal.Value += colGetIt("ScreenId") + "|"
                HdnPageQryStrVal.Value += colGetIt("MenuPath") + "|"
                HdnPageQryStrVal.Value += colGetIt("AccessRights")
                Session(colGetIt("ScreenId") & "CALLED") = colGetIt("ScrAcronym") + StrSeperator
                Session(colGetIt("ScreenId") & "CALLED") += colGetIt("ScrType") + StrSeperator
                Session(colGetIt("ScreenId") & "CALLED") += colGetIt("Mode") + StrSeperator
                Session(colGetIt("ScreenId") & "CALLED") += colGetIt("KeyFields")
                Session(colGetIt("ScreenId") & "PrntTlBarAXN") = colGetIt("Mode")
                ' With SplitLength above 1, types "EV" and "N" register PageType as a startup
                ' script under "OpenNewWindow", so it must be script markup; "EV" also sets
                ' evScrType. Every other case redirects to PageType as a URL.
                If colGetIt("SplitLength") > 1 Then
                    Select Case UCase(colGetIt("ScrType"))
                        Case "EV"
                            Session("evScrType") = "EV"
                            RegisterStartupScript("OpenNewWindow", colGetIt("PageType"))
                        Case "N"
                            RegisterStartupScript("OpenNewWindow", colGetIt("PageType"))
                        Case Else
                            Response.Redirect(colGetIt("PageType"), False)
                    End Select
                Else
                    Response.Redirect(colGetIt("PageType"), False)
                End If
                ' Restores this page's own query values, because the False redirect or the
                ' new-window script still lets the current page render.
                HdnPageQryStrVal.Value = strPrevQryStr
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Changes every element whose NAME matches, not only the first. INNERTEXT is removed and
    ''' re-added because a Collection item cannot be assigned in place; with Append, "AB" plus "C"
    ''' gives "ABC". Unlike FnRtnColValue, there is no check for ColnEntVar being Nothing.
    ''' </summary>
    Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False) As Object
        Try
            Dim intPos As Integer
            Dim objPrevValue As Object
            For intPos = 0 To UBound(ColnEntVar, 1)
                If ColnEntVar(intPos).Item("NAME") = ItemName Then
                    objPrevValue = ColnEntVar(intPos).Item("INNERTEXT")
                    ColnEntVar(intPos).Remove("INNERTEXT")
                    If Append Then
                        ColnEntVar(intPos).Add(objPrevValue + ItemValue, "INNERTEXT")
                    Else
                        ColnEntVar(intPos).Add(ItemValue, "INNERTEXT")
                    End If
                End If
            Next
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns the INNERTEXT of the first element whose NAME matches, or "" when ColnEntVar is
    ''' Nothing or no name matches.
    ''' </summary>
    Public Function FnRtnColValue(ByVal ItemName As String) As String
        Try
            FnRtnColValue = ""
            Dim intPos As Integer
            If Not ColnEntVar Is Nothing Then
                For intPos = 0 To UBound(ColnEntVar, 1)
                    If ColnEntVar(intPos).Item("NAME") = ItemName Then
                        FnRtnColValue = ColnEntVar(intPos).Item("INNERTEXT")
                        Exit For
                    End If
                Next
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns True when the ERRMSG root has at least one child matching MsgType as an XPath, and
    ''' otherwise returns the default False. Setting XmlResolver to Nothing stops external resources
    ''' from being resolved. If the root is not ERRMSG, objErrNode is Nothing and the exception is
    ''' rethrown.
    ''' </summary>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Dim intCount As Integer
        Dim objErrNode As Xml.XmlNode
        Try
            Dim xmlDoc As New Xml.XmlDocument
            xmlDoc.XmlResolver = Nothing
            xmlDoc.LoadXml(StrXML)
            objErrNode = xmlDoc.SelectSingleNode("ERRMSG")
            intCount = objErrNode.SelectNodes(MsgType).Count
            If intCount > 0 Then FnIsMsgTypeExist = True
        Catch
            Throw
        End Try
    End Function
End Class
End Namespace
