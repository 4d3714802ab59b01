' Runs one data-entry web form: each request first checks the login and the menu permission, then
' builds or restores the form's field data, caption XML and schema, and saves them again at the
' end of Page_Load. On first load it builds the caption and schema, keeps them in ViewState and on
' objOMan, and replays toolbar actions when the user returns from a child page through the
' Session("BtnTriggered") handshake. On postbacks it reads them back from ViewState and reloads
' the entity collection and field dataset from storage. Hidden buttons fired by client script
' carry the toolbar actions, the answers to message pages and the parent or close navigation.
' PreRender clears one-shot session keys and runs the pending task, Unload resets the page fields,
' and each handler publishes exceptions and redirects to the shared error page.
Imports System.Data.OleDb
Imports System.Xml.XPath
Imports System.Xml
Imports TTSelector
Imports WELNONO.FAS.OM
Imports WELNONO.Utility
Imports WELNONOFRW.FRW

Namespace WELNONO
Partial Public Class UL_LedgerEnquiry_Add : Inherits System.Web.UI.Page


#Region "Page Variables"

#End Region

#Region "Page Controls"
#End Region

#Region "Page Load"

    ''' <summary>
    ''' The security checks come first, and each early Exit Sub also skips AsgnEntColintoStorage and
    ''' AsgnDsfldsintoSession at the end, so nothing from a rejected request is saved back.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim dsGrdXml As New DataSet
        Dim StrSessionEnd As String
        Dim strSEScript( ) As String
        Dim StrLogin As String
        Dim strPrntScrAXN As String
     
        Try
#Region "Page Security Validations"

            ' On a postback with Session("flg") equal to 3, the grid gets back the dataset cached
            ' in Session("GrdValue") as its data source before any event handler runs.
            If Me.Page.IsPostBack = True And Session("flg") = 3 Then
                If Not Session("GrdValue") Is Nothing Then
                    dsGrdXml = CType(Session("GrdValue"), DataSet)
                    TTSFieldDtls.DataSource = dsGrdXml
                End If
            End If

            ' Session.Timeout is in minutes, so it is multiplied by 60 * 1000 to get milliseconds
            ' for setTimeout: a 20-minute timeout gives 1,200,000 ms. The script is registered on
            ' every request, so the client timer restarts with each round trip.
            StrSessionEnd = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & Session.Timeout * 60 * 1000 & ")</script>"
            RegisterStartupScript("SessionExp", StrSessionEnd)


            ' An empty user id means there is no login, so the browser is sent to the login page
            ' and the request ends before any state is touched.
            If Session("evUsrId") = "" Then
                StrLogin = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                RegisterStartupScript("Login", StrLogin)
                Exit Sub
            End If

            ' Page fields are cleared in Page_Unload, so the child-page flag found on first load
            ' has to come back from ViewState on each postback.
            If Not IsPostBack Then
                FnVerifyChildPage()
                FnInitScrSessions()
            Else
                IsChildPage = ViewState("IsChildPage")
            End If

            ' The session id is kept as UNQID so the security check and the audit call below get
            ' the same identifier.
            Session("UNQID") = Session.SessionID

            ' Menu validation gets the user, branch and job role, the first field of the hidden
            ' query-string value, and the current date and time. Element 0 of the result is "-1"
            ' when the page is allowed, and element 1 holds the message otherwise.
            strSEScript = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), Session("evBrId"), Session("evJobRole"), StrErrMsg)

            ' On the first rejection a message page is shown with code "PB", and IsFromPostBack is
            ' marked. A later rejection, or the reply to that message in btnHdnErrMsg_ServerClick,
            ' then goes up through ProcBtnUp instead.
            If strSEScript(0) <> "-1" Then   'Page level invalid & Tool bar Actions set to pre tool bar Actions[It occurs only post back case]
                If ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                Else

                    ViewState("IsFromPostBack") = "True"
                    StrRtnErrMsg = strSEScript(1)
                    FnShowMsgPage("PB", False)
                End If
                Exit Sub
            End If
            ' The screen type is handed over once through the session: it is copied to ViewState
            ' and the hidden field, then blanked in the session so a later page does not pick it
            ' up.
            If Session("evScrType") <> Nothing And Trim(Session("evScrType")) <> "" Then
                ViewState("ScrType") = Trim(Session("evScrType"))
                Session("evScrType") = ""
                HdnScrType.Value = Trim(ViewState("ScrType"))
            End If

#End Region

            ' The entity collection is loaded here, ahead of the code below that reads values such
            ' as evOprtnTag through FnRtnColValue.
            GetEntColFrmStorage()

            ProcRefreshSessions()
            'Page Load

            If ViewState("OMTaskGroup") <> Nothing Then

                ' A task group saved in ViewState on an earlier request is registered again on
                ' every load.
                ProcRegStartOMTask(ViewState("OMTaskGroup"), False)

            End If

            If Not IsPostBack Then

                BtnParent.Visible = False
                BtnClose.Visible = False

                ' When evOprtnTag starts with "V", the field dataset is taken from the session.
                ' Otherwise it is built fresh and the entity variables are initialised.
                If Not Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then

                    FnInitDataset()
                    procInitEntVar()

                Else
                    GetDsfldsFrmSession()
                End If

                ProcAsgnEntValues()

                ' The caption XML is parsed, values are assigned into the DOM, and InnerXml is
                ' read back, so the stored string carries the assigned values.
                StrXmlCaption = FnXMLforCaption()

                Dim XmlDocCaption As New XmlDocument
                XmlDocCaption.LoadXml(StrXmlCaption)

                ProcAsgnValToCaptn(XmlDocCaption)


                StrXmlCaption = XmlDocCaption.InnerXml


                ' Caption and schema go both to objOMan and to ViewState. The postback branch
                ' below restores them from ViewState instead of building them again.
                objOMan.ScrXmlCaption = StrXmlCaption
                ViewState("StrXmlCaption") = StrXmlCaption


                ' The schema comes from dsFlds, so it depends on the dataset filled by the branch
                ' above.
                StrDetXmlSchema = dsFlds.GetXmlSchema


                objOMan.ScrXmlSchema = StrDetXmlSchema


                ViewState("StrDetXmlSchema") = StrDetXmlSchema


                ' The "PageLoad" audit row is written only on the first load, not on postbacks.
                objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "PageLoad")
                FnFillcombo(CBOOption, "OPT")
                Dim strValDate, strAvailDate As String
                strValDate = Format(TTDValDt.Text, Global_asax.DateFormat)
                strAvailDate = Format(TTDAvalDt.Text, Global_asax.DateFormat)

                ' AutoPostBack makes a change of selection post back into
                ' CBOOption_SelectedIndexChanged.
                CBOOption.AutoPostBack = True
                If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    ProcViewPgOpenAction()
                End If

                '... Start If BtnTriggered is set from ChildPage
                If Session("BtnTriggered") Is Nothing = False Then
                    '... Start If Current page is triggered from "GetIt"
                    If Session("BtnTriggered") = "btnGetIt" Then
                        ' The key is removed before the action runs, so a return through "GetIt"
                        ' is acted on only once.
                        Session.Remove("BtnTriggered")
                        FnGetItAction()
                        '... Start If Current Page is triggered from "Close" or "Up"
                    ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                        ' For a return through Parent or Up, the child's toolbar action is read
                        ' from the session key prefixed with the page name, which is the second
                        ' field of the hidden query-string value. If it is empty there is nothing
                        ' to replay and the request ends here.
                        Session.Remove("BtnTriggered")
                        Session.Remove("PrntIDs")   'For GH Parent Transfered from ChildPage
                        strPrntScrAXN = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN")  'Child Page TlBr Action
                        If strPrntScrAXN = "" Then
                            Exit Sub
                        End If
                        ' The steps run in order: switch the operation tag to the returned action,
                        ' reload the collection and dataset, copy the page-keyed dataset into
                        ' Session("Dsflds"), then run the task and fill the controls.
                        FnChangeColValues("evOprtnTag", strPrntScrAXN, False)  'Changes the Collection OprtnTag Value to Parent Page TlBar X
                        GetEntColFrmStorage()
                        GetDsfldsFrmSession()
                        Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "Dsflds")
                        FnExecuteTask(False)
                        FnRetriveFromDs()

                        ' The same returned action is then replayed through the toolbar logic with
                        ' True as its second argument.
                        ToolTxt.Value = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN")  'Child Page Action
                        FnToolbarActions(ToolTxt.Value, True)
                        ' dsFlds is taken from Session("Dsflds") after the replay, and the key is
                        ' removed so a later request cannot reuse it.
                        dsFlds = Session("Dsflds")
                        Session.Remove("Dsflds")
                        FnRetriveFromDs()
                    End If
                    'For GH Tool Bar Actions
                End If
                '... End If BtnTriggered is set from ChildPage
                'Bug ID:40035
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                ' A child page shows the Parent button and reloads its session values. A top-level
                ' page shows Close instead and cancels when the toolbar value is "Z" or blank.
                If IsChildPage = True Then  'Displays Parent and close button depending on page IsChildpage
                    BtnParent.Visible = True
                    FnInitDataset()
                    FnRetSessionVar()
                Else
                    BtnClose.Visible = True
                    If ToolTxt.Value = "Z" Or ToolTxt.Value = "" Then
                        ProcCancelAction()
                    End If
                End If
                '... Function to Initialize UI controls
                Dim objResult As Object
                ' FnPageInitFuncs returns "-1" on success. Any other value shows the message page
                ' for the first letter of the operation tag and marks IsFromPostBack, so the reply
                ' to that message goes up through ProcBtnUp.
                objResult = FnPageInitFuncs()
                If objResult <> "-1" Then
                    ViewState("IsFromPostBack") = "True"
                    FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                    Exit Sub
                End If

                FnRetriveFromDs()

                ' The current toolbar action is put in front of the existing hidden value with a
                ' "#" separator: "M" and an existing "Z" give "M#Z".
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value

                ' The first-load task group is kept as the default for later requests.
                ViewState("DefaultOMTask") = ViewState("OMTaskGroup")

                End If
            Else
                ' On postback the caption and schema come back from ViewState, because Page_Unload
                ' clears the page fields after each request.
                StrDetXmlSchema = ViewState("StrDetXmlSchema")
                StrXmlCaption = ViewState("StrXmlCaption")

                objOMan.ScrXmlCaption = StrXmlCaption
                objOMan.ScrXmlSchema = StrDetXmlSchema

                GetEntColFrmStorage()
                GetDsfldsFrmSession()
            End If

            ' Every request that reaches this point writes the entity collection and the field
            ' dataset back, so the next request's GetEntColFrmStorage and GetDsfldsFrmSession
            ' calls see this request's changes.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()

        Catch ex As Exception
            ' The same pattern is used in every handler: publish the exception, keep a localised
            ' message in Session("TTErrMsg"), and redirect to the shared error page.
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub


#End Region

#Region "Page Pre Render"
    ''' <summary>
    ''' PreRender runs after the event handlers, so work queued by them is carried out here.
    ''' </summary>
    Private Sub Page_PreRender(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.PreRender
        Dim StrScript As String
        Dim StrPageName As String
        Try

            ' The page name is the second field of the hidden query-string value and prefixes the
            ' session keys handed over between parent and child pages.
            StrPageName = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            ' On first load the page-keyed handover keys have been read in Page_Load by now, so
            ' they are removed to keep them one-shot.
            If Not IsPostBack Then
                If Session(StrPageName & "PrntTlBarAXN") Is Nothing = False Then
                    Session.Remove(StrPageName & "PrntTlBarAXN")
                End If
                If Session(StrPageName & "CALLED") Is Nothing = False Then
                    Session.Remove(StrPageName & "CALLED")
                End If
            End If


            ' The task runs with True only if no "ExecuteTask" startup script has been registered
            ' yet in this request.
            If IsStartupScriptRegistered("ExecuteTask") = False Then
                FnExecuteTask(True)
            End If
            ' fnOnProcessEnd is registered on every render, to pair with the fnOnProcessStart
            ' hooks that the handlers attach.
            StrScript = "<script language=JavaScript>"
            StrScript = StrScript & "fnOnProcessEnd();<"
            StrScript = StrScript & "/script>"
            RegisterStartupScript("OnProcessEnd", StrScript)
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "btnToolHidden_ServerClick"
    Private Sub btnToolHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
        '**************************************************************************
        '   Hidden Button Click Event. Actions of toolbar buttons are managed here.
        '**************************************************************************
        'Returns    :  None
        'Date       :  09/11/2006     
        '**************************************************************************
        Try
            ' Each toolbar button sets ToolTxt on the client and clicks this hidden button. The
            ' trimmed action is run with False as its second argument, while the replay from a
            ' child return in Page_Load passes True.
            FnToolbarActions(ToolTxt.Value.Trim(), False)
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "btnHidden"

    Private Sub btnHidden_ServerClick(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
        Dim strErrStatus As Object
        Dim StrScript As String

        Try
            ' The onclick hook is attached for the next render, so the client start routine runs
            ' before the following postback.
            btnHidden.Attributes.Add("onclick", "fnOnProcessStart();")

            ' FnUIEventRtnFuncs returns "-1" on success. On failure, IsFromEvent records
            ' "True#btnHidden" so that btnHdnErrMsg_ServerClick can put focus back on this control
            ' after the message.
            strErrStatus = FnUIEventRtnFuncs("btnHidden", "ServerClick")
            If strErrStatus <> "-1" Then
                ViewState("IsFromEvent") = "True#btnHidden"
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                FnGetOMTaskGroup(dsFlds)

            Else
                ' On success the controls are refilled from the dataset and session values are
                ' taken from the OM results.
                FnRetriveFromDs()
                FnAssgnSessValFrmOM()


                ' A non-empty evOMSplValue is registered as a startup script under this control's
                ' key.
                If FnRtnColValue("evOMSplValue") <> "" Then
                    StrScript = FnRtnColValue("evOMSplValue")
                    RegisterStartupScript("btnHidden", StrScript)
                End If

            End If
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

#End Region

#Region "btnGHUHidden.server Click"

    Private Sub btnGHUHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
        Try
            ' HdnErrMsgvalue "1" resets both toolbar fields to "Z" and goes back to the previous
            ' action. Any other value runs the GHU toolbar action.
            If HdnErrMsgvalue.Value = "1" Then
                ToolTxt.Value = "Z"
                PrevToolTxt.Value = "Z"
                FnChangeToPreTBAction()
            Else
                FnGHUToolBarAction(ToolTxt.Value.Trim(), False)
            End If
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "BtnUp_ServerClick"

    ''' <summary>
    ''' ProcBtnUp runs first, then BtnTriggered is set to "BtnParent". That is the value the first
    ''' load of a page checks, as Page_Load here does, to treat the request as a return from a
    ''' child.
    ''' </summary>
    Private Sub BtnParent_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick
        Try
            ProcBtnUp()
            Session("BtnTriggered") = "BtnParent"
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub
#End Region

#Region "BtnClose_ServerClick"

    Private Sub BtnClose_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick
        Try
            ProcBtnClose()
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "btnGetIt_ServerClick"

    Private Sub btnGetIt_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetIt.ServerClick
        Try
            FnGetIt()
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region
   
#Region "btnHdnErrMsg_ServerClick"
    ''' <summary>
    ''' Handles the user's reply to a message page: "Y" overrides the page-level error, and other
    ''' replies undo the pending action.
    ''' </summary>
    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        Dim _IsFromevent() As String
        Try
            Dim StrErrMsg As String
            StrErrMsg = HdnErrMsgvalue.Value

            ' On override, the operation tag goes back to the saved PreTBAction, the trimmed
            ' toolbar action is replayed with True, and the answer is cleared so it is not applied
            ' twice.
            If StrErrMsg = "Y" Then 'Yes :Override page level error
                blnAllowOverride = True
                FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                FnToolbarActions(ToolTxt.Value.Trim(), True)
                HdnErrMsgvalue.Value = ""
            Else
                ' A message raised by the security check or by page initialisation in Page_Load
                ' leads up to the parent. A child page also sets BtnTriggered to "BtnUp" for the
                ' parent's load.
                If ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                    If IsChildPage = True Then Session("BtnTriggered") = "BtnUp"
                    ViewState("IsFromPostBack") = "False"
                    Exit Sub
                End If
                If IsNothing(ViewState("IsFromEvent")) = False Then
                    ' The stored value is split on "#": "True#btnHidden" gives two parts, which
                    ' leave IsFromEvent as "True" and put focus on btnHidden. A plain "True" gives
                    ' one part and no focus change.
                    _IsFromevent = ViewState("IsFromEvent").Split("#")
                    Select Case _IsFromevent.Length
                        Case 0
                            ViewState("IsFromEvent") = "False"
                        Case 1
                            ViewState("IsFromEvent") = _IsFromevent(0)
                        Case 2
                            ViewState("IsFromEvent") = _IsFromevent(0)
                            SetFocus(_IsFromevent(1))
                    End Select
                End If
                ' A message from a toolbar action is undone: the tag and ToolTxt go back to
                ' PreTBAction and the record is flagged as modified. A message from a control
                ' event only has its flag cleared.
                If ViewState("IsFromEvent") <> "True" Then
                    ' When a cancel ("C") hits a "PROCESS" message on a page with a child page,
                    ' the current tag is kept in OprtnTagTemp and the previous action is forced to
                    ' "M".
                    If ToolTxt.Value = "C" Then
                        If FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("Process")) Then
                            If blnHasChildPage = True Then
                                ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                                ViewState("PreTBAction") = "M"
                            End If
                        End If
                    End If
                    FnRetriveFromDs()
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                    ToolTxt.Value = ViewState("PreTBAction")
                    FnRecModifyStatus(True)
                    FnChangeToPreTBAction()
                Else
                    ViewState("IsFromEvent") = "False"
                End If
            End If
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

#End Region

#Region "Page Unload"

    ''' <summary>
    ''' Unload resets the page fields. Anything that must outlive the request has already been saved
    ''' to ViewState, the session or storage during Page_Load.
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
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "CBOOption_SelectedIndexChanged"
    ''' <summary>
    ''' for CBOOption_SelectedIndexChanged
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CBOOption_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBOOption.SelectedIndexChanged
        Dim strErrStatus As Object
        Dim StrScript As String

        Try

            ' This hooks the client start routine for the next render, as btnHidden_ServerClick
            ' does.
            CBOOption.Attributes.Add("OnSelectedIndexChanged", "fnOnProcessStart();")

            ' The same success test as in btnHidden_ServerClick applies: anything other than "-1"
            ' shows the message and records the combo as the control to refocus.
            strErrStatus = FnUIEventRtnFuncs("CBOOption", "SelectedIndexChanged")
            If strErrStatus <> "-1" Then
                ViewState("IsFromEvent") = "True#CBOOption"
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                FnGetOMTaskGroup(dsFlds)
            Else
                FnRetriveFromDs()
                FnAssgnSessValFrmOM()

                If FnRtnColValue("evOMSplValue") <> "" Then
                    StrScript = FnRtnColValue("evOMSplValue")
                    RegisterStartupScript("CBOOption", StrScript)
                End If
            End If

            ' Focus goes back to the combo after every selection postback, whether or not the
            ' event succeeded.
            SetFocus("CBOOption") 'For Default Focus after postback

        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

#End Region

End Class
End Namespace
