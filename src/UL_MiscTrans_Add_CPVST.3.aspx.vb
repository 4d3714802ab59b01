Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI
Namespace WELNONO

Partial Public Class UL_MiscTrans_Add_CPVST
    Inherits System.Web.UI.Page
    '-------------------------------------------------------------------------------------------------------
    '''' <summary>
    'Event Procedure Name   : BtnHdnErrMsg_ServerClick
    'Function               : Called  event when return value need to be processed
    '''' </summary>
    '''' <param name="sender"></param>
    '''' <param name="e"></param>
    '''' <remarks></remarks>
    '-------------------------------------------------------------------------------------------------------
    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        Dim blnCancel As Boolean
        Dim strHdnVal As String
        Dim arrParam() As String
        Try
            blnCancel = False
            strHdnVal = HdnErrMsgvalue.Value
            ' When the user answers "Y" and the returned message list contains a BRExceptions
            ' entry, the override flag is raised and the pending toolbar action is run again with
            ' evOprtnTag restored from PreTBAction; any other answer or message type falls through
            ' to the restore logic below.
            If strHdnVal = "Y" And Me.FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("BRExceptions")) Then
                blnAllowOverride = True
                FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"), False)
                FnToolbarActions(ToolTxt.Value.Trim, True)
                ' The hidden answer is cleared so a later postback through this handler does not
                ' act on the same "Y" again.
                HdnErrMsgvalue.Value = ""
            Else
                ' An IsFromPostBack value of "True" means the message answer should move the user
                ' one menu level up; the rest of the handler is skipped by the Exit Sub.
                If Me.ViewState("IsFromPostBack") = "True" Then
                    Call ProcBtnUp()
                    If IsChildPage Then
                        Session("BtnTriggered") = "BtnUp"
                    End If
                    Me.ViewState("IsFromPostBack") = "False"
                    ' The screen id is read after ProcBtnUp has restored HdnPageQryStrVal, so
                    ' these are the current screen's session keys, the same ones
                    ' AsgnEntColintoStorage and AsgnDsfldsintoSession write; once they are
                    ' cleared, GetEntColFrmStorage rebuilds through procInitEntVar.
                    Dim ScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                    Session(ScrId & "EntColl") = Nothing
                    Session(ScrId & "Dsflds") = Nothing
                    Exit Sub
                ElseIf Not IsNothing(Me.ViewState("IsFromEvent")) Then
                    ' IsFromEvent may carry a flag and a control id joined by "#". For example
                    ' "True#txtAmt" splits into two parts: the flag becomes "True", focus goes to
                    ' txtAmt, and the check below then only resets the flag. With three or more
                    ' parts the value is left unchanged.
                    arrParam = Me.ViewState("IsFromEvent").Split("#")
                    Select Case arrParam.Length
                        Case 0
                            Me.ViewState("IsFromEvent") = "False"
                        Case 1
                            Me.ViewState("IsFromEvent") = arrParam(0)
                        Case 2
                            Me.ViewState("IsFromEvent") = arrParam(0)
                            SetFocus(arrParam(1))
                        Case Else
                    End Select
                End If

                ' The toolbar state is restored only when the message did not come from a field
                ' event; event-raised messages only reset the flag.
                If Me.ViewState("IsFromEvent") <> "True" Then
                    ' This applies to toolbar action "C" with a Process-type message. An "N"
                    ' answer marks the action for cancelling. Otherwise, on a page with child
                    ' pages, the current evOprtnTag is kept in OprtnTagTemp and the action to
                    ' restore becomes "M".
                    If ToolTxt.Value = "C" AndAlso Me.FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("Process")) Then
                        If strHdnVal = "N" Then
                            blnCancel = True
                        ElseIf blnHasChildPage Then
                            Me.ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                            Me.ViewState("PreTBAction") = "M"
                        End If
                    End If
                    ' This runs in every non-event path, before the cancel or view-mode decision
                    ' and before PreTBAction is written back.
                    Call FnRetriveFromDs()
                    If blnCancel Then
                        ' A cancel forces PreTBAction to "Z", the same operation tag
                        ' procInitEntVar gives a fresh entity collection, before ProcCancelAction
                        ' runs.
                        Me.ViewState("PreTBAction") = "Z"
                        Call ProcCancelAction()
                    Else
                        ' StrScrType comes from the SCRTYP query string in ProcRefreshSessions. On
                        ' a "V" screen whose previous action was also "V", the action is reset to
                        ' "Z" and the toolbar is redrawn for it.
                        If StrScrType = "V" And Me.ViewState("PreTBAction") = "V" Then
                            Me.ViewState("PreTBAction") = "Z"
                            FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"), False)
                            FnToolbarActions(Me.ViewState("PreTBAction"), True)
                        End If
                    End If
                    ' Whichever branch ran, evOprtnTag and the hidden ToolTxt field are both set
                    ' to PreTBAction so they agree before FnChangeToPreTBAction runs.
                    FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"), False)
                    ToolTxt.Value = Me.ViewState("PreTBAction")
                    FnRecModifyStatus(True)
                    Call FnChangeToPreTBAction()
                Else
                    ' The event flag is reset so the next answer through this handler takes the
                    ' normal path.
                    Me.ViewState("IsFromEvent") = "False"
                End If
            End If
        Catch ex As Exception
            ' Any failure is published, a message in the current language is stored under TTErrMsg
            ' for the error page, and the response is redirected there.
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    '-------------------------------------------------------------------------------------------------------
    '''' <summary>
    'Event Procedure Name   : Page_Unload
    'Function               : Called  event when return values is processed
    '''' </summary>
    '''' <param name="sender"></param>
    '''' <param name="e"></param>
    '''' <remarks></remarks>
    '-------------------------------------------------------------------------------------------------------

    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        ' At unload the page's object references are released and the override and child-page
        ' flags are reset, so an override granted while answering a message applies only to the
        ' request that granted it.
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
            IsChildPage = False
            blnHasChildPage = False
            StrOpenPageName = Nothing
            StrAddPageName = Nothing
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

