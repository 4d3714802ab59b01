Imports OM_FAS.OM_MainPage
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Namespace WELNONO
Partial Public Class UL_LedgerEnquiry_Add
    Inherits System.Web.UI.Page

#Region "Page Level Enventvariablesinitialisation"


    '*******************************************************************************
    'Procedure Name		: procInitEntVar
    'Creation date		: 22 May 2006
    'Purpose			: Procedure for initialising the varibales which will be used 
    '                 for setting value for the Page Level Enventvariablesinitialisation
    '                 collection variable.
    '                 
    'Known Bugs			: None
    '*******************************************************************************
    Private Sub procInitEntVar()
        Try
            ' ReDim without Preserve throws away any earlier array and makes 24 slots, indices 0
            ' to 23. Each slot below gets its own Collection that holds the value under the key
            ' "INNERTEXT" and the variable name under the key "NAME", so readers look an entry up
            ' by key rather than by position. A new slot needs this bound raised as well.
            ReDim ColnEntVar(23)
            ColnEntVar(0) = New Collection
            ' Collection.Add takes the item first and the key second, so the session value is the
            ' item and "INNERTEXT" is only its lookup key.
            ColnEntVar(0).Add(Session("evUsrId"), "INNERTEXT")
            ColnEntVar(0).Add("evUsrId", "NAME")


            '***************************************************************************
            'NAME : evJobRole
            'REM : This variable holds the Job Role in which the User is logged in to.
            '      The Job Role name comes from  Job Role dropdown list and hence the 
            '      User must aware while selecting the Job Role which is suitable for him
            '***************************************************************************
            ColnEntVar(1) = New Collection
            ColnEntVar(1).Add(Session("evJobRole"), "INNERTEXT")
            ColnEntVar(1).Add("evJobRole", "NAME")


            ColnEntVar(2) = New Collection
            ColnEntVar(2).Add(Session("evLogDt"), "INNERTEXT")
            ColnEntVar(2).Add("evLogDt", "NAME")

            ColnEntVar(3) = New Collection
            ColnEntVar(3).Add(Session("evLogTime"), "INNERTEXT")
            ColnEntVar(3).Add("evLogTime", "NAME")

            ColnEntVar(4) = New Collection
            ' Slots 4, 5 and 14 come from positions 1, 2 and 4 of the pipe-separated
            ' HdnPageQryStrVal. ProcBtnUp reads those same positions as MID, SCR and ACR.
            ' HdnPageQryStrVal therefore has to be filled before this method runs, or these slots
            ' get whatever FnRetPageHdnVal returns for a missing value.
            ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT")
            ColnEntVar(4).Add("evMnuId", "NAME")

            '***************************************************************************
            'NAME : evScrId
            'REM : This variable holds the value of the Screen ID i.e Unique ID of the 
            '      screen.
            '***************************************************************************
            ColnEntVar(5) = New Collection
            ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT")
            ColnEntVar(5).Add("evScrId", "NAME")

            '***************************************************************************
            'NAME : evOprtnTag
            'REM : This variable holds the value of the operation name for i.e.Z
            '***************************************************************************
            ColnEntVar(6) = New Collection
            ColnEntVar(6).Add("Z", "INNERTEXT")
            ColnEntVar(6).Add("evOprtnTag", "NAME")

            ColnEntVar(7) = New Collection
            ' Slots 7, 8, 18, 19, 21, 22 and 23 start as empty strings, and nothing in this method
            ' fills them in.
            ColnEntVar(7).Add("", "INNERTEXT")
            ColnEntVar(7).Add("evRecStatus", "NAME")

            ColnEntVar(8) = New Collection
            ColnEntVar(8).Add("", "INNERTEXT")
            ColnEntVar(8).Add("evTaskName", "NAME")

            ColnEntVar(9) = New Collection
            ColnEntVar(9).Add(Session("evBrId"), "INNERTEXT")
            ColnEntVar(9).Add("evBrId", "NAME")

            ColnEntVar(10) = New Collection
            ColnEntVar(10).Add(Session("evBrName"), "INNERTEXT")
            ColnEntVar(10).Add("evBrName", "NAME")

            ColnEntVar(11) = New Collection
            ColnEntVar(11).Add(Session("evBusnsDt"), "INNERTEXT")
            ColnEntVar(11).Add("evBusnsDt", "NAME")

            ColnEntVar(12) = New Collection
            ColnEntVar(12).Add(Session("evBrCyId"), "INNERTEXT")
            ColnEntVar(12).Add("evBrCyId", "NAME")

            ColnEntVar(13) = New Collection
            ColnEntVar(13).Add(Session("evBrDefLangId"), "INNERTEXT")
            ColnEntVar(13).Add("evBrDefLangId", "NAME")

            ColnEntVar(14) = New Collection
            ColnEntVar(14).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 4), "INNERTEXT")
            ColnEntVar(14).Add("evAccessRights", "NAME")

            ColnEntVar(15) = New Collection
            ColnEntVar(15).Add(Session("evDateTime"), "INNERTEXT")
            ColnEntVar(15).Add("evDateTime", "NAME")

            ColnEntVar(16) = New Collection
            ColnEntVar(16).Add(Session("evUsrBrwLang"), "INNERTEXT")
            ColnEntVar(16).Add("evUsrBrwLang", "NAME")

            ColnEntVar(17) = New Collection
            ' Session.SessionID is used here, so this value stays the same for every request in
            ' one session rather than changing on each call.
            ColnEntVar(17).Add(Session.SessionID, "INNERTEXT")
            ColnEntVar(17).Add("evGenUniqueID", "NAME")

            ColnEntVar(18) = New Collection
            ColnEntVar(18).Add("", "INNERTEXT")
            ColnEntVar(18).Add("evOMSplValue", "NAME")

            ColnEntVar(19) = New Collection
            ColnEntVar(19).Add("", "INNERTEXT")
            ColnEntVar(19).Add("evOMSessionValue", "NAME")

            '***************************************************************************
            'NAME : evCmpName
            'REM : This variable defines the Name of the Company
            '***************************************************************************
            ColnEntVar(20) = New Collection
            ColnEntVar(20).Add(Session("evCmpName"), "INNERTEXT")
            ColnEntVar(20).Add("evCmpName", "NAME")

            ColnEntVar(21) = New Collection
            ColnEntVar(21).Add("", "INNERTEXT")
            ColnEntVar(21).Add("evRecModifiedStatus", "NAME")

            ColnEntVar(22) = New Collection
            ColnEntVar(22).Add("", "INNERTEXT")
            ColnEntVar(22).Add("evModifiedBy", "NAME")

            ColnEntVar(23) = New Collection
            ColnEntVar(23).Add("", "INNERTEXT")
            ColnEntVar(23).Add("evModifiedDate", "NAME")
        Catch Ex As Exception
            ' Throw with no argument rethrows the same exception with its stack trace, so the
            ' caller sees the original failure.
            Throw
        End Try
    End Sub
