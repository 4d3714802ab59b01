Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.XML
Imports System.web
Imports WELNONOFRW.FRW.TTErrorHandler
Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_CRV
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Handles the hidden button posted back after the client shows an error or confirmation
    ''' message; HdnErrMsgvalue carries the user's answer ("Y" or "N") and ViewState("StrRtnErrMsg")
    ''' holds the message returned by the last action. It then either re-runs the last toolbar
    ''' action with override allowed, navigates up a menu level, or restores the toolbar state that
    ''' was in effect before the action.
    ''' </summary>
    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        Try
            Dim blnRetVal As Boolean = False
            Dim strErrVal As String = HdnErrMsgvalue.Value
            ' Because "And" does not short-circuit, FnIsMsgTypeExist is called even when the
            ' answer is not "Y". The override path is taken only when the user accepted and the
            ' stored message includes a BRExceptions type.
            If strErrVal = "Y" And FnIsMsgTypeExist(ViewState.Item("StrRtnErrMsg"), UCase("BRExceptions")) Then
                blnAllowOverride = True
                ' The operation tag is reset to the previous toolbar action before
                ' FnToolbarActions runs again with blnAllowOverride set, so the repeated action
                ' starts from the same state as the first attempt.
                FnChangeColValues("evOprtnTag", CStr(ViewState("PreTBAction")), False)
                FnToolbarActions(ToolTxt.Value.Trim, True)
                ' Clearing the answer keeps a later postback of this button from repeating the
                ' override.
                HdnErrMsgvalue.Value = ""
            Else
                ' The "True" flag marks a pending move up one menu level. ProcBtnUp registers the
                ' navigation script, and the session entries for this screen are cleared. On the
                ' next visit, GetEntColFrmStorage then finds nothing stored and rebuilds the
                ' entity variables through procInitEntVar.
                If ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                    If IsChildPage = True Then
                        Session("BtnTriggered") = "BtnUp"
                    End If
                    ViewState("IsFromPostBack") = "False"
                    Dim ScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                    Session(ScrId & "EntColl") = Nothing 'Session Entvar values
                    Session(ScrId & "Dsflds") = Nothing 'Session Entvar values
                    Exit Sub
                End If
                If Not IsNothing(ViewState("IsFromEvent")) Then
                    ' The value has the form "flag#controlId"; for example, "True#txtAmt" keeps
                    ' "True" as the flag and moves focus to txtAmt. With three or more parts the
                    ' value is left whole, so it cannot equal "True" in the check below.
                    Dim arrFromEvent() As String = ViewState("IsFromEvent").Split("#")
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
                If ViewState("IsFromEvent") <> "True" Then
                    ' After a close action ("C") that returned a Process-type message, an "N"
                    ' answer cancels. Any other answer on a page with a child page keeps the
                    ' current operation tag and switches the previous action to modify ("M").
                    If ToolTxt.Value = "C" Then
                        If FnIsMsgTypeExist(ViewState.Item("StrRtnErrMsg"), UCase("Process")) Then
                            If strErrVal = "N" Then
                                blnRetVal = True
                            Else
                                If blnHasChildPage Then
                                    ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                                    ViewState("PreTBAction") = "M"
                                End If
                            End If
                        End If
                    End If
                    ' This call runs before the previous action is restored, so the tag and
                    ' toolbar changes below are applied on top of whatever it sets.
                    FnRetriveFromDs()
                    If blnRetVal Then
                        ' "Z" is the same operation tag that procInitEntVar gives a fresh page, so
                        ' cancelling returns the screen to its initial action state.
                        ViewState("PreTBAction") = "Z"
                        ProcCancelAction()
                    ElseIf StrScrType = "V" And ViewState("PreTBAction") = "V" Then
                        ViewState("PreTBAction") = "Z"
                        FnChangeColValues("evOprtnTag", CStr(ViewState("PreTBAction")), False)
                        FnToolbarActions(CStr(ViewState("PreTBAction")), True)
                    End If
                    ' ToolTxt and the operation tag are both set to the restored previous action,
                    ' so the client toolbar and the entity variables agree on the next postback.
                    FnChangeColValues("evOprtnTag", CStr(ViewState("PreTBAction")), False)
                    ToolTxt.Value = CStr(ViewState("PreTBAction"))
                    FnRecModifyStatus(True)
                    FnChangeToPreTBAction()
                Else
                    ViewState("IsFromEvent") = "False"
                End If
            End If
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            ' The message is built from the legacy Err object and the caught exception, then
            ' handed to the shared error page through the session.
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    ''' <summary>
    ''' Resets the page's fields at the end of each request. Objects that were also stored in the
    ''' session, such as the entity array, stay reachable there.
    ''' </summary>
    Private Sub Page_Unload(ByVal Sender As Object, ByVal E As EventArgs) Handles Me.Unload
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
            IsChildPage = False '  Page whether from parent or child
            blnHasChildPage = False
            StrOpenPageName = Nothing
            StrAddPageName = Nothing
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Builds a 24-entry array of entity variables. Each entry is a Collection holding the value
    ''' under the key "INNERTEXT" and the variable name under "NAME". Values come from the session,
    ''' from the pipe-separated hidden field, or from fixed defaults. Hidden-field positions are 1
    ''' menu id, 2 screen id, 3 menu path and 4 access rights, the order ProcBtnUp writes.
    ''' </summary>
    Private Sub procInitEntVar()
        Try
            ' ReDim without Preserve discards any earlier array, so every call starts from fresh
            ' defaults.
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
            ColnEntVar(4).Add(CObj(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)), "INNERTEXT")
            ColnEntVar(4).Add("evMnuId", "NAME")
            ColnEntVar(5) = New Collection
            ColnEntVar(5).Add(CObj(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)), "INNERTEXT")
            ColnEntVar(5).Add("evScrId", "NAME")
            ColnEntVar(6) = New Collection
            ' "Z" is the starting operation tag; btnHdnErrMsg_ServerClick sets it again when
            ' cancelling.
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
            ColnEntVar(14).Add(CObj(FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)), "INNERTEXT")
            ColnEntVar(14).Add("evAccessRights", "NAME")
            ColnEntVar(15) = New Collection
            ColnEntVar(15).Add(Session("evDateTime"), "INNERTEXT")
            ColnEntVar(15).Add("evDateTime", "NAME")
            ColnEntVar(16) = New Collection
            ColnEntVar(16).Add(Session("evUsrBrwLang"), "INNERTEXT")
            ColnEntVar(16).Add("evUsrBrwLang", "NAME")
            ColnEntVar(17) = New Collection
            ' The session id is unique per session, not per request, so every page built in one
            ' session gets the same value here.
            ColnEntVar(17).Add(CObj(Session.SessionID), "INNERTEXT")
            ColnEntVar(17).Add("evGenUniqueID", "NAME")
            ColnEntVar(18) = New Collection
            ColnEntVar(18).Add(CObj(""), "INNERTEXT")
            ColnEntVar(18).Add("evOMSplValue", "NAME")
            ColnEntVar(19) = New Collection
            ColnEntVar(19).Add(CObj(""), "INNERTEXT")
            ColnEntVar(19).Add("evOMSessionValue", "NAME")
            ColnEntVar(20) = New Collection
            ColnEntVar(20).Add(Session("evCmpName"), "INNERTEXT")
            ColnEntVar(20).Add("evCmpName", "NAME")
            ColnEntVar(21) = New Collection
            ColnEntVar(21).Add(CObj(""), "INNERTEXT")
            ColnEntVar(21).Add("evRecModifiedStatus", "NAME")
            ColnEntVar(22) = New Collection
            ColnEntVar(22).Add(CObj(""), "INNERTEXT")
            ColnEntVar(22).Add("evModifiedBy", "NAME")
            ColnEntVar(23) = New Collection
            ColnEntVar(23).Add(CObj(""), "INNERTEXT")
            ColnEntVar(23).Add("evModifiedDate", "NAME")
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Looks up the parent menu of the current screen and sends the browser there through a startup
    ''' script calling FnLinkUp. The first argument to FnGetUpMenuDetl joins the screen id, the user
    ''' id and the current time of day.
    ''' </summary>
    Private Sub ProcBtnUp()
        Try
            Dim DsUpMnu As New DataSet
            DsUpMnu = ObjOmMgr.FnGetUpMenuDetl(CStr(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), CStr(Session("evUsrId")), CStr(Session("evJobRole")))
            ' Only the table count is checked. A first table with no rows makes Rows(0) throw, and
            ' the Catch passes that to the caller's error handling.
            If DsUpMnu.Tables.Count > 0 Then
                Dim DrUpMnu As DataRow
                DrUpMnu = DsUpMnu.Tables(0).Rows(0)
                Dim tmphdnvalue As String
                tmphdnvalue = HdnPageQryStrVal.Value
                ' The hidden field is temporarily overwritten in the same
                ' "MId|ScrId|MenuPath|AccessRights" layout, so FnRetPageHdnVal can read the target
                ' menu's values. For example, "M10|S5|Home>Trans|AE".
                HdnPageQryStrVal.Value = FnChkDBNull(DrUpMnu("MId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(DrUpMnu("ScrId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(DrUpMnu("MenuPath"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(DrUpMnu("AccessRights"), "String").Trim

                Dim UpMenuLink As String
                UpMenuLink = FnChkDBNull(DrUpMnu("link"), "String").Trim
                Dim UpMenuType As String
                UpMenuType = FnChkDBNull(DrUpMnu("MnuType"), "String").Trim
                Dim uppagelink As String
                ' Menu-type ("M") links are used as they are. Other links get the target's values
                ' appended; with the example above, "?ACR=AE&MID=M10&SCR=S5&MPT=Home>Trans".
                If UpMenuType = "M" Then
                    uppagelink = UpMenuLink
                Else
                    uppagelink = UpMenuLink & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) & "&SCR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "&MPT=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                End If
                ' Restoring the original value matters because btnHdnErrMsg_ServerClick reads this
                ' screen's id from the field right after this call to clear its session entries.
                HdnPageQryStrVal.Value = tmphdnvalue
                DrUpMnu = Nothing
                Dim updatemenulink As String
                updatemenulink = "<SCRIPT language='javascript'>FnLinkUp('" & uppagelink & "')</SCRIPT>"
                ' The registration key "UpMenu" lets the script be registered only once per page
                ' response.
                RegisterStartupScript("UpMenu", updatemenulink)
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Works like ProcBtnUp but asks for the top-level menu and registers under "CloseMenu". It
    ''' calls the same client function FnLinkUp.
    ''' </summary>
    Private Sub ProcBtnClose()
        Try
            Dim DsTopMnu As New DataSet
            DsTopMnu = ObjOmMgr.FnGetTopMenuDetl(CStr(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), CStr(Session("evUsrId")), CStr(Session("evJobRole")))
            If DsTopMnu.Tables.Count > 0 Then
                Dim DrTopMnu As DataRow
                DrTopMnu = DsTopMnu.Tables(0).Rows(0)
                Dim tmphdnvalue As String
                tmphdnvalue = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = FnChkDBNull(DrTopMnu("MId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(DrTopMnu("ScrId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(DrTopMnu("MenuPath"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(DrTopMnu("AccessRights"), "String").Trim

                Dim TopMenuLink As String
                TopMenuLink = FnChkDBNull(DrTopMnu("link"), "String").Trim
                Dim TopMenuType As String
                TopMenuType = FnChkDBNull(DrTopMnu("MnuType"), "String").Trim
                Dim toppagelink As String
                If TopMenuType = "M" Then
                    toppagelink = TopMenuLink
                Else
                    toppagelink = TopMenuLink & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) & "&SCR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "&MPT=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                End If
                HdnPageQryStrVal.Value = tmphdnvalue
                DrTopMnu = Nothing
                Dim closemenulink As String
                closemenulink = "<SCRIPT language='javascript'>FnLinkUp('" & toppagelink & "')</SCRIPT>"
                RegisterStartupScript("CloseMenu", closemenulink)
            End If
        Catch
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' Keys the entity array by screen id plus "EntColl", so screens sharing one session keep
    ''' separate copies. Both branches leave the entry holding the current array.
    ''' </summary>
    Private Sub AsgnEntColintoStorage()   'Assgn EntVar Values to Session
        Try
            Dim ScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(ScrId & "EntColl") Is Nothing Then                         'Assgn EntVar Values to Session
                Session.Add(ScrId & "EntColl", ColnEntVar)
            Else
                Session(ScrId & "EntColl") = ColnEntVar
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Counterpart of AsgnEntColintoStorage. If nothing is stored for this screen, fresh defaults
    ''' are built instead. A stored object of another type makes CType throw.
    ''' </summary>
    Private Sub GetEntColFrmStorage()   'Get Session EntVar Values
        Try
            Dim ScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not Session(ScrId & "EntColl") Is Nothing Then                   'Get Session EntVar Values
                ColnEntVar = CType(Session(ScrId & "EntColl"), Collection())
            Else
                procInitEntVar()    'Init Entity Variables
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Stores the field dataset under screen id plus "Dsflds", alongside the entity array.
    ''' </summary>
    Private Sub AsgnDsfldsintoSession()   'Assgn Dsflds values to Session
        Try
            Dim ScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(ScrId & "Dsflds") Is Nothing Then                          'Assgn Dsflds values to Session
                Session.Add(ScrId & "Dsflds", dsFlds)
            Else
                Session(ScrId & "Dsflds") = dsFlds
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' When nothing is stored for this screen, dsFlds keeps whatever value it already had; there is
    ''' no rebuild here, unlike GetEntColFrmStorage.
    ''' </summary>
    Private Sub GetDsfldsFrmSession()   'Get Dsflds values from Session
        Try
            Dim ScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not Session(ScrId & "Dsflds") Is Nothing Then                    'Get Dsflds values from session
                dsFlds = CType(Session(ScrId & "Dsflds"), DataSet)
            End If
        Catch
            Throw
        End Try
    End Sub
    Private Sub ProcRefreshSessions()
        Try
            '1. Refresh Sessions
            If Not (IsNothing(Session("evUsrBrwLang"))) Then
                strlang = CStr(Session("evUsrBrwLang"))
            Else
                strlang = CStr(Session("evBrDefLangId"))
            End If
            tdBusDt.InnerText = CStr(Session("evBusnsDt"))
            sbDatePnl.InnerText = CStr(Now.Date)
            FnRecModifyStatus(False)
            ' The screen type read here is what btnHdnErrMsg_ServerClick compares with "V".
            StrScrType = Request.QueryString("SCRTYP")
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Fills the page header from hidden-field positions 1 to 3 and from session values; it writes
    ''' no session entries itself.
    ''' </summary>
    Private Sub ProcAsgnEntValues()
        'Procedure to assign values to the session variables
        Try
            HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            tdBankName.InnerText = CStr(Session("evBnkName") & "-" & Session("evBrName"))
            LBLCmpName.Text = CStr(Session("evCmpName"))
            tdPrdDesc.InnerText = CStr(Session("evPrdDesc"))
            sbUsrPnl.InnerText = CStr(Session("evUsrId") & "[" & Session("evJobRole") & "]")
        Catch ex As Exception
            Throw
        End Try
    End Sub
End Class
End Namespace