#Region "Entity Variable Initiation "
    'This Procedure is used to DECLARE the Variables 
    'which are going to used as "Entity Variables" in Audit Trail
    '#############################################################################################################################
    '#-------------------------------------------------------------------------------------------------------
    '' <summary>
    ''in procInitEntVar()  the Variables are declared and intialized.
    '' </summary>
    '#-------------------------------------------------------------------------------------------------------
    Private Sub procInitEntVar()
        Try
            ' ReDim with upper bound 23 gives 24 slots, 0 to 23. Each slot holds a Collection of
            ' two keyed items: the value under "INNERTEXT" and the entity variable name under
            ' "NAME".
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
            ' Positions 1, 2 and 4 of the hidden page value hold the menu id, the screen id and
            ' the access rights, the same order ProcBtnUp uses when it composes that value.
            ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT")
            ColnEntVar(4).Add("evMnuId", "NAME")

            ColnEntVar(5) = New Collection
            ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT")
            ColnEntVar(5).Add("evScrId", "NAME")

            ColnEntVar(6) = New Collection
            ' The operation tag starts at "Z", the value the cancel path in
            ' btnHdnErrMsg_ServerClick restores.
            ColnEntVar(6).Add("Z", "INNERTEXT")
            ColnEntVar(6).Add("evOprtnTag", "NAME")


            ColnEntVar(7) = New Collection
            ' The record status, task name, OM values and modification fields start as empty
            ' strings, unlike the session-derived entries.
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
            ' The session id is used as the unique id, so it is the same for every request within
            ' one session.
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
            '#############################################################################################################################
        Catch
            Throw
        End Try
    End Sub
