' Code-behind routines for a page's toolbar actions, page opening, client scripts, child menu and
' captions. Each toolbar handler calls one data routine and compares its result with "-1". On the
' "-1" path it mostly reloads controls from the dataset, prepends the current action code from
' ToolTxt to HdnDynTlBrChange with a "#" separator, and sets the ClrKeyFlds and ClrNonKeyFlds
' view-state flags that ProcClearAction reads on a later clear. Any other result shows the message
' page for the current action code. Focus, toolbar rebuilding, report windows and task scripts are
' sent to the browser as startup scripts under fixed keys.
#Region " Imports "

Imports System.Resources.ResourceManager
Imports System.Xml

Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports System.Drawing


Imports TTUtils
Imports BaseC
Imports BaseR

Imports TBWComponents.TBWDropDownList
Imports TBWComponents.TBWTextBox

#End Region

Namespace WELNONO

Partial Class UL_ServiceTaxTxn_SO
    Inherits System.Web.UI.Page


#Region " Private/Local Procedures "

#Region " ChangeTBBtn Procedures "
    ''' <summary>
    ''' Saves the form. On "-1" it reloads from the dataset, sets both clear flags so a later clear
    ''' empties key and non-key fields, sets HdnErrMsgTxt to "-1" and shows the message page with
    ''' code "F". strChkCode is an Object, so the comparison with "-1" is late-bound.
    ''' </summary>
    Private Sub ProcDraftAction()
        Try
            Dim strChkCode As Object
            strChkCode = FnSaveValues()
            If strChkCode <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                FnRetriveFromDs()
                ' Prepending keeps earlier entries: with ToolTxt "E" and an existing value "X" the
                ' result is "E#X".
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("F", True)
            End If
        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Loads history values. On "-1" both clear flags are False, so the loaded fields survive a
    ''' later clear. Non-key fields are shown with FnShowNonKeyFlds(False, True), buttons are
    ''' enabled and focus is requested on txtGetIt.
    ''' </summary>
    Private Sub ProcGetHistoryAction()
        Try
            Dim strChkCode As Object
            strChkCode = FnGetHistoryValues()
            If strChkCode <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(False, True)
                FnEnableBtnCtls(True)
                SetFocus("txtGetIt")
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same path as the history load, but passes True as the first argument to
    ''' FnShowNonKeyFlds and requests no focus.
    ''' </summary>
    Private Sub ProcGetDraftAction()
        Try
            Dim strChkCode As Object
            strChkCode = FnGetDraftValues()
            If strChkCode <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Loads an unauthorised record. On "-1" it keeps the fields, disables key and sub-key
    ''' controls, enables button controls and requests focus on txtGetIt.
    ''' </summary>
    Private Sub ProcGetUnauthorised()
        Try
            Dim strChkCode As Object
            strChkCode = FnGetUnauthorised()
            If strChkCode <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(False, False)
                FnEnableKeyCtls(False)
                FnEnableSubKeyCtls(False)
                FnEnableBtnCtls(True)
                SetFocus("txtGetIt")
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Approval, rejection and confirmation (this method and the next two) share the draft flow.
    ''' They differ only in the code passed to FnShowMsgPage: "AP", "R" or "CN".
    ''' </summary>
    Private Sub ProcApprovalAction()
        Try
            Dim strChkCode As Object
            strChkCode = FnSaveValues()
            If strChkCode <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("AP", True)
            End If
        Catch ex As Exception
            Throw
        End Try

    End Sub

    Private Sub ProcRejectAction()
        Try
            Dim strChkCode As Object
            strChkCode = FnSaveValues()
            If strChkCode <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("R", True)
            End If
        Catch ex As Exception
            Throw
        End Try

    End Sub

    Private Sub ProcConfirmAction()
        Try
            Dim strChkCode As Object
            strChkCode = FnSaveValues()
            If strChkCode <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("CN", True)
            End If
        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Unlike the save-based actions, execute does not reload from the dataset, touch
    ''' HdnDynTlBrChange or change the clear flags. On "-1" it only sets HdnErrMsgTxt and shows code
    ''' "E".
    ''' </summary>
    Private Sub ProcExecuteAction()
        Try
            Dim strChkCode As Object
            strChkCode = FnExecuteValues()
            If strChkCode <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("E", True)
            End If
        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Prints. On "-1" it reads the URL column from the first row of TBLCONTROLDEF, so that table
    ''' needs at least one row, and opens it through ProcGenerateRpt. No message page is shown on
    ''' this path.
    ''' </summary>
    Private Sub ProcPrintAction()
        Try
            Dim strChkCode As Object
            strChkCode = FnPrintValues()
            If strChkCode <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                Dim dsConDt As DataRow
                dsConDt = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                ProcGenerateRpt(CStr(dsConDt("URL")))
                dsConDt = Nothing
                FnFocusToFirstCtl()
            End If
        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Delete leaves ClrKeyFlds and ClrNonKeyFlds at whatever the previous action set, then shows
    ''' code "D".
    ''' </summary>
    Private Sub ProcDeleteAction()
        Try
            Dim strChkCode As Object
            strChkCode = FnDeleteValues()
            If strChkCode <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("D", True)
            End If
        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Cancel resets the form without calling any data routine. Parent-frame controls are cleared
    ''' only when this is not a child page.
    ''' </summary>
    Private Sub ProcCancelAction()
        Try
            If Not IsChildPage Then
                FnClearParentFrmCtls()
                FnClearParentFrmKeyCtls()
            End If
            ' Each status-bar text is blanked, and its matching ev column value is also set to "",
            ' keeping the two in step.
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
            ' The session key is the screen id from the hidden query-string field plus
            ' "PrntTlBarAXN", so only this screen's entry is removed.
            Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, ScrId) + "PrntTlBarAXN") = Nothing
            ViewState("OMTaskGroup") = Nothing
            FnChangeColValues("evTaskName", "", False)
            ' Both clear flags were set to True above, so a later ProcClearAction also clears key
            ' and non-key fields.
            FnClearCtls()
            FnClearDataset()
            FnClearKeyCtls()
            FnShowNonKeyFlds(False, True)

        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Clears according to the flags left by the last action: ClrKeyFlds True clears key controls
    ''' and ClrNonKeyFlds True clears the rest. The dataset is cleared in every case. For example,
    ''' after ProcAddAction (False, True) the keys stay and only non-key fields are emptied.
    ''' </summary>
    Private Sub ProcClearAction()
        Try
            If ViewState("ClrKeyFlds") = True Then
                FnClearKeyCtls()
                If Not IsChildPage Then
                    FnClearParentFrmKeyCtls()
                End If
                ' Focus moves to the first control only if no "focus" script is registered yet in
                ' this request, so a focus already chosen through SetFocus is kept.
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
            FnClearDataset()
        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Edit retrieves values. When column evRecModifiedStatus is "Y", an extra "D|Y:P|Y:" segment
    ''' goes right after the action code and "#", giving for example "E#D|Y:P|Y:X" instead of "E#X".
    ''' </summary>
    Private Sub ProcEditAction()
        Try
            Dim strChkCode As Object
            strChkCode = FnRetValues()
            If strChkCode <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                FnRetriveFromDs()
                If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#D|Y:P|Y:" + HdnDynTlBrChange.Value
                Else
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                End If
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)

                ' When HDNDisableAll is "Y", main and sub controls are disabled after the buttons
                ' have been enabled.
                If HDNDisableAll.Value = "Y" Then
                    FnEnableCtls(False)
                    FnEnableSubCtls(False)
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Add clears non-key controls, and for a top-level page the parent-frame ones, before
    ''' FnRetriveFromDs, so retrieved values fill an emptied form. ClrKeyFlds False with
    ''' ClrNonKeyFlds True lets a later clear keep the entered keys.
    ''' </summary>
    Private Sub ProcAddAction()
        Try
            Dim strChkCode As Object
            strChkCode = FnRetValues()
            If strChkCode <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                If Not IsChildPage Then
                    FnClearParentFrmCtls()
                End If
                FnClearCtls()
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = True
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Reads module id, screen id, menu path and access rights from the hidden query-string field,
    ''' then retrieves values. On "-1" it stores entity columns and dataset fields before
    ''' redirecting to StrOpenPageName with them as ACR, MID, SCR, MPT and SCRTYP. DoLdCMenu becomes
    ''' "N" on the message path and "Y" on the redirect path.
    ''' </summary>
    Private Sub ProcMainPgOpenAction()
        Try
            Dim strScrId, strMPTxt, ACR, strModId As String
            Dim ObjVal As Object
            strModId = FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuId)
            strScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, ScrId)
            strMPTxt = FnRetPageHdnVal(HdnPageQryStrVal.Value, MenuPath)
            ACR = FnRetPageHdnVal(HdnPageQryStrVal.Value, AccessRights)
            ObjVal = FnRetValues()
            If ObjVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                ViewState("DoLdCMenu") = "N"
            Else
                AsgnEntColintoStorage()
                AsgnDsfldsintoSession()
                ViewState("DoLdCMenu") = "Y"
                ' Child pages add CHILD=YES. Redirect with False does not end the response, so the
                ' rest of the page lifecycle still runs after this call.
                If IsChildPage Then
                    Response.Redirect(StrOpenPageName + "?ACR=" + ACR + "&MID=" + strModId + "&SCR=" + strScrId + "&MPT=" + strMPTxt + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                Else
                    Response.Redirect(StrOpenPageName + "?ACR=" + ACR + "&MID=" + strModId + "&SCR=" + strScrId + "&MPT=" + strMPTxt + "&SCRTYP=" + StrScrType, False)
                End If
            End If

        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Forces ToolTxt to "V" before the toolbar script is built, so HdnDynTlBrChange gets a "V#"
    ''' prefix. Controls are then shown, main and sub controls disabled, buttons enabled and focus
    ''' requested on txtGetIt.
    ''' </summary>
    Private Sub ProcViewPgOpenAction()
        Try
            ToolTxt.Value = "V"
            FnChangeToPreTBAction()
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True, False)
            FnEnableCtls(False)
            FnEnableSubCtls(False)
            FnEnableBtnCtls(True)
            SetFocus("txtGetIt")
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Takes the screen type from view state, else "Y" when blnHasChildPage is set, else "N". It
    ''' stores the type in HdnScrType and registers a script that calls objTB.Build and
    ''' objTB.fnChangeTBBtn with that value in the browser.
    ''' </summary>
    Private Sub FnChangeToPreTBAction()
        Try
            Dim strScrType, strStartUpScript As String
            If ViewState("ScrType") <> Nothing Then
                strScrType = CStr(ViewState("ScrType"))
            ElseIf blnHasChildPage Then
                strScrType = "Y"
            Else
                strScrType = "N"
            End If
            HdnScrType.Value = Trim(strScrType)
            strStartUpScript = "<SCRIPT language='javascript'>objTB.Build('" + Trim(strScrType) + "');objTB.fnChangeTBBtn('" + Trim(strScrType) + "');</SCRIPT>"
            RegisterStartupScript("ChangeToPreTBAction", strStartUpScript)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Registers, under key "focus", a script that focuses the element with this id only when it is
    ''' not disabled. ProcClearAction checks this key before adding its own focus. The id sits
    ''' inside single quotes in the script, so it must be a plain element id.
    ''' </summary>
    Private Sub SetFocus(ByVal ctrl As String)
        Try
            Dim strstartupscript As String
            strstartupscript = "<SCRIPT language='javascript'>if (document.getElementById('" + ctrl + "').disabled == false){document.getElementById('" + ctrl + "').focus()};</SCRIPT>"
            RegisterStartupScript("focus", strstartupscript)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Wraps the given script text in a script tag. IsFromPB selects the key "DefaultOMTask"
    ''' instead of "OMTask", so one of each can be registered in the same response.
    ''' </summary>
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Try
            Dim strstartupscript As String
            strstartupscript = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"
            If IsFromPB = False Then
                RegisterStartupScript("OMTask", strstartupscript)
            Else
                RegisterStartupScript("DefaultOMTask", strstartupscript)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Blanks seven control-setting columns in every TBLOMTASK row but keeps the rows. An empty
    ''' table skips the loop, since 0 To -1 runs no pass. The parameter dsFlds shadows the page's
    ''' own dsFlds inside this method.
    ''' </summary>
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Try
            Dim i As Integer
            Dim dtOMTask As DataRow
            For i = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                dtOMTask = dsFlds.Tables("TBLOMTASK").Rows(i)
                dtOMTask("CTLID") = ""
                dtOMTask("ENABLE") = ""
                dtOMTask("VISIBLE") = ""
                dtOMTask("READONLY") = ""
                dtOMTask("ROWHIDE") = ""
                dtOMTask("CLEARCTL") = ""
                dtOMTask("FOCUSTOCTRL") = ""
                dtOMTask = Nothing
            Next
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' For each view row, removes the page name and one separator from Name to get a control name.
    ''' It finds the matching PageCtlName under DETAIL/Table and overwrites the first sibling
    ''' PageCtlCaption with the row's Value. Rows without a match are skipped.
    ''' </summary>
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal DView As DataView)
        Dim strPageNm As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuId)
        Try
            Dim i As Integer
            Dim xmlNdListCtl As System.Xml.XmlNodeList
            Dim xmlNdCtl As System.Xml.XmlNode
            Dim struptoCtlNm As String

            For i = 0 To DView.Count - 1
                ' Mid is 1-based: with a page name of length 3 the text starts at position 5, so
                ' "M01_BrID" gives "BrID".
                struptoCtlNm = "DETAIL/Table[PageCtlName='" + Mid(DView(i)("Name"), strPageNm.Length + 2) + "']/PageCtlName"
                xmlNdCtl = xmlDoc.SelectSingleNode(struptoCtlNm)
                If Not IsNothing(xmlNdCtl) Then
                    xmlNdListCtl = xmlNdCtl.ParentNode.SelectNodes("PageCtlCaption")
                    If xmlNdListCtl.Count > 0 Then xmlNdListCtl.Item(0).InnerText = DView(i)("Value")
                End If
            Next
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Builds the XML shown in Xml2 from the dataset returned by FnGetChildMnuDetl. Table 0 becomes
    ''' "menus", and each later table is nested under the one before it through relations. The menu
    ''' is hidden when there are no item rows or when the first column is named "Exit".
    ''' </summary>
    Private Sub ProcChildMenu(ByVal StrToolTxt As String)
        Try
            Dim rel2 As DataRelation
            Dim strCurChMnu, ParenMenu As String
            Dim ds As New DataSet
            Dim Recordcount, i As Integer
            Dim xmlDoc As New System.Xml.XmlDocument
            Dim xmlStrRd As String


            ' The parent menu id comes from the MID query string, or from the hidden field when
            ' MID is empty.
            If Request.QueryString("MID") <> "" Then
                ParenMenu = Request.QueryString("MID")
            Else
                ParenMenu = FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuId)
            End If
            ' The first argument joins the user id, screen id, today's date in
            ' Global_asax.DateFormat and the current time of day.
            ds = ObjOmMgr.FnGetChildMnuDetl(Session("evUsrId") + FnRetPageHdnVal(HdnPageQryStrVal.Value, ScrId) + Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString(), StrToolTxt, Session("evUsrId"), ParenMenu, Session("evJobRole"))
            ds.DataSetName = "menubars"
            If ds.Tables.Count > 0 Then
                ds.Tables(0).TableName = "menus"
                If ds.Tables(0).Columns(0).ColumnName = "Exit" Then
                    Xml2.Visible = False
                    Exit Sub
                End If
            End If

            If ds.Tables.Count > 1 Then
                If Not ds.Tables(1).Rows.Count > 0 Then
                    Xml2.Visible = False
                    Exit Sub
                End If
                ds.Tables(1).TableName = "items"
                ' The first relation joins column 0 of both tables. The loop below then renames
                ' this table to "items1".
                rel2 = New DataRelation("items", ds.Tables(0).Columns(0), ds.Tables(1).Columns(0), True)
                ds.Relations.Add(rel2)
                rel2.Nested = True
            End If
            Recordcount = ds.Tables.Count - 1

            ' Table i becomes "items" & i, and table i+1 is nested under it through column 1 of
            ' table i and column 0 of table i+1. With three tables this gives menus(0)->items1(0)
            ' and items1(1)->items2(0).
            For i = 1 To Recordcount
                ds.Tables(i).TableName = "items" & i
                If (i + 1 <= ds.Tables.Count - 1) Then
                    rel2 = New DataRelation("items" & i, ds.Tables(i).Columns(1), ds.Tables(i + 1).Columns(0), True)
                    ds.Relations.Add(rel2)
                    rel2.Nested = True
                End If
            Next

            xmlStrRd = ds.GetXml()
            'To Remove the recursive relation table word
            If ds.Tables.Count > 1 Then
                Recordcount = ds.Tables.Count - 1
                For i = 1 To Recordcount
                    ' Numbered tags are turned back into "items", so every level uses one element
                    ' name. The closing ">" keeps "<items1>" from matching "<items10>".
                    xmlStrRd = Replace(xmlStrRd, "<items" & i & ">", "<items>")
                    xmlStrRd = Replace(xmlStrRd, "</items" & i & ">", "</items>")
                Next
            End If

            ' Xml2 is loaded and shown only when the dataset has at least one table.
            If ds.Tables.Count > 0 Then
                xmlDoc.LoadXml(xmlStrRd)
                Xml2.Document = xmlDoc
                Xml2.Visible = True
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Doubles each backslash so the path survives a single-quoted JavaScript string: "a\b" becomes
    ''' "a\\b", which the browser reads back as "a\b". It then registers a script that opens the
    ''' path in a window named OpenReport.
    ''' </summary>
    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)
        Try
            Dim StrStartupScript As String
            StrReportPath = StrReportPath.Replace("\", "\\")
            StrStartupScript = "<script language='javascript'>window.open('" + StrReportPath + "','OpenReport','width=450,height=400,menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes')</script>"
            RegisterStartupScript("OpenReport", StrStartupScript)
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region


#Region " Web Form Designer Generated Code "

    ''' <summary>
    ''' Sets the page caption and each field label. Every label passes FnAsgnCaptn the XML document,
    ''' an English default, a field key and the resource read for menu id + "_" + key in the current
    ''' language. The page caption falls back to ObjDAL.FnGetPrdName when FnAsgnCaptn returns "".
    ''' </summary>
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As XmlDocument)
        Try
            Dim strMenuId, strPgCaption As String
            strMenuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuId)
            strPgCaption = FnAsgnCaptn(xmlDoc, "", "PGCaption", objTdll.FNReadResource(strMenuId + "_PGCaption", strlang, "CAPTION"))
            If strPgCaption = "" Then
                LTXTPGCaption.Text = ObjDAL.FnGetPrdName(strMenuId)
            Else
                LTXTPGCaption.Text = strPgCaption
            End If

            LLBLBusnDt.Text = FnAsgnCaptn(xmlDoc, "Business Date", "BusnDt", objTdll.FNReadResource(strMenuId + "_BusnDt", strlang, "CAPTION"))
            LTXTFASTxnID.Text = FnAsgnCaptn(xmlDoc, "Transaction ID", "FASTxnID", objTdll.FNReadResource(strMenuId + "_FASTxnID", strlang, "CAPTION"))
            LTXTBrID.Text = FnAsgnCaptn(xmlDoc, "Branch ID", "BrID", objTdll.FNReadResource(strMenuId + "_BrID", strlang, "CAPTION"))
            LTXTPrdID.Text = FnAsgnCaptn(xmlDoc, "Product ID", "PrdID", objTdll.FNReadResource(strMenuId + "_PrdID", strlang, "CAPTION"))
            LTXTAcctID.Text = FnAsgnCaptn(xmlDoc, "Account ID", "AcctID", objTdll.FNReadResource(strMenuId + "_AcctID", strlang, "CAPTION"))
            LTXTGlHeadID.Text = FnAsgnCaptn(xmlDoc, "GL Head ID", "GlHeadID", objTdll.FNReadResource(strMenuId + "_GlHeadID", strlang, "CAPTION"))
            LTXTBrID1.Text = FnAsgnCaptn(xmlDoc, "Branch ID", "BrID1", objTdll.FNReadResource(strMenuId + "_BrID1", strlang, "CAPTION"))
            LTXTPrdID1.Text = FnAsgnCaptn(xmlDoc, "Product ID", "PrdID1", objTdll.FNReadResource(strMenuId + "_PrdID1", strlang, "CAPTION"))
            LTXTGLHeadID1.Text = FnAsgnCaptn(xmlDoc, "Gl Head ID", "GlHeadID1", objTdll.FNReadResource(strMenuId + "_GlHeadID1", strlang, "CAPTION"))
            LTXTAcctID1.Text = FnAsgnCaptn(xmlDoc, "Account ID", "AcctID1", objTdll.FNReadResource(strMenuId + "_AcctID1", strlang, "CAPTION"))
            LTXTSTApp.Text = FnAsgnCaptn(xmlDoc, "ST Applicable", "STApp", objTdll.FNReadResource(strMenuId + "_STApp", strlang, "CAPTION"))
            LTXTSTRegNo.Text = FnAsgnCaptn(xmlDoc, "ST RegNo", "STRegNo", objTdll.FNReadResource(strMenuId + "_STRegNo", strlang, "CAPTION"))
            LTXTSTPercent.Text = FnAsgnCaptn(xmlDoc, "ST Percentage", "STPercent", objTdll.FNReadResource(strMenuId + "_STPercent", strlang, "CAPTION"))
            LTXTSTAmt.Text = FnAsgnCaptn(xmlDoc, "ST Amount", "STAmt", objTdll.FNReadResource(strMenuId + "_STAmt", strlang, "CAPTION"))
            LTXTSTEligiblePercentage.Text = FnAsgnCaptn(xmlDoc, "ST Eligible Percentage", "STEligiblePercentage", objTdll.FNReadResource(strMenuId + "_STEligiblePercentage", strlang, "CAPTION"))
            LTXTSTGrossAmt.Text = FnAsgnCaptn(xmlDoc, "ST Gross Amount", "STGrossAmt", objTdll.FNReadResource(strMenuId + "_STGrossAmt", strlang, "CAPTION"))
            LTXTTDSApp.Text = FnAsgnCaptn(xmlDoc, "TDS Applicable", "TDSApp", objTdll.FNReadResource(strMenuId + "_TDSApp", strlang, "CAPTION"))
            LTXTTDSPanNo.Text = FnAsgnCaptn(xmlDoc, "TDS PAN No", "TDSPanNo", objTdll.FNReadResource(strMenuId + "_TDSPanNo", strlang, "CAPTION"))
            LTXTTDSPercent.Text = FnAsgnCaptn(xmlDoc, "TDS Percentage", "TDSPercent", objTdll.FNReadResource(strMenuId + "_TDSPercent", strlang, "CAPTION"))
            LTXTTDSAmt.Text = FnAsgnCaptn(xmlDoc, "TDS Amount", "TDSAmt", objTdll.FNReadResource(strMenuId + "_TDSAmt", strlang, "CAPTION"))
            LCBOTxnType.Text = FnAsgnCaptn(xmlDoc, "Transaction Type", "TxnType", objTdll.FNReadResource(strMenuId + "_TxnType", strlang, "CAPTION"))
            LCBOTxnCyID.Text = FnAsgnCaptn(xmlDoc, "Currency ID", "TxnCyID", objTdll.FNReadResource(strMenuId + "_TxnCyID", strlang, "CAPTION"))
            ' Both narration labels use the same "Narration" key, so they always receive the same
            ' caption.
            LMULNarration.Text = FnAsgnCaptn(xmlDoc, "Narration", "Narration", objTdll.FNReadResource(strMenuId + "_Narration", strlang, "CAPTION"))
            LMULNarration1.Text = FnAsgnCaptn(xmlDoc, "Narration", "Narration", objTdll.FNReadResource(strMenuId + "_Narration", strlang, "CAPTION"))
            LTTNDrAmt.Text = FnAsgnCaptn(xmlDoc, "Debit Txn. Amount", "DrAmt", objTdll.FNReadResource(strMenuId + "_DrAmt", strlang, "CAPTION"))
            LTTNCrAmt.Text = FnAsgnCaptn(xmlDoc, "Credit Txn. Amount", "CrAmt", objTdll.FNReadResource(strMenuId + "_CrAmt", strlang, "CAPTION"))
            LTTDValueDt_TEXT.Text = FnAsgnCaptn(xmlDoc, "Value Date", "ValueDt", objTdll.FNReadResource(strMenuId + "_ValueDt", strlang, "CAPTION"))
        Catch ex As Exception
            Throw

        End Try
    End Sub

#End Region
End Class
End Namespace
