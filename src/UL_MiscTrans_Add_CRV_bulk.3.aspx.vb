Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TTNUMBER
Imports DateOpns
Imports System.Xml

Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_CRV_bulk
    Inherits System.Web.UI.Page

#Region " Page Variables "

#End Region

#Region " Page Controls "

#End Region

#Region " Process Draft Action "
    ''' <summary>
    ''' Procedure to Save Data and call Instance of OM to save Draft information
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ProcDraftAction()
        Try
            ' strRetCode is untyped, so the comparison below is late-bound.
            Dim strRetCode
            'Call Save Values which gets data from User Interface to Dataset
            strRetCode = FnSaveValues()
            ' "-1" is the success code. Any other result shows the message page for the posted
            ' action and stops.
            If strRetCode <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            Else
                '----Call to Xml function is written here
                FnRetriveFromDs()
                ' The current toolbar action goes in front of '#' and the earlier value is kept
                ' after it. For example, ToolTxt "F" with an earlier "X" gives "F#X".
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                'Show Confirm Message Page
                Me.ViewState("ClrKeyFlds") = True
                Me.ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1" 'stop further validations at validation.xsl
                FnShowMsgPage("F", True)
                Exit Sub
            End If

        Catch ex As Exception
            ' Rethrowing keeps the original stack trace for the caller.
            Throw
        End Try
    End Sub

#End Region

#Region "Process GetHistory Action"
    ''' <summary>
    ''' Procedure to Get History information of Record.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ProcGetHistoryAction()
        Try
            Dim strRetCode
            '---- Call instance of Middle Tier class to Retrive values
            strRetCode = FnGetHistoryValues()
            If strRetCode <> "-1" Then
                '---- Control will come here if error is encountered.
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            Else
                '---- Poputales the Non-Key Fields
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                Me.ViewState("ClrKeyFlds") = False
                Me.ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(False, True)
                FnEnableBtnCtls(True)
                SetFocus("txtGetIt")
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region "Process GetDraft Action"
    ''' <summary>
    ''' Procedure to Get Draft information of Record.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ProcGetDraftAction()
        Try
            Dim strRetCode
            '---- Call instance of Middle Tier class to Retrive values
            strRetCode = FnGetDraftValues()
            If strRetCode <> "-1" Then
                '---- Control will come here if error is encountered.
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            Else
                '---- Poputales the Non-Key Fields
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                Me.ViewState("ClrKeyFlds") = False
                Me.ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region "Process Get Unauthorised"
    ''' <summary>
    ''' Procedure to Get Unauthorised Modified information of Record.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ProcGetUnauthorised()
        Try
            Dim strRetCode
            '---- Call instance of Middle Tier class to Retrive values
            strRetCode = FnGetUnauthorised()
            If strRetCode <> "-1" Then
                '---- Control will come here if error is encountered.
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            Else
                '---- Poputales the Non-Key Fields
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                Me.ViewState("ClrKeyFlds") = False
                Me.ViewState("ClrNonKeyFlds") = False
                ' An unauthorised modification is shown with key and sub-key controls disabled as
                ' well as the non-key fields.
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
#End Region

