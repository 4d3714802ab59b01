Imports TTSelector
Imports TTDateWeb
Imports TTtext
Imports WELNONO.SharedCTRLS
Imports WELNONO.VIEWS.SP
Imports WELNONOFRW.FRW.TTSQLMgr
Imports WELNONO.ShrScreen.Revolving
Imports WELNONOFRW.FRW
Imports System.Web.UI.WebControls
Imports WELNONO.FAS.OM
Imports FRW = WELNONOFRW.FRW
Namespace WELNONO
Partial Public Class UL_EODLog_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs when the page unloads and drops every page-level reference, so none of the helper
    ''' objects, datasets or cached strings stay reachable from the page instance once the request
    ''' ends. The boolean child-page flag is reset to False rather than Nothing.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Unload
        Try
            ActionTag = Nothing
            objErr = Nothing
            objTdll = Nothing
            objUIFunctions = Nothing
            StrSeperator = Nothing
            strlang = Nothing
            dsXML = Nothing
            StrErrMsg = Nothing
            blnAllowOverride = Nothing
            StrRtnErrMsg = Nothing
            StrXmlCaption = Nothing
            StrDetXmlSchema = Nothing
            dsFlds = Nothing
            objAudTrl = Nothing
            objSecurity = Nothing
            ObjWELNONO = Nothing
            objXmlMsg = Nothing
            ObjOmMgr = Nothing
            ColnEntVar = Nothing
            objOMan = Nothing
            IsChildPage = Nothing
            blnHasChildPage = False
            StrOpenPageName = Nothing
            StrAddPageName = Nothing
        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            ' Builds a readable message from the VB Err object and the exception, and stores it in
            ' session for the error page to show. strlang may already be Nothing here, because it
            ' is cleared earlier in the Try block, so the message is built with whatever language
            ' value is left.
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            ' The redirect ends processing of this request, so nothing after the handler runs.
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the environment-variable array that the rest of the page shares. ReDim ColnEntVar(23)
    ''' gives 24 slots, indexes 0 to 23. Each slot is a Collection holding two items: the value
    ''' under key "INNERTEXT" and the variable's name under key "NAME". Values come from the
    ''' session, from the pipe-separated hidden field, from the constant "Z", or start as empty
    ''' strings to be filled later.
    ''' </summary>
    Private Sub procInitEntVar()
        Try

            '--- If new environment variables are going to be added, the index for the ColnEntVar should be increased
            '--- by the number of new variables added and the corresponding variable entries should be made in this
            '--- procedure
            '--- For eg, if 5 new variables are added then change the size of ColnEntVar to ColnEntVar(n+5), where n
            '--- is the old value
            ReDim ColnEntVar(23)
            ColnEntVar(0) = New Collection
            ColnEntVar(0).Add(Session("evUsrId"), "INNERTEXT")
            ColnEntVar(0).Add("evUsrId", "NAME")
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
            ' Position 1 of the hidden field is the menu id. Positions follow the order ProcBtnUp
            ' writes them: MId|ScrId|MenuPath|AccessRights, so 2 is the screen id, 3 the menu path
            ' and 4 the access rights.
            ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT")
            ColnEntVar(4).Add("evMnuId", "NAME")
            ColnEntVar(5) = New Collection
            ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT")
            ColnEntVar(5).Add("evScrId", "NAME")
            ColnEntVar(6) = New Collection
            ' The operation tag starts as the constant "Z". The empty entries below it are
            ' placeholders whose values are assigned elsewhere.
            ColnEntVar(6).Add("Z", "INNERTEXT")
            ColnEntVar(6).Add("evOprtnTag", "NAME")

            ColnEntVar(7) = New Collection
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

            '--- This must be here inorder to enable audit trail
            ColnEntVar(15) = New Collection
            ColnEntVar(15).Add(Session("evDateTime"), "INNERTEXT")
            ColnEntVar(15).Add("evDateTime", "NAME")
            ColnEntVar(16) = New Collection
            ColnEntVar(16).Add(Session("evUsrBrwLang"), "INNERTEXT")
            ColnEntVar(16).Add("evUsrBrwLang", "NAME")

            ColnEntVar(17) = New Collection
            ' The ASP.NET session id is used as the per-user unique identifier, so it stays the
            ' same for every request in one browser session.
            ColnEntVar(17).Add(Session.SessionID, "INNERTEXT")
            ColnEntVar(17).Add("evGenUniqueID", "NAME")
            ColnEntVar(18) = New Collection
            ColnEntVar(18).Add("", "INNERTEXT")
            ColnEntVar(18).Add("evOMSplValue", "NAME")
            ColnEntVar(19) = New Collection
            ColnEntVar(19).Add("", "INNERTEXT")
            ColnEntVar(19).Add("evOMSessionValue", "NAME")

            'Record modification start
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
        Catch ex As Exception
            ' Rethrows the exception unchanged, so the caller's handler decides how to report it.
            ' Every procedure here follows this pattern.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Navigates one menu level up. It asks the OM manager for the parent menu row. If one comes
    ''' back, it rewrites the hidden field to the parent's values and registers a startup script
    ''' that sends the browser there. If no row comes back, nothing is registered and the page stays
    ''' as it is.
    ''' </summary>
    Private Sub ProcBtnUp()
        Dim ObjDs As DataSet
        Dim DrUpDet As DataRow
        Dim strnavLink As String
        Dim strType As String, strUpLnk As String
        Dim StrRegStParams As String

        Try
            ObjDs = New DataSet
            ' The first argument is a request key made of the screen id, the user id and the
            ' current time of day. For example "SCR01" + "U1" + "10:15:30.1234567" gives
            ' "SCR01U110:15:30.1234567". The New DataSet above is replaced by the returned one.
            ObjDs = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            If ObjDs.Tables.Count > 0 AndAlso ObjDs.Tables(0).Rows.Count > 0 Then
                DrUpDet = ObjDs.Tables(0).Rows(0)
                ' The hidden field is rebuilt in the same four-part pipe order that procInitEntVar
                ' and ProcAsgnEntValues read. So from here on, FnRetPageHdnVal returns the parent
                ' menu's values.
                HdnPageQryStrVal.Value = FnChkDBNull(DrUpDet("MId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(DrUpDet("ScrId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(DrUpDet("MenuPath"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(DrUpDet("AccessRights"), "String").Trim
                strnavLink = FnChkDBNull(DrUpDet("link"), "String").Trim
                strType = FnChkDBNull(DrUpDet("MnuType"), "String").Trim
                ' A menu-type row ("M") links to its page as-is. Any other type gets the access
                ' rights, menu id, screen id and menu path appended as a query string.
                If strType = "M" Then
                    strUpLnk = strnavLink
                Else
                    ' The values are read back from the just-rewritten hidden field. For example,
                    ' link "page.aspx" with hidden value "M1|S2|Path|RW" gives
                    ' "page.aspx?ACR=RW&MID=M1&SCR=S2&MPT=Path".
                    strUpLnk = strnavLink & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) & "&SCR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "&MPT=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                End If
                DrUpDet = Nothing
                StrRegStParams = "<SCRIPT language='javascript'>FnLinkUp('" & strUpLnk & "')</SCRIPT>"
                ' The script key "UpMenu" differs from "CloseMenu", so each of the two navigation
                ' scripts can be registered on its own.
                RegisterStartupScript("UpMenu", StrRegStParams)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as ProcBtnUp, but it fetches the top-level menu row instead of the parent. The
    ''' browser is still sent through the client function FnLinkUp.
    ''' </summary>
    Private Sub ProcBtnClose()
        Dim ObjDs As DataSet
        Dim DrUpDet As DataRow
        Dim strnavLink As String
        Dim strType As String, strUpLnk As String
        Dim StrRegStParams As String
        Try
            ObjDs = New DataSet
            ObjDs = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            If ObjDs.Tables.Count > 0 AndAlso ObjDs.Tables(0).Rows.Count > 0 Then
                DrUpDet = ObjDs.Tables(0).Rows(0)
                HdnPageQryStrVal.Value = FnChkDBNull(DrUpDet("MId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(DrUpDet("ScrId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(DrUpDet("MenuPath"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(DrUpDet("AccessRights"), "String").Trim
                strnavLink = FnChkDBNull(DrUpDet("link"), "String").Trim
                strType = FnChkDBNull(DrUpDet("MnuType"), "String").Trim
                If strType = "M" Then
                    strUpLnk = strnavLink
                Else
                    strUpLnk = strnavLink & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) & "&SCR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "&MPT=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                End If
                DrUpDet = Nothing
                StrRegStParams = "<SCRIPT language='javascript'>FnLinkUp('" & strUpLnk & "')</SCRIPT>"
                RegisterStartupScript("CloseMenu", StrRegStParams)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Saves the environment-variable array in session under the screen id plus "EntColl". Each
    ''' screen id therefore keeps its own copy across postbacks. The hidden field must already hold
    ''' the right screen id, or the array is stored under another screen's key.
    ''' </summary>
    Private Sub AsgnEntColintoStorage()
        Try
            Dim StrKey As String
            StrKey = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            ' Add is used when the key is absent and the indexer when it is present. Either way,
            ' the session ends up holding the current ColnEntVar.
            If Session(StrKey + "EntColl") Is Nothing Then
                Session.Add(StrKey + "EntColl", ColnEntVar)
            Else
                Session(StrKey + "EntColl") = ColnEntVar
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Restores the array saved by AsgnEntColintoStorage. On a first visit, or after the session
    ''' has lost the entry, it rebuilds the array with procInitEntVar, so ColnEntVar is set after
    ''' this call in either case.
    ''' </summary>
    Private Sub GetEntColFrmStorage()
        Try
            Dim StrKey As String
            StrKey = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            If Not Session(StrKey + "EntColl") Is Nothing Then
                ColnEntVar = CType(Session(StrKey + "EntColl"), Collection())
            Else
                procInitEntVar()
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the fields dataset in session under the screen id plus "Dsflds". The keying and
    ''' add-or-replace pattern are the same as for the environment collection.
    ''' </summary>
    Private Sub AsgnDsfldsintoSession()
        Try
            Dim StrKey As String
            StrKey = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(StrKey + "Dsflds") Is Nothing Then
                Session.Add(StrKey + "Dsflds", dsFlds)
            Else
                Session(StrKey + "Dsflds") = dsFlds
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Unlike GetEntColFrmStorage, nothing is rebuilt when the entry is missing. dsFlds then keeps
    ''' whatever value it already had, which may be Nothing.
    ''' </summary>
    Private Sub GetDsfldsFrmSession()
        Try
            Dim StrKey As String
            StrKey = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            If Not Session(StrKey + "Dsflds") Is Nothing Then
                dsFlds = CType(Session(StrKey + "Dsflds"), DataSet)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Re-reads per-request values from the session. The user's browser language is used when set;
    ''' otherwise the branch default language is used. The business date shown comes from the
    ''' session, while the status panel shows the server's current date.
    ''' </summary>
    Private Sub ProcRefreshSessions()
        Try
            If Not IsNothing(Session("evUsrBrwLang")) Then
                strlang = Session("evUsrBrwLang")
            Else
                strlang = Session("evBrDefLangId")
            End If
            tdBusDt.InnerText = Session("evBusnsDt")
            sbDatePnl.InnerText = Now.Date
            FnRecModifyStatus(False)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Copies the menu id, screen id and menu path out of the hidden field into their own controls
    ''' and labels. It also fills the header and user panel from session values. The user panel
    ''' reads as user id followed by the job role in square brackets, for example "U1[TELLER]".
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
        Catch ex As Exception
            Throw
        End Try
    End Sub

