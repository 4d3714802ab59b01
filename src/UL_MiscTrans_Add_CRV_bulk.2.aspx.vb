#Region " Imports "

Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Microsoft.VisualBasic
Imports System.Data.OleDb
Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.TTErrorHandler
Imports WELNONOAPP.APP
Imports System.Web
Imports System.Web.UI.Page
Imports System.Xml.XPath
Imports TTUtils.CommonUtils

Imports RKLib.ExportData
Imports DAL_FAS.DAL


#End Region

Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_CRV_bulk
    Inherits System.Web.UI.Page
#Region " Page Events "
    ''' <summary>
    ''' Runs when the hidden error-message button posts back. HdnErrMsgvalue carries the user's
    ''' answer ("Y" or "N") to the last message. The handler then does one of three things: it
    ''' replays the pending toolbar action with override allowed, it runs a pending Up navigation,
    ''' or it restores the screen to its previous toolbar action.
    ''' </summary>
    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        Dim blnCancel As Boolean
        Dim StrErrVal As String
        Dim StrPgSessID As String
        Dim StrFocus() As String
        Try
            blnCancel = False
            StrErrVal = HdnErrMsgvalue.Value
            ' A "Y" answer counts as an override only when the stored message list has a
            ' BRExceptions entry. In that case blnAllowOverride is raised, evOprtnTag is set back
            ' to PreTBAction, and the action still held in ToolTxt is run again through
            ' FnToolbarActions.
            If StrErrVal = "Y" And FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("BRExceptions")) Then
                blnAllowOverride = True
                FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                FnToolbarActions(ToolTxt.Value.Trim(), True)
                ' Clearing the answer stops a later postback from reusing the same "Y" as a new
                ' override.
                HdnErrMsgvalue.Value = ""
            Else
                ' When IsFromPostBack is "True", ProcBtnUp runs and the flag is reset. The
                ' entitlement collection and field dataset stored under this screen id's session
                ' keys (the keys written by AsgnEntColintoStorage and AsgnDsfldsintoSession) are
                ' removed, and the handler returns before any state restore.
                If ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                    If IsChildPage Then Session("BtnTriggered") = "BtnUp"
                    ViewState("IsFromPostBack") = "False"
                    StrPgSessID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                    Session(StrPgSessID + "EntColl") = Nothing
                    Session(StrPgSessID + "Dsflds") = Nothing
                    Exit Sub
                End If
                ' IsFromEvent may carry a control id after a '#'. For example, "True#txtAmt"
                ' leaves "True" in ViewState and moves focus to txtAmt. A value without '#' stays
                ' as it is, and one with two or more '#' matches no case and is also left
                ' unchanged.
                If Not IsNothing(ViewState("IsFromEvent")) Then
                    StrFocus = ViewState("IsFromEvent").Split("#")
                    Select Case StrFocus.Length
                        Case 0
                            ViewState("IsFromEvent") = "False"
                        Case 1
                            ViewState("IsFromEvent") = StrFocus(0)
                        Case 2
                            ViewState("IsFromEvent") = StrFocus(0)
                            SetFocus(StrFocus(1))
                    End Select
                End If
                ' The record state is rebuilt only when the message did not come from a field
                ' event. A message raised by an event just resets IsFromEvent to "False".
                If ViewState("IsFromEvent") <> "True" Then
                    ' For a "C" toolbar action with a Process message, an "N" answer marks a
                    ' cancel. Any other answer, on a page with child pages, saves the current
                    ' operation tag into OprtnTagTemp and switches the previous action to "M".
                    If ToolTxt.Value = "C" Then
                        If FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("Process")) Then
                            If StrErrVal = "N" Then
                                blnCancel = True
                            ElseIf blnHasChildPage Then
                                ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                                ViewState("PreTBAction") = "M"
                            End If
                        End If
                    End If
                    FnRetriveFromDs()
                    ' Cancelling sets the previous action to "Z", the same value procInitEntVar
                    ' gives evOprtnTag at start, before ProcCancelAction runs. On a view screen
                    ' (SCRTYP "V") whose previous action was "V", the action is likewise set to
                    ' "Z" and run through FnToolbarActions.
                    If blnCancel Then
                        ViewState("PreTBAction") = "Z"
                        ProcCancelAction()
                    ElseIf StrScrType = "V" And ViewState("PreTBAction") = "V" Then
                        ViewState("PreTBAction") = "Z"
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                        FnToolbarActions(ViewState("PreTBAction"), True)
                    End If
                    ' Whichever branch ran, the operation tag and ToolTxt both end up equal to
                    ' PreTBAction. This keeps the entitlement data and the next postback in step
                    ' with the toolbar.
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                    ToolTxt.Value = ViewState("PreTBAction")
                    FnRecModifyStatus(True)
                    FnChangeToPreTBAction()
                Else
                    ViewState("IsFromEvent") = "False"
                End If
            End If
        Catch ex As Exception
            ' The exception is logged and its message is stored in Session for the shared error
            ' page. Response.Redirect then ends the current request.
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

