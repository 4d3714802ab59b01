#Region "System Imports"
Imports System
Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Math
Imports System.Data.SqlTypes
#End Region

#Region "Custom Imports"
Imports TTUtils.CmnFns
Imports TTUtils.CmnFns.FD
Imports TTUtils.CmnFns.BC
Imports TTUtils.CmnFns.dgrid
Imports System.Web.HttpServerUtility
Imports TTDataExchange
Imports TTDataExchange.xmltag
Imports TTDataExchange.xmlTransfer
Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.TTErrorHandler
Imports WELNONO.OM
Imports WELNONO.SMLCTRL
#End Region

Namespace WELNONO
Partial Class UL_ReadyForEOD_Add
    Inherits System.Web.UI.Page


    'Button Functions
#Region "Button_Functions"

    ''' <summary>
    ''' Handles postbacks from a hidden error-message button on a screen that adds records, and sets
    ''' up the state the toolbar logic works on. HdnPageQryStrVal carries pipe-separated menu and
    ''' screen fields. The screen field (position 2) keys the Session entries that keep the
    ''' entity-variable collection and dsFlds alive across postbacks. ViewState values such as
    ''' PreTBAction, IsFromEvent and IsFromPostBack pass toolbar state from one request to the next.
    ''' The event handlers publish any exception and redirect to the shared error page, while the
    ''' helper routines rethrow so their caller's handler can report the error.
    ''' </summary>
    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        Dim StrRtnVal As String
        Dim strVarArray() As String
        Try
            ' A value of "Y" takes the override branch. blnAllowOverride is set, the operation tag
            ' is put back to PreTBAction, and the toolbar action held in ToolTxt is run again. The
            ' hidden value is then cleared so a later postback does not repeat the override.
            StrRtnVal = HdnErrMsgvalue.Value
            If StrRtnVal = "Y" Then
                blnAllowOverride = True
                Call FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                Call FnToolbarActions(ToolTxt.Value.Trim, True)
                HdnErrMsgvalue.Value = ""
            Else
                ' IsFromPostBack is a one-shot flag. When it is "True", up-navigation runs, child
                ' pages record "BtnUp" in Session("BtnTriggered"), and the flag is reset to
                ' "False" before the handler exits. None of the revert logic below runs in this
                ' case.
                If ViewState("IsFromPostBack") = "True" Then
                    Call ProcBtnUp()
                    If IsChildPage = True Then
                        Session("BtnTriggered") = "BtnUp"
                    End If
                    ViewState("IsFromPostBack") = "False"
                    Exit Sub
                End If
                ' IsFromEvent may hold "flag#controlId". For example, "True#txtGetIt" leaves
                ' ViewState holding "True" and moves focus to txtGetIt. A value with one part is
                ' stored back unchanged, and one with three or more parts matches no case and is
                ' left as it is.
                If Not IsNothing(ViewState("IsFromEvent")) Then
                    strVarArray = ViewState("IsFromEvent").Split("#")
                    Select Case strVarArray.Length
                        Case 0
                            ViewState("IsFromEvent") = "False"
                        Case 1
                            ViewState("IsFromEvent") = strVarArray(0)
                        Case 2
                            ViewState("IsFromEvent") = strVarArray(0)
                            SetFocus(strVarArray(1))
                    End Select
                End If
                ' Unless an event flagged this postback, the page reverts. Data is reloaded from
                ' the dataset, and the operation tag and ToolTxt return to PreTBAction. If the
                ' action was "C", StrRtnErrMsg has a Process message and the page has a child
                ' page, the current tag is first saved to OprtnTagTemp and PreTBAction is forced
                ' to "M".
                If ViewState("IsFromEvent") <> "True" Then
                    If ToolTxt.Value = "C" Then
                        If FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("Process")) Then
                            If blnHasChildPage = True Then
                                ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                                ViewState("PreTBAction") = "M"
                            End If
                        End If
                    End If
                    FnRetriveFromDs()
                    Call FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                    ToolTxt.Value = ViewState("PreTBAction")
                    FnRecModifyStatus(True)
                    Call FnChangeToPreTBAction()
                Else
                    ' Clearing the event flag here means the next postback that reaches this point
                    ' takes the revert path.
                    ViewState("IsFromEvent") = "False"
                End If
            End If
        Catch ex As Exception
            ' The error text is built in the user's language (strlang) and placed in Session,
            ' where the error page can read it after the redirect.
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub


#End Region

    ''Page Unload Function
#Region " Page_Unload "
    ''' <summary>
    ''' Drops the page-level references and resets the override and child-page flags at the end of
    ''' every request. Nothing set here outlives the request, so anything needed later must already
    ''' be in ViewState or Session.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        Try
            ActionTag = Nothing : objErr = Nothing
            objTdll = Nothing
            objUIFunctions = Nothing : StrSeperator = Nothing
            strlang = Nothing : dsXML = Nothing
            StrErrMsg = Nothing : blnAllowOverride = False
            StrRtnErrMsg = Nothing : StrXmlCaption = Nothing
            StrDetXmlSchema = Nothing : dsFlds = Nothing
            objAudTrl = Nothing : objSecurity = Nothing
            ObjWELNONO = Nothing : objXmlMsg = Nothing : ObjOmMgr = Nothing
            ColnEntVar = Nothing : objOMan = Nothing
            IsChildPage = False : blnHasChildPage = False
            StrOpenPageName = Nothing : StrAddPageName = Nothing
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

    'Initialising entity Variables 
#Region " procInitEntVar "
    Private Sub procInitEntVar()
        Try
            ' ReDim with 23 gives 24 slots, indices 0 to 23. Each slot is a Collection holding the
            ' value under the key "INNERTEXT" and the entity name under "NAME". Code that reads
            ' these entries depends on both keys and on this order.
            ReDim ColnEntVar(23)

            ColnEntVar(0) = New Collection
            Call ColnEntVar(0).Add(Session("evUsrId"), "INNERTEXT", , )
            Call ColnEntVar(0).Add("evUsrId", "NAME", , )

            ColnEntVar(1) = New Collection
            Call ColnEntVar(1).Add(Session("evJobRole"), "INNERTEXT", , )
            Call ColnEntVar(1).Add("evJobRole", "NAME", , )

            ColnEntVar(2) = New Collection
            Call ColnEntVar(2).Add(Session("evLogDt"), "INNERTEXT", , )
            Call ColnEntVar(2).Add("evLogDt", "NAME", , )

            ColnEntVar(3) = New Collection
            Call ColnEntVar(3).Add(Session("evLogTime"), "INNERTEXT", , )
            Call ColnEntVar(3).Add("evLogTime", "NAME", , )

            ColnEntVar(4) = New Collection
            ' Menu id, screen id and access rights come from positions 1, 2 and 4 of
            ' HdnPageQryStrVal. Session supplies the user, branch and date values.
            Call ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT", , )
            Call ColnEntVar(4).Add("evMnuId", "NAME", , )

            ColnEntVar(5) = New Collection
            Call ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT", , )
            Call ColnEntVar(5).Add("evScrId", "NAME", , )

            ColnEntVar(6) = New Collection
            ' The operation tag starts as "Z". Other code later rewrites it through
            ' FnChangeColValues("evOprtnTag", ...).
            Call ColnEntVar(6).Add("Z", "INNERTEXT", , )
            Call ColnEntVar(6).Add("evOprtnTag", "NAME", , )

            ColnEntVar(7) = New Collection
            ' Record status, task name and the modification fields start blank and are filled in
            ' later by other code.
            Call ColnEntVar(7).Add("", "INNERTEXT", , )
            Call ColnEntVar(7).Add("evRecStatus", "NAME", , )

            ColnEntVar(8) = New Collection
            Call ColnEntVar(8).Add("", "INNERTEXT", , )
            Call ColnEntVar(8).Add("evTaskName", "NAME", , )

            ColnEntVar(9) = New Collection
            Call ColnEntVar(9).Add(Session("evBrId"), "INNERTEXT", , )
            Call ColnEntVar(9).Add("evBrId", "NAME", , )

            ColnEntVar(10) = New Collection
            Call ColnEntVar(10).Add(Session("evBrName"), "INNERTEXT", , )
            Call ColnEntVar(10).Add("evBrName", "NAME", , )

            ColnEntVar(11) = New Collection
            Call ColnEntVar(11).Add(Session("evBusnsDt"), "INNERTEXT", , )
            Call ColnEntVar(11).Add("evBusnsDt", "NAME", , )

            ColnEntVar(12) = New Collection
            Call ColnEntVar(12).Add(Session("evBrCyId"), "INNERTEXT", , )
            Call ColnEntVar(12).Add("evBrCyId", "NAME", , )

            ColnEntVar(13) = New Collection
            Call ColnEntVar(13).Add(Session("evBrDefLangId"), "INNERTEXT", , )
            Call ColnEntVar(13).Add("evBrDefLangId", "NAME", , )

            ColnEntVar(14) = New Collection
            Call ColnEntVar(14).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 4), "INNERTEXT", , )
            Call ColnEntVar(14).Add("evAccessRights", "NAME", , )

            ColnEntVar(15) = New Collection
            Call ColnEntVar(15).Add(Session("evDateTime"), "INNERTEXT", , )
            Call ColnEntVar(15).Add("evDateTime", "NAME", , )

            ColnEntVar(16) = New Collection
            Call ColnEntVar(16).Add(Session("evUsrBrwLang"), "INNERTEXT", , )
            Call ColnEntVar(16).Add("evUsrBrwLang", "NAME", , )

            ColnEntVar(17) = New Collection
            ' The ASP.NET session ID is used as the unique-id value, so it stays the same for
            ' every request in one session.
            Call ColnEntVar(17).Add(Session.SessionID, "INNERTEXT", , )
            Call ColnEntVar(17).Add("evGenUniqueID", "NAME", , )

            ColnEntVar(18) = New Collection
            Call ColnEntVar(18).Add("", "INNERTEXT", , )
            Call ColnEntVar(18).Add("evOMSplValue", "NAME", , )

            ColnEntVar(19) = New Collection
            Call ColnEntVar(19).Add("", "INNERTEXT", , )
            Call ColnEntVar(19).Add("evOMSessionValue", "NAME", , )

            ColnEntVar(20) = New Collection
            Call ColnEntVar(20).Add(Session("evCmpName"), "INNERTEXT", , )
            Call ColnEntVar(20).Add("evCmpName", "NAME", , )

            ColnEntVar(21) = New Collection
            Call ColnEntVar(21).Add("", "INNERTEXT", , )
            Call ColnEntVar(21).Add("evRecModifiedStatus", "NAME", , )

            ColnEntVar(22) = New Collection
            Call ColnEntVar(22).Add("", "INNERTEXT", , )
            Call ColnEntVar(22).Add("evModifiedBy", "NAME", , )

            ColnEntVar(23) = New Collection
            Call ColnEntVar(23).Add("", "INNERTEXT", , )
            Call ColnEntVar(23).Add("evModifiedDate", "NAME", , )

        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region " ProcBtnUp "
    Private Sub ProcBtnUp()
        Dim DrMsg As DataRow
        Dim ds As DataSet
        Dim StrUpLink As String
        Dim stMenuTyp As String
        Dim stLink As String
        Dim strScript As String
        Dim StrTemp As String

        Try
            ds = New DataSet
            ' The first argument joins the screen id, the user id and the current time of day, so
            ' it differs on each call. The menu id, user and job role pick out the parent menu
            ' entry.
            ds = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            ' If no table or row comes back, no script is registered and the page stays where it
            ' is.
            If ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
                DrMsg = ds.Tables(0).Rows(0)
                ' HdnPageQryStrVal is briefly overwritten with the parent row's fields in the
                ' order MId|ScrId|MenuPath|AccessRights. Positions 1 to 4 passed to
                ' FnRetPageHdnVal below line up with these fields. For example, MId "10", ScrId
                ' "S5", MenuPath "A>B", AccessRights "RW" and link "p.aspx" give
                ' "p.aspx?ACR=RW&MID=10&SCR=S5&MPT=A>B".
                StrTemp = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = FnChkDBNull(DrMsg("MId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(DrMsg("ScrId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(DrMsg("MenuPath"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(DrMsg("AccessRights"), "String").Trim
                stLink = FnChkDBNull(DrMsg("link"), "String").Trim
                stMenuTyp = FnChkDBNull(DrMsg("MnuType"), "String").Trim
                ' A menu type of "M" uses the stored link as it is. Any other type gets the
                ' access-rights, menu, screen and path parameters appended.
                If stMenuTyp = "M" Then
                    StrUpLink = stLink
                Else
                    StrUpLink = stLink + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                End If
                ' The page's own menu and screen values are restored, so the Session keys and
                ' header labels that depend on them are unaffected.
                HdnPageQryStrVal.Value = StrTemp
                DrMsg = Nothing
                ' The link is placed inside a single-quoted JavaScript string passed to FnLinkUp.
                ' The startup-script key "UpMenu" registers it once for this response.
                strScript = "<SCRIPT language='javascript'>FnLinkUp('" + StrUpLink + "')</SCRIPT>"
                RegisterStartupScript("UpMenu", strScript)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region " ProcBtnClose "
    ''' <summary>
    ''' Works like ProcBtnUp, with two differences: FnGetTopMenuDetl supplies the target row, and
    ''' the script is registered under "CloseMenu". The same FnLinkUp client function performs the
    ''' navigation.
    ''' </summary>
    Private Sub ProcBtnClose()
        Dim DrMsg As DataRow
        Dim ds As DataSet
        Dim StrUpLink As String
        Dim strScript As String
        Dim stLink As String
        Dim stMenuTyp As String
        Dim StrTemp As String
        Try
            ds = New DataSet
            ds = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))

            ' With an empty result, nothing is registered and no navigation happens.
            If ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
                DrMsg = ds.Tables(0).Rows(0)
                StrTemp = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = FnChkDBNull(DrMsg("MId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(DrMsg("ScrId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(DrMsg("MenuPath"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(DrMsg("AccessRights"), "String").Trim


                stLink = FnChkDBNull(DrMsg("link"), "String").Trim
                stMenuTyp = FnChkDBNull(DrMsg("MnuType"), "String").Trim

                If stMenuTyp = "M" Then
                    StrUpLink = stLink
                Else
                    StrUpLink = stLink + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                End If
                HdnPageQryStrVal.Value = StrTemp
                DrMsg = Nothing
                strScript = "<SCRIPT language='javascript'>FnLinkUp('" + StrUpLink + "')</SCRIPT>"
                RegisterStartupScript("CloseMenu", strScript)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region " AsgnEntColintoStorage "
    ''' <summary>
    ''' Stores ColnEntVar in Session under the screen id plus "EntColl". Session.Add is used when
    ''' the key is absent and assignment when it exists, so each screen keeps its own copy.
    ''' GetEntColFrmStorage reads it back.
    ''' </summary>
    Private Sub AsgnEntColintoStorage()
        Dim StrEntCol As String
        Try
            StrEntCol = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If IsNothing(Session(StrEntCol + "EntColl")) Then
                Call Session.Add(StrEntCol + "EntColl", ColnEntVar)
            Else
                Session(StrEntCol + "EntColl") = ColnEntVar
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region " GetEntColFrmStorage "
    ''' <summary>
    ''' Restores ColnEntVar from Session for this screen. When nothing is stored, it builds a fresh
    ''' collection with procInitEntVar, so ColnEntVar is set on either path.
    ''' </summary>
    Private Sub GetEntColFrmStorage()
        Dim StrEntCol As String
        Try
            StrEntCol = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not IsNothing(Session(StrEntCol + "EntColl")) Then
                ColnEntVar = Session(StrEntCol + "EntColl")
            Else
                Call procInitEntVar()
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region " AsgnDsfldsintoSession "
    ''' <summary>
    ''' Keeps dsFlds in Session under the screen id plus "Dsflds", using the same add-or-replace
    ''' pattern as the entity collection.
    ''' </summary>
    Private Sub AsgnDsfldsintoSession()
        Dim strField As String
        Try
            strField = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If IsNothing(Session(strField + "Dsflds")) Then
                Call Session.Add(strField + "Dsflds", dsFlds)
            Else
                Session(strField + "Dsflds") = dsFlds
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region " GetDsfldsFrmSession "
    ''' <summary>
    ''' Unlike GetEntColFrmStorage, there is no fallback. When the Session key is missing, dsFlds
    ''' keeps whatever value it already had.
    ''' </summary>
    Private Sub GetDsfldsFrmSession()
        Dim strField As String
        Try
            strField = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not IsNothing(Session(strField + "Dsflds")) Then
                dsFlds = Session(strField + "Dsflds")
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region " ProcRefreshSessions "
    Private Sub ProcRefreshSessions()
        Try
            ' The browser language stored in Session takes priority. The branch default language
            ' is used only when no browser language was stored.
            If Not IsNothing(Session("evUsrBrwLang")) Then
                strlang = Session("evUsrBrwLang")
            Else
                strlang = Session("evBrDefLangId")
            End If
            tdBusDt.InnerText = Session("evBusnsDt")
            ' The status panel shows the server's current date. The business date shown above
            ' comes from Session and can differ from it.
            sbDatePnl.InnerText = Now.Date
            Call FnRecModifyStatus(False)
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region " ProcAsgnEntValues "
    ''' <summary>
    ''' Fills the header labels. The menu and screen ids and the menu path come from positions 1 to
    ''' 3 of HdnPageQryStrVal, and the bank, branch, company, product and user labels come from
    ''' Session.
    ''' </summary>
    Private Sub ProcAsgnEntValues()
        Try
            HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            tdBankName.InnerText = CType(Session("evBnkName") & "-" & Session("evBrName"), String)
            LBLCmpName.Text = Session("evCmpName")
            tdPrdDesc.InnerText = Session("evPrdDesc")
            sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region " ProcDraftAction "
    Private Sub ProcDraftAction()
        Dim objRepValue As Object
        Try
            ' Only "-1" from FnSaveValues leads to the reset branch. Any other value shows the
            ' message page for the current toolbar action and leaves the fields as they are.
            objRepValue = FnSaveValues()
            If objRepValue <> "-1" Then
                Call FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                Call FnRetriveFromDs()
                ' The current action is prefixed to the dynamic-toolbar value with "#". For
                ' example, ToolTxt "D" and an existing value "X" give "D#X".
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ' Both clear flags are set, HdnErrMsgTxt is set to "-1", and the message page is
                ' shown with "F" and True.
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                Call FnShowMsgPage("F", True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region " ProcGetHistoryAction "
    Private Sub ProcGetHistoryAction()
        Dim objRepValue As Object
        Try
            ' When FnGetHistoryValues returns anything other than "-1", the message page is shown
            ' and the routine stops.
            objRepValue = FnGetHistoryValues()
            If objRepValue <> "-1" Then
                Call FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ' Fields are kept (both clear flags are False), non-key fields are shown through
                ' FnShowNonKeyFlds(False, True), buttons are enabled, and focus moves to txtGetIt.
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(False, True)
                FnEnableBtnCtls(True)
                SetFocus("txtGetIt")
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region " ProcGetDraftAction "
    ''' <summary>
    ''' Follows ProcGetHistoryAction's pattern, but gets its data from FnGetDraftValues. It calls
    ''' FnShowNonKeyFlds with True as the first argument and does not move focus.
    ''' </summary>
    Private Sub ProcGetDraftAction()
        Dim objRepValue As Object
        Try
            objRepValue = FnGetDraftValues()
            If objRepValue <> "-1" Then
                Call FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

End Class
End Namespace