#End Region
#Region "Menu Processing"
    '#-------------------------------------------------------------------------------------------------------
    '' <summary>
    ''Event Name    :   ProcBtnUp
    ''Function      :   To Explode the Menu Tree and go One Level up  
    '' </summary>
    '#-------------------------------------------------------------------------------------------------------
    Private Sub ProcBtnUp()
        Try
            Dim dsMenuDetl As New DataSet
            Dim strlink, StrMnuType As String
            Dim strLinkUrl As String
            Dim strScript As String
            Dim StrTemp As String

            ' The first argument joins screen id, user id and time of day, so it differs between
            ' calls. The menu id, user and job role select the parent menu entry.
            dsMenuDetl = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay().ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), CStr(Session("evUsrId")), CStr(Session("evJobRole")))

            ' If no table or row comes back, no script is registered and the user stays on the
            ' current page.
            If dsMenuDetl.Tables.Count > 0 AndAlso dsMenuDetl.Tables(0).Rows.Count > 0 Then
                With dsMenuDetl.Tables(0).Rows(0)
                    ' The current hidden value is saved and temporarily replaced by the parent
                    ' row's MId|ScrId|MenuPath|AccessRights, so FnRetPageHdnVal can read the
                    ' parent's fields by position when building the link.
                    StrTemp = HdnPageQryStrVal.Value
                    HdnPageQryStrVal.Value = FnChkDBNull(.Item("MId"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("ScrId"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("MenuPath"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("AccessRights"), "String").Trim
                    strlink = FnChkDBNull(.Item("link"), "String").Trim
                    StrMnuType = FnChkDBNull(.Item("MnuType"), "String").Trim

                    ' A menu-type ("M") link is used as it is. Any other type gets the parent's
                    ' ids appended. For example, link "X.aspx" with MId 10, ScrId 5, MenuPath
                    ' "A>B" and AccessRights "RW" becomes "X.aspx?ACR=RW&MID=10&SCR=5&MPT=A>B".
                    If StrMnuType = "M" Then
                        strLinkUrl = strlink
                    Else
                        strLinkUrl = strlink & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) & "&SCR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "&MPT=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                    End If
                    ' The hidden value is restored so the rest of the request, including the
                    ' session clean-up in btnHdnErrMsg_ServerClick, still sees the current
                    ' screen's ids.
                    HdnPageQryStrVal.Value = StrTemp
                End With

                ' Navigation happens on the client: the page emits a startup call to FnLinkUp with
                ' the built URL under the key "UpMenu", and a second registration under the same
                ' key in one request is ignored.
                strScript = "<SCRIPT language='javascript'>FnLinkUp('" & strLinkUrl & "')</SCRIPT>"
                RegisterStartupScript("UpMenu", strScript)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    '#-------------------------------------------------------------------------------------------------------
    '' <summary>
    ''Event Name    :   ProcBtnClose
    ''Function      :   To Close  the Menu Tree  
    '' </summary>
    '#-------------------------------------------------------------------------------------------------------
    Private Sub ProcBtnClose()
        Try
            Dim dsMenuDetl As New DataSet
            Dim strlink, StrMnuType As String
            Dim strLinkUrl As String
            Dim strScript As String
            Dim StrTemp As String

            ' This follows the same steps as ProcBtnUp but asks FnGetTopMenuDetl for the top menu
            ' entry and registers its script under "CloseMenu".
            dsMenuDetl = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay().ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), CStr(Session("evUsrId")), CStr(Session("evJobRole")))

            If dsMenuDetl.Tables.Count > 0 Then
                With dsMenuDetl.Tables(0).Rows(0)
                    ' As in ProcBtnUp, the hidden value is swapped for the target row's fields
                    ' only while the URL is built, and restored afterwards.
                    StrTemp = HdnPageQryStrVal.Value
                    HdnPageQryStrVal.Value = FnChkDBNull(.Item("MId"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("ScrId"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("MenuPath"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("AccessRights"), "String").Trim
                    strlink = FnChkDBNull(.Item("link"), "String").Trim
                    StrMnuType = FnChkDBNull(.Item("MnuType"), "String").Trim

                    If StrMnuType = "M" Then
                        strLinkUrl = strlink
                    Else
                        strLinkUrl = strlink & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) & "&SCR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "&MPT=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                    End If
                    HdnPageQryStrVal.Value = StrTemp
                End With

                strScript = "<SCRIPT language='javascript'>FnLinkUp('" & strLinkUrl & "')</SCRIPT>"
                RegisterStartupScript("CloseMenu", strScript)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    '#-------------------------------------------------------------------------------------------------------
    '' <summary>
    ''Event Name    :   AsgnEntColintoStorage
    ''Function      :   To assign colnentVar to Storage
    '' </summary>
    '#-------------------------------------------------------------------------------------------------------
    Private Sub AsgnEntColintoStorage()
        Try
            Dim ScrId As String
            ' The session key is the screen id plus a suffix, so screens open in the same session
            ' keep separate entity collections.
            ScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' Both branches leave the session entry holding the current ColnEntVar reference.
            If Session(ScrId & "EntColl") Is Nothing Then
                Session.Add(ScrId & "EntColl", ColnEntVar)
            Else
                Session(ScrId & "EntColl") = ColnEntVar
            End If
        Catch
            Throw
        End Try
    End Sub
    '#-------------------------------------------------------------------------------------------------------
    '' <summary>
    ''Event Name    :   GetEntColFrmStorage
    ''Function      :   To get ColnEntVar From Session Storage
    '' </summary>
    '#-------------------------------------------------------------------------------------------------------

    Private Sub GetEntColFrmStorage()
        Try
            Dim ScrId As String
            ScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            ' A stored collection is reused when present; otherwise a fresh one is built by
            ' procInitEntVar, which is what happens after btnHdnErrMsg_ServerClick has cleared the
            ' entry.
            If Not Session(ScrId & "EntColl") Is Nothing Then
                ColnEntVar = Session(ScrId & "EntColl")
            Else
                Call procInitEntVar()
            End If
        Catch
            Throw
        End Try
    End Sub
    '#-------------------------------------------------------------------------------------------------------
    '' <summary>
    ''Event Name    :    AsgnDsfldsintoSession
    ''Function      :   To assign Data Set into Session
    '' </summary>
    '#-------------------------------------------------------------------------------------------------------

    Private Sub AsgnDsfldsintoSession()
        Try
            Dim ScrId As String
            ' The field dataset is stored per screen with the same key scheme as the entity
            ' collection, using the suffix "Dsflds".
            ScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(ScrId & "Dsflds") Is Nothing Then
                Session.Add(ScrId & "Dsflds", dsFlds)
            Else
                Session(ScrId & "Dsflds") = dsFlds
            End If
        Catch
            Throw
        End Try
    End Sub

    '#-------------------------------------------------------------------------------------------------------
    '' <summary>
    ''Event Name    :     GetDsfldsFrmSession
    ''Function      :   To Get Datased Fields From Session 
    '' </summary>
    '#-------------------------------------------------------------------------------------------------------
    Private Sub GetDsfldsFrmSession()
        Try
            Dim ScrId As String
            ScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' When nothing is stored, dsFlds keeps whatever value it already has; no fresh dataset
            ' is created here.
            If Not Session(ScrId & "Dsflds") Is Nothing Then
                dsFlds = Session(ScrId & "Dsflds")
            End If
        Catch
            Throw
        End Try
    End Sub
    '#-------------------------------------------------------------------------------------------------------
    '' <summary>
    ''Event Name    :   ProcRefreshSessions
    ''Function      :   To Refresh the Sessions of Branch Name, Cmp Name   
    '' </summary>
    '#-------------------------------------------------------------------------------------------------------
    Private Sub ProcRefreshSessions()
        Try
            ' The browser language is preferred and the branch default language is the fallback.
            ' strlang is also passed when building error messages in the Catch blocks.
            If Not IsNothing(Session("evUsrBrwLang")) Then
                strlang = Session("evUsrBrwLang")
            Else
                strlang = Session("evBrDefLangId")
            End If

            tdBusDt.InnerText = Session("evBusnsDt")
            ' The status panel shows the server's calendar date, while the business date shown
            ' above comes from the session and can differ.
            sbDatePnl.InnerText = Now().Date
            FnRecModifyStatus(False)
            ' The screen type read here decides the "V" view-mode handling in
            ' btnHdnErrMsg_ServerClick.
            StrScrType = Request.QueryString("SCRTYP")
        Catch
            Throw
        End Try
    End Sub
    '#-------------------------------------------------------------------------------------------------------
    '' <summary>
    ''Event Name    : ProcAsgnEntValues
    ''Function      :   To Assign  the Entity Variable from Screen Values to ColnEntVar
    '' </summary>
    '#-------------------------------------------------------------------------------------------------------
    Private Sub ProcAsgnEntValues()
        Try
            ' The menu and screen ids are copied from positions 1 and 2 of the hidden page value
            ' into their own hidden fields, and the menu path from position 3 is shown in the
            ' header.
            HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            ' The header shows bank name and branch name joined by a hyphen, and the user panel
            ' shows the user id followed by the job role in brackets.
            tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")
            LBLCmpName.Text = Session("evCmpName")
            tdPrdDesc.InnerText = Session("evPrdDesc")
            sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"
        Catch
            Throw
        End Try
    End Sub
#End Region


End Class
End Namespace
