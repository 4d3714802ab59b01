Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.HttpServerUtility
Imports System.Web
Imports System.Web.UI.Page
Imports System.XML
Imports WELNONOFRW.FRW.TTErrorHandler

Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_CRVSO
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Handles the postback of the hidden error-message button. HdnErrMsgvalue carries the user's
    ''' answer ("Y" or "N") to the message held in ViewState("StrRtnErrMsg"). A "Y" to a
    ''' BRExceptions message replays the current toolbar action with override allowed. Otherwise the
    ''' handler either finishes a deferred Up navigation or restores the toolbar state kept in
    ''' ViewState("PreTBAction").
    ''' </summary>
    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        Try
            ' Set only when the user answers "N" to a Process message in toolbar mode "C"; it
            ' later sends the flow to ProcCancelAction.
            Dim blnHasProcess As Boolean = False
            Dim strBtnClick As String = HdnErrMsgvalue.Value
            If strBtnClick = "Y" And FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("BRExceptions")) Then
                ' The flag is raised before the action is replayed, and Page_Unload resets it to
                ' False, so the override lasts only for this request.
                blnAllowOverride = True
                ' Puts the action that was running before the message back into evOprtnTag, so the
                ' replayed action sees the same operation tag.
                FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                FnToolbarActions(ToolTxt.Value.Trim(), True)
                ' Clears the answer so that a later postback of this button is not read as another
                ' confirmation.
                HdnErrMsgvalue.Value = ""
            Else
                ' ViewState holds the strings "True"/"False". "True" means an Up navigation was
                ' deferred until the message was acknowledged, so ProcBtnUp runs now and the rest
                ' of the handler is skipped.
                If ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                    If IsChildPage Then
                        ' Records in session that the Up button triggered this navigation from a
                        ' child page.
                        Session("BtnTriggered") = "BtnUp"
                    End If
                    ViewState("IsFromPostBack") = "False"
                    ' Position 2 of the pipe-separated HdnPageQryStrVal is the screen ID, which is
                    ' the same key prefix AsgnEntColintoStorage and AsgnDsfldsintoSession use.
                    Dim strScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) 'ScreenId from HdnPageQryStrVal Value
                    ' With both cached objects removed, the next GetEntColFrmStorage call rebuilds
                    ' the collection through procInitEntVar instead of reusing this screen's
                    ' state.
                    Session(strScrId & "EntColl") = Nothing
                    Session(strScrId & "Dsflds") = Nothing
                    Exit Sub
                End If
                If Not IsNothing(ViewState("IsFromEvent")) Then
                    ' IsFromEvent may hold "flag#controlId". For example, "True#txtAmt" leaves
                    ' "True" in ViewState and moves focus to txtAmt. With three or more parts no
                    ' case matches and the stored value stays as it was.
                    Dim arrFromEvent() As String = ViewState("IsFromEvent").Split("#") 'Get the Ctrl All to Post event
                    Select Case arrFromEvent.Length
                        Case 0
                            ViewState("IsFromEvent") = "False"
                        Case 1
                            ViewState("IsFromEvent") = arrFromEvent(0)
                        Case 2
                            ViewState("IsFromEvent") = arrFromEvent(0)
                            SetFocus(arrFromEvent(1))
                    End Select
                End If
                ' Any value other than "True" is handled as a toolbar-action message. A "True"
                ' value is only reset to "False" in the Else branch below.
                If ViewState("IsFromEvent") <> "True" Then
                    ' Only mode "C" with a Process message changes state here. "N" marks a cancel.
                    ' Any other answer, on a page with a child page, saves the current operation
                    ' tag and switches the pending action to "M".
                    If ToolTxt.Value = "C" Then
                        If FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("Process")) Then
                            If strBtnClick = "N" Then
                                blnHasProcess = True
                            Else
                                If blnHasChildPage Then
                                    ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                                    ViewState("PreTBAction") = "M"
                                End If
                            End If
                        End If
                    End If

                    ' Page data is reloaded before the toolbar state is restored, and this call is
                    ' made on every path through this branch.
                    FnRetriveFromDs()
                    If blnHasProcess Then
                        ' "Z" is the value procInitEntVar gives evOprtnTag at start, so a cancel
                        ' returns the operation tag to its initial value.
                        ViewState("PreTBAction") = "Z"
                        ProcCancelAction()
                    Else
                        ' On screens opened with SCRTYP=V (read in ProcRefreshSessions), a pending
                        ' "V" action becomes "Z" and is replayed through FnToolbarActions.
                        If StrScrType = "V" And ViewState("PreTBAction") = "V" Then
                            ViewState("PreTBAction") = "Z"
                            FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                            FnToolbarActions(ViewState("PreTBAction"), True)
                        End If
                    End If
                    ' Whatever branch ran, evOprtnTag, the ToolTxt hidden field and the toolbar
                    ' all end on the final PreTBAction, so the client and server modes match.
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                    ToolTxt.Value = ViewState("PreTBAction")
                    FnRecModifyStatus(True)
                    FnChangeToPreTBAction()
                Else
                    ViewState("IsFromEvent") = "False"
                End If

            End If

        Catch ex As Exception
            ' Publishes the error, stores a message in the session language, and redirects to the
            ' shared error page.
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Drops the page-level references at the end of each request. Session entries stored earlier
    ''' still hold their own references, because only these fields are cleared.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        Try
            ActionTag = Nothing
            objErr = Nothing
            objTdll = Nothing
            objUIFunctions = Nothing
            StrSeperator = Nothing
            strlang = Nothing
            dsXML = Nothing
            StrErrMsg = Nothing
            blnAllowOverride = False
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
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Builds 24 entity variables (ReDim gives indexes 0 to 23). Each is a Collection with its
    ''' value under key "INNERTEXT" and its variable name under key "NAME". Values come from
    ''' session, from HdnPageQryStrVal positions, or start as empty strings; evOprtnTag starts as
    ''' "Z".
    ''' </summary>
    Private Sub procInitEntVar()
        Try
            ' ReDim without Preserve discards the existing elements, so this call replaces the
            ' whole array rather than merging into it.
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
            ' Positions 1, 2 and 4 of HdnPageQryStrVal are menu ID, screen ID and access rights,
            ' the same MId|ScrId|MenuPath|AccessRights layout that ProcBtnUp writes.
            ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT") 'Menu ID
            ColnEntVar(4).Add("evMnuId", "NAME")
            ColnEntVar(5) = New Collection
            ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT") 'ScreenId
            ColnEntVar(5).Add("evScrId", "NAME")
            ColnEntVar(6) = New Collection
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
            ColnEntVar(14).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 4), "INNERTEXT") 'Access Rights
            ColnEntVar(14).Add("evAccessRights", "NAME")
            ColnEntVar(15) = New Collection
            ColnEntVar(15).Add(Session("evDateTime"), "INNERTEXT")
            ColnEntVar(15).Add("evDateTime", "NAME")
            ColnEntVar(16) = New Collection
            ColnEntVar(16).Add(Session("evUsrBrwLang"), "INNERTEXT")
            ColnEntVar(16).Add("evUsrBrwLang", "NAME")
            ColnEntVar(17) = New Collection
            ' The ASP.NET session ID is the same for every page in one user session, so this value
            ' is unique per session, not per page.
            ColnEntVar(17).Add(Session.SessionID, "INNERTEXT")
            ColnEntVar(17).Add("evGenUniqueID", "NAME")
            ColnEntVar(18) = New Collection
            ColnEntVar(18).Add("", "INNERTEXT")
            ColnEntVar(18).Add("evOMSplValue", "NAME")
            ColnEntVar(19) = New Collection
            ColnEntVar(19).Add("", "INNERTEXT")
            ColnEntVar(19).Add("evOMSessionValue", "NAME")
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
        Catch
            ' A bare Throw rethrows with the original stack trace, leaving handling to the calling
            ' event handler.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Fetches the parent menu entry for the current screen and emits a startup script that calls
    ''' the client FnLinkUp with its link. The first argument joins screen ID, user ID and time of
    ''' day; for example, screen "S01" and user "U1" give "S01U1" followed by a string such as
    ''' "10:15:00.1234567".
    ''' </summary>
    Private Sub ProcBtnUp()
        Try
            Dim dsResult As DataSet = New DataSet
            dsResult = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            If dsResult.Tables.Count > 0 Then
                Dim drw As DataRow = dsResult.Tables(0).Rows(0)
                ' HdnPageQryStrVal is briefly overwritten with the target's
                ' MId|ScrId|MenuPath|AccessRights so that FnRetPageHdnVal can read its parts. It
                ' is restored below, so the page's own value is unchanged afterwards.
                Dim strPageQryStrVal As String = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = Trim(FnChkDBNull(drw.Item("MId"), "String")) + "|"
                HdnPageQryStrVal.Value += Trim(FnChkDBNull(drw.Item("ScrId"), "String")) + "|"
                HdnPageQryStrVal.Value += Trim(FnChkDBNull(drw.Item("MenuPath"), "String")) + "|"
                HdnPageQryStrVal.Value += Trim(FnChkDBNull(drw.Item("AccessRights"), "String"))
                Dim strlink As String = Trim(FnChkDBNull(drw.Item("link"), "String"))
                Dim strMnuType As String = Trim(FnChkDBNull(drw.Item("MnuType"), "String"))
                ' Main menu ("M") links are used as they are. Other links get query parameters,
                ' e.g. "X.aspx" with rights "A", MId "10", ScrId "S02" and path "P" becomes
                ' "X.aspx?ACR=A&MID=10&SCR=S02&MPT=P".
                If strMnuType = "M" Then 'Main Menu
                    strlink = strlink
                Else
                    strlink = strlink & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) & "&MID=" & _
                                    FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) & "&SCR=" & _
                                    FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "&MPT=" & _
                                    FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                End If
                HdnPageQryStrVal.Value = strPageQryStrVal
                drw = Nothing
                Dim strScript As String = "<SCRIPT language='javascript'>FnLinkUp('" & strlink & "')</SCRIPT>"
                ' Startup scripts are keyed, so a second "UpMenu" registration in the same request
                ' is ignored, while ProcBtnClose's "CloseMenu" key can coexist with it.
                RegisterStartupScript("UpMenu", strScript)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same steps as ProcBtnUp but reads the top menu entry through FnGetTopMenuDetl
    ''' and registers its script under "CloseMenu".
    ''' </summary>
    Private Sub ProcBtnClose()
        Try
            Dim dsResult As DataSet = New DataSet
            dsResult = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            If dsResult.Tables.Count > 0 Then
                Dim drw As DataRow = dsResult.Tables(0).Rows(0)
                Dim strPageQryStrVal As String = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = Trim(FnChkDBNull(drw.Item("MId"), "String")) + "|"
                HdnPageQryStrVal.Value += Trim(FnChkDBNull(drw.Item("ScrId"), "String")) + "|"
                HdnPageQryStrVal.Value += Trim(FnChkDBNull(drw.Item("MenuPath"), "String")) + "|"
                HdnPageQryStrVal.Value += Trim(FnChkDBNull(drw.Item("AccessRights"), "String"))
                Dim strlink As String = Trim(FnChkDBNull(drw.Item("link"), "String"))
                Dim strMnuType As String = Trim(FnChkDBNull(drw.Item("MnuType"), "String"))
                If strMnuType = "M" Then 'Main Menu
                    strlink = strlink
                Else
                    strlink = strlink & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) & "&MID=" & _
                                    FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) & "&SCR=" & _
                                    FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "&MPT=" & _
                                    FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                End If
                HdnPageQryStrVal.Value = strPageQryStrVal
                drw = Nothing
                Dim strScript As String = "<SCRIPT language='javascript'>FnLinkUp('" & strlink & "')</SCRIPT>"
                RegisterStartupScript("CloseMenu", strScript)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Caches ColnEntVar under screen ID + "EntColl" so GetEntColFrmStorage can restore it on a
    ''' later request; the per-screen key keeps each screen's collection separate within one
    ''' session.
    ''' </summary>
    Private Sub AsgnEntColintoStorage()
        Try
            Dim vstrScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(vstrScrId & "EntColl") Is Nothing Then
                Session.Add(vstrScrId & "EntColl", ColnEntVar)
            Else
                Session(vstrScrId & "EntColl") = ColnEntVar
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Restores the collection saved by AsgnEntColintoStorage. When there is none (first load, or
    ''' after btnHdnErrMsg_ServerClick cleared it), procInitEntVar builds a new one.
    ''' </summary>
    Private Sub GetEntColFrmStorage()
        Try
            Dim vstrScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not Session(vstrScrId & "EntColl") Is Nothing Then
                ColnEntVar = Session(vstrScrId & "EntColl")
            Else
                procInitEntVar()
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Stores dsFlds under screen ID + "Dsflds", to be read back by GetDsfldsFrmSession.
    ''' </summary>
    Private Sub AsgnDsfldsintoSession()
        Try
            Dim vstrScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(vstrScrId & "Dsflds") Is Nothing Then
                Session.Add(vstrScrId & "Dsflds", dsFlds)
            Else
                Session(vstrScrId & "Dsflds") = dsFlds
            End If
        Catch
            Throw
        End Try
    End Sub

    Private Sub GetDsfldsFrmSession()
        Try
            Dim vstrScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' Unlike GetEntColFrmStorage, a missing entry is not rebuilt here, so dsFlds keeps its
            ' current value, which may be Nothing.
            If Not Session(vstrScrId & "Dsflds") Is Nothing Then
                dsFlds = Session(vstrScrId & "Dsflds")
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Uses the user's browser language if it is in session and the branch default otherwise.
    ''' strlang is what TTException.GetErrMsg receives in the error handlers.
    ''' </summary>
    Private Sub ProcRefreshSessions()
        Try
            If Not IsNothing(Session("evUsrBrwLang")) Then
                strlang = Session("evUsrBrwLang")
            Else
                strlang = Session("evBrDefLangId")
            End If
            tdBusDt.InnerText = Session("evBusnsDt")
            ' Shows the server's current date, while tdBusDt above shows the session business
            ' date; the two can differ.
            sbDatePnl.InnerText = Now.Date
            FnRecModifyStatus(False)
            ' StrScrType comes from the SCRTYP query value, and btnHdnErrMsg_ServerClick compares
            ' it with "V".
            StrScrType = Request.QueryString("SCRTYP")
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Fills the page header from HdnPageQryStrVal positions 1 to 3 (menu ID, screen ID, menu path)
    ''' and from session values for the bank, branch, company and product.
    ''' </summary>
    Private Sub ProcAsgnEntValues()
        Try
            HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")
            LBLCmpName.Text = Session("evCmpName")
            tdPrdDesc.InnerText = Session("evPrdDesc")
            ' Shows the user as "user[role]", e.g. "U1[R1]".
            sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"
        Catch
            Throw
        End Try
    End Sub

End Class
End Namespace
