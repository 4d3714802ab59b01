#Region "Imports"
Imports System
Imports System.Data
Imports System.Xml
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.Security
Imports System.Data.SqlClient
Imports System.IO
Imports System.Web.HttpServerUtility
Imports Microsoft.VisualBasic

Imports TransactionFAS.FAS
Imports TransactionFAS.FAS.OM.Controls

Imports Microsoft.VisualBasic.CompilerServices

Imports WELNONO.FAS.CommFun
Imports WELNONO.FAS.CommFun.EventLog

Imports WELNONOFRW.FRW


#End Region

Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_TDSCredit
    Inherits System.Web.UI.Page


#Region "DECLARE GLOBAL VARIABLES"
#End Region

#Region "Page Controls"
#End Region

#Region "ProcDraftAction"
    'DESCRIPTION         :   Draft action used to save incomplete data 
    'PARAMETERS          :   
    'RETURNS             :   
    'CREATED ON          :   08 Sep 2009
    'MODIFICATION HISTORY:
    '
    '****************************************************************************************************************
    Private Sub ProcDraftAction()
        ' Each action handler follows one contract: the helper returns "-1" on success, and any
        ' other string shows the message page for the current toolbar action with False. A Catch
        ' that only rethrows leaves handling to the caller with the stack intact.
        Try
            'Save the non key fields
            If FnSaveValues() <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                ' The action is prepended, so the newest action comes first and the value grows
                ' with each postback: ToolTxt "F" over an existing "A#" gives "F#A#".
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value

                'Viewstate used by Cancel action for clearing and loading flds after an action
                ViewState("ClrKeyFlds") = True
                ' Both flags True make the next ProcClearAction wipe key and non-key controls.
                ViewState("ClrNonKeyFlds") = True
                ' The hidden error field is set to the same "-1" value the helpers return on
                ' success.
                HdnErrMsgTxt.Value = "-1"

                FnShowMsgPage("F", True)
            End If
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "ProcGetHistoryAction"
    'DESCRIPTION         :   History action used to retrieve history data for updation
    'PARAMETERS          :   
    'RETURNS             :   
    'CREATED ON          :   08 Sep 2009
    'MODIFICATION HISTORY:
    '
    '****************************************************************************************************************
    Private Sub ProcGetHistoryAction()
        Try
            '*******************************************************
            'If key values do not exists get them to ds from session
            '*******************************************************
            If FnGetHistoryValues() <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value

                ' Both flags False make the next ProcClearAction leave the fetched values in
                ' place.
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False

                FnShowNonKeyFlds(False, True)
                FnEnableBtnCtls(True)
                ' SetFocus registers under the key "focus", so ProcClearAction later in the same
                ' request will not replace this focus.
                SetFocus("txtGetIt")
            End If

        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "ProcGetDraftAction"
    'DESCRIPTION         :   Get draft action used to retrieve the incomplete data 
    'PARAMETERS          :   
    'RETURNS             :   
    'CREATED ON          :   03 Jun 2010
    'MODIFICATION HISTORY:
    '
    '****************************************************************************************************************
    Private Sub ProcGetDraftAction()
        Try
            '*******************************************************
            'If key values do not exists get them to ds from session
            '*******************************************************
            If FnGetDraftValues() <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value

                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False

                ' Unlike the history and unauthorised fetches, a draft passes True as the first
                ' argument to FnShowNonKeyFlds, the same as Add and Edit.
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)

            End If

        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "ProcGetUnauthorised"
    'DESCRIPTION         :   Validate for record existent
    'PARAMETERS          :   
    'RETURNS             :   
    'CREATED ON          :   08 Sep 2009
    'MODIFICATION HISTORY:
    '
    '****************************************************************************************************************
    Private Sub ProcGetUnauthorised()
        Try
            '*******************************************************
            'If key values do not exists get them to ds from session
            '*******************************************************
            If FnGetUnauthorised() <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value

                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False

                FnShowNonKeyFlds(False, False)
                ' Key and sub-key controls are disabled for the fetched record. Button controls
                ' are enabled afterwards.
                FnEnableKeyCtls(False)
                FnEnableSubKeyCtls(False)
                FnEnableBtnCtls(True)
                'Returned successully 
                SetFocus("txtGetIt")
            End If

        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "ProcApprovalAction"
    'DESCRIPTION         :   Approve action used to save incomplete data 
    'PARAMETERS          :   
    'RETURNS             :   
    'CREATED ON          :   08 Sep 2009
    'MODIFICATION HISTORY:
    '
    '****************************************************************************************************************
    Private Sub ProcApprovalAction()
        Try
            'first save the non key fields
            If FnSaveValues() <> "-1" Then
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
#End Region