#Region "Process Approval Action"
    ''' <summary>
    ''' Procedure to Save Data and call instance of OM to Authorise of Record for cashier
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ProcApprovalAction()
        Try
            Dim strRetCode

            'Call Save Values which gets data from User Interface to Dataset
            strRetCode = FnSaveValues()
            If strRetCode <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            Else
                '----Call to Xml function is written here
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                'Show Confirm Message Page
                Me.ViewState("ClrKeyFlds") = True
                Me.ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"   'stop further validations at validation.xsl
                FnShowMsgPage("AP", True)
                Exit Sub
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region "Process Reject Action"
    ''' <summary>
    ''' Procedure to Save Data and call instance of OM to Reject of Record
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ProcRejectAction()
        Try
            Dim strRetCode
            'Call Save Values which gets data from User Interface to Dataset
            strRetCode = FnSaveValues()
            If strRetCode <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            Else
                '----Call to Xml function is written here
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                'Show Confirm Message Page
                Me.ViewState("ClrKeyFlds") = True
                Me.ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1" 'stop further validations at validation.xsl
                FnShowMsgPage("R", True)
                Exit Sub
            End If

        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region "Process Confirm Action"
    ''' <summary>
    ''' Procedure to Save Data and call Instance of OM to Confirm of Record
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ProcConfirmAction()
        Try
            Dim strRetCode
            'Call Save Values which gets data from User Interface to Dataset
            strRetCode = FnSaveValues()
            If strRetCode <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            Else
                '----Call to Xml function is written here
                Dim strLSASReqred As String()
                ' FnLSASMSG returns a string array. Element 0 is "NO" when no reference was
                ' produced. Otherwise element 0 is the reference number and element 1 is text
                ' already inside StrRtnErrMsg, and the reference is appended after each occurrence
                ' of that text.
                strLSASReqred = objOMan.FnLSASMSG(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
                If strLSASReqred(0) <> "NO" Then
                    Dim strRepStr As String
                    strRepStr = strLSASReqred(1).ToString
                    ' Example: with {"123", "Txn 5"}, the text "Txn 5 saved" becomes "Txn 5 - LS
                    ' AS Reference No :123 saved".
                    StrRtnErrMsg = StrRtnErrMsg.Replace(strRepStr, strRepStr & " - LS AS Reference No :" & strLSASReqred(0).ToString)
                End If
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                'Show Confirm Message Page
                Me.ViewState("ClrKeyFlds") = True
                Me.ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1" 'stop further validations at validation.xsl
                FnShowMsgPage("CN", True)
                Exit Sub
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region "Process Execute Action"
    ''' <summary>
    ''' Procedure to Save Data and call instance of Execute ACtion.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ProcExecuteAction()
        Try
            Dim strRetCode

            'Call Save Values which gets data from User Interface to Dataset
            strRetCode = FnExecuteValues()
            ' Execute does not reload fields, change the toolbar or set the clear flags, so those
            ' keep their earlier values.
            If strRetCode <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            Else
                'Show Confirm Message Page
                HdnErrMsgTxt.Value = "-1"   'stop further validations at validation.xsl
                FnShowMsgPage("E", True)
                Exit Sub
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

#Region "Process Print Action"
    ''' <summary>
    ''' Procedure to Generate Report 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ProcPrintAction()
        Try
            Dim strRetCode
            'Call Print Values which gets data from User Interface to Dataset
            strRetCode = FnPrintValues()
            If strRetCode <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            Else
                'Call Report
                Dim drCtl As DataRow
                ' This needs TBLCONTROLDEF with at least one row. An empty table throws, and a
                ' null URL fails in CStr.
                drCtl = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                ProcGenerateRpt(CStr(drCtl("URL")))
                drCtl = Nothing
                FnFocusToFirstCtl()
                Exit Sub
            End If

        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

#Region "Process Delete Action"
    ''' <summary>
    ''' Procedure to Delete Record.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ProcDeleteAction()
        Try
            Dim strRetCode

            'Call Delete Values where the record is marked as delete.
            strRetCode = FnDeleteValues()
            If strRetCode <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            Else
                '----Call to Xml function is written here
                FnRetriveFromDs()
                ' Delete leaves the clear flags as they were before this action.
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                'Show Confirm Message Page
                HdnErrMsgTxt.Value = "-1"   'stop further validations at validation.xsl
                FnShowMsgPage("D", True)
                Exit Sub
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region "Process Cancel"
    ''' <summary>
    ''' Procedure to set view state values to empty
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ProcCancelAction()
        Try
            ' Parent form controls are cleared only when this page is not running as a child page.
            If IsChildPage = False Then
                'Clear All Data Entry Sreen Controls
                FnClearParentFrmCtls()
                FnClearParentFrmKeyCtls()
            End If

            'Clear All Status values
            sbRecStatus.InnerText = ""
            sbRecModifiedStatus.InnerText = ""
            sbModifiedBy.InnerText = ""
            sbModifiedDate.InnerText = ""
            FnChangeColValues("evRecStatus", "", False)
            FnChangeColValues("evRecModifiedStatus", "", False)
            FnChangeColValues("evModifiedBy", "", False)
            FnChangeColValues("evModifiedDate", "", False)

            '----Set to invisible
            Xml2.Visible = False

            'Set the ClearKey Flag value in view state to true
            Me.ViewState("ClrKeyFlds") = True
            Me.ViewState("ClrNonKeyFlds") = True
            Me.ViewState("FocusToCtrl") = Nothing

            ' The key is the screen id followed by "PrntTlBarAXN", so only this screen's stored
            ' toolbar action is cleared.
            Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN") = Nothing
            Me.ViewState("OMTaskGroup") = Nothing

            '--- Clear Task Name
            FnChangeColValues("evTaskName", "", False)

            FnClearCtls()
            FnClearDataset()

            FnClearKeyCtls()
            FnShowNonKeyFlds(False, True)

        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region "ProcClearAction"
    ''' <summary>
    ''' Procedure will be called when user clicks on Clear Toolbar.Focus will be set to First Control of the Screen
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ProcClearAction()
        Try
            'Set focus to First Enabled Key Field of Screen
            If Me.ViewState("ClrKeyFlds") = True Then
                FnClearKeyCtls()
                'Clear The key fields of Parent form also when Launch in child else condition
                If IsChildPage = False Then
                    FnClearParentFrmKeyCtls()
                End If
                ' Focus is only requested when no "focus" script is registered yet. This keeps a
                ' focus already set in this request, because RegisterStartupScript drops a second
                ' script with the same key.
                If IsStartupScriptRegistered("focus") = False Then
                    FnFocusToFirstKCtl()
                End If
            End If
            If Me.ViewState("ClrNonKeyFlds") = True Then
                FnClearCtls()
                If IsChildPage = False Then
                    FnClearParentFrmCtls()
                End If
                If IsStartupScriptRegistered("focus") = False Then
                    FnFocusToFirstCtl()
                End If
            End If
            ' The dataset is cleared on every clear, even when both flags are False.
            FnClearDataset()
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region "Process Edit Action"
    ''' <summary>
    ''' Process for record modification action/Edit
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ProcEditAction()
        Try
            'Calling Instance of Middle Tier class to Retrive values
            Dim objRstVal = FnRetValues()
            If objRstVal <> "-1" Then
                'All validations based on key fields are not passed
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            Else
                FnRetriveFromDs()
                '----Call to Xml function is written here
                If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                    ' When evRecModifiedStatus is "Y", the entries "D|Y:P|Y:" are placed right
                    ' after '#', ahead of the earlier content.
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#D|Y:P|Y:" & HdnDynTlBrChange.Value
                Else
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                End If
                Me.ViewState("ClrKeyFlds") = False
                Me.ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
                ' When HDNDisableAll is "Y", an edit opens with all data and sub controls
                ' disabled, effectively read-only.
                If HDNDisableAll.Value = "Y" Then
                    FnEnableCtls(False)
                    FnEnableSubCtls(False)
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region "Process Add Action"
    ''' <summary>
    ''' Process for record addition action/Add  
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ProcAddAction()
        Try
            'Calling Instance of Middle Tier class to Retrive values
            Dim objRstVal = FnRetValues()
            If objRstVal <> "-1" Then
                'All validations based on key fields are not passed
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            Else
                If Not IsChildPage Then
                    FnClearParentFrmCtls()
                End If
                FnClearCtls()
                FnRetriveFromDs()
                '----Call to Xml function is written here
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ' Add keeps the key fields but lets the next clear wipe the non-key fields that
                ' were entered.
                Me.ViewState("ClrKeyFlds") = False
                Me.ViewState("ClrNonKeyFlds") = True
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
            End If

        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region "Process MainPage Open Action"
    ''' <summary>
    ''' Process for Main Page Open Action.This process is called when Open Main page for Modify/Delete has been clicked.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ProcMainPgOpenAction()
        Try
            ' The hidden value holds the menu id at position 1, the screen id at 2, MPT at 3 and
            ' ACR at 4. All four are passed on in the redirect query string.
            Dim strMenuId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim strScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim StrMPgeID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim StrAcrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            Dim objRstVal = FnRetValues()
            If objRstVal <> "-1" Then
                'All validations based on key fields are not passed
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                ' DoLdCMenu records whether the open succeeded: "N" on failure and "Y" before
                ' redirecting.
                Me.ViewState("DoLdCMenu") = "N"
                Exit Sub
            Else

                ' Entity values and the field dataset are stored before the redirect, so they are
                ' in place when the next page loads.
                AsgnEntColintoStorage()

                AsgnDsfldsintoSession()

                '----Call to Navigate to Main Page.This function navigates the control to Main Page of OM and too.If more than
                '----one dropdown is given Child page is launched.
                Me.ViewState("DoLdCMenu") = "Y"
                If IsChildPage Then
                    ' Passing False to Redirect does not end the response, so no
                    ' ThreadAbortException is raised and the rest of the page lifecycle still
                    ' runs. CHILD=YES is added only when this page is a child page.
                    Response.Redirect(StrOpenPageName & "?ACR=" & StrAcrId & "&MID=" & strMenuId & "&SCR=" & strScrId & "&MPT=" & StrMPgeID & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                Else
                    Response.Redirect(StrOpenPageName & "?ACR=" & StrAcrId & "&MID=" & strMenuId & "&SCR=" & strScrId & "&MPT=" & StrMPgeID & "&SCRTYP=" & StrScrType, False)
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region "ProcViewPgOpenAction"
    ''' <summary>
    ''' Procedure to open the form in View Mode
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ProcViewPgOpenAction()
        Try
            ' View mode is forced here so the toolbar prefix below records "V" whatever action was
            ' posted.
            ToolTxt.Value = "V"
            FnChangeToPreTBAction()
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            Me.ViewState("ClrKeyFlds") = False
            Me.ViewState("ClrNonKeyFlds") = False
            'Show records Keyvalues
            FnShowNonKeyFlds(True, False)
            FnEnableCtls(False)
            FnEnableSubCtls(False)
            FnEnableBtnCtls(True)
            SetFocus("txtGetIt")
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

#Region "Change Toolbar Buttons to preAuthorise Form before launching Main page."
    ''' <summary>
    ''' Procedure to change task buttons to Pre Modification task menu buttons before launching Main page of OM.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FnChangeToPreTBAction()
        Try
            Dim ScrType As String
            Dim stbTBtnScr As String
            'Get the ScrType to differentiate Task Buttons
            If Me.ViewState("ScrType") <> Nothing Then
                ScrType = CType(Me.ViewState("ScrType"), String)
            ElseIf blnHasChildPage = True Then
                ScrType = "Y"
            Else
                ScrType = "N"
            End If
            '----Control is set to ToolBar based on ScrType
            HdnScrType.Value = Trim(ScrType)

            ' The toolbar is rebuilt and its buttons are changed with the same ScrType. The fixed
            ' key means only the first registration in a request is emitted.
            stbTBtnScr = "<SCRIPT language='javascript'>objTB.Build('" & Trim(ScrType) & "');objTB.fnChangeTBBtn('" & Trim(ScrType) & "');</SCRIPT>"
            RegisterStartupScript("ChangeToPreTBAction", stbTBtnScr)
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region "SetFocus"
    ''' <summary>
    ''' Provides focus to required temp control during Client side validation failure
    ''' This procedure would used to provide focus to controls which are being rendered from xml
    ''' </summary>
    ''' <param name="ctrl"></param>
    ''' <remarks></remarks>
    Private Sub SetFocus(ByVal ctrl As String)
        Try
            Dim strScript As String
            ' ctrl is placed unescaped inside single quotes, so it must be a plain element id. A
            ' disabled control is not focused.
            strScript = "<SCRIPT language='javascript'>if (document.getElementById('" & ctrl & "').disabled == false){document.getElementById('" & ctrl & "').focus()};</SCRIPT>"
            RegisterStartupScript("focus", strScript)
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region "Procedure ProcRegStartOMTask"
    ''' <summary>
    ''' To get OM Task name from direct method call or from Process Business
    ''' </summary>
    ''' <param name="strTaskGroup">Task must be passed</param>
    ''' <param name="IsFromPB"></param>
    ''' <remarks>
    ''' </remarks>
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Try
            Dim stbscript As String

            ' strTaskGroup is emitted as raw script, so it must already be valid JavaScript.
            stbscript = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"

            ' The two keys let a direct call and a Process Business call both register in one
            ' request. A second call of the same kind is ignored.
            If Not IsFromPB Then
                RegisterStartupScript("OMTask", stbscript)
            Else
                RegisterStartupScript("DefaultOMTask", stbscript)
            End If

        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region "ProcClearOMTaskDS"
    ''' <summary>
    ''' To remove task name from view state after it has been included in method procRegStartOMTask
    ''' </summary>
    ''' <param name="dsFlds"></param>
    ''' <remarks>
    ''' </remarks>
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Try
            Dim intTaskInd As Integer
            Dim drwTaskGrp As DataRow

            ' Rows are kept and only their task columns are blanked. An empty TBLOMTASK leaves the
            ' loop without running.
            For intTaskInd = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                drwTaskGrp = dsFlds.Tables("TBLOMTASK").Rows(intTaskInd)
                drwTaskGrp("CTLID") = ""
                drwTaskGrp("ENABLE") = ""
                drwTaskGrp("VISIBLE") = ""
                drwTaskGrp("READONLY") = ""
                drwTaskGrp("ROWHIDE") = ""
                drwTaskGrp("CLEARCTL") = ""
                drwTaskGrp("FOCUSTOCTRL") = ""
            Next

        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region "Procedure ProcAsgnCaptn"
    ''' <summary>
    ''' Procedure to Assign Values to be displayed for Labels From XML
    ''' </summary>
    ''' <param name="xmlDoc"></param>
    ''' <remarks></remarks>
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As System.Xml.XmlDocument, ByVal DView As DataView)
        Dim TableId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
        Try

            Dim intIndex As Integer
            Dim objNodeList As XmlNodeList
            Dim objNode As XmlNode
            Dim strFld As String
            ' Each row of DView must have Name and Value columns.
            For intIndex = 0 To DView.Count - 1
                strFld = "DETAIL/Table[PageCtlName='" & Mid(CStr(DView(intIndex)("Name")), TableId.Length + 2) & "']/PageCtlName"
                objNode = xmlDoc.SelectSingleNode(strFld)
                If Not IsNothing(objNode) Then
                    ' Only the first PageCtlCaption under the matched row is overwritten. A row
                    ' without one is left unchanged.
                    objNodeList = objNode.ParentNode.SelectNodes("PageCtlCaption")
                    If objNodeList.Count > 0 Then
                        objNodeList.Item(0).InnerText = CStr(DView(intIndex)("Value"))
                    End If
                End If
            Next
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region "ProcChildMenu"
    ''' <summary>
    ''' Show Child Menu list
    ''' </summary>
    ''' <param name="StrToolTxt"></param>
    ''' <remarks></remarks>
    Private Sub ProcChildMenu(ByVal StrToolTxt As String)
        Try
            Dim rel As DataRelation
            Dim dsXMLMenu As New DataSet
            Dim strMenuid As String
            ' MID from the query string takes precedence over the menu id stored in the hidden
            ' field.
            If Request.QueryString("MID") <> "" Then
                strMenuid = Request.QueryString("MID")
            Else
                strMenuid = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            End If
            ' The first argument joins the user id, the screen id, today's date in
            ' Global_asax.DateFormat, two spaces and the current time of day, so it differs on
            ' every call.
            dsXMLMenu = ObjOmMgr.FnGetChildMnuDetl(Session("evUsrId") + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, StrToolTxt, Session("evUsrId"), strMenuid, Session("evJobRole"))

            'set name of dataset
            dsXMLMenu.DataSetName = "menubars"
            Dim NoOfTbls As Integer
            If dsXMLMenu.Tables.Count > 0 Then
                dsXMLMenu.Tables(0).TableName = "menus"
                ' A first table whose first column is named "Exit" means there is no child menu,
                ' so the menu control is hidden.
                If dsXMLMenu.Tables(0).Columns(0).ColumnName = "Exit" Then
                    Xml2.Visible = False
                    Exit Sub
                End If
            End If
            If dsXMLMenu.Tables.Count > 1 Then
                ' A second table with no rows also hides the menu, before any relation is built.
                If dsXMLMenu.Tables(1).Rows.Count = 0 Then
                    Xml2.Visible = False
                    Exit Sub
                End If
                dsXMLMenu.Tables(1).TableName = "items"
                ' Rows of the first table are parents and rows of the second are children, matched
                ' on the first column of each. With createConstraints True, duplicate parent keys
                ' or child rows with no matching parent make Relations.Add throw. Nested makes
                ' GetXml write the children inside their parent element.
                rel = New DataRelation("items", dsXMLMenu.Tables(0).Columns(0), dsXMLMenu.Tables(1).Columns(0), True)
                dsXMLMenu.Relations.Add(rel)
                rel.Nested = True
            End If
            ' Tables from index 1 on are renamed items1, items2 and so on, which replaces the
            ' "items" name set above. Each table links its second column to the first column of
            ' the next table, so the menu nests one level deeper per table.
            For NoOfTbls = 1 To dsXMLMenu.Tables.Count - 1
                dsXMLMenu.Tables(NoOfTbls).TableName = "items" + NoOfTbls.ToString()
                If NoOfTbls + 1 <= dsXMLMenu.Tables.Count - 1 Then
                    rel = New DataRelation("items" + NoOfTbls.ToString(), dsXMLMenu.Tables(NoOfTbls).Columns(1), dsXMLMenu.Tables(NoOfTbls + 1).Columns(0), True)
                    dsXMLMenu.Relations.Add(rel)
                    rel.Nested = True
                End If
            Next
            Dim strXML As String = dsXMLMenu.GetXml()
            If dsXMLMenu.Tables.Count > 1 Then
                For NoOfTbls = 1 To dsXMLMenu.Tables.Count - 1
                    ' Every nesting level is renamed back to a single element name. For example,
                    ' with tables menus, items1 and items2, both <items1> and <items2> become
                    ' <items>.
                    strXML = Replace(strXML, "<items" + NoOfTbls.ToString() + ">", "<items>")
                    strXML = Replace(strXML, "</items" + NoOfTbls.ToString() + ">", "</items>")
                Next
            End If
            ' The XML is loaded and shown only when at least one table came back. Xml2 keeps its
            ' previous state when none did.
            If dsXMLMenu.Tables.Count > 0 Then
                'Load xml-strxml in the XmlDocument
                Dim objXmlDoc As New XmlDocument
                objXmlDoc.LoadXml(strXML)
                'Assign document to xml control
                Xml2.Document = objXmlDoc
                Xml2.Visible = True
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region "Draft Code"
    ''' <summary>
    ''' Procedure to Generate Report
    ''' </summary>
    ''' <param name="StrReportPath"></param>
    ''' <remarks></remarks>
    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)

        Try
            ' Backslashes are doubled because the path is placed inside a single-quoted JavaScript
            ' string. For example, \\srv\rpt becomes \\\\srv\\rpt, which the browser reads back as
            ' \\srv\rpt.
            StrReportPath = StrReportPath.Replace("\", "\\")

            Dim strScriptBlk As String
            strScriptBlk = "<script language='javascript'>" & _
                        "window.open('" & StrReportPath & "','OpenReport','width=450,height=400,menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes')" & _
                        "</script>"
            RegisterStartupScript("OpenReport", strScriptBlk)
        Catch ex As Exception
            Throw
        End Try

    End Sub

    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As System.Xml.XmlDocument)

        Dim strRetVal As String
        Dim StrMenuId As String
        Try

            StrMenuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            'Show page caption accrding to the Menuid

            strRetVal = FnAsgnCaptn(xmlDoc, "", "PGCaption", objTdll.FNReadResource(StrMenuId & "_" & "PGCaption", strlang, "CAPTION"))
            If strRetVal = "" Then
                LTXTPGCaption.Text = ObjDAL.FnGetPrdName(StrMenuId)
            Else
                LTXTPGCaption.Text = strRetVal
            End If

            ' Each label passes its English caption, its field name and the resource text read for
            ' the user's language.
            LLBLBusnDt.Text = FnAsgnCaptn(xmlDoc, "Business Date", "BusnDt", objTdll.FNReadResource(StrMenuId & "_" & "BusnDt", strlang, "CAPTION"))

            LTXTFASTxnID.Text = FnAsgnCaptn(xmlDoc, "Transaction ID", "FASTxnID", objTdll.FNReadResource(StrMenuId & "_" & "FASTxnID", strlang, "CAPTION"))

            LTXTBrID.Text = FnAsgnCaptn(xmlDoc, "Branch ID", "BrID", objTdll.FNReadResource(StrMenuId & "_" & "BrID", strlang, "CAPTION"))

            LTXTPrdID.Text = FnAsgnCaptn(xmlDoc, "Product ID", "PrdID", objTdll.FNReadResource(StrMenuId & "_" & "PrdID", strlang, "CAPTION"))

            LTXTAcctID.Text = FnAsgnCaptn(xmlDoc, "Account ID", "AcctID", objTdll.FNReadResource(StrMenuId & "_" & "AcctID", strlang, "CAPTION"))

            LTXTGlHeadID.Text = FnAsgnCaptn(xmlDoc, "GL Head ID", "GlHeadID", objTdll.FNReadResource(StrMenuId & "_" & "GlHeadID", strlang, "CAPTION"))

            LCBOTxnType.Text = FnAsgnCaptn(xmlDoc, "Transaction Type", "TxnType", objTdll.FNReadResource(StrMenuId & "_" & "TxnType", strlang, "CAPTION"))

            LCBOTxnCyID.Text = FnAsgnCaptn(xmlDoc, "Currency ID", "TxnCyID", objTdll.FNReadResource(StrMenuId & "_" & "TxnCyID", strlang, "CAPTION"))

            LMULNarration.Text = FnAsgnCaptn(xmlDoc, "Narration", "Narration", objTdll.FNReadResource(StrMenuId & "_" & "Narration", strlang, "CAPTION"))

            LTTNDrAmt.Text = FnAsgnCaptn(xmlDoc, "Debit Txn. Amount", "DrAmt", objTdll.FNReadResource(StrMenuId & "_" & "DrAmt", strlang, "CAPTION"))

            LTTNCrAmt.Text = FnAsgnCaptn(xmlDoc, "Credit Txn. Amount", "CrAmt", objTdll.FNReadResource(StrMenuId & "_" & "CrAmt", strlang, "CAPTION"))

            LTTDValueDt_TEXT.Text = FnAsgnCaptn(xmlDoc, "Value Date", "ValueDt", objTdll.FNReadResource(StrMenuId & "_" & "ValueDt", strlang, "CAPTION"))

            LCHKIsRvrsl.Text = FnAsgnCaptn(xmlDoc, "Reversal", "IsRvrsl", objTdll.FNReadResource(StrMenuId & "_" & "IsRvrsl", strlang, "CAPTION"))

        Catch ex As Exception
            Throw

        End Try
    End Sub

#End Region

End Class
End Namespace
