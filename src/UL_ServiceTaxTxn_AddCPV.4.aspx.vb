' Handles the toolbar actions of a page that edits service tax transactions, and builds the client
' script and XML the page needs after each one. Most handlers call a worker that returns "-1" on
' success. Any other result shows a message page keyed by the toolbar text in ToolTxt. On success
' the handler reloads the controls from the dataset and prepends the toolbar code to
' HdnDynTlBrChange. It also sets the ViewState flags ClrKeyFlds and ClrNonKeyFlds, which
' ProcClearAction reads to decide what to wipe. Browser behaviour (focus, toolbar rebuild, report
' window, task script) is queued through RegisterStartupScript, and the child menu is turned into
' nested XML for Xml2.
Imports System.Data.SqlClient
Namespace WELNONO
Partial Public Class UL_ServiceTaxTxn_AddCPV
    Inherits System.Web.UI.Page
#Region "Form Events.............."

#Region "ToolBar Action.........."
    ''' <summary>
    ''' Saves through FnSaveValues and treats only "-1" as success. On success it sets both clear
    ''' flags, so a later ProcClearAction empties key and non-key fields, and it shows the message
    ''' with code "F".
    ''' </summary>
    Private Sub ProcDraftAction()
        Try
            Dim strVarRetValues As Object
            strVarRetValues = FnSaveValues()
            ' Any value other than "-1" counts as failure, and the message page is chosen by the
            ' trimmed toolbar code.
            If strVarRetValues <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                ' Builds "code#previous". For example, ToolTxt "A" and a previous value "B" give
                ' "A#B", so each success adds one more segment at the front.
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                ' Setting "-1" here, just before the success message, is a step each save-style
                ' handler repeats.
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("F", True)
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Loads history records and keeps every field on screen: both clear flags are False, so
    ''' ProcClearAction leaves key and non-key fields alone. It differs from ProcGetDraftAction in
    ''' the first FnShowNonKeyFlds argument and in the focus request for txtGetIt.
    ''' </summary>
    Private Sub ProcGetHistoryAction()
        Try
            Dim strVarRetValues As Object
            strVarRetValues = FnGetHistoryValues()
            ' On failure it exits before touching the dataset, the toolbar string or the flags, so
            ' these keep the values of the previous action.
            If strVarRetValues <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(False, True)
            FnEnableBtnCtls(True)
            SetFocus("txtGetIt")
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as ProcGetHistoryAction, except that FnShowNonKeyFlds gets True as its first
    ''' argument and no focus script is registered.
    ''' </summary>
    Private Sub ProcGetDraftAction()
        Try
            Dim strVarRetValues As Object
            strVarRetValues = FnGetDraftValues()
            If strVarRetValues <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Like ProcGetHistoryAction, but both FnShowNonKeyFlds arguments are False, and the key and
    ''' sub-key controls are disabled so the record's identifying fields cannot be changed.
    ''' </summary>
    Private Sub ProcGetUnauthorised()
        Try
            Dim strVarRetValues As Object
            strVarRetValues = FnGetUnauthorised()
            If strVarRetValues <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(False, False)
            FnEnableKeyCtls(False)
            FnEnableSubKeyCtls(False)
            FnEnableBtnCtls(True)
            SetFocus("txtGetIt")
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same FnSaveValues path as ProcDraftAction; only the message code "AP" differs.
    ''' </summary>
    Private Sub ProcApprovalAction()
        Try
            Dim strVarRetValues As Object
            strVarRetValues = FnSaveValues()
            If strVarRetValues <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("AP", True)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Identical to ProcApprovalAction except for the message code "R".
    ''' </summary>
    Private Sub ProcRejectAction()
        Try
            Dim strVarRetValues As Object
            strVarRetValues = FnSaveValues()
            If strVarRetValues <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("R", True)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Identical to ProcApprovalAction except for the message code "CN".
    ''' </summary>
    Private Sub ProcConfirmAction()
        Try
            Dim strVarRetValues As Object
            strVarRetValues = FnSaveValues()
            If strVarRetValues <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("CN", True)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the save handlers, success here does not reload the dataset, change HdnDynTlBrChange
    ''' or touch the clear flags; it only shows the message with code "E".
    ''' </summary>
    Private Sub ProcExecuteAction()
        Try
            Dim strVarRetValues As Object
            strVarRetValues = FnExecuteValues()
            If strVarRetValues <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("E", True)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' On success it opens the report whose URL is in the first row of TBLCONTROLDEF. If that table
    ''' has no rows, Rows(0) throws and the Catch rethrows it.
    ''' </summary>
    Private Sub ProcPrintAction()
        Try
            Dim strVarRetValues As Object
            strVarRetValues = FnPrintValues()
            If strVarRetValues <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                    ' The URL goes through ProcGenerateRpt, which escapes backslashes before
                    ' putting it into script.
                    ProcGenerateRpt(CType(.Item("URL"), String))
                End With
                FnFocusToFirstCtl()
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The clear flags are not set here, so a later ProcClearAction acts on whatever the previous
    ''' action left in ViewState.
    ''' </summary>
    Private Sub ProcDeleteAction()
        Try
            Dim strVarRetValues As Object
            strVarRetValues = FnDeleteValues()
            If strVarRetValues <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("D", True)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Resets the page to an empty state: it clears the status bar texts and their matching column
    ''' values, hides the child menu, and marks both field groups for clearing. On a page that is
    ''' not a child page it also clears the parent form's controls.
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
            ' Dropping these entries means no earlier focus target or task group is carried into
            ' the next round trip.
            ViewState("FocusToCtrl") = Nothing
            ' The session key starts with the screen id, so each screen's stored parent toolbar
            ' action is removed on its own.
            Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.ScreenID) + "PrntTlBarAXN") = Nothing
            ViewState("OMTaskGroup") = Nothing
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
    ''' Wipes only the field groups whose ViewState flags are True, then always clears the dataset.
    ''' For example, after ProcAddAction (ClrKeyFlds False, ClrNonKeyFlds True) the key fields
    ''' survive.
    ''' </summary>
    Private Sub ProcClearAction()
        Try
            If ViewState("ClrKeyFlds") = True Then
                FnClearKeyCtls()
                If Not IsChildPage Then
                    FnClearParentFrmKeyCtls()
                End If
                ' A focus script already registered under "focus", for example by SetFocus, takes
                ' precedence over the first-control focus.
                If Not Page.IsStartupScriptRegistered("focus") Then
                    FnFocusToFirstKCtl()
                End If
            End If
            If ViewState("ClrNonKeyFlds") = True Then
                FnClearCtls()
                If Not IsChildPage Then
                    FnClearParentFrmCtls()
                End If
                ' The check is repeated because the key-field branch may already have registered a
                ' "focus" script, in which case the non-key focus is skipped.
                If Not Page.IsStartupScriptRegistered("focus") Then
                    FnFocusToFirstCtl()
                End If
            End If
            FnClearDataset()
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Loads the record for editing and keeps both field groups. When the record's modified status
    ''' is "Y", extra toolbar segments are inserted after the code. For example, ToolTxt "A" and a
    ''' previous value "B" give "A#D|Y:P|Y:B".
    ''' </summary>
    Private Sub ProcEditAction()
        Try
            Dim strVarRetValues As Object
            strVarRetValues = FnRetValues()
            If strVarRetValues <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            FnRetriveFromDs()
            If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + "D|Y:P|Y:" + HdnDynTlBrChange.Value
            Else
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            End If
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)
            ' This runs after FnEnableBtnCtls, so when HDNDisableAll is "Y" the buttons stay
            ' usable while the data controls become read-only.
            If HDNDisableAll.Value = "Y" Then
                FnEnableCtls(False)
                FnEnableSubCtls(False)
            End If

        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Clears the non-key controls before reloading from the dataset, so the values of the last
    ''' record do not leak into the new one.
    ''' </summary>
    Private Sub ProcAddAction()
        Try
            Dim strVarRetValues As Object
            strVarRetValues = FnRetValues()
            If strVarRetValues <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            If Not IsChildPage Then
                FnClearParentFrmCtls()
            End If
            FnClearCtls()
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            ' The flags keep the key fields but mark the rest for clearing by a later
            ' ProcClearAction.
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = True
            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Opens another page for the same menu. It stores the entity columns and the field dataset
    ''' first, then redirects with a query string. A failed FnRetValues sets DoLdCMenu to "N" and
    ''' stops before the redirect.
    ''' </summary>
    Private Sub ProcMainPgOpenAction()
        Try

            Dim strVarRetValues As Object
            Dim strMenuID As String
            Dim strScreenName As String
            Dim strMenuPath As String
            Dim strAccessRights As String
            ' Fields 1 to 4 of the hidden query value are menu id, screen name, menu path and
            ' access rights. They are passed on unchanged in the redirect.
            strMenuID = FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.MenuId)
            strScreenName = FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.ScreenID)
            strMenuPath = FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.MenuPath)
            strAccessRights = FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.AccessRights)
            strVarRetValues = FnRetValues()
            If strVarRetValues <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                ViewState("DoLdCMenu") = "N"
                Exit Sub
            End If
            ' These must run before the redirect, because the opened page receives only the query
            ' string shown below.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
            ViewState("DoLdCMenu") = "Y"
            If IsChildPage Then
                ' The False argument leaves the response open, so processing of this request
                ' continues after the redirect is set. CHILD=YES is added only when the page is a
                ' child page.
                Response.Redirect(StrOpenPageName + "?ACR=" + strAccessRights + "&MID=" + strMenuID + "&SCR=" + strScreenName + "&MPT=" + strMenuPath + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
            Else
                Response.Redirect(StrOpenPageName + "?ACR=" + strAccessRights + "&MID=" + strMenuID + "&SCR=" + strScreenName + "&MPT=" + strMenuPath + "&SCRTYP=" + StrScrType, False)
            End If

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Forces the toolbar code to "V" before anything reads ToolTxt. It then rebuilds the toolbar,
    ''' reloads the record, and disables all data and sub controls while leaving the buttons
    ''' enabled.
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
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The screen type comes from ViewState("ScrType") when present. Otherwise it is "Y" if the
    ''' page has a child page and "N" if not. The same trimmed value is stored in HdnScrType and
    ''' passed to both objTB calls in the startup script.
    ''' </summary>
    Private Sub FnChangeToPreTBAction()
        Try

            Dim strScript As String
            Dim strScrType As String
            If ViewState("ScrType") <> Nothing Then
                strScrType = ViewState("ScrType")
            Else
                If blnHasChildPage Then
                    strScrType = "Y"
                Else
                    strScrType = "N"
                End If
            End If
            HdnScrType.Value = (Trim(strScrType))
            strScript = "<SCRIPT language='javascript'>objTB.Build('" & Trim(strScrType) & "');objTB.fnChangeTBBtn('" & Trim(strScrType) & "');</SCRIPT>"
            RegisterStartupScript("ChangeToPreTBAction", strScript)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Registers a script that focuses the element with the given id only if that element is not
    ''' disabled. The id is placed directly inside a single-quoted script string.
    ''' </summary>
    Private Sub SetFocus(ByVal ctrl As String)
        Try
            Dim strscript As String
            strscript = "<SCRIPT language='javascript'>if (document.getElementById('" + ctrl + "').disabled == false){document.getElementById('" + ctrl + "').focus()};</SCRIPT>"
            ' Only one script per key is emitted, so the key "focus" is what ProcClearAction
            ' checks with IsStartupScriptRegistered.
            RegisterStartupScript("focus", strscript)
        Catch
            Throw
        End Try

    End Sub