#Region " Page Unload "
    ''' <summary>
    ''' Sets the page's fields to Nothing at unload so this page instance no longer holds their
    ''' objects. Boolean fields such as blnAllowOverride and IsChildPage become False, because
    ''' Nothing converts to the type's default.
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

#End Region


#End Region

#Region " User Defiened Functions "
    ''' <summary>
    ''' Each slot holds a two-item Collection keyed "INNERTEXT" (the value) and "NAME" (the variable
    ''' name), so a value can be found by its name. Session values are read at this point. The menu
    ''' id, screen id and access rights come from positions 1, 2 and 4 of HdnPageQryStrVal. The
    ''' operation tag starts at "Z", while the status, task and modification entries start empty.
    ''' </summary>
    Private Sub procInitEntVar()
        'This Function initializes the Environment Variables and stores it in the Array ColnEntVar
        'ColnEntVar
        '1)User Id   2) Job Role   3)  Log Date    4) Login Time 5) Menu Id 
        '6) ScreenId 7) Operation Tag 8) Record Status  9) Task Name 10) Branch Id(EvBrId)
        '11) Branch Name(EvBrName)
        Try
            ' An upper bound of 23 gives 24 slots, matching indexes 0 to 23 below. Adding a
            ' variable needs this bound raised as well.
            ReDim ColnEntVar(23)
            ColnEntVar(0) = New Collection()
            ColnEntVar(0).Add(Session("evUsrId"), "INNERTEXT")
            ColnEntVar(0).Add("evUsrId", "NAME")
            ColnEntVar(1) = New Collection()
            ColnEntVar(1).Add(Session("evJobRole"), "INNERTEXT")
            ColnEntVar(1).Add("evJobRole", "NAME")
            ColnEntVar(2) = New Collection()
            ColnEntVar(2).Add(Session("evLogDt"), "INNERTEXT")
            ColnEntVar(2).Add("evLogDt", "NAME")
            ColnEntVar(3) = New Collection()
            ColnEntVar(3).Add(Session("evLogTime"), "INNERTEXT")
            ColnEntVar(3).Add("evLogTime", "NAME")
            ColnEntVar(4) = New Collection()
            ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT")
            ColnEntVar(4).Add("evMnuId", "NAME")
            ColnEntVar(5) = New Collection()
            ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT")
            ColnEntVar(5).Add("evScrId", "NAME")
            ColnEntVar(6) = New Collection()
            ColnEntVar(6).Add("Z", "INNERTEXT")
            ColnEntVar(6).Add("evOprtnTag", "NAME")
            ColnEntVar(7) = New Collection()
            ColnEntVar(7).Add("", "INNERTEXT")
            ColnEntVar(7).Add("evRecStatus", "NAME")
            ColnEntVar(8) = New Collection()
            ColnEntVar(8).Add("", "INNERTEXT")
            ColnEntVar(8).Add("evTaskName", "NAME")
            ColnEntVar(9) = New Collection()
            ColnEntVar(9).Add(Session("evBrId"), "INNERTEXT")
            ColnEntVar(9).Add("evBrId", "NAME")
            ColnEntVar(10) = New Collection()
            ColnEntVar(10).Add(Session("evBrName"), "INNERTEXT")
            ColnEntVar(10).Add("evBrName", "NAME")
            ColnEntVar(11) = New Collection()
            ColnEntVar(11).Add(Session("evBusnsDt"), "INNERTEXT")
            ColnEntVar(11).Add("evBusnsDt", "NAME")
            ColnEntVar(12) = New Collection()
            ColnEntVar(12).Add(Session("evBrCyId"), "INNERTEXT")
            ColnEntVar(12).Add("evBrCyId", "NAME")
            ColnEntVar(13) = New Collection()
            ColnEntVar(13).Add(Session("evBrDefLangId"), "INNERTEXT")
            ColnEntVar(13).Add("evBrDefLangId", "NAME")
            ColnEntVar(14) = New Collection()
            ColnEntVar(14).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 4), "INNERTEXT")
            ColnEntVar(14).Add("evAccessRights", "NAME")
            ColnEntVar(15) = New Collection()
            ColnEntVar(15).Add(Session("evDateTime"), "INNERTEXT")
            ColnEntVar(15).Add("evDateTime", "NAME")
            ColnEntVar(16) = New Collection()
            ColnEntVar(16).Add(Session("evUsrBrwLang"), "INNERTEXT")
            ColnEntVar(16).Add("evUsrBrwLang", "NAME")
            ColnEntVar(17) = New Collection()
            ' The session id fills evGenUniqueID, so this value is the same for every screen
            ' opened in one session.
            ColnEntVar(17).Add(Session.SessionID, "INNERTEXT")
            ColnEntVar(17).Add("evGenUniqueID", "NAME")

            ColnEntVar(18) = New Collection()
            ColnEntVar(18).Add("", "INNERTEXT")
            ColnEntVar(18).Add("evOMSplValue", "NAME")
            ColnEntVar(19) = New Collection()
            ColnEntVar(19).Add("", "INNERTEXT")
            ColnEntVar(19).Add("evOMSessionValue", "NAME")
            ColnEntVar(20) = New Collection()
            ColnEntVar(20).Add(Session("evCmpName"), "INNERTEXT")
            ColnEntVar(20).Add("evCmpName", "NAME")

            ColnEntVar(21) = New Collection()
            ColnEntVar(21).Add("", "INNERTEXT")
            ColnEntVar(21).Add("evRecModifiedStatus", "NAME")
            ColnEntVar(22) = New Collection()
            ColnEntVar(22).Add("", "INNERTEXT")
            ColnEntVar(22).Add("evModifiedBy", "NAME")
            ColnEntVar(23) = New Collection()
            ColnEntVar(23).Add("", "INNERTEXT")
            ColnEntVar(23).Add("evModifiedDate", "NAME")

        Catch ex As Exception
            ' A bare Throw keeps the original stack trace and leaves reporting to the event
            ' handler that called in.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Asks ObjOmMgr for the menu entry above this screen for the current user and job role. The
    ''' first argument joins the screen id, the user id and the current time of day. If no table or
    ''' no row comes back, no script is registered and the page stays where it is.
    ''' </summary>
    Private Sub ProcBtnUp()
        Dim dsBtnDet As New DataSet
        Dim StrLink As String
        Dim StrMnuLink As String
        Dim StrMnuTyp As String
        Dim StrBtnScr As String
        Dim TmpStr As String
        Try
            dsBtnDet = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString(), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            If dsBtnDet.Tables.Count > 0 AndAlso dsBtnDet.Tables(0).Rows.Count > 0 Then
                With dsBtnDet.Tables(0).Rows(0)
                    ' HdnPageQryStrVal is briefly rebuilt from the row as
                    ' MId|ScrId|MenuPath|AccessRights, so the FnRetPageHdnVal calls below read the
                    ' target's values. It is then restored from TmpStr so this page keeps its own
                    ' values.
                    TmpStr = HdnPageQryStrVal.Value
                    HdnPageQryStrVal.Value = Trim(FnChkDBNull(.Item("MId"), "String")) + "|"
                    HdnPageQryStrVal.Value += Trim(FnChkDBNull(.Item("ScrId"), "String")) + "|"
                    HdnPageQryStrVal.Value += Trim(FnChkDBNull(.Item("MenuPath"), "String")) + "|"
                    HdnPageQryStrVal.Value += Trim(FnChkDBNull(.Item("AccessRights"), "String"))
                    StrMnuLink = Trim(FnChkDBNull(.Item("link"), "String"))
                    StrMnuTyp = Trim(FnChkDBNull(.Item("MnuType"), "String"))
                    ' A menu type of "M" uses the link unchanged. Any other type appends positions
                    ' 4, 1, 2 and 3 as ACR, MID, SCR and MPT. For example, link L.aspx with MId
                    ' 10, ScrId S5, MenuPath Home and AccessRights RW gives
                    ' L.aspx?ACR=RW&MID=10&SCR=S5&MPT=Home.
                    If StrMnuTyp = "M" Then
                        StrBtnScr = StrMnuLink
                    Else
                        StrBtnScr = StrMnuLink + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                    End If
                    HdnPageQryStrVal.Value = TmpStr
                    ' The browser calls the client function FnLinkUp when the page loads. The key
                    ' "UpMenu" keeps this script from being registered twice in one request.
                    StrLink = "<SCRIPT language='javascript'>FnLinkUp('" & StrBtnScr & "')</SCRIPT>"
                    RegisterStartupScript("UpMenu", StrLink)
                End With
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Follows the same steps as ProcBtnUp, but the row comes from FnGetTopMenuDetl and the script
    ''' is registered under "CloseMenu". Because the keys differ, the Up and Close scripts do not
    ''' replace each other.
    ''' </summary>
    Private Sub ProcBtnClose()
        Dim dsBtnDet As New DataSet
        Dim StrLink As String
        Dim StrMnuLink As String
        Dim StrMnuTyp As String
        Dim StrBtnScr As String
        Dim TmpStr As String
        Try
            dsBtnDet = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString(), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            If dsBtnDet.Tables.Count > 0 AndAlso dsBtnDet.Tables(0).Rows.Count > 0 Then
                With dsBtnDet.Tables(0).Rows(0)
                    TmpStr = HdnPageQryStrVal.Value
                    HdnPageQryStrVal.Value = Trim(FnChkDBNull(.Item("MId"), "String")) + "|"
                    HdnPageQryStrVal.Value += Trim(FnChkDBNull(.Item("ScrId"), "String")) + "|"
                    HdnPageQryStrVal.Value += Trim(FnChkDBNull(.Item("MenuPath"), "String")) + "|"
                    HdnPageQryStrVal.Value += Trim(FnChkDBNull(.Item("AccessRights"), "String"))
                    StrMnuLink = Trim(FnChkDBNull(.Item("link"), "String"))
                    StrMnuTyp = Trim(FnChkDBNull(.Item("MnuType"), "String"))
                    If StrMnuTyp = "M" Then
                        StrBtnScr = StrMnuLink
                    Else
                        StrBtnScr = StrMnuLink + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                    End If
                    HdnPageQryStrVal.Value = TmpStr
                    StrLink = "<SCRIPT language='javascript'>FnLinkUp('" & StrBtnScr & "')</SCRIPT>"
                    RegisterStartupScript("CloseMenu", StrLink)
                End With
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Stores ColnEntVar in Session under the screen id plus "EntColl", so each screen in a session
    ''' keeps its own collection across postbacks. GetEntColFrmStorage reads this entry back, and
    ''' btnHdnErrMsg_ServerClick removes it after an Up navigation.
    ''' </summary>
    Private Sub AsgnEntColintoStorage()
        'This function assigns the entitlement variables collection into storage
        Try
            Dim StrPgSessID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(StrPgSessID + "EntColl") Is Nothing Then
                Session.Add(StrPgSessID + "EntColl", ColnEntVar)
            Else
                Session(StrPgSessID + "EntColl") = ColnEntVar
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' When the screen's entry is absent, for example on a first visit or after the error handler
    ''' cleared it, procInitEntVar builds a fresh collection. That fresh collection is not kept in
    ''' Session until AsgnEntColintoStorage runs.
    ''' </summary>
    Private Sub GetEntColFrmStorage()
        Try
            Dim StrPgSessID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(StrPgSessID + "EntColl") IsNot Nothing Then
                ' The cast expects the Collection array written by AsgnEntColintoStorage. Any
                ' other type under this key makes CType throw, and the Catch rethrows it.
                ColnEntVar = CType(Session(StrPgSessID + "EntColl"), Collection())
            Else
                procInitEntVar()
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    '3) Procedure to assign values & read from storage
    '*************************************************
    Private Sub AsgnDsfldsintoSession()
        ' Keeps dsFlds in Session under the screen id plus "Dsflds", the same key that
        ' GetDsfldsFrmSession reads and the error handler clears.
        Try
            Dim StrPgSessID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(StrPgSessID + "Dsflds") Is Nothing Then
                Session.Add(StrPgSessID + "Dsflds", dsFlds) 'Add Dataset into Session
            Else
                Session(StrPgSessID + "Dsflds") = dsFlds
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Unlike GetEntColFrmStorage, a missing entry builds nothing here. dsFlds keeps its current
    ''' value, so callers may get Nothing.
    ''' </summary>
    Private Sub GetDsfldsFrmSession()
        Try
            Dim StrPgSessID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(StrPgSessID + "Dsflds") IsNot Nothing Then
                dsFlds = CType(Session(StrPgSessID + "Dsflds"), DataSet)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Sub ProcRefreshSessions()
        Try
            'Variable Variable strlang assigning langugae id from session
            'Variable Variable strlangcode assigning language code from session
            If Not IsNothing(Session("evUsrBrwLang")) Then
                strlang = Session("evUsrBrwLang")
            Else
                strlang = Session("evBrDefLangId")
            End If
            tdBusDt.InnerText = Session("evBusnsDt")
            ' Now().Date is the server's current date. This panel can therefore differ from the
            ' business date shown in tdBusDt.
            sbDatePnl.InnerText = Now().Date

            FnRecModifyStatus(False)

            ' A missing SCRTYP gives Nothing, which never equals "V", so the view-screen branch in
            ' btnHdnErrMsg_ServerClick is skipped.
            StrScrType = Request.QueryString.Item("SCRTYP")

        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Copies the screen context into controls. The menu id and screen id come from positions 1 and
    ''' 2 of HdnPageQryStrVal and the menu path from position 3. The bank, company, product and user
    ''' details come from Session.
    ''' </summary>
    Private Sub ProcAsgnEntValues()
        'Assign values to the controls from the Environment Variables
        Try
            HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            ' Joining with & turns a missing session value into an empty string, so a missing bank
            ' name shows as "-" followed by the branch name.
            tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")

            LBLCmpName.Text = Session("evCmpName")
            tdPrdDesc.InnerText = Session("evPrdDesc")
            ' The user panel shows the user id followed by the job role in brackets, for example
            ' U1[JR2].
            sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

End Class

End Namespace
