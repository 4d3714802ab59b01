Imports System
Imports TTDataAccess
Imports System.Data
Imports System.Web.UI
Imports TTDateWeb.DateWeb
Imports WelnoNofrw.FRW
Imports WELNONOFRW.FRW.TTErrorHandler
Imports WelnoNo
Imports System.Web.UI.WebControls.WebControl
Imports Microsoft.VisualBasic
Imports TTSelector.Selector
Imports TTtextArea

Namespace WELNONO
    Partial Public Class UL_MiscTrans_SO_Add
        Inherits System.Web.UI.Page

#Region "              VIEW STATES "
#End Region

#Region "Form Constrols And Other Variable Defn"
#End Region


        Private Sub btnHdnErrMsg_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick

            Try

                Dim blnRefresh As Boolean = False
                Dim strHdnErrMsgVal As String

                strHdnErrMsgVal = HdnErrMsgvalue.Value
                ' The override branch runs only when the user answered "Y" and the stored return
                ' message holds a BRExceptions type. It turns on the override flag, puts the
                ' operation tag back to the previous toolbar action and re-runs the toolbar action
                ' held in ToolTxt. Because `And` is used rather than `AndAlso`, FnIsMsgTypeExist
                ' is evaluated even when the answer is not "Y".
                If strHdnErrMsgVal = "Y" And FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("BRExceptions")) Then
                    blnAllowOverride = True
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                    FnToolbarActions(ToolTxt.Value.Trim, True)
                    ' The hidden answer is cleared before leaving, so a later postback of the same
                    ' button does not repeat the override.
                    HdnErrMsgvalue.Value = ""
                    Exit Sub
                End If
                ' A pending "up" navigation takes priority over every other branch below. After
                ' navigating, the flag is reset and the per-screen session caches are dropped, so
                ' the screen rebuilds its entity collection and field data on its next load.
                If ViewState("IsFromPostBack") = "True" Then

                    ProcBtnUp()
                    If IsChildPage = True Then
                        Session("BtnTriggered") = "BtnUp"
                    End If
                    ViewState("IsFromPostBack") = "False"
                    Dim strTmpPgeLevelHdn As String
                    ' Field 2 of the pipe-delimited hidden value is the screen id, which is the
                    ' same key prefix that AsgnEntColintoStorage and AsgnDsfldsintoSession use
                    ' when storing these entries.
                    strTmpPgeLevelHdn = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

                    Session(strTmpPgeLevelHdn & "EntColl") = Nothing
                    Session(strTmpPgeLevelHdn & "Dsflds") = Nothing
                    Exit Sub

                ElseIf Not IsNothing(ViewState("IsFromEvent")) Then

                    ' IsFromEvent may carry a control id after "#". For example, "True#txtAmt"
                    ' splits into 2 parts, so the flag becomes "True" and focus moves to txtAmt. A
                    ' value with no "#" is kept as the single part. With three or more parts no
                    ' case matches and the stored value stays unsplit.
                    Dim mrecArr() As String = ViewState("IsFromEvent").Split("#")
                    Select Case mrecArr.Length
                        Case 0
                            ViewState("IsFromEvent") = "False"
                        Case 1
                            ViewState("IsFromEvent") = mrecArr(0)
                        Case 2
                            ViewState("IsFromEvent") = mrecArr(0)
                            SetFocus(mrecArr(1))
                    End Select

                End If
                ' Only the "True" flag skips the restore below; any other value, including one
                ' left unsplit above, falls through to the restore path.
                If ViewState("IsFromEvent") <> "True" Then

                    ' The refresh decision applies only to the "C" toolbar action when the return
                    ' message contains a Process type. Answering "N" forces a cancel further down.
                    ' Any other answer, on a page with a child page, saves the current operation
                    ' tag and makes "M" the action to return to.
                    If ToolTxt.Value = "C" Then
                        If FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("Process")) Then
                            If strHdnErrMsgVal = "N" Then
                                blnRefresh = True
                            Else
                                If blnHasChildPage Then
                                    ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                                    ViewState("PreTBAction") = "M"
                                End If
                            End If
                        End If
                    End If

                    ' This runs on every non-event path, before the previous toolbar action is
                    ' chosen and applied below.
                    FnRetriveFromDs()
                    ' A refresh resets the previous action to "Z" before cancelling, so the lines
                    ' below apply "Z" rather than the action that was in progress.
                    If blnRefresh = True Then
                        ViewState("PreTBAction") = "Z"
                        ProcCancelAction()
                    ElseIf StrScrType = "V" And ViewState("PreTBAction") = "V" Then
                        ViewState("PreTBAction") = "Z"
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                        FnToolbarActions(ViewState("PreTBAction"), True)
                    End If

                    ' On every non-event path the entity operation tag and the client toolbar
                    ' field both end up equal to PreTBAction, so server and browser agree on the
                    ' current mode.
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                    ToolTxt.Value = ViewState("PreTBAction")
                    ' True here, as opposed to the False passed in ProcRefreshSessions.
                    FnRecModifyStatus(True)
                    FnChangeToPreTBAction()
                Else
                    ' The event flag is consumed once, so the next click takes the normal restore
                    ' path.
                    ViewState("IsFromEvent") = "False"
                End If

            Catch Exp As Exception
                ' Errors are published, then a message built in the current language is stored in
                ' Session under TTErrMsg for the shared error page, and the browser is redirected
                ' there.
                ExceptionManager.Publish(Exp)
                Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, Exp)
                Response.Redirect("/Includes/TTErrPage.aspx")
            End Try

        End Sub

        ''' <summary>
        ''' Destroy all the page variables
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Unload
            Try

                ' Only this page's references are cleared. Objects that AsgnEntColintoStorage and
                ' AsgnDsfldsintoSession placed in Session stay reachable through Session.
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

            Catch Exp As Exception
                ExceptionManager.Publish(Exp)
                Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, Exp)
                Response.Redirect("/Includes/TTErrPage.aspx")
            End Try

        End Sub

        ''' <summary>
        ''' Initialize Page Variable For Entity Contaol values
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub procInitEntVar()
            Try

                ' ReDim with upper bound 23 gives 24 slots, indices 0 to 23. Each slot is a
                ' Collection keyed "INNERTEXT" for the value and "NAME" for the entity variable
                ' name, and a second Add with the same key in one Collection would raise an error.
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
                ' The hidden page value is read by 1-based field: 1 menu id, 2 screen id, 3 menu
                ' path, 4 access rights. This is the same order ProcBtnUp writes as
                ' MId|ScrId|MenuPath|AccessRights.
                ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT")
                ColnEntVar(4).Add("evMnuId", "NAME")

                ColnEntVar(5) = New Collection
                ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT")
                ColnEntVar(5).Add("evScrId", "NAME")

                ColnEntVar(6) = New Collection
                ' The operation tag starts at "Z", the same value btnHdnErrMsg_ServerClick uses
                ' when it resets or cancels the page.
                ColnEntVar(6).Add("Z", "INNERTEXT")
                ColnEntVar(6).Add("evOprtnTag", "NAME")

                ColnEntVar(7) = New Collection
                ' Entries given an empty value here are not taken from Session at start-up.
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
                ' The ASP.NET session id is used as this entity's unique id, so it stays the same
                ' for all requests within one session.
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

            Catch Exp As Exception
                ' Rethrowing with a bare Throw keeps the stack trace, so the calling event handler
                ' can publish the exception and redirect.
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Proecedure to fetch the link to page op until whciha can have a link.
        ''' </summary>
        ''' <remarks></remarks> 
        Private Sub ProcBtnUp()
            Try
                Dim DsTempUpMenu As New DataSet
                Dim strLink, strTargetUrl, strMnuType, strScriptMsgText, BuildUrl As String
                Dim DrTmpUpMenu As DataRow

                ' The first argument joins the screen id, the user id and the current time of day,
                ' so it differs from call to call. The other arguments are the menu id, user id
                ' and job role.
                DsTempUpMenu = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString(), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))

                ' Only the first row of the first table is used. A returned table with no rows
                ' raises an error here, which is rethrown to the caller.
                If DsTempUpMenu.Tables.Count > 0 Then
                    DrTmpUpMenu = DsTempUpMenu.Tables(0).Rows(0)
                    ' The current hidden value is saved because the field is temporarily
                    ' overwritten with the target menu's fields, so FnRetPageHdnVal can read them
                    ' while the URL is built. It is restored below.
                    BuildUrl = HdnPageQryStrVal.Value
                    HdnPageQryStrVal.Value = Trim(FnChkDBNull(DrTmpUpMenu.Item("MId"), "String")) + "|"
                    HdnPageQryStrVal.Value += Trim(FnChkDBNull(DrTmpUpMenu.Item("ScrId"), "String")) + "|"
                    HdnPageQryStrVal.Value += Trim(FnChkDBNull(DrTmpUpMenu.Item("MenuPath"), "String")) + "|"
                    HdnPageQryStrVal.Value += Trim(FnChkDBNull(DrTmpUpMenu.Item("AccessRights"), "String"))
                    strLink = Trim(FnChkDBNull(DrTmpUpMenu.Item("link"), "String"))
                    strMnuType = Trim(FnChkDBNull(DrTmpUpMenu.Item("MnuType"), "String"))
                    ' Menu type "M" uses the link as it is. Otherwise the link gets ACR, MID, SCR
                    ' and MPT parameters, e.g. link x.aspx with MId 12, ScrId S5 and rights RW
                    ' gives "x.aspx?ACR=RW&MID=12&SCR=S5&MPT=" followed by the path.
                    If strMnuType = "M" Then
                        strTargetUrl = strLink
                    Else
                        strTargetUrl = strLink + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                    End If
                    HdnPageQryStrVal.Value = BuildUrl
                    DrTmpUpMenu = Nothing
                    ' The URL is placed inside a single-quoted JavaScript string, so the client
                    ' function FnLinkUp receives it when the startup script runs after the page
                    ' loads.
                    strScriptMsgText = "<SCRIPT language='javascript'>FnLinkUp('" & strTargetUrl & "')</SCRIPT>"
                    RegisterStartupScript("UpMenu", strScriptMsgText)
                End If

            Catch Exp As Exception
                Throw
            End Try

        End Sub

        ''' <summary>
        ''' Procedure to fetch the link to the frames page.
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub ProcBtnClose()
            Try
                Dim DsTempUpMenu As New DataSet
                Dim strLink, strTargetUrl, strMnuType, strScriptMsgText, BuildUrl As String
                Dim DrTmpUpMenu As DataRow
                ' Same steps as ProcBtnUp but using the top-menu lookup. The script key
                ' "CloseMenu" differs from "UpMenu", so each key is registered separately.
                DsTempUpMenu = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString(), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
                If DsTempUpMenu.Tables.Count > 0 Then
                    DrTmpUpMenu = DsTempUpMenu.Tables(0).Rows(0)
                    BuildUrl = HdnPageQryStrVal.Value
                    HdnPageQryStrVal.Value = Trim(FnChkDBNull(DrTmpUpMenu.Item("MId"), "String")) + "|"
                    HdnPageQryStrVal.Value += Trim(FnChkDBNull(DrTmpUpMenu.Item("ScrId"), "String")) + "|"
                    HdnPageQryStrVal.Value += Trim(FnChkDBNull(DrTmpUpMenu.Item("MenuPath"), "String")) + "|"
                    HdnPageQryStrVal.Value += Trim(FnChkDBNull(DrTmpUpMenu.Item("AccessRights"), "String"))
                    strLink = Trim(FnChkDBNull(DrTmpUpMenu.Item("link"), "String"))
                    strMnuType = Trim(FnChkDBNull(DrTmpUpMenu.Item("MnuType"), "String"))
                    If strMnuType = "M" Then
                        strTargetUrl = strLink
                    Else
                        strTargetUrl = strLink + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                    End If
                    HdnPageQryStrVal.Value = BuildUrl
                    DrTmpUpMenu = Nothing
                    strScriptMsgText = "<SCRIPT language='javascript'>FnLinkUp('" & strTargetUrl & "')</SCRIPT>"
                    RegisterStartupScript("CloseMenu", strScriptMsgText)
                End If

            Catch Exp As Exception
                Throw
            End Try

        End Sub
        ''' <summary>
        ''' Asgn All Collections into Session if is new completely
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        Private Sub AsgnEntColintoStorage()
            Try

                ' Entries are keyed by screen id, so different screens in one session keep
                ' separate collections. Both branches leave the key pointing at the current
                ' ColnEntVar.
                Dim strScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                If Session(strScrId & "EntColl") Is Nothing Then
                    Session.Add(strScrId & "EntColl", ColnEntVar)
                Else
                    Session(strScrId & "EntColl") = ColnEntVar
                End If

            Catch Exp As Exception
                Throw
            End Try

        End Sub

        ''' <summary>
        ''' Get All Collections From Session
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub GetEntColFrmStorage()
            Try

                Dim strScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                ' When nothing is stored, for example on the first visit or after the up path
                ' cleared the key, the collections are rebuilt from Session and the hidden page
                ' value.
                If Session(strScrId & "EntColl") IsNot Nothing Then
                    ColnEntVar = Session(strScrId & "EntColl")
                Else
                    procInitEntVar()
                End If

            Catch Exp As Exception
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Stores dsFlds under the screen id plus "Dsflds", the key that btnHdnErrMsg_ServerClick
        ''' clears on the up path.
        ''' </summary>
        Private Sub AsgnDsfldsintoSession()

            Try
                Dim strScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                If Session(strScrId & "Dsflds") Is Nothing Then
                    Session.Add(strScrId & "Dsflds", dsFlds)
                Else
                    Session(strScrId & "Dsflds") = dsFlds
                End If

            Catch Exp As Exception
                Throw
            End Try
        End Sub

        Private Sub GetDsfldsFrmSession()

            Try
                Dim strScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                ' Unlike GetEntColFrmStorage there is no fallback, so dsFlds keeps its current
                ' value when the key is absent.
                If Session(strScrId & "Dsflds") IsNot Nothing Then
                    dsFlds = Session(strScrId & "Dsflds")
                End If

            Catch Exp As Exception
                Throw
            End Try
        End Sub

        Private Sub ProcRefreshSessions()

            Try
                ' The browser language is preferred, and the branch default language is used only
                ' when it is missing. This value feeds the error messages built in the handlers.
                If Not IsNothing(Session("evUsrBrwLang")) Then
                    strlang = Session("evUsrBrwLang")
                Else
                    strlang = Session("evBrDefLangId")
                End If
                tdBusDt.InnerText = Session("evBusnsDt")
                ' The date is converted to text using the current culture's format.
                sbDatePnl.InnerText = Now.Date
                FnRecModifyStatus(False)
                ' A missing SCRTYP parameter leaves StrScrType empty or Nothing, so the "V" check
                ' in btnHdnErrMsg_ServerClick does not match.
                StrScrType = Request.QueryString("SCRTYP")
            Catch Exp As Exception
                Throw
            End Try

        End Sub

        Private Sub ProcAsgnEntValues()

            Try

                ' Menu id and screen id are copied into hidden fields for the client. The header
                ' labels come from fields 3 and from Session.
                HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
                HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")
                LBLCmpName.Text = Session("evCmpName")
                tdPrdDesc.InnerText = Session("evPrdDesc")
                sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"

            Catch Exp As Exception
                Throw
            End Try

        End Sub

    End Class
End Namespace