#Region "ProcRejectAction"
    'DESCRIPTION         :   Approve action used to reject the data 
    'PARAMETERS          :   
    'RETURNS             :   
    'CREATED ON          :   08 Sep 2009
    'MODIFICATION HISTORY:
    '
    '****************************************************************************************************************
    Private Sub ProcRejectAction()
        Try
            'frist save the non key fields
            If FnSaveValues() <> "-1" Then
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
#End Region

#Region "ProcConfirmAction"
    'DESCRIPTION         :   Confirm action used to confirm unauthorised modifications
    'PARAMETERS          :   
    'RETURNS             :   
    'CREATED ON          :   08 Sep 2009
    'MODIFICATION HISTORY:
    '
    '****************************************************************************************************************
    Private Sub ProcConfirmAction()
        Try
            'frist save the non key fields
            If FnSaveValues() <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                Dim StrMsgArry() As String
                Dim Strtmp As String

                'Call instance check
                StrMsgArry = objOMan.FnLSASMSG(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)

                ' When element 0 is anything but "NO", element 1 must exist, and its text gets the
                ' reference number from element 0 appended.
                If StrMsgArry(0) <> "NO" Then

                    Strtmp = StrMsgArry(1).ToString

                    ' Every occurrence of element 1 in StrRtnErrMsg is rewritten: "Saved" with
                    ' element 0 "123" becomes "Saved - LS AS Reference No :123". StrRtnErrMsg must
                    ' hold a string here, since calling Replace on Nothing throws. An empty
                    ' element 1 makes String.Replace throw ArgumentException.
                    StrRtnErrMsg = StrRtnErrMsg.Replace(Strtmp, Strtmp + " - LS AS Reference No :" + StrMsgArry(0).ToString)

                End If

                ' The reference is appended before the message page is shown.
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
#End Region

