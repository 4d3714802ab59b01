' Handles the toolbar actions of a transaction entry screen. Each Proc*Action calls a matching Fn*
' routine and treats the result "-1" as success; any other result passes the trimmed toolbar code
' in ToolTxt to FnShowMsgPage with False. On success most actions reload controls through
' FnRetriveFromDs, put ToolTxt in front of HdnDynTlBrChange, and set the ViewState flags
' ClrKeyFlds and ClrNonKeyFlds. ProcClearAction later reads those flags to decide which controls
' to empty. Helper routines register client scripts under fixed keys (focus, toolbar rebuild,
' report window, task scripts), build nested child-menu XML for Xml2, and fill label captions.
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data
Imports System.Xml
Imports System.Web
Imports System.Web.UI
Imports WELNONOFRW.FRW.TTXMLMessage
Imports WELNONOFRW.FRW.TTDeveloper

Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_CPVSO
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Saves through FnSaveValues. On success it sets both clear flags True, so the next
    ''' ProcClearAction empties key and non-key controls, and it reports with code "F".
    ''' </summary>
    Private Sub ProcDraftAction()
        Try
            'On Save Click the Process Begins
            Select Case FnSaveValues()
                ' Any result other than "-1" counts as a failure, and the routine stops after the
                ' message call.
                Case Is <> "-1"
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                    Exit Sub
                Case Else
                    'Retrieving the values which have been saved (If any values are saved in DB)
                    FnRetriveFromDs()
                    'If Table Name = Dynamic then the server will send the related TableName
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                    Me.ViewState("ClrKeyFlds") = True
                    Me.ViewState("ClrNonKeyFlds") = True
                    'The below statement for ShowMsgPage mandatory otherwise the messages will show
                    HdnErrMsgTxt.Value = "-1"
                    FnShowMsgPage("F", True)
            End Select
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Loads history values through FnGetHistoryValues. Both clear flags are set False so the
    ''' loaded values survive the next clear, and focus is requested on txtGetIt.
    ''' </summary>
    Private Sub ProcGetHistoryAction()
        Try
            Select Case FnGetHistoryValues()
                Case Is <> "-1"
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                    Exit Sub
                Case Else
                    'Retrieving the values which have been saved (If any values are saved in DB)
                    FnRetriveFromDs()
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                    Me.ViewState("ClrKeyFlds") = False
                    Me.ViewState("ClrNonKeyFlds") = False
                    'In History View Data Mode all the non key ctls disable
                    FnShowNonKeyFlds(False, True)
                    FnEnableBtnCtls(True)
                    SetFocus("txtGetIt")
            End Select
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Same as the history path, except that it uses FnGetDraftValues, calls FnShowNonKeyFlds with
    ''' (True, True) and requests no focus.
    ''' </summary>
    Private Sub ProcGetDraftAction()
        Try
            Select Case FnGetDraftValues()
                Case Is <> "-1"
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                    Exit Sub
                Case Else
                    'Retrieving the values which have been saved (If any values are saved in DB)
                    FnRetriveFromDs()
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                    Me.ViewState("ClrKeyFlds") = False
                    Me.ViewState("ClrNonKeyFlds") = False
                    FnShowNonKeyFlds(True, True)
                    FnEnableBtnCtls(True)
            End Select
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Same as the history path, but it also disables key and sub-key controls before enabling the
    ''' buttons.
    ''' </summary>
    Private Sub ProcGetUnauthorised()
        Try
            Select Case FnGetUnauthorised()
                Case Is <> "-1"
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                    Exit Sub
                Case Else
                    'Retrieving the values which have been saved (If any values are saved in DB)
                    FnRetriveFromDs()
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                    Me.ViewState("ClrKeyFlds") = False
                    Me.ViewState("ClrNonKeyFlds") = False
                    'In History View Data Mode all the non key ctls disable
                    FnShowNonKeyFlds(False, False)
                    FnEnableKeyCtls(False)
                    FnEnableSubKeyCtls(False)
                    FnEnableBtnCtls(True)
                    SetFocus("txtGetIt")
            End Select
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Follows the same save path as ProcDraftAction but reports with code "AP".
    ''' </summary>
    Private Sub ProcApprovalAction()
        Try
            Select Case FnSaveValues()
                Case Is <> "-1"
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                    Exit Sub
                Case Else
                    'Retrieving the values which have been saved (If any values are saved in DB)
                    FnRetriveFromDs()
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                    Me.ViewState("ClrKeyFlds") = True
                    Me.ViewState("ClrNonKeyFlds") = True
                    'The below statement for ShowMsgPage mandatory otherwise the messages will show
                    HdnErrMsgTxt.Value = "-1"
                    FnShowMsgPage("AP", True)
            End Select
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Follows the same save path as ProcDraftAction but reports with code "R".
    ''' </summary>
    Private Sub ProcRejectAction()
        Try
            Select Case FnSaveValues()
                Case Is <> "-1"
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                    Exit Sub
                Case Else
                    'Retrieving the values which have been saved (If any values are saved in DB)
                    FnRetriveFromDs()
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                    Me.ViewState("ClrKeyFlds") = True
                    Me.ViewState("ClrNonKeyFlds") = True
                    'The below statement for ShowMsgPage mandatory otherwise the messages will show
                    HdnErrMsgTxt.Value = "-1"
                    FnShowMsgPage("R", True)
            End Select
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' After a successful save, builds an XML message from ColnEntVar and dsFlds and passes it to
    ''' objOMan.FnLSASMSG. Element 0 of the returned array is compared with "NO", and element 1 is
    ''' text searched for in StrRtnErrMsg.
    ''' </summary>
    Private Sub ProcConfirmAction()
        Try
            Select Case FnSaveValues()
                Case Is <> "-1"
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                Case Else
                    Dim strLsAsArr() As String
                    'Ls AS Module Integration principal API Insert 

                    strLsAsArr = objOMan.FnLSASMSG(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)

                    ' When element 0 is not "NO", every occurrence of element 1 in StrRtnErrMsg
                    ' gets the reference appended. For example, element 1 "T1" and element 0 "R9"
                    ' turn "T1 saved" into "T1 - LS AS Reference No :R9 saved". The array must
                    ' then hold at least two elements.
                    If Not (strLsAsArr(0) = "NO") Then
                        Dim strReplace As String = strLsAsArr(1).ToString
                        StrRtnErrMsg = StrRtnErrMsg.Replace(strReplace, strReplace + " - LS AS Reference No :" + strLsAsArr(0).ToString)
                    End If

                    'Retrieving the values which have been saved (If any values are saved in DB)
                    FnRetriveFromDs()
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                    Me.ViewState("ClrKeyFlds") = True
                    Me.ViewState("ClrNonKeyFlds") = True
                    'The below statement for ShowMsgPage mandatory otherwise the messages will show
                    HdnErrMsgTxt.Value = "-1"
                    FnShowMsgPage("CN", True)
            End Select
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the save actions, this does not reload controls or change the clear flags; on success
    ''' it only reports with code "E".
    ''' </summary>
    Private Sub ProcExecuteAction()
        Try
            Select Case FnExecuteValues()
                Case Is <> "-1"
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                Case Else
                    'The below statement for ShowMsgPage mandatory otherwise the messages will show
                    HdnErrMsgTxt.Value = "-1"
                    FnShowMsgPage("E", True)
            End Select
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' On success, the URL column of the first row of TBLCONTROLDEF is opened as a report. That
    ''' table must exist with at least one row, or the indexing throws.
    ''' </summary>
    Private Sub ProcPrintAction()
        Try
            Select Case FnPrintValues()
                Case Is <> "-1"
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                Case Else
                    With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                        ProcGenerateRpt(CType(.Item("URL"), String))
                    End With
                    FnFocusToFirstCtl()
            End Select
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Reloads the controls but leaves the clear flags as they were, then reports with code "D".
    ''' </summary>
    Private Sub ProcDeleteAction()
        Try
            Select Case FnDeleteValues()
                Case Is <> "-1"
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                Case Else
                    FnRetriveFromDs()
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                    'The below statement for ShowMsgPage mandatory otherwise the messages will show
                    HdnErrMsgTxt.Value = "-1"
                    FnShowMsgPage("D", True)
            End Select
        Catch
            Throw
        End Try
    End Sub
    Private Sub ProcCancelAction()
        Try
            ' The colon puts both calls inside the single-line If, so neither parent-form clear
            ' runs on a child page.
            If Not IsChildPage Then FnClearParentFrmCtls() : FnClearParentFrmKeyCtls() 'Header Ctls are not cleared on Back of Child Actions
            'Clearing of all the Keyfield and Nonkey Fields
            sbRecStatus.InnerText = ""
            sbRecModifiedStatus.InnerText = ""
            sbModifiedBy.InnerText = ""
            sbModifiedDate.InnerText = ""
            FnChangeColValues("evRecStatus", "", False)
            FnChangeColValues("evRecModifiedStatus", "", False)
            FnChangeColValues("evModifiedBy", "", False)
            FnChangeColValues("evModifiedDate", "", False)
            Xml2.Visible = False
            Me.ViewState("ClrKeyFlds") = True
            Me.ViewState("ClrNonKeyFlds") = True
            Me.ViewState("FocusToCtrl") = Nothing
            'To save the top level buttons presence at the time of Navigation between the pages
            Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN") = Nothing
            Me.ViewState("OMTaskGroup") = Nothing
            FnChangeColValues("evTaskName", "", False)
            'The below block of Code clears the key control values from GUI
            FnClearCtls()
            FnClearDataset()
            FnClearKeyCtls()
            FnShowNonKeyFlds(False, True)
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Clears only the control groups whose ViewState flag an earlier action set True. Focus is
    ''' moved only when no script under the key "focus" has been registered in this request, so a
    ''' focus request made earlier by SetFocus is kept.
    ''' </summary>
    Private Sub ProcClearAction()
        Try
            If Me.ViewState("ClrKeyFlds") = True Then
                FnClearKeyCtls()
                If Not IsChildPage Then FnClearParentFrmKeyCtls()
                If Not (IsStartupScriptRegistered("focus")) Then
                    FnFocusToFirstKCtl()
                End If
            End If
            If Me.ViewState("ClrNonKeyFlds") = True Then
                FnClearCtls()
                If Not IsChildPage Then FnClearParentFrmCtls()
                If Not (IsStartupScriptRegistered("focus")) Then
                    FnFocusToFirstCtl()
                End If
            End If
            ' The dataset is cleared whatever the flags hold.
            FnClearDataset()
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Loads a record for editing through FnRetValues. Both clear flags are set False, and
    ''' HDNDisableAll "Y" switches the screen to read-only afterwards.
    ''' </summary>
    Private Sub ProcEditAction()
        Try
            Select Case FnRetValues()
                Case Is <> "-1"
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                Case Else
                    'Retrieving the values which have been saved (If any values are saved in DB)
                    FnRetriveFromDs()
                    'If RecordModifiedStatus = Y then the Button Enables True (i.e, Delete and save, so that Server Access does not occur for Transitional ToolTxt
                    If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                        HdnDynTlBrChange.Value = ToolTxt.Value & "#D|Y:P|Y:" & HdnDynTlBrChange.Value  'Deleted the document and set Primary value to enable
                    Else
                        HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value           'No Change, because the original value is enable
                    End If
                    Me.ViewState("ClrKeyFlds") = False
                    Me.ViewState("ClrNonKeyFlds") = False
                    FnShowNonKeyFlds(True, True)
                    FnEnableBtnCtls(True)
                    If HDNDisableAll.Value = "Y" Then FnEnableCtls(False) : FnEnableSubCtls(False)
            End Select
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Clears the non-key controls before reloading from the dataset. Key fields are kept for the
    ''' next clear (ClrKeyFlds False) while non-key fields will be emptied (ClrNonKeyFlds True).
    ''' </summary>
    Private Sub ProcAddAction()
        Try
            Select Case FnRetValues()
                Case Is <> "-1"
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                    Exit Sub
                Case Else
                    If Not IsChildPage Then FnClearParentFrmCtls()
                    FnClearCtls()
                    'Retrieving the values which have been saved (If any values are saved in DB)
                    FnRetriveFromDs()           'Retrieving DS Columns to control incase of ADD when POS Ctl is called
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                    Me.ViewState("ClrKeyFlds") = False
                    Me.ViewState("ClrNonKeyFlds") = True
                    'The below method, showing the non key fields like Approver Comments 
                    FnShowNonKeyFlds(True, True)
                    FnEnableBtnCtls(True)
            End Select
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Segments 1 to 4 of HdnPageQryStrVal become MID, SCR, MPT and ACR. DoLdCMenu records whether
    ''' FnRetValues succeeded.
    ''' </summary>
    Private Sub ProcMainPgOpenAction()
        Try
            Dim StrMID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim StrSCR As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim StrMPT As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim StrACR As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            Select Case FnRetValues()
                Case Is <> "-1"
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                    Me.ViewState("DoLdCMenu") = "N"
                Case Else
                    ' The entity values and dataset are stored before redirecting, so the opened
                    ' page can read them from storage and session.
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    Me.ViewState("DoLdCMenu") = "Y"
                    If IsChildPage Then
                        ' Passing False does not end the response, so the current request finishes
                        ' running. An example URL is
                        ' "P.aspx?ACR=a&MID=m&SCR=s&MPT=t&SCRTYP=x&CHILD=YES"; CHILD=YES is
                        ' appended only for a child page.
                        Response.Redirect(StrOpenPageName + "?ACR=" + StrACR + "&MID=" + StrMID + "&SCR=" + StrSCR + "&MPT=" + StrMPT + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrOpenPageName + "?ACR=" + StrACR + "&MID=" + StrMID + "&SCR=" + StrSCR + "&MPT=" + StrMPT + "&SCRTYP=" + StrScrType, False)
                    End If
            End Select
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Forces view mode by setting ToolTxt to "V", rebuilds the toolbar script, loads values, and
    ''' disables the data and sub controls while keeping the buttons enabled.
    ''' </summary>
    Private Sub ProcViewPgOpenAction()
        Try
            ToolTxt.Value = "V"
            FnChangeToPreTBAction()
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            Me.ViewState("ClrKeyFlds") = False
            Me.ViewState("ClrNonKeyFlds") = False
            'In History View Data Mode all the non key ctls disable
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
    ''' The screen type comes from ViewState "ScrType" when present. Otherwise it is "Y" if
    ''' blnHasChildPage is set and "N" if not. The same trimmed value goes to HdnScrType and into
    ''' the script calls objTB.Build and fnChangeTBBtn.
    ''' </summary>
    Private Sub FnChangeToPreTBAction()
        Try
            Dim StrScript As String
            Dim StrSrcType As String
            If Me.ViewState("ScrType") <> Nothing Then
                StrSrcType = CType(Me.ViewState("ScrType"), String)
            Else
                If blnHasChildPage Then
                    StrSrcType = "Y"
                Else
                    StrSrcType = "N"
                End If
            End If
            HdnScrType.Value = Trim(StrSrcType)
            StrScript = "<SCRIPT language='javascript'>objTB.Build('" & Trim(StrSrcType) & "');objTB.fnChangeTBBtn('" & Trim(StrSrcType) & "');</SCRIPT>"

            'Repopulating the Respective Button Bar Whether victimised or Original
            RegisterStartupScript("ChangeToPreTBAction", StrScript)
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' The generated script focuses the element only if it is not disabled. It is registered under
    ''' "focus", the key that ProcClearAction checks before moving focus itself.
    ''' </summary>
    Private Sub SetFocus(ByVal ctrl As String)
        Try
            Dim StrFocus As String
            StrFocus = "<SCRIPT language='javascript'>if (document.getElementById('" & ctrl & "').disabled == false){document.getElementById('" & ctrl & "').focus()};</SCRIPT>"
            RegisterStartupScript("focus", StrFocus)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Wraps the given script text in a script tag. Using two different keys, "OMTask" and
    ''' "DefaultOMTask" (when IsFromPB is set), lets both kinds of task script appear in one
    ''' response.
    ''' </summary>
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Try
            Dim StrTaskScript As String
            StrTaskScript = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"
            If Not IsFromPB Then
                RegisterStartupScript("OMTask", StrTaskScript)
            Else
                RegisterStartupScript("DefaultOMTask", StrTaskScript)
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Blanks seven columns in every row of TBLOMTASK but keeps the rows. With zero rows the upper
    ''' bound is -1 and the loop does not run; the table itself must exist.
    ''' </summary>
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Try
            Dim intOMTaskRowCount As Integer
            Dim I As Integer
            Dim dtrows As DataRow
            intOMTaskRowCount = dsFlds.Tables("TBLOMTASK").Rows.Count - 1
            For I = 0 To intOMTaskRowCount
                dtrows = dsFlds.Tables("TBLOMTASK").Rows(I)
                dtrows("CTLID") = ""
                dtrows("ENABLE") = ""
                dtrows("VISIBLE") = ""
                dtrows("READONLY") = ""
                dtrows("ROWHIDE") = ""
                dtrows("CLEARCTL") = ""
                dtrows("FOCUSTOCTRL") = ""
            Next
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' For each row of DView, strips the screen code and one separator character from Name and sets
    ''' the first PageCtlCaption next to the matching DETAIL/Table PageCtlName to the row's Value.
    ''' Rows with no matching node are skipped.
    ''' </summary>
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal DView As DataView)
        ' Holds screen-code segment 1, and only its length is used.
        Dim L_StrLen As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
        Try
            Dim lnode As XmlNodeList
            Dim TNode As XmlNode
            Dim strDetPath As String
            Dim DVRow As Integer
            For DVRow = 0 To DView.Count - 1
                ' Mid starts at length plus 2, so screen code "M1" with name "M1_Narration" yields
                ' "Narration".
                strDetPath = "DETAIL/Table[PageCtlName='" & Mid(CType(DView(DVRow)("Name"), String), L_StrLen.Length + 2) & "']/PageCtlName"
                TNode = xmlDoc.SelectSingleNode(strDetPath)
                If Not IsNothing(TNode) Then
                    lnode = TNode.ParentNode.SelectNodes("PageCtlCaption")
                    If lnode.Count > 0 Then lnode.Item(0).InnerText = CType(DView(DVRow)("Value"), String)
                End If
            Next
        Catch
            Throw
        End Try
    End Sub

#Region "Generate XML for ChildMenu"

    ''' <summary>
    ''' Builds a nested menubars/menus/items XML from the data set returned by
    ''' ObjOmMgr.FnGetChildMnuDetl and shows it in Xml2. The menu is hidden when the first column is
    ''' named "Exit" or the second table is empty.
    ''' </summary>
    Private Sub ProcChildMenu(ByVal StrToolTxt As String)
        Try
            Dim DSMenu As New DataSet
            Dim dsNewRelation As DataRelation
            Dim TblCount, RowCount As Integer
            Dim strXmlString As String
            Dim strMenuId As String
            Dim xmlDoc As New XmlDocument
            ' The MID query-string value is preferred; segment 1 of the hidden page value is the
            ' fallback.
            If Request.QueryString("MID") <> "" Then
                strMenuId = Request.QueryString("MID")
            Else
                strMenuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            End If
            ' The first argument is the user id, segment 2, today's date in
            ' Global_asax.DateFormat, two spaces and the time of day, joined together.
            DSMenu = ObjOmMgr.FnGetChildMnuDetl(Session("evUsrId") + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, StrToolTxt, Session("evUsrId"), strMenuId, (Session("evJobRole")))
            DSMenu.DataSetName = "menubars"
            If DSMenu.Tables.Count > 0 Then
                DSMenu.Tables(0).TableName = "menus"
                If DSMenu.Tables(0).Columns(0).ColumnName = "Exit" Then
                    Xml2.Visible = False
                    Exit Sub
                End If
            End If

            If DSMenu.Tables.Count > 1 Then
                If DSMenu.Tables(1).Rows.Count = 0 Then Xml2.Visible = False : Exit Sub
                DSMenu.Tables(1).TableName = "items"
                ' Nesting this relation makes GetXml write each item row inside its parent menu
                ' row. It joins menu column 0 to item column 0.
                dsNewRelation = New DataRelation("items", DSMenu.Tables(0).Columns(0), DSMenu.Tables(1).Columns(0), True)
                DSMenu.Relations.Add(dsNewRelation)
                dsNewRelation.Nested = True
            End If
            RowCount = DSMenu.Tables.Count - 1
            ' Renames table 1 onward to items1, items2 and so on, which overwrites the earlier
            ' "items" name. Each table's column 1 is linked to the next table's column 0, so each
            ' level nests inside the one before.
            For TblCount = 1 To RowCount
                DSMenu.Tables(TblCount).TableName = "items" & TblCount
                If TblCount + 1 <= DSMenu.Tables.Count - 1 Then
                    dsNewRelation = New DataRelation("items" & TblCount, DSMenu.Tables(TblCount).Columns(1), DSMenu.Tables(TblCount + 1).Columns(0), True)
                    DSMenu.Relations.Add(dsNewRelation)
                    dsNewRelation.Nested = True
                End If
            Next
            strXmlString = DSMenu.GetXml()
            If DSMenu.Tables.Count > 1 Then
                RowCount = DSMenu.Tables.Count - 1
                For TblCount = 1 To RowCount
                    ' The numbered element names are turned back into plain "items", so every
                    ' nesting level uses the same tag. For example, "<items2>" becomes "<items>";
                    ' a count of -1 replaces every occurrence.
                    strXmlString = Replace(strXmlString, "<items" & TblCount & ">", "<items>", 1, -1, CompareMethod.Binary)
                    strXmlString = Replace(strXmlString, "</items" & TblCount & ">", "</items>", 1, -1, CompareMethod.Binary)
                Next
            End If
            ' The XML is loaded only when at least one table came back, so Xml2 keeps its earlier
            ' visibility otherwise.
            If DSMenu.Tables.Count > 0 Then
                xmlDoc.LoadXml(strXmlString)
                Xml2.Document = xmlDoc
                Xml2.Visible = True
            End If
        Catch
            Throw
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Doubling backslashes keeps the path intact inside the JavaScript string literal. For
    ''' example, "a\b" becomes "a\\b", which the browser reads back as "a\b".
    ''' </summary>
    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)
        Try
            StrReportPath = StrReportPath.Replace("\", "\\")
            Dim StrReportScript As String
            StrReportScript = "<script language='javascript'>window.open('" & StrReportPath & "','OpenReport','width=450,height=400,menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes')</script>"
            RegisterStartupScript("OpenReport", StrReportScript)
        Catch
            Throw
        End Try
    End Sub

#Region "Inline XSL"

    ''' <summary>
    ''' Each label gets its text from FnAsgnCaptn, which receives the XML document, a default text,
    ''' the control key and the resource read under "&lt;screen code&gt;_&lt;key&gt;" for strlang.
    ''' </summary>
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As XmlDocument)
        Dim strCapVal As String
        Dim strScrCode As String
        Try
            strScrCode = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            strCapVal = FnAsgnCaptn(xmlDoc, "", "PGCaption", objTdll.FNReadResource(strScrCode & "_PGCaption", strlang, "CAPTION"))

            ' The page caption is given an empty default, so an empty result falls back to the
            ' product name from ObjDAL.FnGetPrdName.
            If strCapVal = "" Then
                LTXTPGCaption.Text = ObjDAL.FnGetPrdName(strScrCode)
            Else
                LTXTPGCaption.Text = strCapVal
            End If
            LLBLBusnDt.Text = FnAsgnCaptn(xmlDoc, "Business Date", "BusnDt", objTdll.FNReadResource(strScrCode & "_BusnDt", strlang, "CAPTION"))
            LTXTFASTxnID.Text = FnAsgnCaptn(xmlDoc, "Transaction ID", "FASTxnID", objTdll.FNReadResource(strScrCode & "_FASTxnID", strlang, "CAPTION"))
            LTXTBrID.Text = FnAsgnCaptn(xmlDoc, "Branch ID", "BrID", objTdll.FNReadResource(strScrCode & "_BrID", strlang, "CAPTION"))
            LTXTPrdID.Text = FnAsgnCaptn(xmlDoc, "Product ID", "PrdID", objTdll.FNReadResource(strScrCode & "_PrdID", strlang, "CAPTION"))
            LTXTAcctID.Text = FnAsgnCaptn(xmlDoc, "Account ID", "AcctID", objTdll.FNReadResource(strScrCode & "_AcctID", strlang, "CAPTION"))
            LTXTGlHeadID.Text = FnAsgnCaptn(xmlDoc, "GL Head ID", "GlHeadID", objTdll.FNReadResource(strScrCode & "_GlHeadID", strlang, "CAPTION"))
            LCBOTxnType.Text = FnAsgnCaptn(xmlDoc, "Transaction Type", "TxnType", objTdll.FNReadResource(strScrCode & "_TxnType", strlang, "CAPTION"))
            LCBOTxnCyID.Text = FnAsgnCaptn(xmlDoc, "Currency ID", "TxnCyID", objTdll.FNReadResource(strScrCode & "_TxnCyID", strlang, "CAPTION"))
            LMULNarration.Text = FnAsgnCaptn(xmlDoc, "Narration", "Narration", objTdll.FNReadResource(strScrCode & "_Narration", strlang, "CAPTION"))
            LTTNDrAmt.Text = FnAsgnCaptn(xmlDoc, "Debit Txn. Amount", "DrAmt", objTdll.FNReadResource(strScrCode & "_DrAmt", strlang, "CAPTION"))
            LTTNCrAmt.Text = FnAsgnCaptn(xmlDoc, "Credit Txn. Amount", "CrAmt", objTdll.FNReadResource(strScrCode & "_CrAmt", strlang, "CAPTION"))
            LTTDValueDt_TEXT.Text = FnAsgnCaptn(xmlDoc, "Value Date", "ValueDt", objTdll.FNReadResource(strScrCode & "_ValueDt", strlang, "CAPTION"))
            LCHKIsRvrsl.Text = FnAsgnCaptn(xmlDoc, "Reversal", "IsRvrsl", objTdll.FNReadResource(strScrCode & "_IsRvrsl", strlang, "CAPTION"))
        Catch
            Throw
        End Try
    End Sub
#End Region

End Class
End Namespace
