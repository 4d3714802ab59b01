#Region "Imports"
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TTSelector
Imports TTDataAccess
Imports WELNONOFRW.FRW.TTUIComponents
Imports WELNONOFRW.FRW.TTSecurity
Imports WELNONOFRW.FRW.TTErrorHandler
Imports System.Web.Script.Serialization
#End Region
Namespace WELNONO
Partial Class UL_MiscTrans_Add_bulk
    Inherits System.Web.UI.Page

#Region "Private Sub BtnParent_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick"
    ''' <summary>
    ''' Handles the page's navigation buttons and a hidden message-answer button, and keeps
    ''' per-screen state in Session under keys built from the value FnRetPageHdnVal returns for
    ''' position 2 of HdnPageQryStrVal. The Parent and Close buttons ask ObjOmMgr for a menu row,
    ''' build a URL from it, and register a startup script that passes the URL to client-side
    ''' FnLinkUp. The screen's entity variables live in ColnEntVar, an array of Collections, each
    ''' holding a value under "INNERTEXT" and a variable name under "NAME". That array and dsFlds
    ''' are saved to and restored from Session by the storage helpers. The event handlers publish
    ''' any exception and redirect to the shared error page, while the helpers only rethrow so that
    ''' the calling handler reports the error. Page_Unload clears the page-level fields at the end
    ''' of each request.
    ''' </summary>
    Private Sub BtnParent_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick
        Try
            If Session("ACRONYM") <> Nothing Then
                txtGetIt.Value = Session("ACRONYM")
                Session("ACRONYM") = Nothing
                Dim alert As String
                alert = "<script language=javascript>document.getElementById('btnGetIt').click();</script>"
                Page.RegisterStartupScript("getAcronym", alert)
            Else
                ProcBtnUp()
                Session("BtnTriggered") = "BtnParent"
            End If
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub
#End Region

#Region "Private Sub BtnClose_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick"
    ''' <summary>
    ''' Delegates to ProcBtnClose, and any exception it rethrows is published and redirected here.
    ''' </summary>
    Private Sub BtnClose_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick
        Try
            ProcBtnClose()
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub
#End Region

#Region "Private Sub btnGetIt_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetIt.ServerClick"
    ''' <summary>
    ''' btnGetIt is clicked by the startup script that the Parent handler registers when an ACRONYM
    ''' value was waiting in Session, so FnGetIt runs on that second postback after txtGetIt has
    ''' been filled.
    ''' </summary>
    Private Sub btnGetIt_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetIt.ServerClick
        Try
            Call FnGetIt()
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "Private Sub btnHdnErrMsg_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick"
    ''' <summary>
    ''' Runs after the client answers a message and HdnErrMsgvalue has been set. It takes one of
    ''' three paths: an override of business-rule exceptions, a return after a postback-driven
    ''' navigation, or a restore of the toolbar state that was in force before the message.
    ''' </summary>
    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        Try
            Dim blnRetainPBActionChanges As Boolean = False
            Dim strValue As String
            strValue = HdnErrMsgvalue.Value
            ' VB's And evaluates both sides, so FnIsMsgTypeExist is called even when the answer is
            ' not "Y". On "Y" to a BREXCEPTIONS message, the override flag is set, evOprtnTag is
            ' put back to PreTBAction, and the ToolTxt action is rerun. HdnErrMsgvalue is then
            ' cleared so a later click cannot repeat the override.
            If strValue = "Y" And FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("BRExceptions")) = True Then
                blnAllowOverride = True
                FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                FnToolbarActions(ToolTxt.Value.Trim, True)
                HdnErrMsgvalue.Value = ""
            ElseIf ViewState("IsFromPostBack") = "True" Then
                Call ProcBtnUp()
                If IsChildPage Then
                    Session("BtnTriggered") = "BtnUp"
                End If
                ViewState("IsFromPostBack") = "False"
                Dim StrSecVal As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                Session(StrSecVal & "EntColl") = Nothing
                Session(StrSecVal & "Dsflds") = Nothing
                Exit Sub
            Else
                ' IsFromEvent may carry "flag#controlId". For example, "True#txtAmt" leaves "True"
                ' in ViewState and moves focus to txtAmt. A value with three or more parts matches
                ' no case and is left as it was.
                If Not IsNothing(ViewState("IsFromEvent")) Then
                    Dim StrSplit() As String

                    StrSplit = ViewState("IsFromEvent").Split("#")     'split it
                    Select Case StrSplit.Length
                        Case 0
                            ViewState("IsFromEvent") = "False"
                        Case 1
                            ViewState("IsFromEvent") = StrSplit(0)
                        Case 2
                            ViewState("IsFromEvent") = StrSplit(0)
                            SetFocus(StrSplit(1))
                    End Select
                End If
                ' The restore path runs only when the message did not come from a control event.
                If ViewState("IsFromEvent") <> "True" Then
                    ' For toolbar action "C" with a Process-type message, answering "N" marks the
                    ' pending action to be cancelled below. Any other answer on a page with a
                    ' child page saves the current evOprtnTag into OprtnTagTemp and switches the
                    ' previous action to "M".
                    If ToolTxt.Value = "C" Then
                        If FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("Process")) Then
                            If strValue = "N" Then
                                blnRetainPBActionChanges = True
                            Else
                                If blnHasChildPage Then
                                    ViewState("OprtnTagTemp") = Me.FnRtnColValue("evOprtnTag")
                                    ViewState("PreTBAction") = "M"
                                End If
                            End If
                        End If
                    End If
                    FnRetriveFromDs()
                    ' A cancelled action resets PreTBAction to "Z" before ProcCancelAction. On a
                    ' "V" screen type whose previous action was also "V", the toolbar is driven to
                    ' "Z" instead.
                    If blnRetainPBActionChanges Then
                        ViewState("PreTBAction") = "Z"
                        ProcCancelAction()
                    ElseIf StrScrType = "V" And ViewState("PreTBAction") = "V" Then
                        ViewState("PreTBAction") = "Z"
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                        FnToolbarActions(ViewState("PreTBAction"), True)
                    End If
                    ' Every branch of the restore path ends by writing the final PreTBAction into
                    ' evOprtnTag and ToolTxt, flagging the record as modified, and calling
                    ' FnChangeToPreTBAction.
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                    ToolTxt.Value = ViewState("PreTBAction")
                    FnRecModifyStatus(True)
                    FnChangeToPreTBAction()
                Else
                    ' Resets the flag so the next click on this button takes the restore path.
                    ViewState("IsFromEvent") = "False"
                End If
            End If
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload"
    ''' <summary>
    ''' Releases object references and resets the child-page and override flags after each request,
    ''' so values from one request are not carried into the next.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload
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
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub
#End Region