#Region "ProcExecuteAction"
    'DESCRIPTION         :   This executes the SP
    'PARAMETERS          :   
    'RETURNS             :   
    'CREATED ON          :   
    'MODIFICATION HISTORY:
    '
    '****************************************************************************************************************
    Private Sub ProcExecuteAction()
        Try
            ' Execute neither reloads from the dataset nor sets the clear flags, so the next Clear
            ' acts on whatever flags an earlier action left.
            If FnExecuteValues() <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("E", True)
            End If
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "ProcPrintAction"
    'DESCRIPTION         :   Print the result set
    'PARAMETERS          :   
    'RETURNS             :   
    'CREATED ON          :   08 Sep 2009
    'MODIFICATION HISTORY:
    '
    '****************************************************************************************************************
    Private Sub ProcPrintAction()
        Try
            'first save the non key fields
            If FnPrintValues() <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                Dim dr As DataRow
                ' The report URL comes from the first row of TBLCONTROLDEF. An empty table throws
                ' here before any script is registered.
                dr = dsFlds.Tables("TBLCONTROLDEF").Rows(0)

                ProcGenerateRpt(dr.Item("URL"))

                dr = Nothing
                FnFocusToFirstCtl()
            End If
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "ProcDeleteAction"
    'DESCRIPTION         :   Delete action used to delete data
    '                        Record delete must be prompted
    'PARAMETERS          :   
    'RETURNS             :   
    'CREATED ON          :   08 Sep 2009
    'MODIFICATION HISTORY:
    '
    '****************************************************************************************************************
    Private Sub ProcDeleteAction()
        Try
            'Delete the key fields and the corre data
            If FnDeleteValues() <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                ' Delete does not set the clear flags; the next Clear follows the flags left by
                ' the previous action.
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("D", True)

            End If
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "ProcCancelAction"
    'DESCRIPTION         :   Cancel action used to refresh the page
    'PARAMETERS          :   
    'RETURNS             :   
    'CREATED ON          :   08 Sep 2009
    'MODIFICATION HISTORY:
    '
    '****************************************************************************************************************
    Private Sub ProcCancelAction()
        Try
            'Cancel Action
            '*****************************************
            'Clear all the non key and key controls
            '*****************************************   
            '*****************************************************************************************
            'Retain the parent form fields while cancelling a child form eg.frmcolmatrix
            '*****************************************************************************************
            If Not IsChildPage Then
                FnClearParentFrmCtls()
                FnClearParentFrmKeyCtls()
            End If

            sbRecStatus.InnerText = ""
            sbRecModifiedStatus.InnerText = ""
            sbModifiedBy.InnerText = ""
            sbModifiedDate.InnerText = ""

            ' The ev columns are blanked alongside the status bar cells above, so both show the
            ' same empty state.
            FnChangeColValues("evRecStatus", "", False)
            FnChangeColValues("evRecModifiedStatus", "", False)
            FnChangeColValues("evModifiedBy", "", False)
            FnChangeColValues("evModifiedDate", "", False)

            Xml2.Visible = False
            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            ViewState("FocusToCtrl") = Nothing

            ' The session key is the screen code (position 2 of the hidden query-string value)
            ' followed by "PrntTlBarAXN": screen "S1" gives "S1PrntTlBarAXN".
            Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "PrntTlBarAXN") = Nothing
            ViewState("OMTaskGroup") = Nothing
            FnChangeColValues("evTaskName", "", False)

            'RELOAD THE KEY COLUMNS AND ITS VALUES IN DATASET
            FnClearCtls()
            FnClearDataset()
            FnClearKeyCtls()
            'Show the keys.
            FnShowNonKeyFlds(False, True)
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "ProcClearAction"
    'DESCRIPTION         :   Clear action used to clear then non key fields 
    '                        Before a record is modified only the key field data must be retained
    '                        after a record is modified key data must be cleared
    'PARAMETERS          :   
    'RETURNS             :   
    'CREATED ON          :   08 Sep 2009
    'MODIFICATION HISTORY:
    '
    '****************************************************************************************************************
    Private Sub ProcClearAction()
        Try
            '*****************************************
            'Clear all the non key and key controls
            '*****************************************   
            If ViewState("ClrKeyFlds") = True Then
                FnClearKeyCtls()
                If Not IsChildPage Then FnClearParentFrmKeyCtls()

                'AFTER CLEARING AND LOADING FLDS FOCUS SHD BE BASED ON WHICH PAGE IS LOADED
                If Not IsStartupScriptRegistered("focus") Then
                    FnFocusToFirstKCtl()
                End If

            End If
            If ViewState("ClrNonKeyFlds") = True Then
                FnClearCtls()
                '*****************************************************************************************
                'Retain the parent form fields while clearing a child form eg.frmcolmatrix
                '*****************************************************************************************

                If Not IsChildPage Then FnClearParentFrmCtls()

                'AFTER CLEARING AND LOADING FLDS FOCUS SHD BE BASED ON WHICH PAGE IS LOADED
                If Not IsStartupScriptRegistered("focus") Then
                    FnFocusToFirstCtl()
                End If
            End If
            ' The dataset is cleared on every call, whatever the flags.
            FnClearDataset()
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "ProcEditAction"
    'DESCRIPTION         :   Edit action used to edit the validated data or 
    '                        data which is retrieved by Get unauth action
    'PARAMETERS          :   
    'RETURNS             :   
    'CREATED ON          :   08 Sep 2009
    'MODIFICATION HISTORY:
    '
    '****************************************************************************************************************
    Private Sub ProcEditAction()
        Try
            'VALIDATE BEFORE ENABLING the cTRLS
            If FnRetValues() <> "-1" Then

                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                ' When evRecModifiedStatus is "Y", a fixed extra segment "D|Y:P|Y:" is placed
                ' between the action and the earlier value.
                If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#D|Y:P|Y:" + HdnDynTlBrChange.Value
                Else
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                End If
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False

                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)

                ' Disabling runs after FnShowNonKeyFlds and FnEnableBtnCtls, so a "Y" in
                ' HDNDisableAll overrides the enabling done just above.
                If HDNDisableAll.Value = "Y" Then
                    FnEnableCtls(False)
                    FnEnableSubCtls(False)
                End If
            End If
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "ProcAddAction"
    'DESCRIPTION         :   ADD action used to add new record
    'PARAMETERS          :   
    'RETURNS             :   
    'CREATED ON          :   08 Sep 2009
    'MODIFICATION HISTORY:
    '
    '****************************************************************************************************************
    Private Sub ProcAddAction()
        Try
            'VALIDATE BEFORE ENABLING THE CTRLS
            If FnRetValues() <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                '*****************************************************************************************
                'For Other than Child forms clear the non-key and parent form fields.
                '*****************************************************************************************
                If Not IsChildPage Then FnClearParentFrmCtls()
                FnClearCtls()
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value

                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = True

                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
            End If
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "ProcMainPgOpenAction"

    Private Sub ProcMainPgOpenAction()
        Try
            Dim StrMID As String
            Dim StrScr As String
            Dim StrMPT As String
            Dim StrACR As String
            Dim bln_Chk As Object

            ' Positions 1 to 4 of the hidden query-string value feed MID, SCR, MPT and ACR of the
            ' redirect.
            StrMID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            StrScr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            StrMPT = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            StrACR = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            ' bln_Chk is an Object, so the comparison with "-1" below is late-bound.
            bln_Chk = FnRetValues()

            If bln_Chk <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                ViewState("DoLdCMenu") = "N"
            Else
                ' The storage calls run only after validation returns "-1", and before the
                ' redirect.
                AsgnEntColintoStorage()
                AsgnDsfldsintoSession()
                ViewState("DoLdCMenu") = "Y"
                'NAVIGATES THE PAGE DIRECTLY TO AN OPEN CHILD PAGE
                If IsChildPage Then
                    ' Passing False lets the page lifecycle continue after the redirect instead of
                    ' aborting the thread. The target gets CHILD=YES only for a child page.
                    Response.Redirect(StrOpenPageName & "?ACR=" & StrACR & "&MID=" & StrMID & "&SCR=" & StrScr & "&MPT=" & StrMPT & "&SCRTYP=" & _
                                      StrScrType & "&CHILD=YES", False)

                Else

                    Response.Redirect(StrOpenPageName & "?ACR=" & StrACR & "&MID=" & StrMID & "&SCR=" & StrScr & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType, False)
                End If
            End If

        Catch
            Throw
        End Try
    End Sub

