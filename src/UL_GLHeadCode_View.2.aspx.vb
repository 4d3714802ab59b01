#Region "Namespace Import"
Imports System.Web.UI
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports WELNONOFRW.FRW
Imports WELNONO.DAL_WELNONO
#End Region

Namespace WELNONO
Partial Public Class UL_GLHeadCode_View
    Inherits System.Web.UI.Page

#Region "Class Level Variable Declaration"
#End Region

#Region "Page Controls"
#End Region

#Region "Methods to be Called on Page PreRender Event"
    ''' <summary>
    ''' Runs after the postback handlers of each request. On a first load it clears two per-screen
    ''' session flags, then queues any pending task scripts, and on every request it ends by queuing
    ''' the client call that marks processing as finished.
    ''' </summary>
    Private Sub Page_PreRender(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.PreRender
        Try
            ' OnProcessEnd is used to enable buttons after process terminates
            Dim StrAlert As String
            Dim StrLinkQSVal As String
            ' The session keys below are prefixed with the second segment of HdnPageQryStrVal,
            ' which holds the screen id. Different screens in one browser session therefore keep
            ' separate entries.
            StrLinkQSVal = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' On first load only, stale flags left in the session by an earlier visit to the same
            ' screen are removed. The empty Then branches simply skip keys that are absent.
            If Me.IsPostBack = False Then
                If Session(StrLinkQSVal & "PrntTlBarAXN") Is Nothing Then
                Else
                    Session.Remove(StrLinkQSVal & "PrntTlBarAXN")
                End If
                If Session(StrLinkQSVal & "CALLED") Is Nothing Then
                Else
                    Session.Remove(StrLinkQSVal & "CALLED")
                End If
            End If
            ' FnExecuteTask(True) is called only when no startup script with the key "ExecuteTask"
            ' has already been registered during this request, so the same script is not queued
            ' twice.
            If IsStartupScriptRegistered("ExecuteTask") = False Then
                FnExecuteTask(True)
            End If
            ' ViewState returns Object, so this comparison is late bound. An empty string compares
            ' equal to Nothing here, so an empty group is skipped as well as a missing one.
            If ViewState("OMTaskGroup") <> Nothing Then
                ProcRegStartOMTask(ViewState("OMTaskGroup"), False)
            End If
            ' This script is registered after the task scripts above and on every request,
            ' whichever handler ran.
            StrAlert = "<script language=JavaScript>"
            StrAlert = StrAlert & "fnOnProcessEnd();<" & "/script>"
            RegisterStartupScript("OnProcessEnd", StrAlert)
        Catch ExpExcep As Exception
            ' Every handler in this page follows the same error path: publish the exception, store
            ' a language-specific message in the session for the error page, then redirect.
            ' Response.Redirect ends the current response, so nothing after the Catch runs.
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ExpExcep)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ExpExcep)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "Eevent Level Method- Tool bar Button Hidden Server Click Event"
    Private Sub btnToolHidden_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnToolHidden.ServerClick
        Try
            ' Passes the trimmed action code from ToolTxt with False. btnHdnErrMsg_ServerClick
            ' calls the same method with True once the user accepts a business-rule exception.
            FnToolbarActions(ToolTxt.Value.Trim(), False)
        Catch ExpExcep As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ExpExcep)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ExpExcep)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "Event Level Methods To Get The Field Values and Asssign the Values to Session Variables.And Asssign the Valaues to the FieldType From the Session Varibles"
    ''' <summary>
    ''' Handles a hidden UI event. Any result other than "-1" from FnUIEventRtnFuncs starts a
    ''' message and task flow. A result of "-1" refreshes the field values and may emit a script
    ''' supplied in the evOMSplValue column.
    ''' </summary>
    Private Sub btnHidden_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnHidden.ServerClick
        Try
            ' The attribute is added while the postback is being handled, so it only affects how
            ' the button renders for later client clicks, not the click being processed now.
            btnHidden.Attributes.Add("onclick", "fnOnProcessStart();")
            Dim ObjTemp As Object = FnUIEventRtnFuncs("btnHidden", "ServerClick")
            If ObjTemp <> "-1" Then
                ' The "True#btnHidden" marker is split on "#" later in btnHdnErrMsg_ServerClick.
                ' That restores the flag to "True" and moves focus back to btnHidden.
                ViewState("IsFromEvent") = "True#btnHidden"
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                FnGetOMTaskGroup(dsFlds)
            Else
                FnRetriveFromDs()
                FnAssgnSessValFrmOM()
                Dim StrHideContent As String
                ' The column value is registered exactly as it is, so it must already contain its
                ' own script tags to run in the browser.
                If FnRtnColValue("evOMSplValue") <> "" Then
                    StrHideContent = FnRtnColValue("evOMSplValue")
                    RegisterStartupScript("btnHidden", StrHideContent)
                End If
            End If
        Catch ExpExcep As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ExpExcep)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ExpExcep)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "Hidden Screen Server Click Event"
    Private Sub btnGHUHidden_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnGHUHidden.ServerClick
        Try
            ' When HdnErrMsgvalue is "1", both ToolTxt and PrevToolTxt are reset to "Z" before the
            ' previous toolbar action is restored. "Z" is also the initial evOprtnTag value in
            ' procInitEntVar.
            If HdnErrMsgvalue.Value = "1" Then
                ToolTxt.Value = "Z"
                PrevToolTxt.Value = "Z"
                FnChangeToPreTBAction()
            Else
                FnGHUToolBarAction(ToolTxt.Value.Trim(), False)
            End If
        Catch ExpExcep As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ExpExcep)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ExpExcep)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "Event Level Methods To Process UP,and Close"
    Private Sub BtnParent_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles BtnParent.ServerClick
        Try
            ' The session marker is set only if ProcBtnUp returns without throwing.
            ProcBtnUp()
            Session("BtnTriggered") = "BtnParent"
        Catch ExpExcep As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ExpExcep)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ExpExcep)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub BtnClose_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles BtnClose.ServerClick
        Try
            ProcBtnClose()
        Catch ExpExcep As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ExpExcep)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ExpExcep)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region " Event Arguments - Post BackHidden Control "
    ' Post Back Data Access Code begins here
    Private Sub btnGetIt_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetIt.ServerClick
        Try
            FnGetIt()
        Catch ExpExcep As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ExpExcep)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ExpExcep)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "Validation on Error Massage Occurs"
    ''' <summary>
    ''' Handles the user's answer to a client-side message dialog, which arrives in HdnErrMsgvalue.
    ''' There are three paths: accept a business-rule exception and re-run the toolbar action,
    ''' navigate up after a postback, or restore the previous toolbar state.
    ''' </summary>
    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnHdnErrMsg.ServerClick
        Try
            Dim blnCancelXnAction As Boolean = False
            Dim strXmlString As String
            strXmlString = HdnErrMsgvalue.Value
            ' VB's And does not short-circuit, so FnIsMsgTypeExist is evaluated even when the
            ' answer is not "Y".
            If strXmlString = "Y" And FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("BRExceptions")) = True Then
                ' The override flag and the restored operation tag must both be set before
                ' FnToolbarActions is called with True, because that call is the re-run of the
                ' action the user confirmed.
                blnAllowOverride = True
                FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)

                FnToolbarActions(ToolTxt.Value.Trim(), True)
                ' The answer is cleared so that a later postback does not reuse the "Y".
                HdnErrMsgvalue.Value = ""
            ElseIf ViewState("IsFromPostBack") = "True" Then
                ProcBtnUp()
                If IsChildPage Then
                    Session("BtnTriggered") = "BtnUp"
                End If
                ViewState("IsFromPostBack") = "False"

                ' These session entries are keyed by screen id. Setting them to Nothing drops the
                ' cached entity collection and field dataset for this screen after navigating up.
                Dim StrLinkQSVal As String
                StrLinkQSVal = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                Session(StrLinkQSVal & "EntColl") = Nothing
                Session(StrLinkQSVal & "Dsflds") = Nothing
            Else
                If Not IsNothing(ViewState("IsFromEvent")) Then
                    ' For example, "True#btnHidden" splits into two parts: the flag becomes "True"
                    ' and focus goes to btnHidden. A single part is kept as is. Three or more
                    ' parts match no Case, and the value stays unchanged.
                    Dim Strarr() As String = ViewState("IsFromEvent").Split("#")
                    Select Case Strarr.Length
                        Case 0
                            ViewState("IsFromEvent") = "False"
                        Case 1
                            ViewState("IsFromEvent") = Strarr(0)
                        Case 2
                            ViewState("IsFromEvent") = Strarr(0)
                            SetFocus(Strarr(1))
                    End Select
                End If
                ' When the dialog came from a UI event, only the flag is reset at the Else branch
                ' below. Otherwise the previous toolbar action is restored through the steps that
                ' follow.
                If ViewState("IsFromEvent") <> "True" Then
                    ' Applies to action "C" when a Process-type message was shown. An answer of
                    ' "N" cancels the action. Any other answer on a page with a child page saves
                    ' the current operation tag and switches the pending action to "M". Without a
                    ' child page nothing changes here.
                    If ToolTxt.Value = "C" Then
                        If FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("Process")) Then
                            ' If ExceptionsAllow- No Is Option Selected in THe Error Message then Return to Actual Page
                            If strXmlString = "N" Then
                                blnCancelXnAction = True
                            ElseIf blnHasChildPage Then
                                ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                                ViewState("PreTBAction") = "M"
                            End If
                        End If
                    End If

                    ' Values are re-read before branching, so ProcCancelAction and the toolbar
                    ' re-run both work on current data.
                    FnRetriveFromDs()
                    If blnCancelXnAction = True Then
                        ViewState("PreTBAction") = "Z"
                        ProcCancelAction()
                    ElseIf StrScrType = "V" And ViewState("PreTBAction") = "V" Then
                        ViewState("PreTBAction") = "Z"
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                        FnToolbarActions(ViewState("PreTBAction"), True)
                    End If
                    ' This runs on every path through this branch. Afterwards evOprtnTag and
                    ' ToolTxt both match ViewState("PreTBAction"); after a cancel, for example,
                    ' both are "Z".
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                    ToolTxt.Value = ViewState("PreTBAction")

                    FnRecModifyStatus(True)
                    FnChangeToPreTBAction()
                Else
                    ViewState("IsFromEvent") = "False"

                End If
            End If

        Catch ExpExcep As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ExpExcep)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ExpExcep)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "Event Level Methods To Free the Memeory  After Page Unload"
    ''' <summary>
    ''' Page_Unload is Used to Free the Memory after page Unload.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        Try
            ' Page-level references and values are released once the response has been rendered.
            ' Nothing in this request reads them after Unload.
            objOMan = Nothing
            objTdll = Nothing
            objUIFunctions = Nothing
            StrSeperator = Nothing
            objErr = Nothing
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
            blnHasChildPage = Nothing
            StrOpenPageName = Nothing
            StrAddPageName = Nothing
        Catch ExpExcep As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ExpExcep)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ExpExcep)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "Procedure to acquire and assign values collection to obtain transaction variables (mandatory for a transaction to succeed)"
    ''' <summary>
    ''' Procedure to acquire and assign values collection to obtain transaction variables (mandatory for a transaction to succeed)
    ''' </summary>
    Private Sub procInitEntVar()
        Try
            ' ReDim with 23 gives 24 slots, indexes 0 to 23, and each slot is filled below. Each
            ' slot holds a Collection with the value under key "INNERTEXT" and the variable name
            ' under key "NAME". Adding a variable means raising this bound.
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
            ' ProcBtnUp builds HdnPageQryStrVal as MId|ScrId|MenuPath|AccessRights. Segment 1
            ' therefore gives the menu id, segment 2 the screen id and segment 4 the access
            ' rights.
            ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT")
            ColnEntVar(4).Add("evMnuId", "NAME")
            ColnEntVar(5) = New Collection
            ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT")
            ColnEntVar(5).Add("evScrId", "NAME")
            ColnEntVar(6) = New Collection
            ' The operation tag starts as "Z", the same code the handlers use when resetting the
            ' toolbar state.
            ColnEntVar(6).Add("Z", "INNERTEXT")
            ColnEntVar(6).Add("evOprtnTag", "NAME")
            ColnEntVar(7) = New Collection
            ' Entries added with an empty string start blank in every request.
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
            ' The ASP.NET session id is the same for all requests in one session. This value
            ' therefore identifies the session, not the individual request.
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
            ' The bare Throw rethrows the exception with its original stack trace.
            Throw
        End Try
    End Sub
