#Region " Imports "
Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.WebControls
#End Region

Namespace WELNONO
Partial Public Class UL_IBTMiscTran_View
    Inherits System.Web.UI.Page

#Region " Global Variables Declaration ( For aspl ) "

#End Region

#Region " Own Code Init-Variable "
#End Region

#Region " Own Code Handling Procedures "

#Region "Initialising Entity Variables"
    ''' <summary>
    ''' Builds, stores and restores the per-screen context of a partial ASP.NET page and runs its
    ''' toolbar actions. The context is a 24-slot array of small keyed collections, filled from
    ''' Session, from parts of the hidden query-string field and from constants; it is kept in
    ''' Session together with the field-definition dataset, under keys prefixed by the screen id.
    ''' Each action handler calls one data function and treats the string "-1" as success. On
    ''' success it refreshes controls, records the toolbar text, sets ViewState clear flags and
    ''' shows an operation message; on failure it shows the trimmed toolbar text. Navigation
    ''' handlers build a target link from a menu row and emit a client script. Every method rethrows
    ''' any exception it catches with its stack intact.
    ''' </summary>
    Private Sub procInitEntVar()
        Try
            ' ReDim with upper bound 23 gives 24 slots, indexes 0 to 23. Every slot is filled
            ' below, so code that reads any index finds a collection rather than Nothing, as long
            ' as this method completes.
            ReDim ColnEntVar(23)
            '  User Id - Type your user code here
            ColnEntVar(0) = New Collection
            ' Each slot holds two entries keyed "INNERTEXT" (the value) and "NAME" (the variable
            ' name). Collection.Add throws on a duplicate key, so each key may be added only once
            ' per collection. A Session item that is absent is added as Nothing.
            ColnEntVar(0).Add(Session("evUsrId"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(0).Add("evUsrId", "NAME", Nothing, Nothing)

            '  User Job Role - Type your user code here
            ColnEntVar(1) = New Collection
            ColnEntVar(1).Add(Session("evJobRole"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(1).Add("evJobRole", "NAME", Nothing, Nothing)

            '  Login Date - Type your user code here
            ColnEntVar(2) = New Collection
            ColnEntVar(2).Add(Session("evLogDt"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(2).Add("evLogDt", "NAME", Nothing, Nothing)

            '  Login Time - Type your user code here
            ColnEntVar(3) = New Collection
            ColnEntVar(3).Add(Session("evLogTime"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(3).Add("evLogTime", "NAME", Nothing, Nothing)

            '  Menu Id - Type your user code here
            ColnEntVar(4) = New Collection
            ' This value comes from the hidden query-string field rather than from Session, so it
            ' reflects the menu context posted with this request.
            ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ModuleId), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(4).Add("evMnuId", "NAME", Nothing, Nothing)

            '  Screen Id - Type your user code here
            ColnEntVar(5) = New Collection
            ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ScreenId), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(5).Add("evScrId", "NAME", Nothing, Nothing)

            '  OPRTN_TAG - Type your user code here
            ColnEntVar(6) = New Collection
            ' The operation tag starts as the fixed "Z". The slots initialised to "" here and
            ' below carry no value until other code sets their INNERTEXT entry.
            ColnEntVar(6).Add("Z", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(6).Add("evOprtnTag", "NAME", Nothing, Nothing)

            '  CON_TAG - Type your user code here
            ColnEntVar(7) = New Collection
            ColnEntVar(7).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(7).Add("evRecStatus", "NAME", Nothing, Nothing)

            '  Task Name - Type your user code here
            ColnEntVar(8) = New Collection
            ColnEntVar(8).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(8).Add("evTaskName", "NAME", Nothing, Nothing)

            '  Branch Id - Type your user code here
            ColnEntVar(9) = New Collection
            ColnEntVar(9).Add(Session("evBrId"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(9).Add("evBrId", "NAME", Nothing, Nothing)

            '  Branch Name - Type your user code here
            ColnEntVar(10) = New Collection
            ColnEntVar(10).Add(Session("evBrName"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(10).Add("evBrName", "NAME", Nothing, Nothing)

            '  Branch Business Date - Type your user code here
            ColnEntVar(11) = New Collection
            ColnEntVar(11).Add(Session("evBusnsDt"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(11).Add("evBusnsDt", "NAME", Nothing, Nothing)

            '  Branch Currency Id - Type your user code here
            ColnEntVar(12) = New Collection
            ColnEntVar(12).Add(Session("evBrCyId"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(12).Add("evBrCyId", "NAME", Nothing, Nothing)

            '  Default Language ID - Type your user code here
            ColnEntVar(13) = New Collection
            ColnEntVar(13).Add(Session("evBrDefLangId"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(13).Add("evBrDefLangId", "NAME", Nothing, Nothing)

            '  Access Rights - Type your user code here
            ColnEntVar(14) = New Collection
            ColnEntVar(14).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ACR), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(14).Add("evAccessRights", "NAME", Nothing, Nothing)

            '  Date Time - Type your user code here
            ColnEntVar(15) = New Collection
            ColnEntVar(15).Add(Session("evDateTime"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(15).Add("evDateTime", "NAME", Nothing, Nothing)

            '  User Browser Default Language - Type your user code here
            ColnEntVar(16) = New Collection
            ColnEntVar(16).Add(Session("evUsrBrwLang"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(16).Add("evUsrBrwLang", "NAME", Nothing, Nothing)

            '  Generated Unique Id - Type your user code here
            ColnEntVar(17) = New Collection
            ' The ASP.NET session identifier is used as this slot's value, so it stays the same
            ' for every request in the same session.
            ColnEntVar(17).Add(Session.SessionID, "INNERTEXT", Nothing, Nothing)
            ColnEntVar(17).Add("evGenUniqueID", "NAME", Nothing, Nothing)

            '  SplVariable - Type your user code here
            ColnEntVar(18) = New Collection
            ColnEntVar(18).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(18).Add("evOMSplValue", "NAME", Nothing, Nothing)

            '  OM Authentication- Type your user code here
            ColnEntVar(19) = New Collection
            ColnEntVar(19).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(19).Add("evOMSessionValue", "NAME", Nothing, Nothing)

            '  Company Name
            ColnEntVar(20) = New Collection
            ColnEntVar(20).Add(Session("evCmpName"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(20).Add("evCmpName", "NAME", Nothing, Nothing)

            '  REC_MODIFIED_STATUS - Type your user code here
            ColnEntVar(21) = New Collection
            ColnEntVar(21).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(21).Add("evRecModifiedStatus", "NAME", Nothing, Nothing)

            '  MODIFIED_BY - Type your user code here
            ColnEntVar(22) = New Collection
            ColnEntVar(22).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(22).Add("evModifiedBy", "NAME", Nothing, Nothing)

            '  MODIFIED_DATE - Type your user code here
            ColnEntVar(23) = New Collection
            ColnEntVar(23).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(23).Add("evModifiedDate", "NAME", Nothing, Nothing)

        Catch
            ' A bare Throw rethrows the original exception with its stack trace, so callers see
            ' where the collection build failed.
            Throw
        End Try
    End Sub
#End Region

#Region "User Defined Procedures"

#Region " ProcBtnUp "
    Private Sub ProcBtnUp()
        Try
            Dim dsUpMnu As New DataSet
            Dim sLnk As String
            Dim StrUpLnk As String
            Dim StrMnuTyp As String
            Dim StrUpMnu As String
            Dim StrOldQryStr As String
            ' The first argument joins the screen id, the user id and the current time-of-day
            ' string, so it differs on each call. The remaining arguments pass the module id, user
            ' id and job role used to look up the parent menu.
            dsUpMnu = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ScreenId) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ModuleId), CStr(Session("evUsrId")), CStr(Session("evJobRole")))
            ' When no table comes back, no link is built and no script is registered, so the Up
            ' button has no effect.
            If dsUpMnu.Tables.Count > 0 Then
                ' Only the first row of the first table is read, and the code indexes it directly,
                ' so the returned table must contain at least one row.
                With dsUpMnu.Tables(0).Rows(0)
                    ' The hidden field is overwritten with the target menu's pipe-separated values
                    ' so that the FnRetPageHdnVal calls below read the target's ids and rights
                    ' instead of the current page's. The original value is kept here so it can be
                    ' put back.
                    StrOldQryStr = HdnPageQryStrVal.Value
                    HdnPageQryStrVal.Value = CStr(FnChkDBNull(.Item("MId"), "String")).Trim + "|"
                    HdnPageQryStrVal.Value += CStr(FnChkDBNull(.Item("ScrId"), "String")).Trim + "|"
                    HdnPageQryStrVal.Value += CStr(FnChkDBNull(.Item("MenuPath"), "String")).Trim + "|"
                    HdnPageQryStrVal.Value += CStr(FnChkDBNull(.Item("AccessRights"), "String")).Trim
                    sLnk = CStr(FnChkDBNull(.Item("link"), "String")).Trim
                    StrMnuTyp = CStr(FnChkDBNull(.Item("MnuType"), "String")).Trim
                    ' For menu type "M" the stored link is used unchanged. For any other type,
                    ' four query parameters (ACR, MID, SCR and MPT) are appended, so a link
                    ' "X.aspx" becomes "X.aspx?ACR=…&MID=…&SCR=…&MPT=…".
                    If StrMnuTyp = "M" Then
                        StrUpLnk = sLnk
                    Else
                        StrUpLnk = sLnk & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ACR) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ModuleId) _
                       & "&SCR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ScreenId) & "&MPT=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.MenuPosition)
                    End If
                    ' The original hidden value must be restored before leaving the With block.
                    ' Without this step, later code on this page would read the target menu's ids
                    ' and access rights as its own.
                    HdnPageQryStrVal.Value = StrOldQryStr
                End With
                ' The link is placed inside a single-quoted JavaScript string passed to the client
                ' function FnLinkUp, which runs when the page loads.
                StrUpMnu = "<SCRIPT language='javascript'>FnLinkUp('" & StrUpLnk & "')</SCRIPT>"
                ' RegisterStartupScript emits one script per key per request, so the key "UpMenu"
                ' keeps a second registration in the same request from being added.
                RegisterStartupScript("UpMenu", StrUpMnu)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region " ProcBtnClose "
    Private Sub ProcBtnClose()
        Try
            Dim dsUpMnu As New DataSet
            Dim sLnk As String
            Dim StrUpLnk As String
            Dim StrMnuTyp As String
            Dim StrUpMnu As String
            Dim StrOldQryStr As String
            ' This works like ProcBtnUp, but it asks FnGetTopMenuDetl for the top-level menu,
            ' using the same time-stamped first argument.
            dsUpMnu = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ScreenId) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ModuleId), CStr(Session("evUsrId")), CStr(Session("evJobRole")))
            If dsUpMnu.Tables.Count > 0 Then
                ' The same temporary swap of the hidden query-string field applies here: set it to
                ' the target values, derive the link, then restore the original.
                With dsUpMnu.Tables(0).Rows(0)
                    StrOldQryStr = HdnPageQryStrVal.Value
                    HdnPageQryStrVal.Value = CStr(FnChkDBNull(.Item("MId"), "String")).Trim + "|"
                    HdnPageQryStrVal.Value += CStr(FnChkDBNull(.Item("ScrId"), "String")).Trim + "|"
                    HdnPageQryStrVal.Value += CStr(FnChkDBNull(.Item("MenuPath"), "String")).Trim + "|"
                    HdnPageQryStrVal.Value += CStr(FnChkDBNull(.Item("AccessRights"), "String")).Trim
                    sLnk = CStr(FnChkDBNull(.Item("link"), "String")).Trim
                    StrMnuTyp = CStr(FnChkDBNull(.Item("MnuType"), "String")).Trim
                    If StrMnuTyp = "M" Then
                        StrUpLnk = sLnk
                    Else
                        StrUpLnk = sLnk & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ACR) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ModuleId) _
                       & "&SCR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ScreenId) & "&MPT=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.MenuPosition)
                    End If
                    ' This restores the current page's query-string context so the rest of the
                    ' request is unaffected by the link building.
                    HdnPageQryStrVal.Value = StrOldQryStr
                End With
                StrUpMnu = "<SCRIPT language='javascript'>FnLinkUp('" & StrUpLnk & "')</SCRIPT>"
                ' A separate key, "CloseMenu", lets this script and the Up script be registered
                ' independently in the same response.
                RegisterStartupScript("CloseMenu", StrUpMnu)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region " AsgnEntColintoStorage "
    Private Sub AsgnEntColintoStorage()
        Try
            ' The screen id prefixes the Session key, so each screen keeps its own entity array.
            ' Two screens open in one session therefore do not overwrite each other's context.
            Dim StrEWSCRID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ScreenId)
            ' Both branches leave ColnEntVar stored under the key: Add is used when the key is
            ' absent, and assignment when it already exists.
            If Session(StrEWSCRID + "EntColl") Is Nothing Then
                Session.Add(StrEWSCRID + "EntColl", ColnEntVar)
            Else
                Session(StrEWSCRID + "EntColl") = ColnEntVar
            End If
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region " GetEntColFrmStorage "
    Private Sub GetEntColFrmStorage()
        Try
            Dim StrEWSCRID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ScreenId)
            ' If the Session item is missing, the array is rebuilt from scratch rather than left
            ' empty. After this method, ColnEntVar always holds the 24-slot structure.
            If Not Session(StrEWSCRID + "EntColl") Is Nothing Then
                ColnEntVar = Session(StrEWSCRID + "EntColl")
            Else
                procInitEntVar()
            End If
        Catch
            Throw
        End Try

    End Sub
#End Region

#Region " AsgnDsfldsintoSession "
    Private Sub AsgnDsfldsintoSession()
        Try
            ' This uses the same screen-id prefix as the entity array, with the suffix "Dsflds",
            ' to store the field-definition dataset per screen.
            Dim StrEWSCRID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ScreenId)
            If Session(StrEWSCRID + "Dsflds") Is Nothing Then
                Session.Add(StrEWSCRID + "Dsflds", dsFlds)
            Else
                Session(StrEWSCRID + "Dsflds") = dsFlds
            End If
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region " GetDsfldsFrmSession "
    Private Sub GetDsfldsFrmSession()
        Try
            Dim StrEWSCRID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ScreenId)
            ' Unlike the entity array, there is no fallback here. When the Session item is absent,
            ' dsFlds keeps whatever it held before, which may be Nothing, so later reads such as
            ' the print path's TBLCONTROLDEF lookup depend on it having been stored earlier.
            If Not Session(StrEWSCRID + "Dsflds") Is Nothing Then
                dsFlds = Session(StrEWSCRID + "Dsflds")
            End If
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region " ProcRefreshSessions "
    Private Sub ProcRefreshSessions()
        Try
            ' The browser language from Session takes precedence. The branch default language is
            ' used only when no browser language is stored.
            If Not IsNothing(Session("evUsrBrwLang")) Then
                strlang = CStr(Session("evUsrBrwLang"))
            Else
                strlang = CStr(Session("evBrDefLangId"))
            End If
            tdBusDt.InnerText = CStr(Session("evBusnsDt"))
            ' The status panel shows the server's current date converted with CStr, so its format
            ' follows the server's culture rather than the branch business date shown above.
            sbDatePnl.InnerText = CStr(Now.Date())
            FnRecModifyStatus(False)
            ' The SCRTYP query value is read on every refresh. It is Nothing when the parameter is
            ' absent from the URL.
            StrScrType = Request.QueryString("SCRTYP")
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region " ProcAsgnEntValues "
    Private Sub ProcAsgnEntValues()
        Try
            ' The menu and screen ids are copied into their own hidden fields, while the menu
            ' position appears as the visible menu path.
            HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ModuleId)
            HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ScreenId)
            tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.MenuPosition)
            ' The header joins the bank name and the branch name with "-". An absent Session item
            ' contributes an empty string to the joined text.
            tdBankName.InnerText = CStr(Session("evBnkName") & "-" & Session("evBrName"))
            LBLCmpName.Text = CStr(Session("evCmpName"))
            tdPrdDesc.InnerText = CStr(Session("evPrdDesc"))
            ' The user panel shows the user id followed by the job role in brackets, for example
            ' "U1[TELLER]".
            sbUsrPnl.InnerText = CStr(Session("evUsrId") & "[" & Session("evJobRole") & "]")
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region " ProcDraftAction : Supports the Save For Future Operations "
    Private Sub ProcDraftAction()
        Try
            Dim strReturn As Object
            Dim StrToolBrText As String
            ' FnSaveValues returns an Object that is compared with the string "-1"; any other
            ' value counts as failure.
            strReturn = FnSaveValues()
            If strReturn <> "-1" Then
                ' On failure, the trimmed toolbar text is passed with False, and no controls are
                ' refreshed or cleared.
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            Else
                ' Controls are reloaded from the dataset before the toolbar history is updated and
                ' the fields are flagged for clearing.
                FnRetriveFromDs()
                '---------------- Related to the Dynamic Toolbar.. --------------
                StrToolBrText = ToolTxt.Value
                ' The current toolbar text is prepended with "#", so the history grows
                ' newest-first: with ToolTxt "S" and a previous value "A#", the result is "S#A#".
                HdnDynTlBrChange.Value = StrToolBrText + "#" + HdnDynTlBrChange.Value
                '---------------- End Dynamic Toolbar Related.. --------------
                Me.ViewState("ClrKeyFlds") = True
                Me.ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                ' HdnErrMsgTxt is set to "-1" and the message code "F" is shown with True for
                ' success.
                FnShowMsgPage("F", True)
            End If
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region " ProcGetHistoryAction : Supports the Get History Details Opertor "
    Private Sub ProcGetHistoryAction()
        Try
            Dim strReturn As Object
            Dim StrToolBrText As String
            ' A successful history fetch keeps the loaded values: both clear flags are False,
            ' unlike the save paths.
            strReturn = FnGetHistoryValues()
            If strReturn <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                '---------------- Related to the Dynamic Toolbar.. --------------
                StrToolBrText = ToolTxt.Value
                HdnDynTlBrChange.Value = StrToolBrText + "#" + HdnDynTlBrChange.Value
                '---------------- End Dynamic Toolbar Related.. --------------
                Me.ViewState("ClrKeyFlds") = False
                Me.ViewState("ClrNonKeyFlds") = False
                ' The non-key fields are shown with the arguments (False, True), the buttons are
                ' enabled, and focus moves to txtGetIt.
                FnShowNonKeyFlds(False, True)
                FnEnableBtnCtls(True)
                SetFocus("txtGetIt")
            End If
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region " ProcGetDraftAction : Supports the Get Future Operation Details Operator "
    Private Sub ProcGetDraftAction()
        Try
            Dim strReturn As Object
            Dim StrToolBrText As String
            ' This follows the history path, but FnShowNonKeyFlds is called with (True, True), and
            ' focus is not moved.
            strReturn = FnGetDraftValues()
            If strReturn <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            Else
                FnRetriveFromDs()
                '---------------- Related to the Dynamic Toolbar.. --------------
                StrToolBrText = ToolTxt.Value
                HdnDynTlBrChange.Value = StrToolBrText + "#" + HdnDynTlBrChange.Value
                '---------------- End Dynamic Toolbar Related.. --------------
                Me.ViewState("ClrKeyFlds") = False
                Me.ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
            End If
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region " procedure to Retrieve the un-authorised record "
    Private Sub ProcGetUnauthorised()
        Try
            Dim strReturn As Object
            Dim StrToolBrText As String
            ' The pattern matches the other fetches, except that key and sub-key controls are
            ' passed False for enabling while the buttons are enabled.
            strReturn = FnGetUnauthorised()
            If strReturn <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                '---------------- Related to the Dynamic Toolbar.. --------------
                StrToolBrText = ToolTxt.Value
                HdnDynTlBrChange.Value = StrToolBrText + "#" + HdnDynTlBrChange.Value
                '---------------- End Dynamic Toolbar Related.. --------------
                Me.ViewState("ClrKeyFlds") = False
                Me.ViewState("ClrNonKeyFlds") = False
                ' Both arguments here are False, which differs from the history fetch (False,
                ' True) and the draft fetch (True, True).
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
#End Region
#Region " ProcApproveAction "
    Private Sub ProcApprovalAction()
        Try
            Dim strReturn As Object
            Dim StrToolBrText As String
            ' FnSaveValues takes no argument, so whatever it performs is decided by state it reads
            ' itself. Approve, Reject and Confirm differ here only in the message code they show.
            strReturn = FnSaveValues()
            If strReturn <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                '---------------- Related to the Dynamic Toolbar.. --------------
                StrToolBrText = ToolTxt.Value
                HdnDynTlBrChange.Value = StrToolBrText + "#" + HdnDynTlBrChange.Value
                '---------------- End Dynamic Toolbar Related.. --------------
                Me.ViewState("ClrKeyFlds") = True
                Me.ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                ' "AP" is the success message code for approval. Like save for later, this path
                ' clears key and non-key fields and sets HdnErrMsgTxt to "-1".
                FnShowMsgPage("AP", True)
            End If
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region " ProcReject "
    Private Sub ProcRejectAction()
        Try
            Dim strReturn As Object
            Dim StrToolBrText As String
            strReturn = FnSaveValues()
            If strReturn <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                '---------------- Related to the Dynamic Toolbar.. --------------
                StrToolBrText = ToolTxt.Value
                HdnDynTlBrChange.Value = StrToolBrText + "#" + HdnDynTlBrChange.Value
                '---------------- End Dynamic Toolbar Related.. --------------
                Me.ViewState("ClrKeyFlds") = True
                Me.ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                ' "R" is the success code for reject. The flags and the error field are handled
                ' exactly as in the approval path.
                FnShowMsgPage("R", True)
            End If
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region " ProcConfirm "
    Private Sub ProcConfirmAction()
        Try
            Dim strReturn As Object
            Dim StrToolBrText As String
            strReturn = FnSaveValues()
            If strReturn <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                '---------------- Related to the Dynamic Toolbar.. --------------
                StrToolBrText = ToolTxt.Value
                HdnDynTlBrChange.Value = StrToolBrText + "#" + HdnDynTlBrChange.Value
                '---------------- End Dynamic Toolbar Related.. --------------
                Me.ViewState("ClrKeyFlds") = True
                Me.ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                ' "CN" is the success code for confirm. The flags and the error field are handled
                ' exactly as in the approval path.
                FnShowMsgPage("CN", True)
            End If
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region " ProcExecuteAction : Supports the Execute Opertor "

    Private Sub ProcExecuteAction()
        Try
            Dim strReturn As Object
            ' The execute path skips the dataset refresh, the toolbar history update and the
            ' ViewState clear flags. On success it only sets the error field and shows code "E".
            strReturn = FnExecuteValues()
            If strReturn <> "-1" Then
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

#Region " ProcPrintAction : Supports the Print Operator "


    Private Sub ProcPrintAction()
        Try
            Dim strReturn As Object
            strReturn = FnPrintValues()
            If strReturn <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                Dim DrCntDef As DataRow
                ' The report URL is taken from the first row of the TBLCONTROLDEF table in dsFlds.
                ' That table must exist and contain at least one row, so dsFlds must already hold
                ' it from session or an earlier load.
                DrCntDef = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                ProcGenerateRpt(CStr(DrCntDef.Item("URL")))
                DrCntDef = Nothing

                ' After the report is generated, focus returns to the first control. The fields
                ' are not cleared and the toolbar history is not updated.
                FnFocusToFirstCtl()
            End If

        Catch
            Throw
        End Try
    End Sub
#End Region

#Region " ProcDeleteAction : Supports the Delete Opertor "
    Private Sub ProcDeleteAction()
        Try
            Dim strReturn As Object
            Dim StrToolBrText As String
            ' On success, the delete path refreshes from the dataset and records the toolbar text
            ' like the save paths. It does not set the ViewState clear flags.
            strReturn = FnDeleteValues()
            If strReturn <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                '---------- for enabling the dynamic toolbar's enabling 
                StrToolBrText = ToolTxt.Value
                HdnDynTlBrChange.Value = StrToolBrText + "#" + HdnDynTlBrChange.Value
                '---------- end..
                HdnErrMsgTxt.Value = "-1"
                ' "D" is the success message code for delete, shown after HdnErrMsgTxt is set to
                ' "-1".
                FnShowMsgPage("D", True)
            End If
        Catch
            Throw
        End Try
    End Sub
#End Region

#End Region

#End Region

End Class
End Namespace
