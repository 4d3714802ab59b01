' Runs the server side of a web form: the Init, Load and PreRender handlers and the hidden-button
' click handlers, which pass their work to the class's shared routines. Load checks first that the
' session still has a user id and that the security object allows the menu entry. On a fresh
' request it then builds the dataset, caption XML and schema and keeps them in ViewState;
' postbacks read them back instead. Session keys prefixed with the page name carry the parent's
' toolbar action and dataset when the user returns through the parent or up button. Each handler
' publishes any exception, stores a message in Session("TTErrMsg") and redirects to the shared
' error page.
Imports System.Web.SessionState.HttpSessionState
Imports System.Web
Imports System.Web.HttpServerUtility
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Security.Principal
Imports System.Xml
Imports WELNONOFRW
Imports WELNONOFRW.FRW

Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_CRVSO
    Inherits System.Web.UI.Page



    '**********code for web form AUT015 ******

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Try

            InitializeComponent()


        Catch ex As Exception
            ' Err.Number and Err.Description come from the Visual Basic Err object, which is
            ' filled when a Catch block catches an exception, so GetErrMsg gets both the legacy
            ' fields and the exception itself.
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            'Coding For Session Expired while access page
            Dim AutoOutScript As String
            ' Session.Timeout is in minutes, so it is converted to milliseconds; a 20-minute
            ' timeout gives 1,200,000, and FnSessionEnded fires on the client when the server
            ' session would lapse. It is registered before the expiry test, so the script is sent
            ' even when the login redirect follows.
            AutoOutScript = "<script language=javascript> window.setTimeout('FnSessionEnded()'," + CStr(Session.Timeout * 60 * 1000) + ")</script>"
            RegisterStartupScript("SessionExp", AutoOutScript)
            ' In Visual Basic a missing session value compares equal to "", so a lost key is
            ' treated as an expired session too.
            If Session("evUsrId") = "" Then 'session Expires
                Dim StrLgnScr As String = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                RegisterStartupScript("Login", StrLgnScr)
                Exit Sub
            End If

            If Not IsPostBack Then 'Executed for Fresh Page Only
                FnVerifyChildPage()
                FnInitScrSessions() 'Get Sessions Which Accessed from Other Screen
            Else
                ' On postbacks the child-page flag is restored from ViewState rather than worked
                ' out again.
                IsChildPage = Me.ViewState("IsChildPage") 'if child page(Is Page Called By Other Page)
            End If
            'Coding for Authorisation -- Menu Access 
            Session("UNQID") = Session.SessionID
            Dim dtsecurity As String()
            ' The date is sent in Global_asax.DateFormat, followed by two spaces and the time of
            ' day.
            dtsecurity = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, Session("evBrId"), Session("evJobRole"), StrErrMsg)
            ' Any first element other than "-1" ends the load. The first time, IsFromPostBack is
            ' set and the message in element 1 is shown; if the flag is already set, ProcBtnUp
            ' runs instead.
            If Not dtsecurity(0) = "-1" Then
                If Me.ViewState("IsFromPostBack") = "True" Then ' For Postback Functionalities
                    ProcBtnUp() 'Procedure Called by Up btn Which means button click confirmation yes
                Else
                    Me.ViewState("IsFromPostBack") = "True"
                    StrRtnErrMsg = dtsecurity(1)
                    FnShowMsgPage("PB", False)
                    Exit Sub
                End If
                Exit Sub
            End If

        ' The screen type is used only once: it is copied to ViewState and the hidden field, then
        ' cleared. Trim of a missing value gives "", so an absent key is skipped even though And
        ' evaluates both sides.
        If (Session("evScrType") <> Nothing) And (Trim(Session("evScrType")) <> "") Then
            Me.ViewState("ScrType") = Trim(Session("evScrType"))
            Session("evScrType") = ""
                HdnScrType.Value = Trim(Me.ViewState("ScrType"))

            End If
            GetEntColFrmStorage() 'Stores Controls Values into Collection
        ProcRefreshSessions() ' To Refresh the session objects based on logic

        If Not IsPostBack Then
        If Not IsChildPage Then
                BtnParent.Visible = False 'If Page is Called Directly has no Parent Page then Parent Button Should not be Visible(to Return Back)
            End If

                BtnClose.Visible = False
                ' Operation tags starting with "V" (view/authorise) load their fields from the
                ' session instead of creating a new dataset and entity values.
                If Not (Left(FnRtnColValue("evOprtnTag"), 1) = "V") Then 'Code Added on 06 jan 2005
                    FnInitDataset() 'Creates Dataset and Initialises
                procInitEntVar() 'Initialises Entity Variables
            Else
                    GetDsfldsFrmSession() 'if Screen in View/Auth Purpose
                End If

                ProcAsgnEntValues()

            ' The caption XML is parsed, filled by ProcAsgnValToCaptn and serialised back. It is
            ' then stored in objOMan and in ViewState, where the postback branch restores it
            ' without rebuilding.
            StrXmlCaption = FnXMLforCaption()
            Dim objcaptn As XmlDocument
            objcaptn = New System.Xml.XmlDocument
            objcaptn.LoadXml(StrXmlCaption)
            ProcAsgnValToCaptn(objcaptn)
            StrXmlCaption = objcaptn.InnerXml
            objOMan.ScrXmlCaption = StrXmlCaption
            Me.ViewState("StrXmlCaption") = StrXmlCaption
            ' dsFlds must exist by this point; it was created or loaded from the session in the
            ' branch above.
            StrDetXmlSchema = dsFlds.GetXmlSchema
            objOMan.ScrXmlSchema = StrDetXmlSchema
            Me.ViewState("StrDetXmlSchema") = StrDetXmlSchema
            objAudTrl.FnCallFrmUIInsertAudit(
            Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "PageLoad")
            FnFillcombo(CBOTxnType, "TXNTYP")
        FnFillcombo(CBOTxnCyID, "CY")
        Format(TTDValueDt.Text, Global_asax.DateFormat)

            If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then ProcViewPgOpenAction()
            ' BtnParent's click sets BtnTriggered, and it is consumed here once. For the parent or
            ' up button, the parent's toolbar action and dataset are replayed from keys prefixed
            ' with the page name.
            If Not Session("BtnTriggered") Is Nothing Then
                If Session("BtnTriggered") = "btnGetIt" Then
                    Session.Remove("BtnTriggered")
                    FnGetItAction()
                ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then

                    Session.Remove("BtnTriggered") : Session.Remove("PrntIDs")
                    ' Element 2 of the hidden query-string value is the same prefix PreRender uses
                    ' as the page name; a page name of "X" reads "XPrntTlBarAXN". An empty action
                    ' stops the load.
                    Dim strBtnUpTBAXN As String = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "PrntTlBarAXN")
                If strBtnUpTBAXN = "" Then Exit Sub

                    FnChangeColValues("evOprtnTag", strBtnUpTBAXN, False)
                GetEntColFrmStorage()
                    GetDsfldsFrmSession()
                    'ScreenDetail Should be from done from Session varaibles When Coming fron BtnUp
                    Session("Dsflds") = Session.Item(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "Dsflds")
                    FnExecuteTask(False)
                FnRetriveFromDs()
                    ToolTxt.Value = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "PrntTlBarAXN")
                FnToolbarActions(ToolTxt.Value, True)
                    dsFlds = Session("Dsflds")
                    Session.Remove("Dsflds")
                FnRetriveFromDs()
                End If
            End If

            ' On non-view screens, a child page shows the parent button and rebuilds its dataset.
            ' A page opened directly shows the close button and cancels when the toolbar value is
            ' "Z" or empty.
            If Not (Left(FnRtnColValue("evOprtnTag"), 1) = "V") Then
        If IsChildPage Then
                    BtnParent.Visible = True
                    FnInitDataset() 'added for after control loss we need dataset to operate data 12 nov 2008
                    FnRetSessionVar()
        Else
            BtnClose.Visible = True 'If Page is Called Directly has no Parent Page then Close Button Should be Visible(to Close the Page)
            'Added to close the screen after refreshing it directly by clicking Refresh
            If ToolTxt.Value = "Z" Or ToolTxt.Value = "" Then
                ProcCancelAction()
            End If
        End If
                Dim sRow 'added to show the post error msg while functionality being cancel
                ' FnPageInitFuncs returns "-1" on success; any other value shows a message for the
                ' operation's first letter and stops the load.
                sRow = FnPageInitFuncs()
                If sRow <> "-1" Then 'post error msg while functionality being cancel
                    Me.ViewState("IsFromPostBack") = "True"
                    FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                    Exit Sub
                Else
                    FnRetriveFromDs()
                    ' The current toolbar value and "#P|Y:" are put before the existing hidden
                    ' value; "A" with an empty field gives "A#P|Y:".
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#P|Y:" & HdnDynTlBrChange.Value
                Me.ViewState("DefaultOMTask") = Me.ViewState("OMTaskGroup")
                End If
            End If
        Else
            ' Postbacks restore the schema and caption saved on the first request instead of
            ' rebuilding them.
            StrDetXmlSchema = Me.ViewState("StrDetXmlSchema")
        StrXmlCaption = Me.ViewState("StrXmlCaption")
            objOMan.ScrXmlCaption = StrXmlCaption

            objOMan.ScrXmlSchema = StrDetXmlSchema
            GetEntColFrmStorage()
            GetDsfldsFrmSession()
        End If

            ' Both saves run at the end of every load that reaches this point, fresh or postback,
            ' so the next request sees current values; the earlier Exit Sub paths skip them.
            AsgnEntColintoStorage() 'Storing Screen Values To Entity

            AsgnDsfldsintoSession() 'Storing Control Array into Session
        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        Try
            Dim strStartUpScript As String
            Dim PageName As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            ' On a fresh request the page-name keys that Load may have used are removed, so a
            ' later load does not replay the parent action.
            If Not IsPostBack Then
                If Not Session(PageName + "PrntTlBarAXN") Is Nothing Then
                    Session.Remove(PageName + "PrntTlBarAXN")
                End If
                If Not Session(PageName + "CALLED") Is Nothing Then
                    Session.Remove(PageName + "CALLED")
                End If

            End If


            ' FnExecuteTask runs here only if no "ExecuteTask" script has been registered earlier
            ' in the request, which prevents a second registration.
            If Not IsStartupScriptRegistered("ExecuteTask") Then
                FnExecuteTask(True)
            End If
        If Me.ViewState("OMTaskGroup") <> Nothing Then
            ProcRegStartOMTask(Me.ViewState("OMTaskGroup"), False)
        End If
            strStartUpScript = "<script language=JavaScript>"
            ' The pieces join into "<script language=JavaScript>fnOnProcessEnd();</script>", the
            ' counterpart of the fnOnProcessStart handler that btnHidden attaches.
            strStartUpScript = strStartUpScript & "fnOnProcessEnd();<"
            strStartUpScript = strStartUpScript & "/script>"
            RegisterStartupScript("OnProcessEnd", strStartUpScript)

        ' When the GetIt box holds the acronym from the hidden field, FnGetIt runs during
        ' PreRender and the session acronym is cleared first.
        If txtGetIt.Value <> "" And txtGetIt.Value = HDNQryVUAcronym.Value Then
                ' When btnGetit causes page refresh, execute the click of the getit button
                Session("ACRONYM") = Nothing
            FnGetIt()
        End If

        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    Private Sub btnToolHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
                            Try
            FnToolbarActions(ToolTxt.Value.Trim, False)
                            Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    Private Sub btnHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
        Try
