Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.TTErrorHandler
Namespace WELNONO
Partial Public Class UL_ServiceTaxTxn_SO
    Inherits System.Web.UI.Page


#Region "Page Events"

    ''' <summary>
    ''' Code-behind for a service tax transaction page that handles the postback from a hidden
    ''' error-message button, navigation to the parent or top menu, and per-screen caching of page
    ''' state in Session. The button handler reads the user's answer from HdnErrMsgvalue and chooses
    ''' one of three paths: rerun the toolbar action with override allowed, navigate up, or restore
    ''' the previous toolbar state. The Session entries are keyed by the screen id taken from the
    ''' pipe-separated HdnPageQryStrVal, so the store and fetch helpers must run while that field
    ''' still holds this page's own values. Page_Unload clears the page fields after each request,
    ''' so they are rebuilt from ViewState and Session on the next one.
    ''' </summary>
    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        Try
            Dim blnClse As Boolean = False
            Dim strErrMsgVal As String = HdnErrMsgvalue.Value
            ' An answer of "Y" only triggers an override when the stored error text contains a
            ' BRExceptions message; the toolbar action kept in ToolTxt is then run again with
            ' blnAllowOverride set.
            If strErrMsgVal = "Y" And FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("BRExceptions")) = True Then
                blnAllowOverride = True
                ' Resets the operation tag to the action that raised the message, so the rerun
                ' behaves like the original request.
                Call FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                Call FnToolbarActions(ToolTxt.Value.Trim, True)
                ' Clearing the answer stops a later postback from repeating the override.
                HdnErrMsgvalue.Value = ""

            ElseIf ViewState("IsFromPostBack") = "True" Then
                ' A postback that came from the up button sends the user to the parent menu
                ' through a startup script.
                ProcBtnUp()
                If IsChildPage Then
                    Session("BtnTriggered") = "BtnUp"
                End If
                ViewState("IsFromPostBack") = "False"
                ' The cached entity collection and field dataset for this screen are dropped, so
                ' the next visit rebuilds them through procInitEntVar; Exit Sub skips the state
                ' restore below.
                Dim strScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, ScrId)
                Session(strScrId & "EntColl") = Nothing
                Session(strScrId & "Dsflds") = Nothing
                Exit Sub
            Else
                If Not IsNothing(ViewState("IsFromEvent")) Then
                    ' IsFromEvent may hold "flag#controlId"; for example "True#txtAmt" becomes
                    ' "True" and moves focus to txtAmt. With three or more parts the value is left
                    ' as is, so it will not equal "True" below.
                    Dim Params() As String = ViewState("IsFromEvent").Split("#")
                    Select Case Params.Length
                        Case 0
                            ViewState("IsFromEvent") = "False"
                        Case 1
                            ViewState("IsFromEvent") = Params(0)
                        Case 2
                            ViewState("IsFromEvent") = Params(0)
                            Call SetFocus(Params(1))
                    End Select
                End If

                If ViewState("IsFromEvent") <> "True" Then
                    ' Toolbar action "C" together with a Process message means the operation did
                    ' not succeed; an answer of "N" closes the record, otherwise a page with
                    ' children keeps its operation tag and switches to "M".
                    If ToolTxt.Value = "C" AndAlso FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("Process")) Then
                        'Return error message, indicate that Operation is not successful
                        If strErrMsgVal = "N" Then
                            blnClse = True
                        ElseIf blnHasChildPage Then
                            ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                            ViewState("PreTBAction") = "M"
                        End If
                    End If
                    ' Reloads the page fields from the dataset before the toolbar state is
                    ' rebuilt.
                    FnRetriveFromDs()
                    If blnClse Then
                        ' "Z" is the same starting operation tag that procInitEntVar assigns, so
                        ' cancelling returns the page to that state.
                        ViewState("PreTBAction") = "Z"
                        ProcCancelAction()
                    ElseIf StrScrType = "V" And ViewState("PreTBAction") = "V" Then
                        ViewState("PreTBAction") = "Z"
                        Call FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                        FnToolbarActions(ViewState("PreTBAction"), True)
                    End If
                    ' Syncs the operation tag, the toolbar text and the modify status to the
                    ' action being restored.
                    Call FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                    ToolTxt.Value = ViewState("PreTBAction")
                    FnRecModifyStatus(True)
                    FnChangeToPreTBAction()
                Else
                    ' Resets the flag so the next postback takes the normal path.
                    ViewState("IsFromEvent") = "False"
                End If
            End If
        Catch ex As Exception
            ' Errors are published, their text is stored in Session for the shared error page, and
            ' the browser is redirected there.
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    ''' <summary>
    ''' Releases page-level references once the response is done; setting the Boolean fields to
    ''' Nothing makes them False.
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
    ''' Builds the 24 entity variables (indexes 0 to 23), each a Collection holding the value under
    ''' key "INNERTEXT" and the variable name under key "NAME". Values come from Session, from the
    ''' hidden query-string field, or start as fixed defaults.
    ''' </summary>
    Private Sub procInitEntVar()
        Try
            ' ReDim with upper bound 23 gives exactly the 24 slots filled below; adding a variable
            ' means raising this bound too.
            ReDim ColnEntVar(23)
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
            ' Menu id, screen id and access rights come from this page's hidden query-string field
            ' rather than from Session.
            ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuId), "INNERTEXT", , )
            ColnEntVar(4).Add("evMnuId", "NAME", , )

            ColnEntVar(5) = New Collection
            ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, ScrId), "INNERTEXT", , )
            ColnEntVar(5).Add("evScrId", "NAME", , )

            ColnEntVar(6) = New Collection
            ' The operation tag starts at "Z", the reset value used by the button handler.
            ColnEntVar(6).Add("Z", "INNERTEXT", , )
            ColnEntVar(6).Add("evOprtnTag", "NAME", , )

            ColnEntVar(7) = New Collection
            ' The empty entries are placeholders that the rest of the page fills in later.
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
            ColnEntVar(14).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, AccessRights), "INNERTEXT", , )
            ColnEntVar(14).Add("evAccessRights", "NAME", , )

            ColnEntVar(15) = New Collection
            ColnEntVar(15).Add(Session("evDateTime"), "INNERTEXT", , )
            ColnEntVar(15).Add("evDateTime", "NAME", , )

            ColnEntVar(16) = New Collection
            ColnEntVar(16).Add(Session("evUsrBrwLang"), "INNERTEXT", , )
            ColnEntVar(16).Add("evUsrBrwLang", "NAME", , )

            ColnEntVar(17) = New Collection
            ' The ASP.NET session id serves as the unique id for this user's requests.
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
            ' Rethrows so the calling event's handler publishes the error and redirects.
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Looks up the parent menu entry and registers a client script that opens it.
    ''' </summary>
    Private Sub ProcBtnUp()
        Dim dsTp As DataSet, dr As DataRow, up_Link As String, LinkPath As String, Scriptsting As String
        Try
            dsTp = New DataSet
            ' The first argument joins the screen id, user id and current time of day, giving a
            ' different value on each call.
            dsTp = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, ScrId) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuId), Session("evUsrId"), Session("evJobRole"))
            If dsTp.Tables.Count > 0 Then
                dr = dsTp.Tables(0).Rows(0)
                ' HdnPageQryStrVal is overwritten with the parent's
                ' "MId|ScrId|MenuPath|AccessRights" so FnRetPageHdnVal can read the parent's
                ' fields, then restored so the page keeps its own context.
                Dim tmp As String = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = FnChkDBNull(dr("MId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(dr("ScrId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(dr("MenuPath"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(dr("AccessRights"), "String").Trim
                up_Link = FnChkDBNull(dr("link"), "String").Trim
                Dim meType As String = FnChkDBNull(dr("MnuType"), "String").Trim
                ' A menu-type entry ("M") uses its link bare; any other type gets its context
                ' appended, for example "page.aspx?ACR=..&MID=..&SCR=..&MPT=..".
                If meType = "M" Then
                    LinkPath = up_Link
                Else
                    LinkPath = up_Link + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, AccessRights) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuId) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, ScrId) + "&MPT=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, MenuPath)
                End If
                HdnPageQryStrVal.Value = tmp
                dr = Nothing
                ' The script calls FnLinkUp in the browser when the page loads; the "UpMenu" key
                ' lets only one such script be registered per response.
                Scriptsting = "<SCRIPT language='javascript'>FnLinkUp('" + LinkPath + "')</SCRIPT>"
                RegisterStartupScript("UpMenu", Scriptsting)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as ProcBtnUp, but it reads the top menu entry and registers its script under
    ''' "CloseMenu".
    ''' </summary>
    Private Sub ProcBtnClose()
        Dim dsTp As DataSet, dr As DataRow, up_Link As String, LinkPath As String, Scriptsting As String
        Try
            dsTp = New DataSet
            dsTp = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, ScrId) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuId), Session("evUsrId"), Session("evJobRole"))

            If dsTp.Tables.Count > 0 Then
                dr = dsTp.Tables(0).Rows(0)
                Dim tmp As String = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = FnChkDBNull(dr("MId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(dr("ScrId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(dr("MenuPath"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(dr("AccessRights"), "String").Trim
                up_Link = FnChkDBNull(dr("link"), "String").Trim
                Dim meType As String = FnChkDBNull(dr("MnuType"), "String").Trim
                If meType = "M" Then
                    LinkPath = up_Link
                Else
                    LinkPath = up_Link + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, AccessRights) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuId) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, ScrId) + "&MPT=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, MenuPath)
                End If
                HdnPageQryStrVal.Value = tmp
                dr = Nothing
                Scriptsting = "<SCRIPT language='javascript'>FnLinkUp('" + LinkPath + "')</SCRIPT>"
                RegisterStartupScript("CloseMenu", Scriptsting)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' Stores the entity collection under the screen id plus "EntColl"; both branches leave the
    ''' same reference in Session.
    ''' </summary>
    Private Sub AsgnEntColintoStorage()
        Try
            Dim strScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, ScrId)
            If Session(strScrId + "EntColl") Is Nothing Then
                Session.Add(strScrId + "EntColl", ColnEntVar)
            Else
                Session(strScrId + "EntColl") = ColnEntVar
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Reuses the cached entity collection for this screen, or builds a new one through
    ''' procInitEntVar when none is cached.
    ''' </summary>
    Private Sub GetEntColFrmStorage()
        Try
            Dim strScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, ScrId)
            If Session(strScrId + "EntColl") IsNot Nothing Then
                ColnEntVar = Session(strScrId + "EntColl")
            Else
                procInitEntVar()
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Caches the field dataset under the screen id plus "Dsflds", following the same key scheme as
    ''' the entity collection.
    ''' </summary>
    Private Sub AsgnDsfldsintoSession()
        Try
            Dim strScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, ScrId)
            If Session(strScrId + "Dsflds") Is Nothing Then
                Session.Add(strScrId + "Dsflds", dsFlds)
            Else
                Session(strScrId + "Dsflds") = dsFlds
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' When nothing is cached, dsFlds keeps whatever value it already had.
    ''' </summary>
    Private Sub GetDsfldsFrmSession()
        Try
            Dim strScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, ScrId)
            If Session(strScrId + "Dsflds") IsNot Nothing Then
                dsFlds = CType(Session(strScrId + "Dsflds"), DataSet)
            End If
        Catch
            Throw
        End Try
    End Sub
    Private Sub ProcRefreshSessions()
        Try

            ' The browser language set for the user takes priority; the branch's default language
            ' is used only when it is missing.
            If Not IsNothing(Session("evUsrBrwLang")) Then
                strlang = Session("evUsrBrwLang")
            Else
                strlang = Session("evBrDefLangId")
            End If

            tdBusDt.InnerText = Session("evBusnsDt")
            sbDatePnl.InnerText = Now.Date
            ' Passes False to the modify-status routine each time the session values are
            ' refreshed, unlike the True passed after a restore.
            FnRecModifyStatus(False)
            ' SCRTYP holds the screen type that the button handler compares with "V".
            StrScrType = Request.QueryString("SCRTYP")
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Fills the page header from the hidden query-string field and from Session values.
    ''' </summary>
    Private Sub ProcAsgnEntValues()
        Try

            Me.HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuId)
            Me.HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, ScrId)
            tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, MenuPath)
            ' Bank and branch names are shown joined by a hyphen, for example "Bank-Branch".
            tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")
            LBLCmpName.Text = Session("evCmpName")
            tdPrdDesc.InnerText = Session("evPrdDesc")
            ' The user panel shows the user id followed by the job role in square brackets.
            sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"

        Catch
            Throw
        End Try
    End Sub


#End Region

#Region "Functions and Methods "

#End Region


#Region "usercontrols"


#End Region

End Class
End Namespace