#End Region

#Region "ProcViewPgOpenAction"
    'DESCRIPTION         :   This enables the tlbr btn based on the ScrType
    '                       for other than parent screens the cencel is enabled
    'PARAMETERS          :   
    'RETURNS             :   
    'CREATED ON          :   08 Sep 2009
    'MODIFICATION HISTORY:
    '
    '****************************************************************************************************************
    Private Sub ProcViewPgOpenAction()
        Try
            ' ToolTxt is forced to "V" before the toolbar is rebuilt, so the prefix recorded below
            ' is "V".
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

            'FOCUS ON GET IT
            SetFocus("txtGetIt")
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "FnChangeToPreTBAction"
    'DESCRIPTION         :   This enables the tlbr btn based on the ScrType
    '                       for other than parent screens the cencel is enabled
    'PARAMETERS          :   
    'RETURNS             :   
    'CREATED ON          :   08 Sep 2009
    'MODIFICATION HISTORY:
    '
    '****************************************************************************************************************
    Private Sub FnChangeToPreTBAction()
        Try
            Dim Str, strCurScrType As String
            '-----------------------------------------------------------
            'Changing the toolbar to pre-define state for transactions
            '-----------------------------------------------------------
            If ViewState("ScrType") <> Nothing Then
                strCurScrType = CStr(ViewState("ScrType"))
            Else
                If blnHasChildPage Then
                    strCurScrType = "Y"
                Else
                    strCurScrType = "N"
                End If
            End If
            ' The hidden field and the client toolbar script receive the same trimmed value.
            HdnScrType.Value = Trim(strCurScrType)

            Str = "<SCRIPT language='javascript'>objTB.Build('" & Trim(strCurScrType) _
                       & "');objTB.fnChangeTBBtn('" & Trim(strCurScrType) & "');" & _
                       "</SCRIPT>"
            RegisterStartupScript("ChangeToPreTBAction", Str)
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "SetFocus"
    'DESCRIPTION         :   This function sets the focus to the give control on page load or as and when required
    'PARAMETERS          :   ctrl->control name
    'RETURNS             :   NIL 
    'CREATED ON          :   08 Sep 2009
    'MODIFICATION HISTORY:
    '
    '****************************************************************************************************************
    Private Sub SetFocus(ByVal ctrl As String)
        Try
            Dim strscript As String
            ' The client script only focuses an enabled element. If no element has that id,
            ' getElementById returns null and the script fails in the browser.
            strscript = "<SCRIPT language='javascript'>if (document.getElementById('" & ctrl & "').disabled == false){document.getElementById('" & ctrl & "').focus()};" + "</SCRIPT>"
            ' ProcClearAction checks the key "focus" so it does not override this focus. A second
            ' registration with the same key in one request is ignored.
            RegisterStartupScript("focus", strscript)
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "ProcRegStartOMTask"

    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Try

            Const STRSTARTUPSCRIPT As String = "<SCRIPT language='javascript'>"

            ' strTaskGroup is inserted as the body of a script block as it stands.
            Dim strscript As String = STRSTARTUPSCRIPT & strTaskGroup & "</SCRIPT>"
            ' The two keys let a toolbar-driven task and a default task both be emitted in the
            ' same response.
            If Not IsFromPB Then
                RegisterStartupScript("OMTask", strscript)
            Else
                RegisterStartupScript("DefaultOMTask", strscript)
            End If
        Catch
            Throw
        End Try
    End Sub