'assgn ondemand task required in this function under the condition ...proc preserved

            btnHidden.Attributes.Add("onclick", "fnOnProcessStart();")
            Dim RtnFrmOM
            RtnFrmOM = FnUIEventRtnFuncs("btnHidden", "ServerClick")
        ' Any result other than "-1" records the event origin as "True#btnHidden", shows the
        ' message, resolves the task group and stops.
        If RtnFrmOM <> "-1" Then
            Me.ViewState("IsFromEvent") = "True#btnHidden"
            FnShowMsgPage(ToolTxt.Value.Trim, False)
        FnGetOMTaskGroup(dsFlds)

            Exit Sub
        Else
            FnRetriveFromDs()
            FnAssgnSessValFrmOM() 'procedure Added on 31 jan 2005 to assign the values in session
            ' A non-empty special value is registered as a startup script exactly as it stands.
            If FnRtnColValue("evOMSplValue") <> "" Then
                Dim SplValue As String = FnRtnColValue("evOMSplValue")
                RegisterStartupScript("btnHidden", SplValue)
            End If
        End If
        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnGHUHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
        Try
            ' An error flag of "1" resets both toolbar fields to "Z" and reverts to the previous
            ' toolbar action instead of running the requested one.
            If HdnErrMsgvalue.Value = "1" Then
                ToolTxt.Value = "Z"
                PrevToolTxt.Value = "Z"
                FnChangeToPreTBAction()
                Exit Sub
            End If
            FnGHUToolBarAction(ToolTxt.Value.Trim, False)
        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub


    Private Sub BtnParent_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick
        Try
        ' With an acronym in the session, it is moved into the GetIt box and a script clicks
        ' btnGetIt on the client. Otherwise ProcBtnUp runs and BtnTriggered is left for Page_Load
        ' to replay.
        If Session("ACRONYM") <> Nothing Then
            txtGetIt.Value = Session("ACRONYM")
            Session("ACRONYM") = Nothing
            Dim strStartUpScript As String
            strStartUpScript = "<script language=javascript>document.getElementById('btnGetIt').click();</script>"
            RegisterStartupScript("getAcronym", strStartUpScript)
        Else
            ProcBtnUp()
            Session("BtnTriggered") = "BtnParent"
        End If
        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub BtnClose_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick
        Try
            ProcBtnClose()
        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnGetIt_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetIt.ServerClick
        Try
            FnGetIt()
        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

End Class
End Namespace
