#Region "Imports"

#Region " System Imports "
Imports System
Imports System.Data
Imports System.Resources
Imports System.Web.UI.WebControls
#End Region

#Region " Framework Utility Imports "
Imports WELNONOFRW.FRW.TTErrorHandler
#End Region

' ***********************************************
'Desc         : Contains Page Level Events
' ***********************************************

#End Region

Namespace WELNONO
Partial Public Class UL_ServiceTaxTxn
    Inherits System.Web.UI.Page

#Region "Button Events"

#Region "Parent Events"

    ''' <summary>
    ''' Runs in one of two modes. If a pending value is stored under Session("ACRONYM"), it is moved
    ''' into txtGetIt and a startup script clicks btnGetIt, so that value is handled on the next
    ''' postback. Otherwise the page moves up one menu level, and BtnTriggered records that this
    ''' button caused the move.
    ''' </summary>
    Private Sub BtnParent_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick
        Try
            ' With late binding, comparing against Nothing treats Nothing as an empty string. An
            ' empty session value therefore takes the up-menu branch, just as a missing value
            ' does.
            If Session("ACRONYM") <> Nothing Then

                txtGetIt.Value = Session("ACRONYM")
                ' The value is cleared before the script posts back. A later BtnParent click then
                ' goes up the menu instead of reusing the same acronym.
                Session("ACRONYM") = Nothing
                ' The page must render with this script for the second postback to happen. Because
                ' of that, nothing else is done with the acronym in this request.
                Dim strClick As String = "<script language=javascript>document.getElementById('btnGetIt').click();</script>"
                RegisterStartupScript("getAcronym", strClick)
            Else
                ProcBtnUp()
                Session("BtnTriggered") = "BtnParent"
            End If
        Catch ex As System.Exception
            ' Each handler in this class follows the same failure path: publish the exception,
            ' store a localized message in TTErrMsg, then redirect to the shared error page.
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region    'End Parent Events


#Region " Close Parent "

    Private Sub BtnClose_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick
        Try
            ' Close goes to the top-level menu entry, while BtnParent goes up one level. Both
            ' build their target URL the same way.
            ProcBtnClose()
        Catch ex As System.Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnGetIt_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetIt.ServerClick

        Try

            ' This handler runs on the postback raised by the script that BtnParent_ServerClick
            ' registers after it copies the session acronym into txtGetIt.
            FnGetIt()

        Catch ex As Exception

            ExceptionManager.Publish(ex)

            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region    'End Parent Events


