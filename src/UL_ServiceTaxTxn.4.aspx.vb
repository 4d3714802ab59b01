' Page procedures that carry out toolbar actions (save draft, approve, reject, confirm, execute,
' print, delete, edit, add, cancel, clear) and build client-side script for toolbar, focus, menus
' and reports. Most actions call a fetch or save routine and take the error path unless it returns
' "-1". On "-1" they reload controls with FnRetriveFromDs and put the action text in front of
' HdnDynTlBrChange. They also set the ViewState flags ClrKeyFlds and ClrNonKeyFlds, which a later
' ProcClearAction reads to decide what to clear. Shared state is kept in Session, ViewState and
' the positional values in HdnPageQryStrVal, read by FnRetPageHdnVal.
Imports TTHelper
Imports OMTTClient

Imports System.Web.UI

Namespace WELNONO
Partial Public Class UL_ServiceTaxTxn
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Takes the user's browser language from session when it is set and falls back to the branch
    ''' default otherwise. The date panel shows the server's current date, while tdBusDt shows the
    ''' session business date. The SCRTYP query value kept in StrScrType is later forwarded in
    ''' ProcMainPgOpenAction's redirect URL.
    ''' </summary>
    Private Sub ProcRefreshSessions()
        Try

            If Not IsNothing(Session("evUsrBrwLang")) Then
                strlang = Session("evUsrBrwLang") 'user brw lang 
            Else
                strlang = Session("evBrDefLangId") 'branch def lang 
            End If
            tdBusDt.InnerText = Session("evBusnsDt") 'Get busns date
            sbDatePnl.InnerText = Now.Date
            FnRecModifyStatus(False)
            StrScrType = Request.QueryString("SCRTYP")

        Catch
            ' Every Catch in these procedures rethrows unchanged, so any failure reaches the
            ' caller with its original stack trace.
            Throw
        End Try
    End Sub

    'Procedure to assign entity value
    Private Sub ProcAsgnEntValues()
        Try
            ' Positions 1, 2 and 3 of the hidden page value feed the menu id, screen id and menu
            ' path, the same positions that ProcMainPgOpenAction reads.
            HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            ' Builds the header labels from session values: bank "B" and branch "X" give "B-X",
            ' and user "U01" with role "R1" gives "U01[R1]".
            tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName") 'Bank
            LBLCmpName.Text = Session("evCmpName") 'Compnay
            tdPrdDesc.InnerText = Session("evPrdDesc") 'Product
            sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]" 'User

        Catch
            Throw
        End Try
    End Sub

    'Procedure to save draft 
    Private Sub ProcDraftAction()
        ' ErrNode is an Object, so the comparison with "-1" is late-bound; any other result shows
        ' a message keyed by the trimmed toolbar text, with False.
        Try
            Dim ErrNode As Object
            ErrNode = FnSaveValues()
            If ErrNode <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)

            Else
                FnRetriveFromDs()
                ' The newest action goes first: ToolTxt "S" with an earlier value "A#" gives
                ' "S#A#".
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ' Both flags True make the next ProcClearAction clear key and non-key controls;
                ' HdnErrMsgTxt "-1" and message code "F" then mark the draft outcome.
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
    ''' Like the draft path, but fields are kept (both flags False), FnShowNonKeyFlds gets False
    ''' then True, buttons are enabled and focus goes to txtGetIt.
    ''' </summary>
    Private Sub ProcGetHistoryAction()
        Try
            Dim ErrNode As Object
            ErrNode = FnGetHistoryValues()
            If ErrNode <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(False, True)
                FnEnableBtnCtls(True)
                SetFocus("txtGetIt")
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Differs from the history path only in passing True as the first FnShowNonKeyFlds argument
    ''' and in setting no focus.
    ''' </summary>
    Private Sub ProcGetDraftAction()
        Try
            Dim ErrNode As Object
            ErrNode = FnGetDraftValues()
            If ErrNode <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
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
    ''' Besides keeping fields, this disables the key and sub-key controls so that the fetched
    ''' record's keys cannot be edited before it is acted on.
    ''' </summary>
    Private Sub ProcGetUnauthorised()
        Try
            Dim ErrNode As Object
            ErrNode = FnGetUnauthorised()
            If ErrNode <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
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

        Catch
            Throw
        End Try
    End Sub
    'Procedure to handle approve button
    Private Sub ProcApprovalAction()
        ' Same flow as the draft save, using FnSaveValues, clearing both field groups and showing
        ' message code "AP".
        Try
            Dim ErrNode As Object
            ErrNode = FnSaveValues()
            If ErrNode <> "-1" Then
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

    'Procedure to handle reject button
    Private Sub ProcRejectAction()
        ' Same save flow as approval, differing only in the message code "R".
        Try
            Dim ErrNode As Object
            ErrNode = FnSaveValues()
            If ErrNode <> "-1" Then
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

    Private Sub ProcConfirmAction()
        ' Same save flow again, with message code "CN".
        Try
            Dim ErrNode As Object
            ErrNode = FnSaveValues()
            If ErrNode <> "-1" Then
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
    'Procedure to handle execute button
    Private Sub ProcExecuteAction()
        ' Only shows the message: controls are not reloaded, HdnDynTlBrChange is not extended and
        ' the clear flags keep their earlier values.
        Try
            Dim ErrNode As Object
            ErrNode = FnExecuteValues()
            If ErrNode <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("E", True)
            End If

        Catch
            Throw
        End Try
    End Sub

    Private Sub ProcPrintAction()
        Try
            Dim ErrNode As Object
            ErrNode = FnPrintValues()
            If ErrNode <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                ' Reads the report URL from the first row of TBLCONTROLDEF; an empty table makes
                ' Rows(0) throw, and the Catch rethrows that.
                Dim objDRow As DataRow : objDRow = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                ProcGenerateRpt(objDRow("URL"))
                FnFocusToFirstCtl()
            End If
        Catch
            Throw
        End Try
    End Sub
    'Procedure to handle delete button
    Private Sub ProcDeleteAction()
        Try
            Dim ErrNode As Object
            ' Unlike the save actions, this leaves ClrKeyFlds and ClrNonKeyFlds as the previous
            ' action set them.
            ErrNode = FnDeleteValues()
            If ErrNode <> "-1" Then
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

    'Procedure to handle cancel button
    Private Sub ProcCancelAction()
        Try

            ' Parent form controls are cleared only on a top-level page, never on a child page.
            If IsChildPage = False Then
                FnClearParentFrmCtls()
                FnClearParentFrmKeyCtls()
            End If
            'Clear current record status
            sbRecStatus.InnerText = ""
            sbRecModifiedStatus.InnerText = ""
            sbModifiedBy.InnerText = ""
            sbModifiedDate.InnerText = ""
            ' Blanks the entity columns behind the four status labels as well, so the next reload
            ' does not bring the old status back.
            FnChangeColValues("evRecStatus", "", False)
            FnChangeColValues("evRecModifiedStatus", "", False)
            FnChangeColValues("evModifiedBy", "", False)
            FnChangeColValues("evModifiedDate", "", False)
            Xml2.Visible = False
            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            ViewState("FocusToCtrl") = Nothing
            ' Drops the session entry built from screen id plus "PrntTlBarAXN", for example
            ' "S1PrntTlBarAXN" when the screen id is "S1".
            Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN") = Nothing
            ''Clearing OMTask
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

    'Procedure to handle clear button
    Private Sub ProcClearAction()
        Try
            ' The flags come from the preceding action. Focus is set only when no "focus" script
            ' has been registered in this request, so an earlier SetFocus call keeps priority. The
            ' dataset is cleared whatever the flags say.
            If ViewState("ClrKeyFlds") = True Then
                FnClearKeyCtls()
                If IsChildPage = False Then
                    FnClearParentFrmKeyCtls()
                End If
                If Not IsStartupScriptRegistered("focus") Then
                    FnFocusToFirstKCtl()
                End If

            End If

            If ViewState("ClrNonKeyFlds") = True Then
                FnClearCtls()
                If IsChildPage = False Then
                    FnClearParentFrmCtls()
                End If
                If Not IsStartupScriptRegistered("focus") Then
                    FnFocusToFirstCtl()
                End If
            End If

            FnClearDataset()

        Catch
            Throw
        End Try
    End Sub

    'Procedure to handle edit button
    Private Sub ProcEditAction()
        Try
            Dim ErrNode As Object
            ' On an error this exits at once, so nothing below runs and the controls keep their
            ' current state.
            ErrNode = FnRetValues()

            If ErrNode <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If

            FnRetriveFromDs()

            ' For a record whose evRecModifiedStatus is "Y", an extra segment goes after the "#":
            ' ToolTxt "M" with earlier value "X" gives "M#D|Y:P|Y:X".
            If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                HdnDynTlBrChange.Value = ToolTxt.Value + "#D|Y:P|Y:" + HdnDynTlBrChange.Value
            Else
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            End If

            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)
            ' Runs after FnEnableBtnCtls, so with HDNDisableAll "Y" the record opens with its
            ' input controls disabled but its buttons enabled.
            If HDNDisableAll.Value = "Y" Then
                FnEnableCtls(False)
                FnEnableSubCtls(False)
            End If

        Catch
            Throw
        End Try
    End Sub

    'Procedure to handle add button 
    Private Sub ProcAddAction()
        Try
            Dim ErrNode As Object
            ErrNode = FnRetValues()
            If ErrNode <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If

            ' Non-key controls are cleared before the reload, and ClrKeyFlds False with
            ' ClrNonKeyFlds True means a later clear keeps the keys just entered.
            If IsChildPage = False Then
                FnClearParentFrmCtls()
            End If
            FnClearCtls()
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = True
            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)
        Catch
            Throw
        End Try
    End Sub

    'Procedure to open home page
    Private Sub ProcMainPgOpenAction()
        Try
            Dim StrMnuId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim StrScrID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim StrMnuPath As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim StrAcr As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            Dim ErrNode As Object
            ' When the fetch fails, DoLdCMenu is set to "N" and no redirect happens; on success
            ' the entity columns and dataset fields are stored before the page is left.
            ErrNode = FnRetValues()
            If ErrNode <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                ViewState("DoLdCMenu") = "N"
                Exit Sub
            End If
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
            ViewState("DoLdCMenu") = "Y"

            If (IsChildPage) Then
                ' Passing False to Redirect does not end the response, so the ViewState flag set
                ' above still applies. Hidden value positions are 1 menu id, 2 screen id, 3 menu
                ' path and 4 access rights.
                Response.Redirect(StrOpenPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrID & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
            Else
                Response.Redirect(StrOpenPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrID & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
            End If


        Catch
            Throw
        End Try
    End Sub

    'Procedure to handle view page open action 
    Private Sub ProcViewPgOpenAction()
        Try
            ' Forcing ToolTxt to "V" first makes the toolbar script and the HdnDynTlBrChange entry
            ' below both describe the view action.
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

    'procedore to change browser back button events  
    Private Sub FnChangeToPreTBAction()
        Try
            Dim clientscriptstring As String
            Dim StrScrTyp As String

            ' A screen type saved in ViewState wins; otherwise it is "Y" when blnHasChildPage is
            ' True and "N" when not.
            If ViewState("ScrType") <> Nothing Then
                StrScrTyp = ViewState("ScrType")
            Else
                If blnHasChildPage = True Then
                    StrScrTyp = "Y"
                Else
                    StrScrTyp = "N"
                End If
            End If

            HdnScrType.Value = Trim(StrScrTyp)
            ' The trimmed type both fills HdnScrType and is passed to objTB.Build and
            ' objTB.fnChangeTBBtn in the startup script.
            clientscriptstring = "<SCRIPT language='javascript'>objTB.Build('" & Trim(StrScrTyp) & "');objTB.fnChangeTBBtn('" & Trim(StrScrTyp) & "');</SCRIPT>"
            RegisterStartupScript("ChangeToPreTBAction", clientscriptstring)
        Catch
            Throw
        End Try
    End Sub

    'Procedure to set focus to ctrls
    Private Sub SetFocus(ByVal ctrl As String)
        Try
            Dim StrFocusScript As String

            ' The script focuses the element only when it is not disabled. Registering under the
            ' key "focus" means any later registration with that key in the same request is
            ' ignored, which ProcClearAction relies on.
            StrFocusScript = "<SCRIPT language='javascript'>" + _
                             "if (document.getElementById('" + ctrl + "').disabled == false){document.getElementById('" + ctrl + "').focus()};" + _
                             "</SCRIPT>"
            RegisterStartupScript("focus", StrFocusScript)
        Catch
            Throw
        End Try
    End Sub

    ' *************************************************************************************
    '   Procedure     :   ProcRegStartOMTask
    '   Description   :   For registering script for starting omtask
    '   Created       :   24 July 2006
    ' *************************************************************************************
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Try
            ' The task group text is placed between script tags as it is. The two keys let the
            ' default task script and a normal one both be registered in one request.
            Dim strScript As String = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"
            If Not IsFromPB Then
                RegisterStartupScript("OMTask", strScript)
            Else
                RegisterStartupScript("DefaultOMTask", strScript)
            End If
        Catch
            Throw
        End Try
    End Sub

    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Try
            Dim iInd As Integer
            ' For an empty TBLOMTASK, iCnt is -1 and the loop does not run. Rows are kept and only
            ' their seven control columns are blanked.
            Dim iCnt As Integer = dsFlds.Tables("TBLOMTASK").Rows.Count - 1
            Dim dr As DataRow
            For iInd = 0 To iCnt
                dr = dsFlds.Tables("TBLOMTASK").Rows(iInd)
                dr("CTLID") = ""
                dr("ENABLE") = ""
                dr("VISIBLE") = ""
                dr("READONLY") = ""
                dr("ROWHIDE") = ""
                dr("CLEARCTL") = ""
                dr("FOCUSTOCTRL") = ""
            Next
        Catch
            Throw
        End Try
    End Sub
    ' *************************************************************************************
    '   Procedure     :   ProcAsgnCaptn
    '   Description   :   Assign Caption from data view to XML
    ' Parameters     :   Xml Doc and ds data view
    ' *************************************************************************************
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As System.Xml.XmlDocument, ByVal DView As DataView)
        ' The menu id (position 1) is the prefix stripped from each view row's Name below.
        Dim MControls As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
        Try
            Dim iIndex As Integer
            Dim iCount As Integer = DView.Count - 1
            Dim xmlCtlChildNodes As Xml.XmlNodeList
            Dim XmlNode As Xml.XmlNode
            Dim strCtlNodePath As String
            Dim strCtlId As String
            For iIndex = 0 To iCount
                ' Skips the menu id plus one separator character: menu id "M12" (length 3) and
                ' Name "M12_txtAmt" start at character 5, giving "txtAmt". Names with no matching
                ' PageCtlName node are skipped.
                strCtlId = Mid(DView(iIndex)("Name"), MControls.Length + 2)
                strCtlNodePath = "DETAIL/Table[PageCtlName='" & strCtlId & "']/PageCtlName"
                XmlNode = xmlDoc.SelectSingleNode(strCtlNodePath)
                If Not IsNothing(XmlNode) Then
                    xmlCtlChildNodes = XmlNode.ParentNode.SelectNodes("PageCtlCaption")
                    If xmlCtlChildNodes.Count > 0 Then
                        ' Only the first PageCtlCaption under the matched Table element receives
                        ' the view row's Value.
                        xmlCtlChildNodes.Item(0).InnerText = DView(iIndex)("Value") 'Setting PageCtlCaption
                    End If
                End If


            Next
        Catch
            Throw
        End Try
    End Sub

    Private Sub ProcChildMenu(ByVal StrToolTxt As String)
        Try
            Dim ds As New DataSet
            Dim rel As DataRelation
            Dim k, i As Integer
            Dim StrMnuId, StrXml As String
            Dim xmlD As Xml.XmlDocument
            xmlD = New Xml.XmlDocument

            ' The MID query value is used when present and not empty; otherwise the menu id comes
            ' from position 1 of the hidden page value.
            If Request.QueryString("MID") <> "" Then
                StrMnuId = Request.QueryString("MID")
            Else
                StrMnuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            End If
            With ObjOmMgr
                ' The first argument joins user id, screen id, today's date in
                ' Global_asax.DateFormat, two spaces and the time of day.
                ds = .FnGetChildMnuDetl(Session("evUsrId") + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, StrToolTxt, Session("evUsrId"), StrMnuId, Session("evJobRole"))
            End With

            ds.DataSetName = "menubars"

            If ds.Tables.Count > 0 Then
                ds.Tables(0).TableName = "menus"

                ' A first table whose first column is named "Exit", or a second table with no
                ' rows, hides the child menu and stops.
                If ds.Tables(0).Columns(0).ColumnName = "Exit" Then
                    Xml2.Visible = False
                    Exit Sub
                End If
            End If

            If ds.Tables.Count > 1 Then

                If ds.Tables(1).Rows.Count = 0 Then
                    Xml2.Visible = False
                    Exit Sub
                End If

                ds.Tables(1).TableName = "items"
                ' Links column 0 of the menus table to column 0 of the first item table. Passing
                ' True creates constraints, so adding the relation fails if parent values repeat
                ' or a child value has no parent.
                rel = New DataRelation("items", ds.Tables(0).Columns(0), ds.Tables(1).Columns(0), True)
                ds.Relations.Add(rel)
                rel.Nested = True
            End If

            Dim c As Integer
            c = ds.Tables.Count - 1

            For k = 1 To c
                ' Each item table k is renamed "items" plus k, and its column 1 is linked to
                ' column 0 of table k+1. Nesting makes GetXml write each level inside its parent
                ' row.
                ds.Tables(k).TableName = "items" & k

                If k + 1 <= ds.Tables.Count - 1 Then
                    rel = New DataRelation("items" & k, ds.Tables(k).Columns(1), ds.Tables(k + 1).Columns(0), True)
                    ds.Relations.Add(rel)
                    rel.Nested = True
                End If
            Next

            StrXml = ds.GetXml()

            If ds.Tables.Count > 1 Then
                c = ds.Tables.Count - 1
                For i = 1 To c
                    ' Renames every level's element back to plain items: with three tables, items1
                    ' and items2 both become items.
                    StrXml = Replace(StrXml, "<items" & i & ">", "<items>")
                    StrXml = Replace(StrXml, "</items" & i & ">", "</items>")
                Next
            End If

            ' With no tables the Xml2 control is left as it was.
            If ds.Tables.Count > 0 Then
                xmlD.LoadXml(StrXml)
                Xml2.Document = xmlD
                Xml2.Visible = True
            End If

        Catch
            Throw
        End Try
    End Sub

    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)
        Try
            ' Backslashes are doubled so the JavaScript string keeps them: "a\b.rpt" is written as
            ' "a\\b.rpt" and read back as "a\b.rpt".
            StrReportPath = StrReportPath.Replace("\", "\\")
            ' The pop-up is opened under the window name "OpenReport", so a later print opens in
            ' that same window.
            Dim strScript As String = "<script language='javascript'>window.open('" & StrReportPath & "','OpenReport','width=450,height=400,menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes')</script>"
            RegisterStartupScript("OpenReport", strScript)
        Catch
            Throw
        End Try
    End Sub
End Class

End Namespace
