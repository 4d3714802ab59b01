' A code-behind page that drives a record screen from toolbar actions such as draft, approve,
' reject, confirm, execute, print, delete, edit and add. Most action handlers follow one pattern:
' call a data function, treat the string "-1" as success, reload the controls from the dataset,
' prepend the action code to HdnDynTlBrChange, set the ViewState flags ClrKeyFlds and
' ClrNonKeyFlds, and show a message. ProcClearAction later reads those two flags to decide which
' controls to clear. Page state is copied into Session under keys prefixed with the screen id from
' HdnPageQryStrVal, so a page reached by redirect can restore it. Client behaviour is added
' through startup scripts under fixed keys, and ProcClearAction checks the "focus" key so it does
' not override focus set earlier in the same request.
Imports System
Imports System.Data
Imports System.Math
Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Xml

Imports TTDateWeb
Imports TTSelector
Imports OM_FAS.FAS_ClsOMCommonFunctions
Imports ClsWebDateFormat

Namespace WELNONO
Partial Public Class UL_GLHeadCode_View
    Inherits System.Web.UI.Page

#Region "  UI Controls Variable Definitions  "

#End Region

    '* PROCEDURES FOR CURRENT PAGE

#Region " Page Specific Procedures "

    ''' <summary>
    ''' Builds the link for the top menu entry and registers a script that calls FnLinkUp with it.
    ''' The first table must hold at least one row whenever any table comes back.
    ''' </summary>
    Private Sub ProcBtnClose()
        Dim ds As New DataSet
        Dim DR As DataRow
        Dim LStrPath, StrScr, StrMPath, StrAllAcr, strOMTask As String

        Try
            ' The first argument joins the screen id, the user id and the current time of day, so
            ' it differs on every call.
            ds = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            If ds.Tables.Count > 0 Then
                DR = ds.Tables(0).Rows(0)
                ' HdnPageQryStrVal is borrowed as a pipe-separated buffer (menu id, screen id,
                ' menu path, access rights) so FnRetPageHdnVal can read the new menu's fields by
                ' position. The saved value is put back afterwards so the rest of the page still
                ' sees its own screen.
                strOMTask = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = Trim(FnChkDBNull(DR("MId"), "String")) + "|"
                HdnPageQryStrVal.Value += Trim(FnChkDBNull(DR("ScrId"), "String")) + "|"
                HdnPageQryStrVal.Value += Trim(FnChkDBNull(DR("MenuPath"), "String")) + "|"
                HdnPageQryStrVal.Value += Trim(FnChkDBNull(DR("AccessRights"), "String"))
                LStrPath = Trim(FnChkDBNull(DR("link"), "String"))
                StrAllAcr = Trim(FnChkDBNull(DR("MnuType"), "String"))

                ' A menu type of "M" uses the link as it is. Any other type gets the four fields
                ' as a query string. For example, MId 10, ScrId 20, MenuPath A/B, AccessRights RW
                ' and link Page.aspx give Page.aspx?ACR=RW&MID=10&SCR=20&MPT=A/B.
                If StrAllAcr = "M" Then
                    StrMPath = LStrPath
                Else
                    StrMPath = LStrPath & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) & "&SCR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "&MPT=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                End If
                HdnPageQryStrVal.Value = strOMTask

                DR = Nothing
                StrScr = "<SCRIPT language='javascript'>FnLinkUp('" & StrMPath & "')</SCRIPT>"
                Me.RegisterStartupScript("CloseMenu", StrScr)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Stores ColnEntVar under the screen id plus "EntColl". Both branches leave the same object in
    ''' Session, whether or not the key already existed.
    ''' </summary>
    Private Sub AsgnEntColintoStorage()
        Dim Key As String
        Try
            Key = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(Key + "EntColl") Is Nothing Then
                Session.Add(Key + "EntColl", ColnEntVar)
            Else
                Session(Key + "EntColl") = ColnEntVar
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The counterpart of AsgnEntColintoStorage, using the same key. If nothing is stored, the
    ''' collection is rebuilt by procInitEntVar instead of being left as it was.
    ''' </summary>
    Private Sub GetEntColFrmStorage()

        Dim Key As String
        Try
            Key = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not (Session(Key + "EntColl") Is Nothing) Then
                ColnEntVar = Session(Key + "EntColl")
            Else
                procInitEntVar()
            End If
        Catch
            Throw
        End Try
    End Sub

    Private Sub AsgnDsfldsintoSession()

        Dim Key As String
        Try
            Key = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(Key + "Dsflds") Is Nothing Then
                Session.Add(Key + "Dsflds", dsFlds)
            Else
                Session(Key + "Dsflds") = dsFlds
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Unlike GetEntColFrmStorage, this leaves dsFlds untouched when the session holds nothing for
    ''' this screen.
    ''' </summary>
    Private Sub GetDsfldsFrmSession()

        Dim Key As String
        Try
            Key = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not (Session(Key + "Dsflds") Is Nothing) Then
                dsFlds = Session(Key + "Dsflds")
            End If
        Catch
            Throw
        End Try
    End Sub

    Private Sub ProcRefreshSessions()
        'To Refresh the Current Session Values
        Try
            ' The browser language from the session wins, and the branch default language is the
            ' fallback.
            If Not IsNothing(Session("evUsrBrwLang")) Then
                strlang = Session("evUsrBrwLang")
            Else
                strlang = Session("evBrDefLangId")
            End If
            tdBusDt.InnerText = Session("evBusnsDt")
            sbDatePnl.InnerText = Now.Date()

            Call FnRecModifyStatus(False)

            'Check Childpage or ParentPage
            StrScrType = Request.QueryString("SCRTYP")

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Fills the hidden ids and header texts from the first three fields of HdnPageQryStrVal and
    ''' from session values.
    ''' </summary>
    Private Sub ProcAsgnEntValues()
        Try
            HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")

            LBLCmpName.Text = Session("evCmpName")

            tdPrdDesc.InnerText = Session("evPrdDesc")
            sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Draft, approval, reject and confirm all call FnSaveValues and differ only in the message
    ''' code passed on success: "F", "AP", "R" and "CN".
    ''' </summary>
    Private Sub ProcDraftAction()
        Try
            Dim objStatus As Object
            objStatus = FnSaveValues()

            ' Any result other than "-1" shows the message for the current toolbar code without
            ' the success flag.
            If Not (objStatus = "-1") Then
                FnShowMsgPage(Me.ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                ' Prepends the current action, so ToolTxt "E" with an earlier value "X" gives
                ' "E#X".
                HdnDynTlBrChange.Value = Me.ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ' Setting both flags makes the next ProcClearAction clear both key and non-key
                ' controls.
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
    ''' Loads history and keeps the fields filled. Both clear flags are false so a later clear keeps
    ''' them, and focus goes to txtGetIt.
    ''' </summary>
    Private Sub ProcGetHistoryAction()
        Try
            Dim objStatus As Object
            objStatus = FnGetHistoryValues()

            If Not (objStatus = "-1") Then
                FnShowMsgPage(Me.ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = Me.ToolTxt.Value & "#" & HdnDynTlBrChange.Value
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
    ''' Matches ProcGetHistoryAction but passes True as the first argument of FnShowNonKeyFlds and
    ''' sets no focus.
    ''' </summary>
    Private Sub ProcGetDraftAction()
        Try
            Dim objStatus As Object
            objStatus = FnGetDraftValues()

            If Not (objStatus = "-1") Then
                FnShowMsgPage(Me.ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = Me.ToolTxt.Value & "#" & HdnDynTlBrChange.Value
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
    ''' Shows an unauthorised record with key and sub-key controls disabled, so only the buttons
    ''' stay usable.
    ''' </summary>
    Private Sub ProcGetUnauthorised()
        Try
            Dim objStatus As Object
            objStatus = FnGetUnauthorised()

            If Not (objStatus = "-1") Then
                FnShowMsgPage(Me.ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = Me.ToolTxt.Value & "#" & HdnDynTlBrChange.Value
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

    Private Sub ProcApprovalAction()
        Try
            Dim objStatus As Object
            objStatus = FnSaveValues()

            If Not (objStatus = "-1") Then
                FnShowMsgPage(Me.ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = Me.ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("AP", True)
            End If
        Catch
            Throw
        End Try
    End Sub

    Private Sub ProcRejectAction()
        Try
            Dim objStatus As Object
            objStatus = FnSaveValues()

            If Not (objStatus = "-1") Then
                FnShowMsgPage(Me.ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = Me.ToolTxt.Value & "#" & HdnDynTlBrChange.Value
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
        Try
            Dim objStatus As Object
            objStatus = FnSaveValues()

            If Not (objStatus = "-1") Then
                FnShowMsgPage(Me.ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = Me.ToolTxt.Value & "#" & HdnDynTlBrChange.Value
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
    ''' Execute does not reload from the dataset or touch the clear flags; it only reports the
    ''' result.
    ''' </summary>
    Private Sub ProcExecuteAction()
        Try
            Dim objStatus As Object

            objStatus = FnExecuteValues()
            If Not (objStatus = "-1") Then
                FnShowMsgPage(Me.ToolTxt.Value.Trim, False)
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
            Dim objStatus As Object, DR As DataRow
            objStatus = FnPrintValues()

            If Not (objStatus = "-1") Then
                FnShowMsgPage(Me.ToolTxt.Value.Trim, False)
            Else
                ' The report address comes from the URL column of the first row of TBLCONTROLDEF
                ' in dsFlds.
                DR = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                ProcGenerateRpt(DR("URL"))
                DR = Nothing
                FnFocusToFirstCtl()
            End If
        Catch
            Throw
        End Try
    End Sub

    Private Sub ProcDeleteAction()
        Try
            Dim objStatus As Object
            objStatus = FnDeleteValues()

            If Not (objStatus = "-1") Then
                FnShowMsgPage(Me.ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = Me.ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("D", True)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Resets the screen to a blank state: status-bar texts and their stored column values, task
    ''' state in ViewState and Session, and every control set. Parent-frame controls are cleared
    ''' only when this page is not a child page.
    ''' </summary>
    Private Sub ProcCancelAction()
        Try
            If Not IsChildPage Then FnClearParentFrmCtls()         ' If Parent Page
            If Not IsChildPage Then FnClearParentFrmKeyCtls()         ' If Parent Page
            sbRecStatus.InnerText = ""
            sbRecModifiedStatus.InnerText = ""
            sbModifiedBy.InnerText = ""
            sbModifiedDate.InnerText = ""
            FnChangeColValues("evRecStatus", "", False)
            FnChangeColValues("evRecModifiedStatus", "", False)
            FnChangeColValues("evModifiedBy", "", False)
            FnChangeColValues("evModifiedDate", "", False)
            Xml2.Visible = False
            ' Both flags are set so a following ProcClearAction clears everything.
            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            ViewState("FocusToCtrl") = Nothing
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
    ''' Clears only what the ViewState flags ask for. A flag that is missing or False skips its
    ''' branch, and the dataset is cleared in every case.
    ''' </summary>
    Private Sub ProcClearAction()
        Try
            If ViewState("ClrKeyFlds") = True Then
                FnClearKeyCtls()
                If Not IsChildPage Then FnClearParentFrmKeyCtls()
                ' Skips moving focus when a "focus" script is already registered, such as one from
                ' SetFocus, so an earlier focus target in this request is kept.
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

    Private Sub ProcEditAction()
        Try
            Dim objStatus As Object
            objStatus = FnRetValues()

            If Not (objStatus = "-1") Then
                FnShowMsgPage(Me.ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                ' A modified record gets an extra "D|Y:" segment. For example, ToolTxt "M" and an
                ' earlier value "X" give "M#D|Y:X".
                If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                    HdnDynTlBrChange.Value = Me.ToolTxt.Value & "#" & "D|Y" & ":" & HdnDynTlBrChange.Value
                Else
                    HdnDynTlBrChange.Value = Me.ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                End If
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
                ' HDNDisableAll set to "Y" makes the loaded record read-only while the buttons
                ' stay enabled.
                If HDNDisableAll.Value = "Y" Then
                    FnEnableCtls(False)
                    FnEnableSubCtls(False)
                End If
            End If
        Catch
            Throw
        End Try
    End Sub

    Private Sub ProcAddAction()
        Try
            Dim objStatus As Object
            objStatus = FnRetValues()

            If Not (objStatus = "-1") Then
                FnShowMsgPage(Me.ToolTxt.Value.Trim, False)
            Else
                ' Non-key controls are emptied before the reload, and only the non-key flag is
                ' set. A later clear then keeps the entered key but wipes the detail fields.
                If Not IsChildPage Then FnClearParentFrmCtls()         ' If Parent Page
                FnClearCtls()
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = Me.ToolTxt.Value & "#" & HdnDynTlBrChange.Value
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
    ''' Opens StrOpenPageName with the four header fields as query parameters after saving the
    ''' entity collection and dsFlds in Session. The target page can then restore them under the
    ''' same screen-id keys.
    ''' </summary>
    Private Sub ProcMainPgOpenAction()
        Dim StrMID, StrScrId, StrMPath, StrAllAcr As String
        Dim oResadPopUp As Object
        Try
            StrMID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            StrScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            StrMPath = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            StrAllAcr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            oResadPopUp = FnRetValues()
            If Not (oResadPopUp = "-1") Then
                FnShowMsgPage(Me.ToolTxt.Value.Trim, False)
                ' DoLdCMenu records whether the open went ahead ("Y") or failed ("N").
                ViewState("DoLdCMenu") = "N"

            Else
                Call AsgnEntColintoStorage()
                Call AsgnDsfldsintoSession()
                ViewState("DoLdCMenu") = "Y"

                If IsChildPage Then
                    ' Passing False to Redirect does not end the response, so the rest of the page
                    ' lifecycle still runs. CHILD=YES is added only for child pages.
                    Response.Redirect(StrOpenPageName & "?ACR=" & StrAllAcr & "&MID=" & StrMID & "&SCR=" & StrScrId & "&MPT=" & StrMPath + "&SCRTYP=" & StrScrType + "&CHILD=YES", False)
                Else
                    Response.Redirect(StrOpenPageName & "?ACR=" & StrAllAcr & "&MID=" & StrMID & "&SCR=" & StrScrId & "&MPT=" & StrMPath + "&SCRTYP=" & StrScrType, False)
                End If

            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Forces the view code "V", rebuilds the toolbar, and shows the record with both control sets
    ''' disabled.
    ''' </summary>
    Private Sub ProcViewPgOpenAction()
        Try
            ' Code to open the Main Page when Enter the View Thru Action
            ToolTxt.Value = "V"
            FnChangeToPreTBAction()
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = Me.ToolTxt.Value & "#" & HdnDynTlBrChange.Value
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
    ''' Chooses the toolbar type: a value stored in ViewState wins, then "Y" if the page has a child
    ''' page, else "N". It passes that type to the client toolbar script and to HdnScrType.
    ''' </summary>
    Private Sub FnChangeToPreTBAction()
        Try
            Dim StrScript As String
            ' This local variable hides the page-level StrScrType, so the value read from SCRTYP
            ' is not changed here.
            Dim StrScrType As String
            ' In this comparison an empty stored string counts the same as Nothing, so it falls
            ' through to the child-page check.
            If ViewState("ScrType") <> Nothing Then
                StrScrType = ViewState("ScrType")
            ElseIf blnHasChildPage Then
                StrScrType = "Y"
            Else
                StrScrType = "N"
            End If
            HdnScrType.Value = Trim(StrScrType)
            StrScript = "<SCRIPT language='javascript'>objTB.Build('" & Trim(StrScrType) & "');" & _
                        "objTB.fnChangeTBBtn('" & Trim(StrScrType) & "');</SCRIPT>"
            Me.RegisterStartupScript("ChangeToPreTBAction", StrScript)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Emits a script under the key "focus" that focuses the element only when it is not disabled.
    ''' ProcClearAction checks this key to avoid replacing the focus.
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

    'OM PARAMETER
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Dim StrScript As String
        Try
            ' strTaskGroup is emitted as raw script. The two keys let a default task from the
            ' toolbar path and a regular task both be registered in one response.
            StrScript = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"
            If Not IsFromPB Then
                RegisterStartupScript("OMTask", StrScript)
            Else
                RegisterStartupScript("DefaultOMTask", StrScript)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Blanks seven columns in every row of TBLOMTASK but keeps the rows. The ByRef parameter hides
    ''' the page-level dsFlds.
    ''' </summary>
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Dim DR As DataRow
        Dim Ctr As Integer
        Try
            For Ctr = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                DR = dsFlds.Tables("TBLOMTASK").Rows(Ctr)
                DR.Item("CTLID") = ""
                DR.Item("ENABLE") = ""
                DR.Item("VISIBLE") = ""
                DR.Item("READONLY") = ""
                DR.Item("ROWHIDE") = ""
                DR.Item("CLEARCTL") = ""
                DR.Item("FOCUSTOCTRL") = ""
                DR = Nothing
            Next
        Catch
            Throw
        End Try
    End Sub

    Private Sub ProcAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal DView As DataView)
        Dim Ctr As Integer
        Dim TagName As String
        ' The prefix is field 1 (the menu id) of HdnPageQryStrVal.
        Dim Prefix As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
        Dim CtlCaption As System.Xml.XmlNodeList
        Dim CtlName As System.Xml.XmlNode
        Try
            For Ctr = 0 To DView.Count - 1
                ' Mid is 1-based and starts after the prefix and one separator. With prefix "12"
                ' and Name "12_txtCode" it starts at position 4 and gives "txtCode", which is then
                ' matched against PageCtlName.
                TagName = "DETAIL/Table[PageCtlName='" & Mid(DView.Item(Ctr).Item("Name"), Prefix.Length + 2) & "']/PageCtlName"
                CtlName = xmlDoc.SelectSingleNode(TagName)
                ' Names with no matching node are skipped. When a match exists, only the first
                ' PageCtlCaption sibling receives the row's Value.
                If Not IsNothing(CtlName) Then
                    CtlCaption = CtlName.ParentNode.SelectNodes("PageCtlCaption")
                    If CtlCaption.Count > 0 Then CtlCaption.Item(0).InnerText = DView.Item(Ctr).Item("Value")
                End If
            Next
        Catch
            Throw
        End Try
    End Sub
#End Region
End Class
End Namespace
