' Code-behind for an ASP.NET transaction entry page that handles its page lifecycle and the
' hidden-button postbacks raised by client script. Page_Load first arms a client-side
' session-expiry timer, sends the user to login when the session user id is empty, and asks
' objSecurity whether the menu is valid before building or restoring the screen's dataset,
' captions and combos. On the first request it also handles a return from a child screen, which
' the button handlers signal through Session("BtnTriggered"). PreRender then registers the startup
' scripts. State passes between requests through ViewState keys such as IsFromPostBack,
' IsFromEvent, PreTBAction and OMTaskGroup, and through Session keys prefixed with the second part
' of HdnPageQryStrVal. Every handler publishes any exception, stores the message in
' Session("TTErrMsg") and redirects to the shared error page.
Imports System.Xml
Imports System.Web.HttpRequest
Imports System.Web
Imports System.Exception
Imports System.Web.HttpServerUtility
Imports System.DateTime
Imports System.Collections.CollectionBase
Imports WELNONO.FAS.OM
Imports WELNONOFRW.FRW
Imports System.Web.HttpApplicationState

Namespace WELNONO
Partial Public Class UL_MiscTrans_BRV_AddSO
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The steps run in a fixed order: session check, then child-page state, then the menu check,
    ''' then data restore. Each step can end the request with Exit Sub. An early exit also skips the
    ''' storage calls at the end of the method.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strSesExpiry As String
        Dim arrResults() As String
        Dim strScript As String
        Try
            ' Session.Timeout is in minutes and setTimeout takes milliseconds, so a 20-minute
            ' timeout gives 20 × 60 × 1000 = 1,200,000 ms before FnSessionEnded runs in the
            ' browser.
            strSesExpiry = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & Session.Timeout * 60 * 1000 & ")</script>"
            RegisterStartupScript("SessionExp", strSesExpiry)
            'Check if UserId is Blank - Session Expired
            If Session("evUsrId") = "" Then
                ' An empty user id means the session data is gone, so only the login redirect
                ' script is registered and nothing else in the method runs.
                strScript = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                RegisterStartupScript("Login", strScript)
                Exit Sub
            End If
            ' Child-page status is worked out only on the first request. Postbacks read it back
            ' from ViewState, where a missing value converts to False.
            If Not IsPostBack Then
                FnVerifyChildPage() 'This function is added to check if current page is child page or Not
                FnInitScrSessions()
            Else
                IsChildPage = CBool(ViewState("IsChildPage"))
            End If

            'ELITE Code security added
            Session("UNQID") = Session.SessionID 'ELITE Code security added
            ' Element 0 of the result decides the path: "-1" lets loading go on, and any other
            ' value shows the message in element 1. The page identifier sent is the second part of
            ' the hidden query-string value.
            arrResults = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, Session("evBrId"), Session("evJobRole"), StrErrMsg)

            If arrResults(0) <> "-1" Then
                ' The first failure shows the message page and sets IsFromPostBack. A failing
                ' request that finds the flag already set calls ProcBtnUp instead of showing the
                ' message again.
                If ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                Else
                    ViewState("IsFromPostBack") = "True"
                    StrRtnErrMsg = arrResults(1)
                    FnShowMsgPage("PB", False)
                End If
                Exit Sub
            End If
            ' The screen type is read from Session only once. It is copied to ViewState and a
            ' hidden field, then cleared so later loads do not apply it again.
            If Session("evScrType") <> Nothing And Trim(Session("evScrType")) <> "" Then
                ViewState("ScrType") = Trim(Session("evScrType"))
                Session("evScrType") = ""
                HdnScrType.Value = Trim(ViewState("ScrType"))
            End If
            ' The entity collection must be restored from storage before ProcRefreshSessions and
            ' the FnRtnColValue calls below read from it.
            GetEntColFrmStorage()
            ProcRefreshSessions()
            If Not IsPostBack Then
                If Not IsChildPage Then
                    BtnParent.Visible = False
                End If

                BtnClose.Visible = False
                'Code to be written after session variable
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                    ' Tags that do not start with "V" start a fresh dataset and entity values.
                    ' Tags starting with "V" reload the dataset saved in the session.
                    FnInitDataset()
                    procInitEntVar()
                Else
                    GetDsfldsFrmSession()
                End If

                ProcAsgnEntValues()

                'ELITE Code security added
                StrXmlCaption = FnXMLforCaption()
                Dim xmlSecDoc As New XmlDocument
                xmlSecDoc.LoadXml(StrXmlCaption)
                ProcAsgnValToCaptn(xmlSecDoc)
                StrXmlCaption = xmlSecDoc.InnerXml
                objOMan.ScrXmlCaption = StrXmlCaption
                ViewState("StrXmlCaption") = StrXmlCaption

                ' The dataset schema is kept in ViewState the same way, because postbacks only put
                ' it back into objOMan and do not rebuild it.
                StrDetXmlSchema = dsFlds.GetXmlSchema()
                objOMan.ScrXmlSchema = StrDetXmlSchema
                ViewState("StrDetXmlSchema") = StrDetXmlSchema

                'Elite Code Security added
                objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "PageLoad")
                '-------------------------------------------------------------------------------------------------------------------

                FnFillcombo(CBOTxnType, "TXNTYP")
                FnFillcombo(CBOTxnCyID, "CY")
                FnFillcombo(CBOInstrTypCd, "ISTYP")

                Dim dtTTDValueDt As String = Format(TTDValueDt.Text, Global_asax.DateFormat)

                'Code to get the Datasets to load the combos -- Viewmode for Tran data Begin

                If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then

                    ProcViewPgOpenAction()

                End If

                'Code added to get the Datasets to load the combos -- Viewmode for Tran data End

                If Session("BtnTriggered") IsNot Nothing Then
                    ' The flag is removed before acting on it, so a refresh of the page does not
                    ' repeat the GetIt or return-from-child action.
                    If Session("BtnTriggered") = "btnGetIt" Then
                        Session.Remove("BtnTriggered")
                        FnGetItAction()
                    ElseIf (Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp") Then
                        Session.Remove("BtnTriggered")
                        ' Session key "BtnParent" is set by BtnParent_ServerClick and "BtnUp" by
                        ' btnHdnErrMsg_ServerClick, and both are handled here the same way.
                        Session.Remove("PrntIDs")
                        ' The parent's toolbar action is stored under a page-prefixed key. When it
                        ' is missing or empty the method exits here and skips the remaining
                        ' first-load setup and the storage calls.
                        Dim strPrntTBar As String = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN")
                        If strPrntTBar = "" Then
                            Exit Sub
                        End If
                        ' The operation tag is set to the parent's action before the entity
                        ' collection and dataset are reloaded for that action.
                        FnChangeColValues("evOprtnTag", strPrntTBar, False)
                        GetEntColFrmStorage()

                        GetDsfldsFrmSession()
                        Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "Dsflds")

                        FnExecuteTask(False)

                        'To bind the data when the childscreen is closed
                        FnRetriveFromDs()

                        ToolTxt.Value = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN")
                        FnToolbarActions(ToolTxt.Value, True)
                        dsFlds = Session("Dsflds")
                        Session.Remove("Dsflds")
                        'To bind the data when the childscreen is closed
                        FnRetriveFromDs()
                    End If
                End If
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                    ' A child page shows BtnParent and starts from a fresh dataset plus its
                    ' session variables. A top-level page shows BtnClose and cancels when the
                    ' toolbar value is "Z" or empty.
                    If IsChildPage Then
                        BtnParent.Visible = True
                        FnInitDataset()
                        FnRetSessionVar()
                    Else
                        BtnClose.Visible = True
                        If ToolTxt.Value = "Z" Or ToolTxt.Value = "" Then
                            ProcCancelAction()
                        End If
                    End If

                    ' Only "-1" counts as success. Any other result shows the message page keyed
                    ' by the first letter of the operation tag and stops loading.
                    Dim rtnScrpt As Object = FnPageInitFuncs()
                    'Show Msg Page if Sessions Data is not retrieved by XML
                    If rtnScrpt <> "-1" Then
                        ViewState("IsFromPostBack") = "True"
                        FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                        Exit Sub
                    Else
                        FnRetriveFromDs()
                        ' The current toolbar value is put in front of the existing hidden value:
                        ' ToolTxt "A" with existing value "X" gives "A#P|Y:X".
                        HdnDynTlBrChange.Value = ToolTxt.Value & "#P|Y:" + HdnDynTlBrChange.Value
                        ' The first OM task group chosen is kept as DefaultOMTask.
                        ViewState("DefaultOMTask") = ViewState("OMTaskGroup")
                    End If
                End If
            Else
                ' On postback the caption and schema saved in ViewState on the first request are
                ' put back into objOMan before data is restored.
                StrDetXmlSchema = ViewState("StrDetXmlSchema")
                StrXmlCaption = ViewState("StrXmlCaption")
                objOMan.ScrXmlCaption = StrXmlCaption
                objOMan.ScrXmlSchema = StrDetXmlSchema
                GetEntColFrmStorage()
                GetDsfldsFrmSession()
            End If
            ' The entity collection and dataset are written back at the end of each load that did
            ' not exit early, so the next request can restore them.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
        Catch ex As Exception
            ' The exception is published and its message is stored for /Includes/TTErrPage.aspx,
            ' which the user is sent to instead of seeing a broken page.
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Runs after all event handlers. It clears one-time session keys, runs pending OM work, adds
    ''' the process-end script and runs any pending GetIt.
    ''' </summary>
    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
        Dim StrPgQrStr As String
        Try
            StrPgQrStr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not IsPostBack Then
                ' The parent toolbar action and CALLED keys are read during the first load, so
                ' they are removed here to stop them from affecting later requests.
                If Session(StrPgQrStr & "PrntTlBarAXN") IsNot Nothing Then
                    Session.Remove(StrPgQrStr & "PrntTlBarAXN")
                End If
                ' Code added for added for Form Open event on 27-11-2007, to remove CALLED Session Var
                If Session(StrPgQrStr & "CALLED") IsNot Nothing Then
                    Session.Remove(StrPgQrStr & "CALLED")
                End If

            End If

            'Added to Execute the OM task for the function callFrm DB
            If Not IsStartupScriptRegistered("ExecuteTask") Then
                ' FnExecuteTask runs here only when no "ExecuteTask" startup script was registered
                ' earlier in the request, so the task is not queued twice.
                FnExecuteTask(True)
            End If

            ' Any OM task group chosen during the request is registered with False.
            If ViewState("OMTaskGroup") <> Nothing Then
                ProcRegStartOMTask(ViewState("OMTaskGroup"), False)
            End If

            Dim strScriptFnProcEnd As String
            strScriptFnProcEnd = "<script language=JavaScript>"
            ' The pieces join to "<script language=JavaScript>fnOnProcessEnd();</script>", which
            ' ends the client-side processing state.
            strScriptFnProcEnd = strScriptFnProcEnd + "fnOnProcessEnd();<"
            strScriptFnProcEnd = strScriptFnProcEnd + "/script>"
            RegisterStartupScript("OnProcessEnd", strScriptFnProcEnd)
            ' GetIt runs only when txtGetIt is filled and matches HDNQryVUAcronym exactly. ACRONYM
            ' is cleared first so BtnParent_ServerClick does not pick it up again.
            If txtGetIt.Value <> "" And txtGetIt.Value = HDNQryVUAcronym.Value Then
                Session("ACRONYM") = Nothing
                FnGetIt()
            End If

        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub


    Private Sub btnToolHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
        Try
            ' The trimmed toolbar value is passed with False, the same flag used for a direct user
            ' action elsewhere in this page.
            FnToolbarActions(ToolTxt.Value.Trim, False)
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    Private Sub btnHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
        Try
            ' The attribute makes the next client-side click of this button call fnOnProcessStart
            ' first.
            btnHidden.Attributes.Add("onclick", "fnOnProcessStart();")

            ' A result of "-1" means success. Any other value shows the message page and records
            ' the task group.
            Dim rtnValue As Object = FnUIEventRtnFuncs("btnHidden", "ServerClick")

            'Show Msg Page if Sessions Data is not retrieved by XML
            If rtnValue <> "-1" Then
                ' The "True#btnHidden" value is split by btnHdnErrMsg_ServerClick into the flag
                ' "True" and the control to focus, btnHidden.
                ViewState("IsFromEvent") = "True#btnHidden"
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                FnGetOMTaskGroup(dsFlds)
            Else
                FnRetriveFromDs()


                FnAssgnSessValFrmOM()


                'Executing OM
                If FnRtnColValue("evOMSplValue") <> "" Then
                    Dim strScript As String = FnRtnColValue("evOMSplValue")
                    RegisterStartupScript("btnHidden", strScript)
                End If
            End If
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    Private Sub btnGHUHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
        Try

            ' The value "1" resets both the current and previous toolbar values to "Z" before
            ' going back to the previous toolbar state. Any other value runs the GHU toolbar
            ' action.
            If HdnErrMsgvalue.Value = "1" Then
                ToolTxt.Value = "Z"
                PrevToolTxt.Value = "Z"
                FnChangeToPreTBAction()

            Else
                FnGHUToolBarAction(ToolTxt.Value.Trim, False)

            End If
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    Private Sub BtnParent_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick

        Try
            ' A pending acronym is moved into txtGetIt and cleared. A script then clicks btnGetIt
            ' in the browser, so the next postback runs btnGetIt_ServerClick.
            If Session("ACRONYM") <> Nothing Then

                txtGetIt.Value = Session("ACRONYM")
                Session("ACRONYM") = Nothing
                Dim scrpt As String
                scrpt = "<script language=javascript>document.getElementById('btnGetIt').click();</script>"
                RegisterStartupScript("getAcronym", scrpt)


            Else
                ProcBtnUp()
                ' Page_Load reads this flag on the next first-load request to restore the parent
                ' screen's state.
                Session("BtnTriggered") = "BtnParent"
            End If
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub
    Private Sub BtnClose_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick
        Try
            ProcBtnClose()
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnGetIt_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetIt.ServerClick
        Try
            FnGetIt()
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")

        End Try
    End Sub
    ''' <summary>
    ''' There are three paths. A "Y" answer to a BRExceptions message allows override and re-runs
    ''' the previous toolbar action. A message raised during load moves up a level. Otherwise the
    ''' screen is restored after an event or toolbar message.
    ''' </summary>
    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        Try
            Dim blnIsRaiseException As Boolean = False
            Dim StrPgQrStr As String
            Dim ErrBtnName() As String
            Dim btnValue As String
            btnValue = HdnErrMsgvalue.Value
            ' The operation tag is reset to the saved previous action before the toolbar action is
            ' re-run with override allowed.
            If btnValue = "Y" And FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("BRExceptions")) Then
                blnAllowOverride = True
                FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                FnToolbarActions(ToolTxt.Value.Trim, True)
                HdnErrMsgvalue.Value = ""
            Else
                If ViewState("IsFromPostBack") = "True" Then
                    ' The message came from Page_Load, so the page moves up. Child pages also set
                    ' "BtnUp" for the parent's Page_Load, and the page-prefixed entity and dataset
                    ' keys are cleared.
                    ProcBtnUp()
                    If IsChildPage Then
                        Session("BtnTriggered") = "BtnUp"
                    End If
                    ViewState("IsFromPostBack") = "False"
                    StrPgQrStr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

                    Session(StrPgQrStr & "EntColl") = Nothing
                    Session(StrPgQrStr & "Dsflds") = Nothing
                Else
                    If Not IsNothing(ViewState("IsFromEvent")) Then

                        ' For the value "True#btnHidden" the split gives two parts: the flag
                        ' becomes "True" and focus goes to btnHidden, so the restore below is
                        ' skipped.
                        ErrBtnName = ViewState("IsFromEvent").Split("#")
                        Select Case ErrBtnName.Length
                            Case 0
                                ViewState("IsFromEvent") = "False"
                            Case 1
                                ViewState("IsFromEvent") = ErrBtnName(0)
                            Case 2
                                ViewState("IsFromEvent") = ErrBtnName(0)
                                SetFocus(ErrBtnName(1))
                        End Select
                    End If
                    If ViewState("IsFromEvent") <> "True" Then
                        ' For a "C" toolbar action with a Process message, "N" cancels the
                        ' process. Any other answer on a page with a child screen saves the
                        ' operation tag and sets the previous action to "M".
                        If ToolTxt.Value = "C" Then
                            If FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("Process")) Then
                                If btnValue = "N" Then 'to stop process if message is accepted
                                    blnIsRaiseException = True
                                Else
                                    ' Code to track child screen
                                    If blnHasChildPage Then
                                        ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                                        ViewState("PreTBAction") = "M"
                                    End If
                                End If
                            End If
                        End If

                        FnRetriveFromDs()

                        'To stop process if message is accepted
                        If blnIsRaiseException Then
                            ' When the process was cancelled, the previous action becomes "Z" and
                            ' the cancel action runs before the restore below.
                            ViewState("PreTBAction") = "Z"
                            ProcCancelAction()
                        ElseIf StrScrType = "V" And ViewState("PreTBAction") = "V" Then
                            ViewState("PreTBAction") = "Z"
                            FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                            FnToolbarActions(ViewState("PreTBAction"), True)
                        End If

                        ' The operation tag and toolbar value are then set to PreTBAction, the
                        ' record is marked as modified, and the toolbar goes back to its previous
                        ' state.
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                        ToolTxt.Value = ViewState("PreTBAction")
                        FnRecModifyStatus(True)
                        FnChangeToPreTBAction()
                    Else
                        ' Messages raised by an event only reset the flag and keep the screen as
                        ' it is.
                        ViewState("IsFromEvent") = "False"
                    End If
                End If

            End If
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Each page field is set to Nothing at the end of every request.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Unload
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
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
End Class
End Namespace