#End Region

#Region "General Button Operations & Logging"


    '*******************************************************************************
    'Procedure Name		: ProcBtnUp
    'Creation date		: 22 May 2006
    'Purpose			: Function for setting 'Up' Path in Menu. 	 
    'Known Bugs			: None
    '*******************************************************************************
    Private Sub ProcBtnUp()
        Dim dsMenuPath As DataSet
        Dim strLinkPath, strMenuPath, strMnuType, strMnuDetl, strOldPath As String
        Try
            dsMenuPath = New DataSet
            ' The first argument joins the screen id, the user id and the current time of day into
            ' one string. The next three arguments are the menu id from position 1, the user and
            ' the job role.
            dsMenuPath = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            ' Only the number of tables is checked. If table 0 has no rows, Rows(0) throws and the
            ' Catch below passes that exception to the caller.
            If dsMenuPath.Tables.Count > 0 Then
                With dsMenuPath.Tables(0).Rows(0)
                    ' The field is overwritten with the returned row's
                    ' MId|ScrId|MenuPath|AccessRights so that FnRetPageHdnVal can read the target
                    ' menu's values. It is put back at the end of the With block. Without that
                    ' restore, the screen id used for the per-screen session keys in
                    ' AsgnEntColintoStorage and AsgnDsfldsintoSession would point at the other
                    ' menu.
                    strOldPath = HdnPageQryStrVal.Value
                    HdnPageQryStrVal.Value = FnChkDBNull(.Item("MId"), "String").ToString.Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("ScrId"), "String").ToString.Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("MenuPath"), "String").ToString.Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("AccessRights"), "String").ToString.Trim

                    strLinkPath = FnChkDBNull(.Item("link"), "String").ToString.Trim
                    strMnuType = FnChkDBNull(.Item("MnuType"), "String").ToString.Trim

                    ' Type "M" links are used as they are, while every other type gets the four
                    ' values added as a query string. Example: MId 12, ScrId S5, MenuPath Ledger,
                    ' AccessRights RW and link x.aspx give x.aspx?ACR=RW&MID=12&SCR=S5&MPT=Ledger.
                    If strMnuType = "M" Then
                        strMnuDetl = strLinkPath
                    Else
                        strMnuDetl = strLinkPath + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                    End If

                    HdnPageQryStrVal.Value = strOldPath
                End With

                Dim strScript As String
                ' The URL goes inside a single-quoted JavaScript string, and the startup script
                ' calls FnLinkUp with it when the page loads in the browser.
                strScript = "<SCRIPT language='javascript'>FnLinkUp('" + strMnuDetl + "')</SCRIPT>"

                ' RegisterStartupScript keeps only the first script added under a given key, so a
                ' second call with "UpMenu" in the same request adds nothing.
                RegisterStartupScript("UpMenu", strScript)
            End If
        Catch Ex As Exception
            Throw
        End Try
    End Sub

    '*******************************************************************************
    'Procedure Name		: ProcBtnClose
    'Creation date		: 22 May 2006
    'Purpose			: Function for setting Button Click Close in Menu. 
    'Known Bugs			: None
    '*******************************************************************************
    Private Sub ProcBtnClose()
        Dim dsMenuPath As DataSet
        Dim strLinkPath, strMenuPath, strMnuType, strMnuDetl, strOldPath As String
        Try
            dsMenuPath = New DataSet
            ' This follows the same steps as ProcBtnUp, but the menu row comes from
            ' FnGetTopMenuDetl. The script is registered under "CloseMenu" and still calls
            ' FnLinkUp.
            dsMenuPath = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            If dsMenuPath.Tables.Count > 0 Then
                With dsMenuPath.Tables(0).Rows(0)
                    ' The saved value is written back once the link is built, so later reads of
                    ' positions 1 to 4 see the current screen again.
                    strOldPath = HdnPageQryStrVal.Value
                    HdnPageQryStrVal.Value = FnChkDBNull(.Item("MId"), "String").ToString.Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("ScrId"), "String").ToString.Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("MenuPath"), "String").ToString.Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("AccessRights"), "String").ToString.Trim

                    strLinkPath = FnChkDBNull(.Item("link"), "String").ToString.Trim
                    strMnuType = FnChkDBNull(.Item("MnuType"), "String").ToString.Trim

                    If strMnuType = "M" Then
                        strMnuDetl = strLinkPath
                    Else
                        strMnuDetl = strLinkPath + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                    End If

                    HdnPageQryStrVal.Value = strOldPath
                End With
                Dim strScript As String
                strScript = "<SCRIPT language='javascript'>FnLinkUp('" + strMnuDetl + "')</SCRIPT>"

                ' The key differs from the Up handler's, so both scripts could be registered in
                ' one request without one hiding the other.
                RegisterStartupScript("CloseMenu", strScript)
            End If
        Catch Ex As Exception
            Throw
        End Try
    End Sub

