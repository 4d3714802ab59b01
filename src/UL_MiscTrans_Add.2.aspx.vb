Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI
Imports TTSelector
Imports TTDateWeb
Imports TTDataAccess
Imports TTtext
Imports OM_FAS
Imports WELNONO_SPT
Imports System.EventArgs
Imports WELNONOFRW

Namespace WELNONO
Partial Public Class UL_MiscTrans_Add
    Inherits System.Web.UI.Page
#Region " Private Methods "
    ''' <summary>
    ''' Handles the hidden button that the client-side message dialog posts back through, with
    ''' HdnErrMsgvalue carrying the answer ("Y" or "N"). Depending on the message types held in
    ''' ViewState("StrRtnErrMsg") and the flags in ViewState, it does one of three things: it reruns
    ''' the toolbar action with the override allowed, it navigates up a menu level, or it restores
    ''' the screen to its previous toolbar action.
    ''' </summary>
    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        Try
            Dim blnNewBlankPage As Boolean
            Dim strBtnClick As String
            Dim ArrOfCalFunctionNames() As String

            blnNewBlankPage = False

            strBtnClick = HdnErrMsgvalue.Value

            ' A "Y" answer reruns the pending toolbar action only when the stored messages include
            ' the BRExceptions type. blnAllowOverride is set first so the rerun accepts those
            ' exceptions. evOprtnTag is reset to the previous action so the rerun starts from the
            ' same operation tag.
            If (strBtnClick = "Y") And (FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("BRExceptions"))) Then
                blnAllowOverride = True
                FnChangeColValues("evOprtnTag", CType(ViewState("PreTBAction"), String), False)
                FnToolbarActions(ToolTxt.Value.Trim, True)
                ' Clearing the answer keeps a later postback from reading the same "Y" again.
                HdnErrMsgvalue.Value = ""
            ElseIf ViewState("IsFromPostBack") = "True" Then
                ' This branch is reached when ViewState("IsFromPostBack") is "True". It registers
                ' the client script that moves up one menu level.
                ProcBtnUp()
                If (IsChildPage) Then
                    ' The session flag lets a child page's host see that the up button caused the
                    ' exit.
                    Session("BtnTriggered") = "BtnUp"
                End If
                ' The flag is reset so the next dialog answer does not navigate again.
                ViewState("IsFromPostBack") = "False"

                Dim Pagename As String

                Pagename = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2)
                ' The cached entity collection and field DataSet are dropped for this screen id.
                ' GetEntColFrmStorage will then rebuild the collection through procInitEntVar when
                ' the screen is next opened.
                Session(Pagename + "EntColl") = Nothing
                Session(Pagename + "Dsflds") = Nothing
                Exit Sub
            Else
                If Not IsNothing(ViewState("IsFromEvent")) Then
                    ' IsFromEvent may carry a control id after a "#", as in "True#txtAmt". The
                    ' first part becomes the flag again and focus moves to the named control.
                    ArrOfCalFunctionNames = ViewState("IsFromEvent").Split("#")
                    Select Case ArrOfCalFunctionNames.Length
                        Case 0
                            ViewState("IsFromEvent") = "False"
                        Case 1
                            ViewState("IsFromEvent") = ArrOfCalFunctionNames(0)
                        Case 2
                            ViewState("IsFromEvent") = ArrOfCalFunctionNames(0)
                            SetFocus(ArrOfCalFunctionNames(1))
                    End Select
                End If
                If ViewState("IsFromEvent") <> "True" Then   ' When Yes is clicked the BLane for Add Transaction will be hit. So, Record should not get Locked
                    If ToolTxt.Value = "C" Then
                        'bln Txns has to be checked before operation
                        If FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("Process")) Then
                            ' For a Process-type message on the "C" action, "N" leads to a fresh
                            ' blank page. Any other answer on a page with child pages keeps the
                            ' current operation tag in OprtnTagTemp and switches the previous
                            ' action to "M".
                            If strBtnClick = "N" Then
                                blnNewBlankPage = True
                            ElseIf blnHasChildPage Then
                                ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                                ViewState("PreTBAction") = "M"
                            End If
                        End If
                    End If
                    ' The screen is reloaded from the data source before the previous toolbar
                    ' state is put back.
                    FnRetriveFromDs()
                    If blnNewBlankPage Then
                        ' "Z" is the same operation tag procInitEntVar gives a new entity
                        ' collection, and ProcCancelAction then clears the form.
                        ViewState("PreTBAction") = "Z"
                        ProcCancelAction()
                    ElseIf (StrScrType = "V") And (ViewState("PreTBAction") = "V") Then
                        ' On a screen opened with SCRTYP=V, a previous action of "V" is replayed
                        ' as "Z" through the toolbar.
                        ViewState("PreTBAction") = "Z"
                        FnChangeColValues("evOprtnTag", CType(ViewState("PreTBAction"), String), False)
                        FnToolbarActions(CType(ViewState("PreTBAction"), String), True)
                    End If
                    ' Every path through this branch ends by syncing evOprtnTag and ToolTxt to
                    ' ViewState("PreTBAction"). It then marks the record modified and restores
                    ' that action's toolbar state.
                    FnChangeColValues("evOprtnTag", CType(ViewState("PreTBAction"), String), False)
                    ToolTxt.Value = ViewState("PreTBAction")
                    FnRecModifyStatus(True)
                    FnChangeToPreTBAction()
                Else
                    ' Reached when IsFromEvent is still "True". The flag is only reset, so no
                    ' reload or lock happens.
                    ViewState("IsFromEvent") = "False"
                End If
            End If
        Catch ex As Exception
            ' Each handler in this class reports errors the same way. It publishes the exception,
            ' stores a language-specific message in the session for the error page, and redirects
            ' there.
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    'Purpose: when the form gets "UnLoad" event, objects are disposed
    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Unload
        Try
            ' Page-level references and flags are released when the request ends. Setting
            ' blnAllowOverride to Nothing makes it False, so an override never carries into the
            ' next request.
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
            blnHasChildPage = Nothing
            StrOpenPageName = Nothing
            StrAddPageName = Nothing
        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the 24-entry entity collection (indexes 0 to 23) passed to the page's data calls.
    ''' Each entry holds a value under the key "INNERTEXT" and its variable name under the key
    ''' "NAME". A missing session value is stored as whatever Session returns for that key.
    ''' </summary>
    Private Sub procInitEntVar()
        Try
            'Initialize the ColnEnVar for Session Variables
            ColnEntVar = New Collection(23) {}
            ColnEntVar(0) = New Collection
            ColnEntVar(0).Add(Session("evUsrId"), "INNERTEXT", , )
            ColnEntVar(0).Add("evUsrId", "NAME", , )

            ColnEntVar(1) = New Collection
            ColnEntVar(1).Add(Session("evJobRole"), "INNERTEXT", , )
            ColnEntVar(1).Add("evJobRole", "NAME", , )

            ColnEntVar(2) = New Collection
            ColnEntVar(2).Add(Session("evLogDt"), "INNERTEXT", , )
            ColnEntVar(2).Add("evLogDt", "NAME", , )

            ColnEntVar(3) = New Collection
            ColnEntVar(3).Add(Session("evLogTime"), "INNERTEXT", , )
            ColnEntVar(3).Add("evLogTime", "NAME", , )

            ColnEntVar(4) = New Collection
            ' The hidden field HdnPageQryStrVal holds "MId|ScrId|MenuPath|AccessRights".
            ' FnRetPageHdnVal picks a piece by its 1-based position, so 1 is the menu id and 2 is
            ' the screen id.
            ColnEntVar(4).Add(FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), "INNERTEXT", , )
            ColnEntVar(4).Add("evMnuId", "NAME", , )

            ColnEntVar(5) = New Collection
            ColnEntVar(5).Add(FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2), "INNERTEXT", , )
            ColnEntVar(5).Add("evScrId", "NAME", , )

            ColnEntVar(6) = New Collection
            ' A new collection starts with operation tag "Z", the same tag
            ' btnHdnErrMsg_ServerClick uses for a blank page.
            ColnEntVar(6).Add("Z", "INNERTEXT", , )
            ColnEntVar(6).Add("evOprtnTag", "NAME", , )

            ColnEntVar(7) = New Collection
            ColnEntVar(7).Add("", "INNERTEXT", , )
            ColnEntVar(7).Add("evRecStatus", "NAME", , )

            ColnEntVar(8) = New Collection
            ColnEntVar(8).Add("", "INNERTEXT", , )
            ColnEntVar(8).Add("evTaskName", "NAME", , )

            ColnEntVar(9) = New Collection
            ColnEntVar(9).Add(Session("evBrId"), "INNERTEXT", , )
            ColnEntVar(9).Add("evBrId", "NAME", , )

            ColnEntVar(10) = New Collection
            ColnEntVar(10).Add(Session("evBrName"), "INNERTEXT", , )
            ColnEntVar(10).Add("evBrName", "NAME", , )

            ColnEntVar(11) = New Collection
            ColnEntVar(11).Add(Session("evBusnsDt"), "INNERTEXT", , )
            ColnEntVar(11).Add("evBusnsDt", "NAME", , )

            ColnEntVar(12) = New Collection
            ColnEntVar(12).Add(Session("evBrCyId"), "INNERTEXT", , )
            ColnEntVar(12).Add("evBrCyId", "NAME", , )

            ColnEntVar(13) = New Collection
            ColnEntVar(13).Add(Session("evBrDefLangId"), "INNERTEXT", , )
            ColnEntVar(13).Add("evBrDefLangId", "NAME", , )

            ColnEntVar(14) = New Collection
            ' Position 4 of the hidden field is the access rights.
            ColnEntVar(14).Add(FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 4), "INNERTEXT", , )
            ColnEntVar(14).Add("evAccessRights", "NAME", , )

            ColnEntVar(15) = New Collection
            ColnEntVar(15).Add(Session("evDateTime"), "INNERTEXT", , )
            ColnEntVar(15).Add("evDateTime", "NAME", , )

            ColnEntVar(16) = New Collection
            ColnEntVar(16).Add(Session("evUsrBrwLang"), "INNERTEXT", , )
            ColnEntVar(16).Add("evUsrBrwLang", "NAME", , )

            ColnEntVar(17) = New Collection
            ' The session id, not a stored session value, fills evGenUniqueID.
            ColnEntVar(17).Add(Session.SessionID, "INNERTEXT", , )
            ColnEntVar(17).Add("evGenUniqueID", "NAME", , )

            ColnEntVar(18) = New Collection
            ColnEntVar(18).Add("", "INNERTEXT", , )
            ColnEntVar(18).Add("evOMSplValue", "NAME", , )

            ColnEntVar(19) = New Collection
            ColnEntVar(19).Add("", "INNERTEXT", , )
            ColnEntVar(19).Add("evOMSessionValue", "NAME", , )

            ColnEntVar(20) = New Collection
            ColnEntVar(20).Add(Session("evCmpName"), "INNERTEXT", , )
            ColnEntVar(20).Add("evCmpName", "NAME", , )

            ColnEntVar(21) = New Collection
            ColnEntVar(21).Add("", "INNERTEXT", , )
            ColnEntVar(21).Add("evRecModifiedStatus", "NAME", , )

            ColnEntVar(22) = New Collection
            ColnEntVar(22).Add("", "INNERTEXT", , )
            ColnEntVar(22).Add("evModifiedBy", "NAME", , )

            ColnEntVar(23) = New Collection
            ColnEntVar(23).Add("", "INNERTEXT", , )
            ColnEntVar(23).Add("evModifiedDate", "NAME", , )

        Catch
            ' A bare Throw rethrows with the original stack, so the calling handler's catch
            ' reports the real failure point.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Finds the parent menu entry for this screen and registers a startup script that calls
    ''' FnLinkUp with its URL.
    ''' </summary>
    Private Sub ProcBtnUp()
        Dim dsMenuDet As New DataSet
        Dim strPath, strHLink, strMnuType, strScript, strHddnVar As String
        Dim drMenuDet As DataRow


        Try
            ' The first argument joins the screen id, the user id and the current time of day into
            ' a single string.
            dsMenuDet = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))

            ' With no table or no row, nothing is registered and the page stays where it is.
            If dsMenuDet.Tables.Count > 0 AndAlso dsMenuDet.Tables(0).Rows.Count > 0 Then
                drMenuDet = dsMenuDet.Tables(0).Rows(0)

                ' HdnPageQryStrVal is overwritten with the parent row's fields only so that
                ' FnRetPageHdnVal can read them back by position. The original is restored
                ' afterwards, so this page's own screen id is unchanged.
                strHddnVar = Me.HdnPageQryStrVal.Value
                Me.HdnPageQryStrVal.Value = Trim(FnChkDBNull(drMenuDet.Item("MId"), "String")) + "|"
                Me.HdnPageQryStrVal.Value += Trim(FnChkDBNull(drMenuDet.Item("ScrId"), "String")) + "|"
                Me.HdnPageQryStrVal.Value += Trim(FnChkDBNull(drMenuDet.Item("MenuPath"), "String")) + "|"
                Me.HdnPageQryStrVal.Value += Trim(FnChkDBNull(drMenuDet.Item("AccessRights"), "String"))

                strHLink = Trim(FnChkDBNull(drMenuDet.Item("link"), "String"))
                strMnuType = Trim(FnChkDBNull(drMenuDet.Item("MnuType"), "String"))

                ' A menu of type "M" links to its URL as stored. Other types get the four fields
                ' appended. For example, link "a.aspx" with MId 12, ScrId 34, MenuPath "P" and
                ' AccessRights "R" gives "a.aspx?ACR=R&MID=12&SCR=34&MPT=P".
                If strMnuType = "M" Then
                    strPath = strHLink
                Else
                    strPath = strHLink & "?ACR=" & FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 4) & "&MID=" & FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1) & "&SCR=" & FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2) & "&MPT=" & FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 3)
                End If

                ' The restore must come after the URL is built, because the URL reads the
                ' temporary value.
                Me.HdnPageQryStrVal.Value = strHddnVar
                drMenuDet = Nothing
                strScript = "<SCRIPT language='javascript'>FnLinkUp('" & strPath & "')</SCRIPT>"
                ' The key "UpMenu" keeps this script separate from the one ProcBtnClose registers
                ' as "CloseMenu".
                RegisterStartupScript("UpMenu", strScript)
            End If

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Works like ProcBtnUp, but gets the top-level menu entry from FnGetTopMenuDetl and registers
    ''' its script under "CloseMenu".
    ''' </summary>
    Private Sub ProcBtnClose()
        Dim dsMenuDet As New DataSet
        Dim strPath, strHLink, strMnuType, strScript, strHddnVar As String
        Dim drMenuDet As DataRow

        Try
            dsMenuDet = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))

            ' Only the table count is checked before row 0 is read.
            If dsMenuDet.Tables.Count > 0 Then
                drMenuDet = dsMenuDet.Tables(0).Rows(0)

                strHddnVar = Me.HdnPageQryStrVal.Value
                Me.HdnPageQryStrVal.Value = Trim(FnChkDBNull(drMenuDet.Item("MId"), "String")) + "|"
                Me.HdnPageQryStrVal.Value += Trim(FnChkDBNull(drMenuDet.Item("ScrId"), "String")) + "|"
                Me.HdnPageQryStrVal.Value += Trim(FnChkDBNull(drMenuDet.Item("MenuPath"), "String")) + "|"
                Me.HdnPageQryStrVal.Value += Trim(FnChkDBNull(drMenuDet.Item("AccessRights"), "String"))

                strHLink = Trim(FnChkDBNull(drMenuDet.Item("link"), "String"))
                strMnuType = Trim(FnChkDBNull(drMenuDet.Item("MnuType"), "String"))

                If strMnuType = "M" Then
                    strPath = strHLink
                Else
                    strPath = strHLink & "?ACR=" & FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 4) & "&MID=" & FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1) & "&SCR=" & FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2) & "&MPT=" & FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 3)
                End If

                Me.HdnPageQryStrVal.Value = strHddnVar
                drMenuDet = Nothing
                strScript = "<SCRIPT language='javascript'>FnLinkUp('" & strPath & "')</SCRIPT>"
                RegisterStartupScript("CloseMenu", strScript)
            End If

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Stores ColnEntVar under the screen id plus "EntColl", so each screen keeps its own
    ''' collection across postbacks.
    ''' </summary>
    Private Sub AsgnEntColintoStorage()
        Try
            Dim strPageName As String

            strPageName = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2)

            If Session(strPageName + "EntColl") Is Nothing Then
                Session.Add(strPageName + "EntColl", ColnEntVar)
            Else
                Session(strPageName + "EntColl") = ColnEntVar
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Loads this screen's entity collection from the session. When there is none, for example
    ''' after the up branch cleared it, a fresh one is built with default values.
    ''' </summary>
    Private Sub GetEntColFrmStorage()
        Try
            Dim strPageName As String

            strPageName = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2)

            If Session(strPageName + "EntColl") Is Nothing Then
                procInitEntVar()
            Else
                ColnEntVar = CType(Session(strPageName + "EntColl"), Collection())
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Saves dsFlds under the screen id plus "Dsflds", the key that btnHdnErrMsg_ServerClick
    ''' clears.
    ''' </summary>
    Private Sub AsgnDsfldsintoSession()
        Try
            Dim strPageName As String

            strPageName = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2)

            If Session(strPageName + "Dsflds") Is Nothing Then
                Session.Add(strPageName + "Dsflds", dsFlds)
            Else
                Session(strPageName + "Dsflds") = dsFlds
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' When nothing is stored, dsFlds keeps its current value and is not set to Nothing.
    ''' </summary>
    Private Sub GetDsfldsFrmSession()
        Try
            Dim strPageName As String

            strPageName = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2)

            If Not Session(strPageName + "Dsflds") Is Nothing Then
                dsFlds = CType(Session(strPageName + "Dsflds"), DataSet)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Reloads per-request values from the session and query string.
    ''' </summary>
    Private Sub ProcRefreshSessions()
        Try
            ' The browser language is used when it is set, otherwise the branch default language.
            ' strlang also selects the error message language in the catch blocks.
            If Not IsNothing(Session("evUsrBrwLang")) Then
                strlang = Session("evUsrBrwLang")
            Else
                strlang = Session("evBrDefLangId")
            End If
            tdBusDt.InnerText = Session("evBusnsDt")
            sbDatePnl.InnerText = Now.Date
            ' Passes False here, while btnHdnErrMsg_ServerClick passes True after restoring an
            ' action.
            FnRecModifyStatus(False)
            ' StrScrType is compared with "V" when a dialog answer restores the previous action.
            StrScrType = Request.QueryString("SCRTYP")
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Fills the page header and the hidden menu and screen id fields from positions 1 to 3 of
    ''' HdnPageQryStrVal and from session values.
    ''' </summary>
    Private Sub ProcAsgnEntValues()
        Try

            HdnMenuID.Value = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1)
            HdnScreenID.Value = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2)
            tdMenuPath.InnerText = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 3)
            tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")
            LBLCmpName.Text = Session("evCmpName")
            tdPrdDesc.InnerText = Session("evPrdDesc")
            ' The user panel shows the user id followed by the job role in brackets, for example
            ' "u1[Teller]".
            sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"
        Catch

            Throw
        End Try
    End Sub
#End Region

End Class
End Namespace