#Region " HdnErrMsgvalue "

    ''' <summary>
    ''' Handles the user's reply to a page message, which arrives in HdnErrMsgvalue. A "Y" reply to
    ''' a business-rule exception re-runs the pending toolbar action with override on. Any other
    ''' reply either leaves the screen, restores the state after an event, or returns the toolbar to
    ''' its previous action.
    ''' </summary>
    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        Try
            Dim blnErrFlg As Boolean = False
            Dim StrErrFlg As String = HdnErrMsgvalue.Value
            Dim arrEvnt As String()
            ' Override is only allowed when the user answered "Y" and the stored return message
            ' contains a BRExceptions entry. A "Y" reply to any other message type falls through
            ' to the normal restore path.
            If StrErrFlg = "Y" And FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("BRExceptions")) = True Then
                blnAllowOverride = True
                ' The operation tag is set back to the action stored before the message was shown.
                ' FnToolbarActions then repeats that action with the override flag set.
                FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                FnToolbarActions(ToolTxt.Value.Trim(), True)

                ' The reply is cleared so that a later click on btnHdnErrMsg is not read as
                ' another "Y".
                HdnErrMsgvalue.Value = ""
            Else
                ' IsFromPostBack = "True" means the message should end by leaving the screen. The
                ' page goes up a menu level and drops this screen's cached enterprise variables
                ' and field dataset.
                If ViewState("IsFromPostBack") = "True" Then

                    ProcBtnUp()
                    If IsChildPage = True Then
                        Session("BtnTriggered") = "BtnUp"
                    End If
                    ViewState("IsFromPostBack") = "False"
                    ' These session keys use the screen id as a prefix, the same one used in
                    ' AsgnEntColintoStorage and AsgnDsfldsintoSession. Clearing them makes the
                    ' next visit start from fresh data.
                    Dim strScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                    Session(strScrId & "EntColl") = Nothing
                    Session(strScrId & "Dsflds") = Nothing
                    Exit Sub

                ElseIf Not IsNothing(ViewState("IsFromEvent")) Then
                    ' IsFromEvent can carry a control id after a "#". For example, "True#txtAmt"
                    ' sets the flag to "True" and moves focus to txtAmt, while a plain "True" only
                    ' sets the flag.
                    arrEvnt = ViewState("IsFromEvent").Split("#")
                    Select Case arrEvnt.Length
                        Case 0
                            ViewState("IsFromEvent") = "False"
                        Case 1
                            ViewState("IsFromEvent") = arrEvnt(0)
                        Case 2
                            ViewState("IsFromEvent") = arrEvnt(0)
                            SetFocus(arrEvnt(1))
                    End Select
                End If

                ' When the message did not come from a field event, the screen is reloaded from
                ' the dataset and the toolbar returns to the action saved in PreTBAction. A "N"
                ' reply to a Process message on a "C" action cancels the action instead.
                If ViewState("IsFromEvent") <> "True" Then
                    If ToolTxt.Value = "C" Then
                        If Me.FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("Process")) = True Then
                            If StrErrFlg = "N" Then
                                blnErrFlg = True
                            Else
                                ' If the reply to a Process message is not "N" and the page has
                                ' child pages, the current operation tag is kept in OprtnTagTemp
                                ' and the previous action becomes "M".
                                If blnHasChildPage = True Then
                                    ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                                    ViewState("PreTBAction") = "M"
                                End If
                            End If
                        End If
                    End If
                    FnRetriveFromDs()

                    ' A "N" reply forces PreTBAction to "Z" before cancelling. The steps below
                    ' then write "Z" into the operation tag and the toolbar.
                    If blnErrFlg = True Then
                        ViewState("PreTBAction") = "Z"
                        ProcCancelAction()
                    ElseIf StrScrType = "V" And ViewState("PreTBAction") = "V" Then
                        ViewState("PreTBAction") = "Z"
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                        FnToolbarActions(ViewState("PreTBAction"), True)

                    End If
                    ' This runs on every non-event path, so the operation tag always ends up equal
                    ' to PreTBAction, whichever branch above changed it.
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
#Region "Change Dataset ot SessionVariable State & ModifyStatus"
                    ' ToolTxt is synced to the restored action before the modify status and
                    ' previous-action handling run, because they follow this toolbar state.
                    ToolTxt.Value = CStr(ViewState("PreTBAction"))
                    FnRecModifyStatus(True)
                    FnChangeToPreTBAction()