#End Region

#Region "Entitlements Variable Defined and checked"

    ''' <summary>
    ''' ColnEntVar is stored in Session under the screen id followed by "EntColl", so each screen
    ''' keeps its own set. Session.Add replaces an existing key, just as the indexer does, so both
    ''' branches end in the same state.
    ''' </summary>
    Private Sub AsgnEntColintoStorage()
        Try
            Dim strScrId As String
            strScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(strScrId & "EntColl") Is Nothing Then
                Session.Add(strScrId & "EntColl", ColnEntVar)
            Else
                Session(strScrId & "EntColl") = ColnEntVar
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' The set is read back for the current screen id. When none is stored, procInitEntVar rebuilds
    ''' it from Session and HdnPageQryStrVal, but the rebuilt set is not saved here;
    ''' AsgnEntColintoStorage has to be called to keep it.
    ''' </summary>
    Private Sub GetEntColFrmStorage()
        Try
            Dim strScrId As String
            strScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not (Session(strScrId & "EntColl") Is Nothing) Then
                ' The stored object must be the Collection array saved by AsgnEntColintoStorage.
                ' Any other type under this key makes CType throw an InvalidCastException.
                ColnEntVar = CType(Session(strScrId & "EntColl"), Collection())
            Else
                procInitEntVar()
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