#End Region

#Region "OM Task................"
    ''' <summary>
    ''' Wraps strTaskGroup, which is raw script text, in a script tag. The two different keys let a
    ''' task group and a default task group both be registered in the same request.
    ''' </summary>
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Try
            Dim strscript As String = "<SCRIPT language='javascript'>" + strTaskGroup + "</SCRIPT>"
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
    ''' Blanks seven columns in every TBLOMTASK row but keeps the rows themselves, so the table
    ''' structure and row count survive for reuse.
    ''' </summary>
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Try
            Dim intLUPCount As Integer
            For intLUPCount = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                With dsFlds.Tables("TBLOMTASK").Rows(intLUPCount)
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
    ''' Copies caption values from a view onto the PageCtlCaption nodes of the page's control XML.
    ''' Each row's Name is matched after removing the menu id prefix and one separator character.
    ''' Rows with no matching node, or whose node has no caption sibling, are skipped.
    ''' </summary>
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As Xml.XmlDocument, ByVal DView As DataView)
        Dim strPrefix As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.MenuId)
        Try
            Dim iCnt As Integer
            Dim NodeName As String
            Dim nodelist As Xml.XmlNodeList
            Dim node As Xml.XmlNode
            For iCnt = 0 To DView.Count - 1
                ' Mid starts at prefix length + 2. For example, prefix "M1" and Name "M1_BrID"
                ' give "BrID", which builds the XPath
                ' DETAIL/Table[PageCtlName='BrID']/PageCtlName.
                NodeName = "DETAIL/Table[PageCtlName='" & Mid(DView(iCnt).Item("Name"), strPrefix.Length + 2) & "']/PageCtlName"
                node = xmlDoc.SelectSingleNode(NodeName)
                If Not IsNothing(node) Then
                    nodelist = node.ParentNode.SelectNodes("PageCtlCaption")
                    If nodelist.Count > 0 Then
                        nodelist.Item(0).InnerText = DView(iCnt).Item("Value")
                    End If
                End If
            Next
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Fetches child menu data and turns it into nested XML for Xml2. The first table becomes
    ''' "menus", and each later table nests under the previous one. Xml2 is hidden when the data
    ''' says "Exit" or the second table is empty.
    ''' </summary>
    Private Sub ProcChildMenu(ByVal StrToolTxt As String)
        Try
            Dim strXML As String
            Dim dsChildMnu As New Data.DataSet
            Dim dr As DataRelation
            Dim iLoop As Integer
            Dim i As Integer
            Dim strMenuID As String
            Dim xml_doc As New Xml.XmlDocument
            ' A menu id in the query string takes precedence over the one held in the hidden query
            ' value.
            If Request.QueryString.Item("MID") <> "" Then
                strMenuID = Request.QueryString.Item("MID")
            Else
                strMenuID = FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.MenuId)
            End If

            ' The first argument joins the user id, the screen id, the formatted date, two spaces
            ' and the time of day.
            dsChildMnu = ObjOmMgr.FnGetChildMnuDetl(CType(System.Web.HttpContext.Current.Session("evUsrId") + FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.ScreenID) + Format(Now().Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, String), StrToolTxt, CType(Session("evUsrId"), String), strMenuID, CType(Session("evJobRole"), String))

            dsChildMnu.DataSetName = "menubars"
            If dsChildMnu.Tables.Count > 0 Then
                dsChildMnu.Tables(0).TableName = "menus"
                ' A first table whose first column is named "Exit" marks that there is no menu, so
                ' Xml2 is hidden.
                If dsChildMnu.Tables(0).Columns(0).ColumnName = "Exit" Then
                    Xml2.Visible = False
                    Exit Sub
                End If
            End If

            If dsChildMnu.Tables.Count > 1 Then
                If dsChildMnu.Tables(1).Rows.Count = 0 Then
                    Xml2.Visible = False
                    Exit Sub
                End If
                dsChildMnu.Tables(1).TableName = "items"
                ' The relation links the first columns of the two tables with constraints created,
                ' so duplicate values in the parent column make the Add throw. Nested = True makes
                ' the child rows appear inside their parent rows in GetXml.
                dr = New DataRelation("items", dsChildMnu.Tables(0).Columns(0), dsChildMnu.Tables(1).Columns(0), True)
                dsChildMnu.Relations.Add(dr)
                dr.Nested = CType(1, Boolean)
            End If

            ' The loop renames table 1 from "items" to "items1". Each later level links column 1
            ' of table i to column 0 of table i + 1. For example, three tables become menus,
            ' items1 and items2 with two nested relations.
            For iLoop = 1 To dsChildMnu.Tables.Count - 1
                dsChildMnu.Tables(iLoop).TableName = "items" & iLoop
                If iLoop + 1 <= dsChildMnu.Tables.Count - 1 Then
                    dr = New DataRelation("items" & iLoop, dsChildMnu.Tables(iLoop).Columns(1), dsChildMnu.Tables(iLoop + 1).Columns(0), True)
                    dsChildMnu.Relations.Add(dr)
                    dr.Nested = CType(1, Boolean)
                End If
            Next

            strXML = dsChildMnu.GetXml()

            ' The numbered element names are needed only to keep table names distinct. The
            ' replacement turns every <itemsN> into <items>, so all levels share one element name.
            If dsChildMnu.Tables.Count > 1 Then
                For i = 1 To dsChildMnu.Tables.Count - 1
                    strXML = Replace(strXML, "<" & "items" & i & ">", "<" & "items" & ">")
                    strXML = Replace(strXML, "</" & "items" & i & ">", "</" & "items" & ">")
                Next
            End If

            ' With no tables at all, Xml2 keeps the visibility it already had.
            If dsChildMnu.Tables.Count > 0 Then
                xml_doc.LoadXml(strXML)
                Xml2.Document = xml_doc
                Xml2.Visible = True
            End If
        Catch
            Throw
        End Try

    End Sub