#End Region
                Else
                    ' The flag is reset so that the next message reply goes through the normal
                    ' restore path.
                    ViewState("IsFromEvent") = "False"
                End If
            End If
        Catch ex As System.Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub


    ''' <summary>
    ''' Clears the page's member references at the end of each request. State that must survive
    ''' postbacks is read back from ViewState and from the screen-keyed session entries.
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


        Catch ex As System.Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

#End Region    'End Private Page Events


#Region "Enterprise Variable & Toolbar Action"

#Region "Private Enterprise Variable"
    ' The Procedure is called while creating new page
    ' The Procedure is used to create new items for entire Enterprise Variable
    ' The Collection items are added with Name and Innertext
    Private Sub procInitEntVar()
        ' Builds the default enterprise variables when none are cached for this screen. Each slot
        ' is a Collection with the value under the key "INNERTEXT" and the variable name under the
        ' key "NAME".
        Try
            ' Array bounds in VB are inclusive, so 23 gives 24 slots, numbered 0 to 23. Adding a
            ' variable means raising this bound and filling the new slot.
            ColnEntVar = New Collection(23) {}
            ColnEntVar(0) = New Collection()
            ColnEntVar(0).Add(Session("evUsrId"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(0).Add("evUsrId", "NAME", Nothing, Nothing)
            ColnEntVar(1) = New Collection()
            ColnEntVar(1).Add(Session("evJobRole"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(1).Add("evJobRole", "NAME", Nothing, Nothing)
            ColnEntVar(2) = New Collection()
            ColnEntVar(2).Add(Session("evLogDt"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(2).Add("evLogDt", "NAME", Nothing, Nothing)
            ColnEntVar(3) = New Collection()
            ColnEntVar(3).Add(Session("evLogTime"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(3).Add("evLogTime", "NAME", Nothing, Nothing)
            ColnEntVar(4) = New Collection()
            ' Menu id, screen id and access rights are read from positions 1, 2 and 4 of the
            ' pipe-separated hidden page value, not from the session.
            ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(4).Add("evMnuId", "NAME", Nothing, Nothing)
            ColnEntVar(5) = New Collection()
            ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(5).Add("evScrId", "NAME", Nothing, Nothing)
            ColnEntVar(6) = New Collection()
            ' The operation tag starts at "Z", the same value the message handler writes when it
            ' cancels or resets the toolbar.
            ColnEntVar(6).Add("Z", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(6).Add("evOprtnTag", "NAME", Nothing, Nothing)
            ColnEntVar(7) = New Collection()
            ColnEntVar(7).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(7).Add("evRecStatus", "NAME", Nothing, Nothing)
            ColnEntVar(8) = New Collection()
            ColnEntVar(8).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(8).Add("evTaskName", "NAME", Nothing, Nothing)
            ColnEntVar(9) = New Collection()
            ColnEntVar(9).Add(Session("evBrId"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(9).Add("evBrId", "NAME", Nothing, Nothing)
            ColnEntVar(10) = New Collection()
            ColnEntVar(10).Add(Session("evBrName"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(10).Add("evBrName", "NAME", Nothing, Nothing)
            ColnEntVar(11) = New Collection()
            ColnEntVar(11).Add(Session("evBusnsDt"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(11).Add("evBusnsDt", "NAME", Nothing, Nothing)
            ColnEntVar(12) = New Collection()
            ColnEntVar(12).Add(Session("evBrCyId"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(12).Add("evBrCyId", "NAME", Nothing, Nothing)
            ColnEntVar(13) = New Collection()
            ColnEntVar(13).Add(Session("evBrDefLangId"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(13).Add("evBrDefLangId", "NAME", Nothing, Nothing)
            ColnEntVar(14) = New Collection()
            ColnEntVar(14).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 4), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(14).Add("evAccessRights", "NAME", Nothing, Nothing)
            ColnEntVar(15) = New Collection()
            ColnEntVar(15).Add(Session("evDateTime"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(15).Add("evDateTime", "NAME", Nothing, Nothing)
            ColnEntVar(16) = New Collection
            ColnEntVar(16).Add(Session("evUsrBrwLang"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(16).Add("evUsrBrwLang", "NAME", Nothing, Nothing)
            ColnEntVar(17) = New Collection
            ' The session id acts as the unique id, so every page in the same browser session gets
            ' the same value.
            ColnEntVar(17).Add(Session.SessionID, "INNERTEXT", Nothing, Nothing)
            ColnEntVar(17).Add("evGenUniqueID", "NAME", Nothing, Nothing)
            ColnEntVar(18) = New Collection
            ColnEntVar(18).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(18).Add("evOMSplValue", "NAME", Nothing, Nothing)
            ColnEntVar(19) = New Collection
            ColnEntVar(19).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(19).Add("evOMSessionValue", "NAME", Nothing, Nothing)
            ColnEntVar(20) = New Collection
            ColnEntVar(20).Add(Session("evCmpName"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(20).Add("evCmpName", "NAME", Nothing, Nothing)
            ColnEntVar(21) = New Collection
            ColnEntVar(21).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(21).Add("evRecModifiedStatus", "NAME", Nothing, Nothing)
            ColnEntVar(22) = New Collection
            ColnEntVar(22).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(22).Add("evModifiedBy", "NAME", Nothing, Nothing)
            ColnEntVar(23) = New Collection
            ColnEntVar(23).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(23).Add("evModifiedDate", "NAME", Nothing, Nothing)
        Catch
            ' The exception is rethrown unchanged, and the calling event handler publishes it and
            ' redirects.
            Throw
        End Try
    End Sub
#End Region

#Region "Toolbar Actions"

#Region "Page Related Actions"

    ''' <summary>
    ''' This procedure Performes Up Event functions.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ProcBtnUp()
        Dim ds As DataSet
        Dim sUrl As String
        Dim sLink As String
        Dim menutype As String
        Dim QryStr As String
        Dim _script As String
        Try
            ds = New DataSet

            ' Asks for the menu entry one level above the current one. The first argument joins
            ' screen id, user id and the current time of day, and the next arguments are the menu
            ' id, user and job role.
            ds = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString(), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            ' Nothing happens when no table comes back. Otherwise the first row of the first table
            ' must exist, because it is read without a row-count check.
            If ds.Tables.Count > 0 Then
                Dim ds1 As DataRow
                ds1 = ds.Tables(0).Rows(0)
                ' The current hidden value is saved because the next lines overwrite it
                ' temporarily. The target menu's fields are written in
                ' MId|ScrId|MenuPath|AccessRights order so that FnRetPageHdnVal can read them by
                ' position.
                QryStr = HdnPageQryStrVal.Value
                'DEFAULT
                HdnPageQryStrVal.Value = FnChkDBNull(ds1("MId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(ds1("ScrId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(ds1("MenuPath"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(ds1("AccessRights"), "String").Trim
                'DEFAULT
                sLink = FnChkDBNull(ds1("link"), "String").Trim
                menutype = FnChkDBNull(ds1("MnuType"), "String").Trim

                ' A type "M" menu entry uses its link as it is. Any other type gets the query
                ' string built from the fields just written. For example, MId "M1", ScrId "S1",
                ' MenuPath "P" and AccessRights "A" give link?ACR=A&MID=M1&SCR=S1&MPT=P.
                If menutype = "M" Then
                    sUrl = sLink
                Else
                    sUrl = sLink & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) & "&SCR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "&MPT=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                End If
                ' The page's own value is restored. Without this, the session keys built from
                ' position 2 would point to the target screen instead of this one.
                HdnPageQryStrVal.Value = QryStr
                ds1 = Nothing

                ' Navigation happens on the client side: the rendered page calls FnLinkUp with the
                ' URL.
                _script = "<SCRIPT language='javascript'>" & "FnLinkUp('" & sUrl & "')</SCRIPT>"
                RegisterStartupScript("UpMenu", _script)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' This procedure Performes Close Event functions.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ProcBtnClose()
        Dim ds As DataSet
        Dim sUrl As String
        Dim sLink As String
        Dim menutype As String
        Dim QryStr As String
        Dim _script As String
        Try
            ds = New DataSet

            ' Same flow as ProcBtnUp, but it asks for the top menu entry and registers the script
            ' under a different key.
            ds = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString(), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            If ds.Tables.Count > 0 Then
                Dim ds1 As DataRow
                ds1 = ds.Tables(0).Rows(0)
                QryStr = HdnPageQryStrVal.Value
                'DEFAULT
                HdnPageQryStrVal.Value = FnChkDBNull(ds1("MId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(ds1("ScrId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(ds1("MenuPath"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(ds1("AccessRights"), "String").Trim
                'DEFAULT
                sLink = FnChkDBNull(ds1("link"), "String").Trim
                menutype = FnChkDBNull(ds1("MnuType"), "String").Trim

                If menutype = "M" Then
                    sUrl = sLink
                Else
                    sUrl = sLink & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) & "&SCR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "&MPT=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                End If
                ' The hidden page value is restored here for the same reason as in ProcBtnUp, so
                ' this screen's session keys stay correct.
                HdnPageQryStrVal.Value = QryStr
                ds1 = Nothing

                _script = "<SCRIPT language='javascript'>" & "FnLinkUp('" & sUrl & "')</SCRIPT>"
                RegisterStartupScript("CloseMenu", _script)
            End If
        Catch
            Throw
        End Try
    End Sub

#End Region

#End Region

#End Region

#Region "Private Sub for Stroing Enterprise Variable collection into Storage"

    ''' <summary>
    ''' The Procedure assigns the enterprise variable collection into Session Variable for future use in the session
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AsgnEntColintoStorage()
        Dim TTKey As String
        Try
            ' The session key is the screen id followed by "EntColl". GetEntColFrmStorage reads
            ' this key, and btnHdnErrMsg clears it when leaving the screen.
            TTKey = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' Both branches leave the current enterprise variable array stored under the key. The
            ' only difference is whether the entry already existed.
            If Session(TTKey + "EntColl") Is Nothing Then
                Session.Add(TTKey + "EntColl", ColnEntVar)
            Else
                Session(TTKey + "EntColl") = ColnEntVar
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The Procedure assigns the enterprise variable collection from Session Variable 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetEntColFrmStorage()
        Dim TTKey As String
        Try
            TTKey = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' A missing entry, for example after btnHdnErrMsg cleared it, is rebuilt with the
            ' defaults from procInitEntVar. After this call ColnEntVar is never left unset.
            If Session(TTKey + "EntColl") IsNot Nothing Then
                ColnEntVar = Session(TTKey + "EntColl")
            Else
                procInitEntVar()
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The Procedure assigns the Dataset into sessions 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AsgnDsfldsintoSession()
        Dim TTKey As String
        Try
            ' The key is the screen id followed by "Dsflds", the same key that GetDsfldsFrmSession
            ' reads and btnHdnErrMsg clears.
            TTKey = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(TTKey + "Dsflds") Is Nothing Then
                Session.Add(TTKey + "Dsflds", dsFlds)
            Else
                Session(TTKey + "Dsflds") = dsFlds
            End If
        Catch
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' The Procedure assigns the Dataset  from Session Variable
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetDsfldsFrmSession()
        Dim TTKey As String
        Try
            TTKey = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' Unlike the enterprise variables, there is no fallback here. If nothing is cached,
            ' dsFlds keeps whatever value it already had.
            If Session(TTKey + "Dsflds") IsNot Nothing Then
                dsFlds = Session(TTKey + "Dsflds")
            End If
        Catch
            Throw
        End Try

    End Sub

#End Region

#End Region

End Class
End Namespace