#End Region


#Region "Page Up Menu"
    ''' <summary>
    ''' Looks up the parent menu entry for the current screen and user. It builds that entry's URL
    ''' and queues a client script that calls FnLinkUp with it.
    ''' </summary>
    Private Sub ProcBtnUp()
        Try
            Dim dsPgUpMenus As New DataSet
            Dim drPgUpMenus As DataRow
            Dim StrButtonClick As String
            Dim StrJSLinkLineUp As String
            Dim StrLinkURL As String = ""
            Dim strMType As String = ""

            ' The first argument joins the screen id, the user id and Now.TimeOfDay.ToString, so
            ' its value differs on each call.
            dsPgUpMenus = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            ' Only the first row of the first table is used. An empty result queues no script, so
            ' the click causes no navigation.
            If dsPgUpMenus.Tables.Count > 0 AndAlso dsPgUpMenus.Tables(0).Rows.Count > 0 Then
                drPgUpMenus = dsPgUpMenus.Tables(0).Rows(0)
                ' HdnPageQryStrVal is temporarily overwritten with the parent's values so that
                ' FnRetPageHdnVal can parse them. It is restored further down before the script is
                ' built.
                Dim strHOldPageQryStrVal As String = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = FnChkDBNull(drPgUpMenus("MId"), "String").Trim() + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drPgUpMenus("ScrId"), "String").Trim() + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drPgUpMenus("MenuPath"), "String").Trim() + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drPgUpMenus("AccessRights"), "String").Trim()
                StrLinkURL = FnChkDBNull(drPgUpMenus("link"), "String").Trim()
                strMType = FnChkDBNull(drPgUpMenus("MnuType"), "String").Trim()

                ' Menu type "M" uses the link unchanged. Any other type gets a query string built
                ' from the parent's segments: ACR from segment 4, MID from 1, SCR from 2 and MPT
                ' from 3.
                If strMType = "M" Then
                    StrButtonClick = StrLinkURL
                Else
                    StrButtonClick = StrLinkURL + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)

                End If
                HdnPageQryStrVal.Value = strHOldPageQryStrVal
                drPgUpMenus = Nothing
                StrJSLinkLineUp = "<SCRIPT language='javascript'>" +
                "FnLinkUp('" + StrButtonClick + "')" +
                "</SCRIPT>"
                ' Under Page.RegisterStartupScript, a second registration with the key "UpMenu" in
                ' the same request is ignored, so only the first queued link runs.
                RegisterStartupScript("UpMenu", StrJSLinkLineUp)
            End If
        Catch ExpExcep As Exception
            Throw
        End Try
    End Sub
#End Region
End Class
End Namespace