#End Region

#Region "ProcClearOMTaskDS"
    'ProcClearOMTaskDS is used to clear all the row from Ds field 
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Try
            Dim intRow As Integer
            'Loop through the Ds field and clear all the rows
            For intRow = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                Dim row As Data.DataRow
                row = dsFlds.Tables("TBLOMTASK").Rows(intRow)
                row("CTLID") = ""
                row("ENABLE") = ""
                row("VISIBLE") = ""
                row("READONLY") = ""
                row("ROWHIDE") = ""
                row("CLEARCTL") = ""
                row("FOCUSTOCTRL") = ""
                row = Nothing
            Next
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "ProcAsgnCaptn"
    'ProcAsgnCaptn is used to assign caption to all controls in a page
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As System.Xml.XmlDocument, ByVal DView As System.Data.DataView)
        Try
            Dim StrPgPrefix As String
            Dim xmlNodes As XmlNodeList
            Dim ctlNode As XmlNode
            Dim XmlNodeStr As String
            Dim intCtr As Integer
            ' Control names carry the page prefix plus one separator character. Mid is 1-based and
            ' starts at prefix length + 2, so with prefix "UL" the name "UL_BrID" yields "BrID".
            StrPgPrefix = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            For intCtr = 0 To DView.Count - 1
                'Locate the corresponding xml value and assign the value of control name
                XmlNodeStr = "DETAIL/Table[PageCtlName='" _
                & Mid(DView.Item(intCtr).Item("Name"), StrPgPrefix.Length + 2) _
                & "']/PageCtlName"
                ctlNode = xmlDoc.SelectSingleNode(XmlNodeStr)
                ' Views without a matching PageCtlName node are skipped. Only the first
                ' PageCtlCaption under the node is overwritten.
                If Not IsNothing(ctlNode) Then
                    xmlNodes = ctlNode.ParentNode.SelectNodes("PageCtlCaption")
                    If xmlNodes.Count > 0 Then
                        xmlNodes.Item(0).InnerText = DView.Item(intCtr).Item("Value")
                    End If
                End If
            Next
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "ProcChildMenu"
    'DESCRIPTION         :   To Load the xml control with the child menu items
    'PARAMETERS          :   
    'RETURNS             :   
    'CREATED ON          :   08 Sep 2009
    'MODIFICATION HISTORY:
    '
    '****************************************************************************************************************

    Private Sub ProcChildMenu(ByVal StrToolTxt As String)
        Try
            Dim dsNode As DataSet
            Dim dsReln As DataRelation
            Dim intDS, intRow As Integer
            Dim strR As String
            Dim StrMID As String

            dsNode = New DataSet
            Dim objDoc As New XmlDocument

            If Request.QueryString("MID") <> "" Then
                StrMID = Request.QueryString("MID")
            Else
                StrMID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            End If
            ' The first argument joins user id, screen code, today's date in the application
            ' format, two spaces and the time of day, so it differs from call to call.
            dsNode = ObjOmMgr.FnGetChildMnuDetl(Session("evUsrId") + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Format(Now.Date, Global_asax.DateFormat) _
                     + "  " + Now.TimeOfDay.ToString, StrToolTxt, Session("evUsrId"), StrMID, Session("evJobRole"))

            '***************************************************************************************************
            'Add the other menus to Xml Control  
            '***************************************************************************************************
            dsNode.DataSetName = "menubars"
            If dsNode.Tables.Count > 0 Then
                dsNode.Tables(0).TableName = "menus"
                'to Disable Tool Bar Menus if any Exit Condition
                If dsNode.Tables(0).Columns(0).ColumnName = "Exit" Then
                    Xml2.Visible = False
                    Exit Sub
                End If
            End If
            If dsNode.Tables.Count > 1 Then
                'Donot display menu if no child menus
                If dsNode.Tables(1).Rows.Count = 0 Then
                    Xml2.Visible = False
                    Exit Sub
                End If
                dsNode.Tables(1).TableName = "items"
                ' With createConstraints True, a unique constraint is added on the parent column
                ' and a foreign key on the child, so duplicate parent keys or orphan child rows
                ' throw here. Nested makes GetXml write child rows inside their parent.
                dsReln = New DataRelation("items", dsNode.Tables(0).Columns(0), dsNode.Tables(1).Columns(0), True)
                dsNode.Relations.Add(dsReln)
                dsReln.Nested = True
            End If
            ' Table 1 is renamed again to "items1". Each level from 1 on links its column 1 to
            ' column 0 of the next, so three tables give menus > items1 > items2.
            For intDS = 1 To (dsNode.Tables.Count - 1)
                dsNode.Tables(intDS).TableName = "items" & intDS
                If intDS + 1 <= dsNode.Tables.Count - 1 Then
                    dsReln = New DataRelation("items" & intDS, dsNode.Tables(intDS).Columns(1), dsNode.Tables(intDS + 1).Columns(0), True)
                    dsNode.Relations.Add(dsReln)
                    dsReln.Nested = True
                End If
            Next
            strR = dsNode.GetXml()
            If dsNode.Tables.Count > 1 Then
                For intRow = 1 To (dsNode.Tables.Count - 1)
                    ' Numbered tags are rewritten to plain "items" so every level uses the same
                    ' element name. The closing bracket keeps "<items1>" from matching
                    ' "<items10>".
                    strR = Replace(strR, "<items" & intRow & ">", "<items>")
                    strR = Replace(strR, "</items" & intRow & ">", "</items>")
                Next
            End If
            ' With no tables, the XML control keeps its current visibility.
            If dsNode.Tables.Count > 0 Then
                objDoc.LoadXml(strR)
                Xml2.Document = objDoc
                Xml2.Visible = True
            End If
        Catch
            Throw
        End Try

    End Sub
