' Runs the toolbar actions of a page for IBT miscellaneous transactions and holds the helpers they
' share. Most actions call an Fn routine that returns "-1" on success. On any other result they
' pass the current toolbar code in ToolTxt to FnShowMsgPage with False. On success they reload
' fields with FnRetriveFromDs, put the toolbar code in front of HdnDynTlBrChange, and set the
' ViewState flags ClrKeyFlds and ClrNonKeyFlds, which ProcClearAction reads later to decide which
' controls to empty. The helpers register client startup scripts (toolbar rebuild, focus, task
' group, report window), build nested child-menu XML for Xml2, and fill label captions.
#Region "Imports"

Imports System.Xml
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data
Imports System.Data.OleDb
Imports WELNONOFRW.FRW.TTDeveloper

#End Region

Namespace WELNONO
Partial Public Class UL_IBTMiscTran_Add
    Inherits System.Web.UI.Page


#Region "Declaration"

#End Region

#Region "PageStateMgt"

    ''' <summary>
    ''' Saves through FnSaveValues. On success it sets both clear flags, so the next ProcClearAction
    ''' empties key and non-key controls. It also sets HdnErrMsgTxt to "-1" and shows the message
    ''' page with "F" and True.
    ''' </summary>
    Private Sub ProcDraftAction()
        Try
            Dim ChangeLog As Object
            ChangeLog = FnSaveValues()
            If ChangeLog <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                ' The new value is the toolbar code, a "#", then the previous value. For example,
                ' ToolTxt "A" with a previous value "abc" gives "A#abc"; the same pattern repeats
                ' in the other actions.
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("F", True)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Loads history values. On success both clear flags are set False so a later clear keeps the
    ''' loaded fields. Non-key fields are shown with (False, True), buttons are enabled and focus
    ''' goes to txtGetIt.
    ''' </summary>
    Private Sub ProcGetHistoryAction()
        Try
            Dim GetHistry As Object
            GetHistry = FnGetHistoryValues()
            If GetHistry <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(False, True)
                FnEnableBtnCtls(True)
                ' SetFocus registers the startup script under the key "focus". ProcClearAction
                ' checks that key before moving focus, so this focus is kept within the same
                ' request.
                SetFocus("txtGetIt")
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Same path as the history action, but FnShowNonKeyFlds gets (True, True) and focus is not
    ''' moved.
    ''' </summary>
    Private Sub ProcGetDraftAction()
        Try
            Dim GetDraft As Object
            GetDraft = FnGetDraftValues()
            If GetDraft <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Loads unauthorised values. On success it keeps the fields, passes False to FnEnableKeyCtls
    ''' and FnEnableSubKeyCtls, and enables the buttons.
    ''' </summary>
    Private Sub ProcGetUnauthorised()
        Try
            Dim GetUnauth As Object
            GetUnauth = FnGetUnauthorised()
            If GetUnauth <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(False, False)
                FnEnableKeyCtls(False)
                FnEnableSubKeyCtls(False)
                FnEnableBtnCtls(True)
                SetFocus("txtGetIt")
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Approval saves like the draft action and differs only in the message code "AP" passed on
    ''' success.
    ''' </summary>
    Private Sub ProcApprovalAction()
        Try
            Dim ChangeLog As Object
            ChangeLog = FnSaveValues()
            If ChangeLog <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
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
    ''' Reject follows the same save path and shows the message page with "R" on success.
    ''' </summary>
    Private Sub ProcRejectAction()
        Try
            Dim ChangeLog As Object
            ChangeLog = FnSaveValues()
            If ChangeLog <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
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
    ''' Confirm follows the same save path and shows the message page with "CN" on success.
    ''' </summary>
    Private Sub ProcConfirmAction()
        Try
            Dim ChangeLog As Object
            ChangeLog = FnSaveValues()
            If ChangeLog <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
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
    ''' On success this action does not call FnRetriveFromDs, does not change HdnDynTlBrChange and
    ''' does not touch the clear flags. It only sets HdnErrMsgTxt and shows "E".
    ''' </summary>
    Private Sub ProcExecuteAction()
        Try
            Dim ExecuteRes As Object
            ExecuteRes = FnExecuteValues()
            If ExecuteRes <> "-1" Then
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
    ''' On success this reads the report address from the URL column of the first TBLCONTROLDEF row
    ''' in dsFlds. It opens that address in a client window and focuses the first control.
    ''' </summary>
    Private Sub ProcPrintAction()
        Try
            Dim Printres As Object
            Dim DR As DataRow
            Printres = FnPrintValues()
            If Printres <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                ' An empty TBLCONTROLDEF makes Rows(0) throw, and the Catch rethrows it to the
                ' caller.
                DR = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                ProcGenerateRpt(DR.Item("URL"))
                DR = Nothing
                FnFocusToFirstCtl()
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Delete leaves ClrKeyFlds and ClrNonKeyFlds as an earlier action set them. A later clear
    ''' therefore follows those older values.
    ''' </summary>
    Private Sub ProcDeleteAction()
        Try
            Dim DeleteRes As Object
            DeleteRes = FnDeleteValues()
            If DeleteRes <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("D", True)
            End If

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Returns the page to its empty state. It blanks the four status-bar texts and their stored
    ''' column values, hides the child menu and sets both clear flags. It drops the focus target,
    ''' the parent toolbar session entry and the task group, then clears controls, dataset and key
    ''' controls.
    ''' </summary>
    Private Sub ProcCancelAction()
        Try
            ' Parent-frame controls are cleared only when this page is not shown as a child page.
            If IsChildPage = False Then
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
            ' The session key is the second field of HdnPageQryStrVal followed by "PrntTlBarAXN";
            ' a field value "S1" gives "S1PrntTlBarAXN".
            Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN") = Nothing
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
    ''' Applies the clear flags set by the earlier action, then always empties the dataset.
    ''' </summary>
    Private Sub ProcClearAction()
        Try
            If ViewState("ClrKeyFlds") = True Then
                FnClearKeyCtls()
                If IsChildPage = False Then FnClearParentFrmKeyCtls()
                ' First-control focus is registered only when no "focus" script is present yet, so
                ' an explicit SetFocus earlier in the request wins.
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

    ''' <summary>
    ''' Edit loads values through FnRetValues and keeps all fields after loading.
    ''' </summary>
    Private Sub ProcEditAction()
        Try
            Dim Editres As Object
            Editres = FnRetValues()

            If Editres <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()

                ' When the record's evRecModifiedStatus is "Y", "D|Y:" is placed after the "#".
                ' For example, ToolTxt "M" and previous "abc" give "M#D|Y:abc".
                If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#D|Y:" & HdnDynTlBrChange.Value
                Else
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                End If
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
                ' HDNDisableAll "Y" disables the controls and sub-controls after they have been
                ' shown, while the buttons stay enabled.
                If HDNDisableAll.Value = "Y" Then
                    FnEnableCtls(False)
                    FnEnableSubCtls(False)
                End If
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Add empties the non-key controls before reloading from the dataset. The flags then keep key
    ''' fields and mark non-key fields for the next clear.
    ''' </summary>
    Private Sub ProcAddAction()
        Try
            Dim Addres As Object
            Addres = FnRetValues()
            If Addres <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                If IsChildPage = False Then FnClearParentFrmCtls()
                FnClearCtls()
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = True
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Reads fields 1 to 4 of HdnPageQryStrVal and loads values. On success it stores entity
    ''' columns and dsFlds, then redirects to StrOpenPageName with those fields and StrScrType as
    ''' query parameters. CHILD=YES is added only for child pages.
    ''' </summary>
    Private Sub ProcMainPgOpenAction()
        Try
            Dim StrMainMenuId As String
            Dim strMenuPageTitle As String
            Dim StrScrId As String
            Dim StrMenuPgUrl As String
            Dim Addres As Object
            StrMainMenuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            StrScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            strMenuPageTitle = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            StrMenuPgUrl = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            Addres = FnRetValues()
            If Addres <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                ' DoLdCMenu is "N" after a failed load and "Y" after a successful one.
                ViewState("DoLdCMenu") = "N"
            Else
                AsgnEntColintoStorage()
                AsgnDsfldsintoSession()
                ViewState("DoLdCMenu") = "Y"
                If IsChildPage Then
                    ' Passing False to Response.Redirect leaves the current response running
                    ' instead of ending it at this line.
                    Response.Redirect(StrOpenPageName & "?ACR=" & StrMenuPgUrl & "&MID=" & StrMainMenuId & "&SCR=" & StrScrId & "&MPT=" & strMenuPageTitle & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                Else
                    Response.Redirect(StrOpenPageName & "?ACR=" & StrMenuPgUrl & "&MID=" & StrMainMenuId & "&SCR=" & StrScrId & "&MPT=" & strMenuPageTitle & "&SCRTYP=" & StrScrType, False)
                End If
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Forces the toolbar code to "V" before rebuilding the toolbar, so HdnDynTlBrChange starts
    ''' with "V#". Editing controls are disabled while the buttons stay enabled.
    ''' </summary>
    Private Sub ProcViewPgOpenAction()
        Try
            ToolTxt.Value = "V"
            FnChangeToPreTBAction()
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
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

#End Region

#Region "Window"

#End Region

#Region "Common Functions"

    ''' <summary>
    ''' Builds a client script that calls objTB.Build and objTB.fnChangeTBBtn with the screen type,
    ''' and also stores that type in HdnScrType.
    ''' </summary>
    Private Sub FnChangeToPreTBAction()
        Try
            Dim StrToolHideStat As String
            Dim ScrType As String

            ' With late binding, a value compared to Nothing is treated like an empty string. So
            ' an empty string in ViewState also falls through to the "Y"/"N" choice made from
            ' blnHasChildPage.
            If ViewState("ScrType") <> Nothing Then
                ScrType = ViewState("ScrType")
            Else
                If blnHasChildPage = True Then
                    ScrType = "Y"
                Else
                    ScrType = "N"
                End If
            End If
            HdnScrType.Value = Trim(ScrType)
            StrToolHideStat = "<SCRIPT language='javascript'>objTB.Build('" & Trim(ScrType) & "');objTB.fnChangeTBBtn('" & Trim(ScrType) & "');</SCRIPT>"
            RegisterStartupScript("ChangeToPreTBAction", StrToolHideStat)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' ctrl must be the client id of an element on the page, because the script reads .disabled on
    ''' the result of getElementById. Disabled elements are left unfocused.
    ''' </summary>
    Private Sub SetFocus(ByVal ctrl As String)
        Try
            Dim strFocusscript As String
            strFocusscript = "<SCRIPT language='javascript'>if (document.getElementById('" + ctrl + "').disabled == false){document.getElementById('" + ctrl + "').focus()};</SCRIPT>"
            ' RegisterStartupScript ignores a second script under a key already registered in the
            ' request, so only the first "focus" script is kept.
            RegisterStartupScript("focus", strFocusscript)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Wraps the given script text in a script tag. IsFromPB picks the key "DefaultOMTask" instead
    ''' of "OMTask", so both scripts can appear in one response.
    ''' </summary>
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Try
            Dim TaskGroupFn As String
            TaskGroupFn = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"
            If IsFromPB = False Then
                RegisterStartupScript("OMTask", TaskGroupFn)
            Else
                RegisterStartupScript("DefaultOMTask", TaskGroupFn)
            End If

        Catch
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Blanks seven columns in every TBLOMTASK row and keeps the rows themselves. The dataset is
    ''' only changed in place and never reassigned.
    ''' </summary>
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Try
            Dim intlpcnt As Integer
            Dim DVROW As DataRow

            For intlpcnt = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                DVROW = dsFlds.Tables("TBLOMTASK").Rows(intlpcnt)
                With DVROW
                    .Item("CTLID") = ""
                    .Item("ENABLE") = ""
                    .Item("VISIBLE") = ""
                    .Item("READONLY") = ""
                    .Item("ROWHIDE") = ""
                    .Item("CLEARCTL") = ""
                    .Item("FOCUSTOCTRL") = ""
                End With
                DVROW = Nothing
            Next
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' ControlNameLength holds field 1 of HdnPageQryStrVal. Its length plus 2 skips that prefix and
    ''' one following character in each row's Name. For example, "M12" and "M12_DrAmt" give "DrAmt".
    ''' </summary>
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal DView As DataView)
        Dim ControlNameLength As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
        Try
            Dim intlpcnt As Integer
            Dim xmlNodeList As XmlNodeList
            Dim ControlNamexmlNode As XmlNode
            Dim Controlname As String

            For intlpcnt = 0 To DView.Count - 1
                Controlname = "DETAIL/Table[PageCtlName='" & Mid(DView(intlpcnt).Item("Name"), ControlNameLength.Length + 2) & "']/PageCtlName"
                ' The row whose PageCtlName matches gets the row's Value written into its first
                ' PageCtlCaption. Names with no match, or with no caption node, are skipped.
                ControlNamexmlNode = xmlDoc.SelectSingleNode(Controlname)
                If IsNothing(ControlNamexmlNode) = False Then
                    xmlNodeList = ControlNamexmlNode.ParentNode.SelectNodes("PageCtlCaption")
                    If xmlNodeList.Count > 0 Then
                        xmlNodeList.Item(0).InnerText = DView(intlpcnt).Item("Value")
                    End If
                End If
            Next
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Fetches the child menu for the current user, screen and main menu. It turns the dataset into
    ''' nested XML bound to Xml2, or hides Xml2 when there is nothing to show.
    ''' </summary>
    Private Sub ProcChildMenu(ByVal StrToolTxt As String)
        Try
            Dim DSMenus As New DataSet
            Dim DRRelation As DataRelation
            Dim TblCnt As Integer
            Dim strPgUrl As String
            Dim strMainMenu As String

            Dim oReadXmlDoc As New XmlDocument
            ' The main menu id comes from the MID query value, and from field 1 of
            ' HdnPageQryStrVal when MID is empty.
            If Request.QueryString("MID") <> "" Then
                strMainMenu = Request.QueryString("MID")
            Else
                strMainMenu = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            End If
            DSMenus = ObjOmMgr.FnGetChildMnuDetl(Session("evUsrId") + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, StrToolTxt, Session("evUsrId"), strMainMenu, Session("evJobRole"))
            With DSMenus
                .DataSetName = "menubars"
                If DSMenus.Tables.Count > 0 Then
                    .Tables(0).TableName = "menus"
                    ' A first column named "Exit" means no menu is shown, and the method stops
                    ' before any XML is built.
                    If .Tables(0).Columns(0).ColumnName = "Exit" Then
                        Xml2.Visible = False
                        Exit Sub
                    End If
                End If
                If .Tables.Count > 1 Then
                    ' An empty second table also hides the menu and stops.
                    If .Tables(1).Rows.Count = 0 Then
                        Xml2.Visible = False
                        Exit Sub
                    Else
                        .Tables(1).TableName = "items"
                        ' Table 0 column 0 is linked to table 1 column 0. The loop below then
                        ' links column 1 of each table to column 0 of the next. Nested relations
                        ' make GetXml write each child row inside its parent.
                        DRRelation = New DataRelation("items", .Tables(0).Columns(0), .Tables(1).Columns(0), True)
                        .Relations.Add(DRRelation)
                        DRRelation.Nested = True
                    End If
                End If
                For TblCnt = 1 To .Tables.Count - 1
                    ' This renames the table again, from "items" to "items1", and so on for each
                    ' later table.
                    .Tables(TblCnt).TableName = "items" & TblCnt
                    If TblCnt + 1 <= .Tables.Count - 1 Then
                        DRRelation = New DataRelation("items" & TblCnt, .Tables(TblCnt).Columns(1), .Tables(TblCnt + 1).Columns(0), True)
                        .Relations.Add(DRRelation)
                        DRRelation.Nested = True
                    End If
                Next

                strPgUrl = .GetXml()
                If .Tables.Count > 1 Then
                    For TblCnt = 1 To .Tables.Count - 1
                        ' The numbered element names are reduced to plain "items" with a
                        ' case-sensitive replace. With three tables, <items1> and <items2> both
                        ' become <items>.
                        strPgUrl = Replace(strPgUrl, "<items" & TblCnt & ">", "<items>", , , CompareMethod.Binary)
                        strPgUrl = Replace(strPgUrl, "</items" & TblCnt & ">", "</items>", , , CompareMethod.Binary)
                    Next
                End If
                ' With no tables the XML is not loaded and Xml2 keeps its current visibility.
                If .Tables.Count > 0 Then
                    oReadXmlDoc.LoadXml(strPgUrl)
                    Xml2.Document = oReadXmlDoc
                    Xml2.Visible = True
                End If
            End With

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Opens the given address in a new client window through a script registered under
    ''' "OpenReport".
    ''' </summary>
    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)
        Try
            ' Backslashes are doubled so they stay literal inside the single-quoted JavaScript
            ' string. For example, a\b is written as a\\b, which the browser reads as a\b.
            StrReportPath = StrReportPath.Replace("\", "\\")
            Dim StrRunRpt As String
            StrRunRpt = "<script language='javascript'>" _
                        & "window.open('" & StrReportPath & "','OpenReport','width=450,height=400,menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes')" _
                        & "</script>"
            RegisterStartupScript("OpenReport", StrRunRpt)
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Fills each label from FnAsgnCaptn. It passes the XML document, a fixed English caption, the
    ''' control's short name, and resource text read under CAPTION in strlang. The resource key is
    ''' the menu id, "_" and the short name, so menu "M12" reads "M12_DrAmt" for the debit amount.
    ''' </summary>
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As XmlDocument)
        Try
            Dim StrMainMenuId As String



            StrMainMenuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            LTXTPGCaption.Text = FnAsgnCaptn(xmlDoc, "IBT Miscellaneous Business Operation", "PGCaption", objTdll.FNReadResource(StrMainMenuId & "_PGCaption", strlang, "CAPTION"))
            LMULNarration.Text = FnAsgnCaptn(xmlDoc, "Narration", "Narration", objTdll.FNReadResource(StrMainMenuId & "_Narration", strlang, "CAPTION"))
            LTTNDrAmt.Text = FnAsgnCaptn(xmlDoc, "Debit Txn. Amount", "DrAmt", objTdll.FNReadResource(StrMainMenuId & "_DrAmt", strlang, "CAPTION"))
            LTTNCrAmt.Text = FnAsgnCaptn(xmlDoc, "Credit Txn. Amount", "CrAmt", objTdll.FNReadResource(StrMainMenuId & "_CrAmt", strlang, "CAPTION"))
            LTXTIBTNo.Text = FnAsgnCaptn(xmlDoc, "IBT Number", "IBTNo", objTdll.FNReadResource(StrMainMenuId & "_IBTNo", strlang, "CAPTION"))
            LCBOTxnType.Text = FnAsgnCaptn(xmlDoc, "Transaction Type", "TxnType", objTdll.FNReadResource(StrMainMenuId & "_TxnType", strlang, "CAPTION"))
            LCBOTxnCyID.Text = FnAsgnCaptn(xmlDoc, "Currency ID", "TxnCyID", objTdll.FNReadResource(StrMainMenuId & "_TxnCyID", strlang, "CAPTION"))
            LTTDValueDt_TEXT.Text = FnAsgnCaptn(xmlDoc, "Value Date", "ValueDt", objTdll.FNReadResource(StrMainMenuId & "_ValueDt", strlang, "CAPTION"))
            LTXTPrdID.Text = FnAsgnCaptn(xmlDoc, "Product ID", "PrdID", objTdll.FNReadResource(StrMainMenuId & "_PrdID", strlang, "CAPTION"))
            LTXTAcctID.Text = FnAsgnCaptn(xmlDoc, "Account ID", "AcctID", objTdll.FNReadResource(StrMainMenuId & "_AcctID", strlang, "CAPTION"))
            LTXTGlHeadID.Text = FnAsgnCaptn(xmlDoc, "GL Head ID", "GlHeadID", objTdll.FNReadResource(StrMainMenuId & "_GlHeadID", strlang, "CAPTION"))
            LTXTBusnDt.Text = FnAsgnCaptn(xmlDoc, "Business Date", "BusnDt", objTdll.FNReadResource(StrMainMenuId & "_BusnDt", strlang, "CAPTION"))
            LTXTFASTxnID.Text = FnAsgnCaptn(xmlDoc, "Transaction ID", "FASTxnID", objTdll.FNReadResource(StrMainMenuId & "_FASTxnID", strlang, "CAPTION"))
            LTXTBrID.Text = FnAsgnCaptn(xmlDoc, "Branch ID", "BrID", objTdll.FNReadResource(StrMainMenuId & "_BrID", strlang, "CAPTION"))
        Catch
            Throw
        End Try
    End Sub

#End Region

End Class
End Namespace