#Region " Action Procedures "

    ''' <summary>
    ''' Each action procedure follows one pattern. A worker function returns "-1" on success. Any
    ''' other value shows the message page with the tool text and False. On success, the form is
    ''' reloaded from the dataset and a message code is shown. The local StrErrMsg hides the page
    ''' field of the same name, which Page_Unload clears.
    ''' </summary>
    Private Sub ProcDraftAction()
        Try
            Dim StrErrMsg As Object

            StrErrMsg = FnSaveValues()
            If StrErrMsg <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else

                FnRetriveFromDs()
                ' Both ViewState flags are set to True after a successful save. They ask for key
                ' and non-key fields to be cleared, ready for the next entry.
                Me.ViewState("ClrKeyFlds") = True
                Me.ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("N", True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Loads history values and keeps the fields filled, because both clear flags are False.
    ''' FnShowNonKeyFlds gets (False, True), while the draft load below passes (True, True).
    ''' </summary>
    Private Sub ProcGetHistoryAction()
        Try
            Dim StrErrMsg As Object
            StrErrMsg = FnGetHistoryValues()
            If StrErrMsg <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                Me.ViewState("ClrKeyFlds") = False
                Me.ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(False, True)
                FnEnableBtnCtls(True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Sub ProcGetDraftAction()
        Try
            Dim StrErrMsg As Object
            StrErrMsg = FnGetDraftValues()
            If StrErrMsg <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                Me.ViewState("ClrKeyFlds") = False
                Me.ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Loads a record awaiting authorisation. It shows non-key fields with (False, False) and
    ''' disables the key and sub-key controls, leaving only the buttons enabled.
    ''' </summary>
    Private Sub ProcGetUnauthorised()
        Try
            Dim StrErrMsg As Object
            StrErrMsg = FnGetUnauthorised()
            If StrErrMsg <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                Me.ViewState("ClrKeyFlds") = False
                Me.ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(False, False)
                FnEnableKeyCtls(False)
                FnEnableSubKeyCtls(False)
                FnEnableBtnCtls(True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Approval, rejection and confirmation each save through FnSaveValues. On success they take
    ''' the same clearing and "N" message path as a draft save.
    ''' </summary>
    Private Sub ProcApprovalAction()
        Try
            Dim StrErrMsg As Object

            StrErrMsg = FnSaveValues()
            If StrErrMsg <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else

                FnRetriveFromDs()
                Me.ViewState("ClrKeyFlds") = True
                Me.ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("N", True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Sub ProcRejectAction()
        Try
            Dim StrErrMsg As Object

            StrErrMsg = FnSaveValues()
            If StrErrMsg <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else

                FnRetriveFromDs()
                Me.ViewState("ClrKeyFlds") = True
                Me.ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("N", True)

            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Sub ProcConfirmAction()
        Try
            Dim StrErrMsg As Object

            StrErrMsg = FnSaveValues()
            If StrErrMsg <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else

                FnRetriveFromDs()
                Me.ViewState("ClrKeyFlds") = True
                Me.ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("N", True)

            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Uses FnExecuteValues and the "E" message code. The ViewState clear flags are left as they
    ''' were, so the fields are not cleared for this action unless an earlier step set the flags.
    ''' </summary>
    Private Sub ProcExecuteAction()
        Try
            Dim StrErrMsg As Object
            StrErrMsg = FnExecuteValues()
            If StrErrMsg <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("E", True)
            End If
        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Deletes through FnDeleteValues and shows the "N" message on success. Like execute, it leaves
    ''' the ViewState clear flags unchanged.
    ''' </summary>
    Private Sub ProcDeleteAction()
        Try
            Dim StrErrMsg As Object

            StrErrMsg = FnDeleteValues()
            If StrErrMsg <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else

                FnRetriveFromDs()

                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("N", True)

            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region


End Class
End Namespace