#Region "Private Sub procInitEntVar()"
    ''' <summary>
    ''' Builds a fresh ColnEntVar when none is stored in Session. Login details such as user, role,
    ''' branch and dates come from Session. Menu id, screen id and access rights come from positions
    ''' 1, 2 and 4 of HdnPageQryStrVal, and the remaining variables start empty.
    ''' </summary>
    Private Sub procInitEntVar()
        Try
            ' Indexes 0 to 23 give 24 entries, so adding a variable means raising this bound as
            ' well as adding its block.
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
            ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT")
            ColnEntVar(4).Add("evMnuId", "NAME")

            ColnEntVar(5) = New Collection
            ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT")
            ColnEntVar(5).Add("evScrId", "NAME")

            ColnEntVar(6) = New Collection
            ' The operation tag starts at "Z", the same value the message handler assigns to
            ' PreTBAction when it cancels or resets a view.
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

            ColnEntVar(15) = New Collection
            ColnEntVar(15).Add(Session("evDateTime"), "INNERTEXT")
            ColnEntVar(15).Add("evDateTime", "NAME")

            ColnEntVar(16) = New Collection
            ColnEntVar(16).Add(Session("evUsrBrwLang"), "INNERTEXT")
            ColnEntVar(16).Add("evUsrBrwLang", "NAME")

            ColnEntVar(17) = New Collection()
            ' The session id is used as the unique id, so it stays the same for every request in
            ' one session rather than changing per request.
            ColnEntVar(17).Add(Session.SessionID, "INNERTEXT")
            ColnEntVar(17).Add("evGenUniqueID", "NAME")

            ColnEntVar(18) = New Collection()
            ColnEntVar(18).Add("", "INNERTEXT")
            ColnEntVar(18).Add("evOMSplValue", "NAME")

            ColnEntVar(19) = New Collection()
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

        Catch ex As Exception
            ' Rethrow keeps the original stack trace and leaves publishing and redirecting to the
            ' event handler that called this.
            Throw
        End Try
    End Sub
#End Region

#Region "Private Sub ProcBtnUp()"
    ''' <summary>
    ''' Asks ObjOmMgr for the parent menu's details. The first argument joins the screen id, user id
    ''' and current time of day. Only row 0 of table 0 is read, and when no table comes back no
    ''' script is registered. An empty table makes Rows(0) throw, and that exception is rethrown.
    ''' </summary>
    Private Sub ProcBtnUp()
        Try

            Dim PrevMnuDtls As New System.Data.DataSet
            PrevMnuDtls = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            Dim PrevUrl, LinkUrl, PrevMnuTyp, StrHdnPageQryStrVal, strurl As String
            If PrevMnuDtls.Tables.Count > 0 Then
                With PrevMnuDtls.Tables(0).Rows(0)
                    ' The current value is saved, and HdnPageQryStrVal is then overwritten with
                    ' the target menu's MId|ScrId|MenuPath|AccessRights so that FnRetPageHdnVal
                    ' can read those fields by position. The original value is put back before the
                    ' block ends, so this page's own state is unchanged.
                    StrHdnPageQryStrVal = HdnPageQryStrVal.Value
                    HdnPageQryStrVal.Value = FnChkDBNull(.Item("MId"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("ScrId"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("MenuPath"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("AccessRights"), "String").Trim
                    PrevUrl = FnChkDBNull(.Item("link"), "String").Trim
                    PrevMnuTyp = FnChkDBNull(.Item("MnuType"), "String").Trim
                    ' A menu of type "M" uses its link unchanged. Any other type gets ACR, MID,
                    ' SCR and MPT appended from positions 4, 1, 2 and 3 of the temporary value.
                    If PrevMnuTyp = "M" Then
                        LinkUrl = PrevUrl
                    Else
                        LinkUrl = PrevUrl + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                    End If
                    HdnPageQryStrVal.Value = StrHdnPageQryStrVal
                End With
                ' The URL is handed to the client's FnLinkUp through a startup script keyed
                ' "UpMenu", and the script runs when the page renders.
                strurl = "<SCRIPT language='javascript'>FnLinkUp('" + LinkUrl + "')</SCRIPT>"
                Page.RegisterStartupScript("UpMenu", strurl)
            End If
        Catch ex As Exception
            Throw
        End Try

    End Sub
#End Region

#Region "Private Sub ProcBtnClose()"
    ''' <summary>
    ''' Works the same way as ProcBtnUp, but asks for the top menu's details and registers its
    ''' script under "CloseMenu".
    ''' </summary>
    Private Sub ProcBtnClose()
        Try

            Dim TopMnuDtls As New System.Data.DataSet
            TopMnuDtls = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            Dim PrevUrl, LinkUrl, PrevMnuTyp, StrHdnPageQryStrVal, strurl As String
            If TopMnuDtls.Tables.Count > 0 Then
                With TopMnuDtls.Tables(0).Rows(0)
                    StrHdnPageQryStrVal = HdnPageQryStrVal.Value
                    HdnPageQryStrVal.Value = FnChkDBNull(.Item("MId"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("ScrId"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("MenuPath"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("AccessRights"), "String").Trim
                    PrevUrl = FnChkDBNull(.Item("link"), "String").Trim
                    PrevMnuTyp = FnChkDBNull(.Item("MnuType"), "String").Trim
                    If PrevMnuTyp = "M" Then
                        LinkUrl = PrevUrl
                    Else
                        LinkUrl = PrevUrl + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                    End If
                    HdnPageQryStrVal.Value = StrHdnPageQryStrVal
                End With
                strurl = "<SCRIPT language='javascript'>FnLinkUp('" + LinkUrl + "')</SCRIPT>"
                Page.RegisterStartupScript("CloseMenu", strurl)
            End If

        Catch ex As Exception
            Throw
        End Try

    End Sub
#End Region

#Region "Private Sub AsgnEntColintoStorage()"
    ''' <summary>
    ''' Stores ColnEntVar in Session under the screen id plus "EntColl", so screens open in the same
    ''' session keep separate entity collections. Both branches end with the same stored value.
    ''' </summary>
    Private Sub AsgnEntColintoStorage()
        Try
            Dim StrSecVal As String
            StrSecVal = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(StrSecVal & "EntColl") Is Nothing Then
                Session.Add(StrSecVal & "EntColl", ColnEntVar)
            Else
                Session(StrSecVal & "EntColl") = ColnEntVar
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region "Private Sub GetEntColFrmStorage()"
    ''' <summary>
    ''' Restores the screen's entity collection or, when it is absent, for example after the message
    ''' handler cleared it, builds a new one through procInitEntVar.
    ''' </summary>
    Private Sub GetEntColFrmStorage()
        Try
            Dim StrSecVal As String
            StrSecVal = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(StrSecVal & "EntColl") IsNot Nothing Then
                ColnEntVar = Session(StrSecVal & "EntColl")
            Else
                Call procInitEntVar()
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region "Private Sub AsgnDsfldsintoSession()"
    ''' <summary>
    ''' Stores dsFlds in Session under the screen id plus "Dsflds", keyed per screen in the same way
    ''' as the entity collection.
    ''' </summary>
    Private Sub AsgnDsfldsintoSession()
        Try
            Dim StrSecVal As String
            StrSecVal = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(StrSecVal & "Dsflds") Is Nothing Then
                Session.Add(StrSecVal & "Dsflds", dsFlds)
            Else
                Session(StrSecVal & "Dsflds") = dsFlds
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region "Private Sub GetDsfldsFrmSession()"
    ''' <summary>
    ''' Unlike the entity-collection reader, this builds nothing when the key is absent, so dsFlds
    ''' keeps whatever value it already had.
    ''' </summary>
    Private Sub GetDsfldsFrmSession()
        Try
            Dim StrSecVal As String
            StrSecVal = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(StrSecVal & "Dsflds") IsNot Nothing Then
                dsFlds = Session(StrSecVal & "Dsflds")
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

End Class
End Namespace