#Region "Dataset values set and retrieved for Grid filling and operation."
    ''' <summary>
    ''' Uses the same per-screen scheme as the entitlement set, keeping dsFlds under the screen id
    ''' followed by "Dsflds".
    ''' </summary>
    Private Sub AsgnDsfldsintoSession()
        Try
            Dim strScrId As String
            strScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If (Session(strScrId & "Dsflds") Is Nothing) Then
                Session.Add(strScrId & "Dsflds", dsFlds)
            Else
                Session(strScrId & "Dsflds") = dsFlds
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' When nothing is stored, dsFlds keeps the value it already had. ProcPrintAction reads dsFlds,
    ''' so that path depends on a DataSet having been found here or set some other way.
    ''' </summary>
    Private Sub GetDsfldsFrmSession()
        Try
            Dim strScrId As String
            strScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not (Session(strScrId & "Dsflds") Is Nothing) Then
                dsFlds = CType(Session(strScrId & "Dsflds"), DataSet)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub


#End Region

#Region "Common sessions refereshed and assigned the entitivariables to the components"
    Private Sub ProcRefreshSessions()
        Try
            ' The branch default language is used only when the browser language entry is Nothing.
            ' An empty string stored there still takes precedence.
            If Not IsNothing(Session("evUsrBrwLang")) Then
                strlang = Session("evUsrBrwLang")
            Else
                strlang = Session("evBrDefLangId")
            End If
            tdBusDt.InnerText = Session("evBusnsDt")
            ' The session business date is shown next to the server's own current date, and the
            ' two can differ.
            sbDatePnl.InnerText = Now.Date

            FnRecModifyStatus(False)

        Catch Ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' The menu id and screen id are copied from positions 1 and 2 of HdnPageQryStrVal, and the
    ''' menu path comes from position 3. The &amp; operator turns a missing session entry into an
    ''' empty string, so a missing bank name yields "-" followed by the branch name.
    ''' </summary>
    Private Sub ProcAsgnEntValues()
        Try
            HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")
            LBLCmpName.Text = Session("evCmpName")
            tdPrdDesc.InnerText = Session("evPrdDesc")
            ' With user U1 and job role R2 the panel shows U1[R2].
            sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"
        Catch Ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region "XML tag related routines."
    ''' <summary>
    ''' Each action procedure below follows one pattern. The Fn call's result is compared with the
    ''' string "-1". Any other value shows ToolTxt's trimmed text through FnShowMsgPage with False
    ''' and stops. "-1" leads to the success steps and FnShowMsgPage with a fixed code and True.
    ''' </summary>
    Private Sub ProcDraftAction()
        Try
            Dim drsp As Object
            drsp = FnSaveValues()
            ' drsp is declared as Object, so this <> is resolved at run time against the string
            ' "-1".
            If drsp <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            Else
                FnRetriveFromDs()
                'This function will retrieve the xml attribute values for all the controls.
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ' Both clear flags are set True here, as in the approval, reject and confirm
                ' actions, while the history, draft-fetch and unauthorised fetches set them False.
                ' ViewState carries these flags across postbacks.
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                ' HdnErrMsgTxt is set to "-1", the same value the Fn calls return on success,
                ' before the message code is passed on.
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("F", True)
            End If
        Catch Ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The history fetch keeps the loaded values on screen with both clear flags False, passes
    ''' False, True to FnShowNonKeyFlds, enables the buttons and moves focus to txtGetIt.
    ''' </summary>
    Private Sub ProcGetHistoryAction()
        Try
            Dim drsp As Object
            drsp = FnGetHistoryValues()
            If drsp <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            Else
                'This function will retrieve the xml attribute values for all the controls.
                FnRetriveFromDs()
                ' ToolTxt is put in front with "#" as a separator, so the newest entry comes
                ' first. ToolTxt SAVE and an existing GET give SAVE#GET.
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(False, True)
                FnEnableBtnCtls(True)
                SetFocus("txtGetIt")
            End If
        Catch Ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The draft fetch matches the history fetch except that it passes True, True to
    ''' FnShowNonKeyFlds and sets no focus.
    ''' </summary>
    Private Sub ProcGetDraftAction()
        Try
            Dim drsp As Object
            drsp = FnGetDraftValues()
            If drsp <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            Else
                FnRetriveFromDs()
                'This function will retrieve the xml attribute values for all the controls.
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)

            End If
        Catch Ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The unauthorised fetch passes False, False to FnShowNonKeyFlds and also calls
    ''' FnEnableKeyCtls and FnEnableSubKeyCtls with False before enabling the buttons.
    ''' </summary>
    Private Sub ProcGetUnauthorised()
        Try
            Dim drsp As Object
            drsp = FnGetUnauthorised()
            If drsp <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            Else
                FnRetriveFromDs()
                'This function will retrieve the xml attribute values for all the controls.
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(False, False)
                'Disable the controls and enable the Get button and 
                'call the Function for enabling and disabling the Butons based on operation and possible operations.
                FnEnableKeyCtls(False)
                ' The key controls are switched first and the sub-key controls second, then
                ' FnEnableBtnCtls(True) runs last.
                FnEnableSubKeyCtls(False)
                FnEnableBtnCtls(True)
                SetFocus("txtGetIt")
            End If
        Catch Ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Approval, reject and confirm all call FnSaveValues, as the draft action does. Only the code
    ''' passed to FnShowMsgPage on success differs: "AP", "R" or "CN". FnSaveValues takes no
    ''' arguments, so which action is carried out cannot come from this call.
    ''' </summary>
    Private Sub ProcApprovalAction()
        Try
            Dim drsp As Object
            drsp = FnSaveValues()
            If drsp <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                ' The code "AP" is passed on as it is.
                FnShowMsgPage("AP", True)
            End If
        Catch Ex As Exception
            Throw
        End Try
    End Sub


    Private Sub ProcRejectAction()
        Try
            Dim drsp As Object
            drsp = FnSaveValues()
            If drsp <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                ' The code "R" is passed on as it is.
                FnShowMsgPage("R", True)
            End If
        Catch Ex As Exception
            Throw
        End Try
    End Sub

    Private Sub ProcConfirmAction()
        Try
            Dim drsp As Object
            drsp = FnSaveValues()
            If drsp <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                ' The code "CN" is passed on as it is.
                FnShowMsgPage("CN", True)
            End If
        Catch Ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' On success, execute does not call FnRetriveFromDs, adds nothing to HdnDynTlBrChange and
    ''' leaves both ViewState flags unchanged. It only sets HdnErrMsgTxt and shows code "E".
    ''' </summary>
    Private Sub ProcExecuteAction()
        Try
            Dim drsp As Object
            drsp = FnExecuteValues()
            If drsp <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            Else
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("E", True)
            End If
        Catch Ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' On success, the URL column of the first row of dsFlds' TBLCONTROLDEF table is passed to
    ''' ProcGenerateRpt, and focus then moves to the first control.
    ''' </summary>
    Private Sub ProcPrintAction()
        Try
            Dim drsp As Object, drCtl As DataRow
            drsp = FnPrintValues()
            If drsp <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            Else
                ' If dsFlds is Nothing or TBLCONTROLDEF has no rows, this line throws, and the
                ' Catch passes the exception to the caller.
                drCtl = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                ProcGenerateRpt(drCtl("URL"))
                drCtl = Nothing
                FnFocusToFirstCtl()
            End If
        Catch Ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Delete reloads the controls and adds to the toolbar history but does not touch the ViewState
    ''' clear flags, so whatever an earlier request set still applies.
    ''' </summary>
    Private Sub ProcDeleteAction()
        Try
            Dim drsp As Object
            drsp = FnDeleteValues()
            If drsp <> "-1" Then
                'If the value is not equal to "-1" , then error come from business layer.
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            Else
                'This function will retrieve the xml attribute values for all the controls.
                FnRetriveFromDs()
                ' Same toolbar-history step as the other actions: ToolTxt comes first, followed by
                ' "#".
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                HdnErrMsgTxt.Value = "-1"
                ' The code "D" is shown with True after HdnErrMsgTxt is set to "-1".
                FnShowMsgPage("D", True)
            End If
        Catch Ex As Exception
            Throw
        End Try

    End Sub
#End Region



End Class
End Namespace