#End Region

    'PURPOSE : To generate report using strReportPath.

#Region "ProcGenerateRpt"
    'DESCRIPTION         :   it call script for report generation
    'PARAMETERS          :   strReportPath as a string - Report path of the file 
    'RETURNS             :   
    'CREATED ON          :   
    'MODIFICATION HISTORY:
    '
    '****************************************************************************************************************
    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)
        Try
            ' Backslashes are doubled so the path survives as a JavaScript string literal:
            ' "Rpt\Tds" is emitted as "Rpt\\Tds".
            StrReportPath = StrReportPath.Replace("\", "\\")
            ' The fixed window name reuses the same browser window for repeated prints.
            Dim strscript As String = "<script language='javascript'>window.open('" + StrReportPath + "','" + "OpenReport" + "','width=450,height=400,menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes')</script>"
            RegisterStartupScript("OpenReport", strscript)
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "ProcAsgnValToCaptn"
    'DESCRIPTION         :   it calls the resource files and assign caption from it
    'PARAMETERS          :   ByRef xmlDoc as xml document
    'RETURNS             :   
    'CREATED ON          :   
    'MODIFICATION HISTORY:
    '
    '****************************************************************************************************************
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As System.Xml.XmlDocument)

        Try
            Dim StrPgPrefix As String
            StrPgPrefix = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)

            ' Each resource key is the page prefix, "_" and the control suffix, the same
            ' prefix-plus-one-character form that ProcAsgnCaptn strips. The English text is passed
            ' alongside the resource value.
            LTXTPGCaption.Text = FnAsgnCaptn(xmlDoc, "Miscellaneous Business Operation", "PGCaption", objTdll.FNReadResource(StrPgPrefix & "_PGCaption", strlang, "CAPTION"))

            LLBLBusnDt.Text = FnAsgnCaptn(xmlDoc, "Business Date", "BusnDt", objTdll.FNReadResource(StrPgPrefix & "_BusnDt", strlang, "CAPTION"))
            LTXTFASTxnID.Text = FnAsgnCaptn(xmlDoc, "Transaction ID", "FASTxnID", objTdll.FNReadResource(StrPgPrefix & "_FASTxnID", strlang, "CAPTION"))
            LTXTBrID.Text = FnAsgnCaptn(xmlDoc, "Branch ID", "BrID", objTdll.FNReadResource(StrPgPrefix & "_BrID", strlang, "CAPTION"))
            LTXTPrdID.Text = FnAsgnCaptn(xmlDoc, "Product ID", "PrdID", objTdll.FNReadResource(StrPgPrefix & "_PrdID", strlang, "CAPTION"))
            LTXTAcctID.Text = FnAsgnCaptn(xmlDoc, "Account ID", "AcctID", objTdll.FNReadResource(StrPgPrefix & "_AcctID", strlang, "CAPTION"))
            LTXTGlHeadID.Text = FnAsgnCaptn(xmlDoc, "GL Head ID", "GlHeadID", objTdll.FNReadResource(StrPgPrefix & "_GlHeadID", strlang, "CAPTION"))
            LCBOTxnType.Text = FnAsgnCaptn(xmlDoc, "Transaction Type", "TxnType", objTdll.FNReadResource(StrPgPrefix & "_TxnType", strlang, "CAPTION"))
            LCBOTxnCyID.Text = FnAsgnCaptn(xmlDoc, "Currency ID", "TxnCyID", objTdll.FNReadResource(StrPgPrefix & "_TxnCyID", strlang, "CAPTION"))
            LMULNarration.Text = FnAsgnCaptn(xmlDoc, "Narration", "Narration", objTdll.FNReadResource(StrPgPrefix & "_Narration", strlang, "CAPTION"))
            LTTNDrAmt.Text = FnAsgnCaptn(xmlDoc, "Debit Txn. Amount", "DrAmt", objTdll.FNReadResource(StrPgPrefix & "_DrAmt", strlang, "CAPTION"))

            LTTNCrAmt.Text = FnAsgnCaptn(xmlDoc, "Credit Txn. Amount", "CrAmt", objTdll.FNReadResource(StrPgPrefix & "_CrAmt", strlang, "CAPTION"))
            LTTDValueDt_TEXT.Text = FnAsgnCaptn(xmlDoc, "Value Date", "ValueDt", objTdll.FNReadResource(StrPgPrefix & "_ValueDt", strlang, "CAPTION"))
            LCHKIsRvrsl.Text = FnAsgnCaptn(xmlDoc, "Reversal", "IsRvrsl", objTdll.FNReadResource(StrPgPrefix & "_IsRvrsl", strlang, "CAPTION"))

        Catch
            Throw
        End Try
    End Sub
#End Region

End Class
End Namespace