#End Region

#Region "Report.................."
    ''' <summary>
    ''' Opens the report in a popup window named OpenReport. Backslashes are doubled because the
    ''' path sits inside a single-quoted JavaScript string, where a lone backslash would start an
    ''' escape sequence.
    ''' </summary>
    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)
        Try
            StrReportPath = StrReportPath.Replace("\", "\\")
            Dim strScript As String = "<script language='javascript'>window.open('" + StrReportPath + "','OpenReport','width=450,height=400,menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes')</script>"
            RegisterStartupScript("OpenReport", strScript)
        Catch
            Throw
        End Try
    End Sub

#End Region

#Region "Assign Value to Caption Common"
    ''' <summary>
    ''' Sets every label caption from FnAsgnCaptn. Each call gets an English default, the control
    ''' key, and the resource text read under menu id + "_" + key in the current language. When the
    ''' page caption comes back empty, the product name from ObjDAL is used instead.
    ''' </summary>
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As Xml.XmlDocument)
        Dim strPrdCap As String
        Dim strMenuId As String
        Try
            strMenuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.MenuId)

            strPrdCap = FnAsgnCaptn(xmlDoc, "", "PGCaption", objTdll.FNReadResource(strMenuId & "_PGCaption", strlang, "CAPTION"))
            If strPrdCap = "" Then
                LTXTPGCaption.Text = ObjDAL.FnGetPrdName(strMenuId)
            Else : LTXTPGCaption.Text = strPrdCap
            End If
            LLBLBusnDt.Text = FnAsgnCaptn(xmlDoc, "Business Date", "BusnDt", objTdll.FNReadResource(strMenuId & "_BusnDt", strlang, "CAPTION"))
            LTXTFASTxnID.Text = FnAsgnCaptn(xmlDoc, "Transaction ID", "FASTxnID", objTdll.FNReadResource(strMenuId & "_FASTxnID", strlang, "CAPTION"))
            LTXTBrID.Text = FnAsgnCaptn(xmlDoc, "Branch ID", "BrID", objTdll.FNReadResource(strMenuId & "_BrID", strlang, "CAPTION"))
            LTXTPrdID.Text = FnAsgnCaptn(xmlDoc, "Product ID", "PrdID", objTdll.FNReadResource(strMenuId & "_PrdID", strlang, "CAPTION"))
            LTXTAcctID.Text = FnAsgnCaptn(xmlDoc, "Account ID", "AcctID", objTdll.FNReadResource(strMenuId & "_AcctID", strlang, "CAPTION"))
            LTXTGlHeadID.Text = FnAsgnCaptn(xmlDoc, "GL Head ID", "GlHeadID", objTdll.FNReadResource(strMenuId & "_GlHeadID", strlang, "CAPTION"))
            LTXTBrID1.Text = FnAsgnCaptn(xmlDoc, "Branch ID", "BrID1", objTdll.FNReadResource(strMenuId & "_BrID1", strlang, "CAPTION"))
            LTXTPrdID1.Text = FnAsgnCaptn(xmlDoc, "Product ID", "PrdID1", objTdll.FNReadResource(strMenuId & "_PrdID1", strlang, "CAPTION"))
            LTXTGLHeadID1.Text = FnAsgnCaptn(xmlDoc, "Gl Head ID", "GlHeadID1", objTdll.FNReadResource(strMenuId & "_GlHeadID1", strlang, "CAPTION"))
            LTXTAcctID1.Text = FnAsgnCaptn(xmlDoc, "Account ID", "AcctID1", objTdll.FNReadResource(strMenuId & "_AcctID1", strlang, "CAPTION"))
            LTXTSTApp.Text = FnAsgnCaptn(xmlDoc, "ST Applicable", "STApp", objTdll.FNReadResource(strMenuId & "_STApp", strlang, "CAPTION"))
            LTXTSTRegNo.Text = FnAsgnCaptn(xmlDoc, "ST RegNo", "STRegNo", objTdll.FNReadResource(strMenuId & "_STRegNo", strlang, "CAPTION"))
            LTXTSTPercent.Text = FnAsgnCaptn(xmlDoc, "ST Percentage", "STPercent", objTdll.FNReadResource(strMenuId & "_STPercent", strlang, "CAPTION"))
            LTXTSTAmt.Text = FnAsgnCaptn(xmlDoc, "ST Amount", "STAmt", objTdll.FNReadResource(strMenuId & "_STAmt", strlang, "CAPTION"))
            LTXTSTEligiblePercentage.Text = FnAsgnCaptn(xmlDoc, "ST Eligible Percentage", "STEligiblePercentage", objTdll.FNReadResource(strMenuId & "_STEligiblePercentage", strlang, "CAPTION"))
            LTXTSTGrossAmt.Text = FnAsgnCaptn(xmlDoc, "ST Gross Amount", "STGrossAmt", objTdll.FNReadResource(strMenuId & "_STGrossAmt", strlang, "CAPTION"))
            LTXTTDSApp.Text = FnAsgnCaptn(xmlDoc, "TDS Applicable", "TDSApp", objTdll.FNReadResource(strMenuId & "_TDSApp", strlang, "CAPTION"))
            LTXTTDSPanNo.Text = FnAsgnCaptn(xmlDoc, "TDS PAN No", "TDSPanNo", objTdll.FNReadResource(strMenuId & "_TDSPanNo", strlang, "CAPTION"))
            LTXTTDSPercent.Text = FnAsgnCaptn(xmlDoc, "TDS Percentage", "TDSPercent", objTdll.FNReadResource(strMenuId & "_TDSPercent", strlang, "CAPTION"))
            LTXTTDSAmt.Text = FnAsgnCaptn(xmlDoc, "TDS Amount", "TDSAmt", objTdll.FNReadResource(strMenuId & "_TDSAmt", strlang, "CAPTION"))
            LCBOTxnType.Text = FnAsgnCaptn(xmlDoc, "Transaction Type", "TxnType", objTdll.FNReadResource(strMenuId & "_TxnType", strlang, "CAPTION"))
            LCBOTxnCyID.Text = FnAsgnCaptn(xmlDoc, "Currency ID", "TxnCyID", objTdll.FNReadResource(strMenuId & "_TxnCyID", strlang, "CAPTION"))
            LMULNarration.Text = FnAsgnCaptn(xmlDoc, "Narration", "Narration", objTdll.FNReadResource(strMenuId & "_Narration", strlang, "CAPTION"))
            ' Both narration labels use the same "Narration" key, so they always show the same
            ' caption.
            LMULNarration1.Text = FnAsgnCaptn(xmlDoc, "Narration", "Narration", objTdll.FNReadResource(strMenuId & "_Narration", strlang, "CAPTION"))
            LTTNDrAmt.Text = FnAsgnCaptn(xmlDoc, "Debit Txn. Amount", "DrAmt", objTdll.FNReadResource(strMenuId & "_DrAmt", strlang, "CAPTION"))
            LTTNCrAmt.Text = FnAsgnCaptn(xmlDoc, "Credit Txn. Amount", "CrAmt", objTdll.FNReadResource(strMenuId & "_CrAmt", strlang, "CAPTION"))
            LTTDValueDt_TEXT.Text = FnAsgnCaptn(xmlDoc, "Value Date", "ValueDt", objTdll.FNReadResource(strMenuId & "_ValueDt", strlang, "CAPTION"))
        Catch
            Throw
        End Try
    End Sub

#End Region

#End Region


End Class
End Namespace
