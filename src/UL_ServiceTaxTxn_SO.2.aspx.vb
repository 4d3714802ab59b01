' Code-behind for an ASP.NET Web Forms screen that checks the logged-in user's menu rights,
' restores the screen's entity values and field dataset from session and ViewState, and drives
' toolbar, "Get it", parent and close actions through hidden server buttons. On a first request
' Page_Load builds the caption XML and dataset schema, hands them to objOMan and keeps them in
' ViewState; postbacks read them back from there. Page_Load stores the entity collection and
' dataset back into session at the end of each authorised request. Page_PreRender runs any pending
' task, starts queued OM tasks and registers closing client script. Every handler publishes
' exceptions, stores an error message in session and redirects to a shared error page.
Imports System.Xml
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.TTErrorHandler
Imports System.Data


Namespace WELNONO
Partial Public Class UL_ServiceTaxTxn_SO
    Inherits System.Web.UI.Page

#Region "Page level Variable Declarations for Clsses and user defined functions"
#End Region
#Region "Page Level constants"
#End Region
#Region " Page Specific Public Procedures"
#End Region
#Region " Page Specific Public Functions"
#End Region
    ''' <summary>
    ''' Runs InitializeComponent before any other page event and uses the same error path as the
    ''' other handlers.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        Try
            InitializeComponent()
        Catch ex As Exception
            'Insert Error Handler
            ' Create a trace to a log file and publish it.
            TTErrorHandler.ExceptionManager.Publish(ex)
            ' The message is kept in session rather than on the page because the redirect ends
            ' this request and starts a new one on the error page.
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            '************* Code for SESSION TIME OUT *************
            Dim strScript As String
            ' Session.Timeout is in minutes, and setTimeout needs milliseconds, so a 20-minute
            ' timeout gives 20 * 60 * 1000 = 1,200,000.
            strScript = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & Session.Timeout * 60 * 1000 & ")</script>"
            RegisterStartupScript("SessionExp", strScript)

            ' With late binding, a missing session value compares equal to "", so an absent user
            ' id also sends the browser to the login page, and none of the screen setup runs.
            If Session("evUsrId") = "" Then
                Dim strUIloginScript As String = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                RegisterStartupScript("Login", strUIloginScript)
            Else

                ' Receives the array from the security check; element 0 chooses the branch below
                ' and element 1 carries the message text.
                Dim strValidMnu() As String

                ' IsChildPage exists on later postbacks only through ViewState; a missing entry
                ' converts to False.
                If Not IsPostBack Then
                    'FIND AND COMPARE THE CHILD PAGE
                    FnVerifyChildPage()
                    'Initialisation page level xml scheme and caption variables 
                    FnInitScrSessions()
                Else

                    ' Retreive variables from the viewstate variable 
                    IsChildPage = CType(Me.ViewState("IsChildPage"), Boolean)
                End If
                ' The session id is copied into UNQID on every request, and both the security
                ' check and the audit call below read it from there.
                Session("UNQID") = Session.SessionID
                ' Passes the screen id from the hidden query-string field, plus today's date in
                ' the application format, two spaces and the time of day.
                strValidMnu = objSecurity.FuncisMnuValid(CType(Session("UNQID"), String), CType(Session("evUsrId"), String), FnRetPageHdnVal(HdnPageQryStrVal.Value, ScrId), Format(Now.Date, Global_asax.DateFormat) & Space(2) & Now.TimeOfDay.ToString, CType(Session("evBrId"), String), CType(Session("evJobRole"), String), StrErrMsg)

                ' Any element 0 other than "-1" takes the message path and skips the storage calls
                ' at the end of Page_Load.
                If Not strValidMnu(0) = "-1" Then 'The page is executed only if the user has the privilege to view this screen
                    ' The first request on this path sets IsFromPostBack and shows the "PB"
                    ' message page; a later request that carries the flag calls ProcBtnUp and
                    ' stops instead.
                    If Me.ViewState("IsFromPostBack") = "True" Then 'When the page is posted back for some event raising, the page task is not executed, when the user do not have the privilege for this page anymore (after changing the roles for a user, postback event raised if the security Manager is not refreshed)
                        ProcBtnUp()
                        Exit Sub
                    Else
                        Me.ViewState("IsFromPostBack") = "True"
                    End If
                    StrRtnErrMsg = strValidMnu(1)
                    FnShowMsgPage("PB", False)
                    Exit Sub
                Else
                    ' A non-empty screen type is moved from session into ViewState and the hidden
                    ' field, then blanked in session, so only one page load picks it up.
                    If Session("evScrType") <> Nothing And Not Trim(Session("evScrType")) = "" Then
                        Me.ViewState("ScrType") = Trim(Session("evScrType"))
                        Session("evScrType") = ""
                        HdnScrType.Value = Trim(Me.ViewState("ScrType"))
                    End If
                    'Retreiving the entity value and dataset from session to the class level object
                    GetEntColFrmStorage()
                    'Refresh the parent sessions values 
                    ProcRefreshSessions()
                    If Not IsPostBack Then
                        ' Both buttons start hidden here; the block further down shows Parent for
                        ' child pages or Close for parent pages outside "V" mode.
                        If Not IsChildPage Then BtnParent.Visible = False 'if parent , hide bastion parent button
                        BtnClose.Visible = False 'set false to bastion close button

                        ' Only the first character of evOprtnTag is tested; a "V" tag reuses the
                        ' stored dataset fields, and any other tag builds a fresh dataset with
                        ' reset entity columns.
                        If Not Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then  'if not Query mode. Left used for List mode - Query used in List mode
                            FnInitDataset()
                            procInitEntVar() ' initialising entity columns for query 
                        Else
                            GetDsfldsFrmSession()
                        End If
                        ProcAsgnEntValues() ' Assigning the values to class level entity column values from the session variable, which are stored before navigating to the tran page
                        ' The caption XML is loaded, filled with values, serialised again, then
                        ' given to objOMan and ViewState; postbacks rely on these ViewState keys
                        ' because this block runs only once.
                        StrXmlCaption = FnXMLforCaption()
                        Dim objDocCaption As New XmlDocument
                        objDocCaption.LoadXml(StrXmlCaption)
                        ProcAsgnValToCaptn(objDocCaption) ' Assigning the values to the caption xml
                        StrXmlCaption = objDocCaption.InnerXml
                        objOMan.ScrXmlCaption = StrXmlCaption
                        Me.ViewState("StrXmlCaption") = StrXmlCaption
                        ' The schema comes from dsFlds, so the dataset must be set up by the
                        ' earlier branch before this line.
                        StrDetXmlSchema = dsFlds.GetXmlSchema()
                        objOMan.ScrXmlSchema = StrDetXmlSchema
                        Me.ViewState("StrDetXmlSchema") = StrDetXmlSchema
                        objAudTrl.FnCallFrmUIInsertAudit(CType(Session("UNQID"), String), "Screen", CType(Session("evUsrId"), String), FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuId), Format(Now.Date, Global_asax.DateFormat), "PageLoad")
                        FnFillcombo(CBOTxnType, "TXNTYP")
                        FnFillcombo(CBOTxnCyID, "CY")
                        ' Runs the date format call on the text box value; the result is not
                        ' assigned.
                        Format(TTDValueDt.Text, Global_asax.DateFormat)
                        If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                            ProcViewPgOpenAction()
                        End If
                        '******* Clicking the Get it button by triggering a post back
                        '        The button is clicked on the prerender event ,as the request information used for Get it button is obtained in the prerender event

                        If Not (Session("BtnTriggered")) Is Nothing Then
                            If Session("BtnTriggered") = "btnGetIt" Then
                                Session.Remove("BtnTriggered")
                                FnGetItAction()
                            ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                                Session.Remove("BtnTriggered")
                                Session.Remove("PrntIDs")
                                ' The parent toolbar action is kept under the screen id plus
                                ' "PrntTlBarAXN"; when it is empty the method exits, which also
                                ' skips saving state back into session.
                                Dim strBtnAction As String = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, ScrId) + "PrntTlBarAXN")
                                If strBtnAction = "" Then
                                    Exit Sub
                                End If
                                ' Replays the parent action: the tag is set to the action, entity
                                ' and dataset are reloaded, the screen's stored dataset is copied
                                ' to the shared "Dsflds" key, and the task is run before the
                                ' toolbar action.
                                FnChangeColValues("evOprtnTag", strBtnAction, False)
                                GetEntColFrmStorage()
                                GetDsfldsFrmSession()
                                Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, ScrId) + "Dsflds")
                                FnExecuteTask(False)
                                FnRetriveFromDs()
                                ToolTxt.Value = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, ScrId) + "PrntTlBarAXN")
                                FnToolbarActions(ToolTxt.Value, True)
                                ' dsFlds is reloaded from "Dsflds" after the toolbar action and
                                ' the key is removed, so the last retrieve uses whatever that key
                                ' held at this point.
                                dsFlds = CType(Session("Dsflds"), DataSet)
                                Session.Remove("Dsflds")
                                FnRetriveFromDs()
                            End If
                        End If
                        If Not Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                            If IsChildPage Then
                                BtnParent.Visible = True
                                FnInitDataset()
                                FnRetSessionVar()
                            Else
                                BtnClose.Visible = True
                                ' An empty toolbar value is handled like "Z" and cancels any
                                ' pending action.
                                If ToolTxt.Value = "Z" Or ToolTxt.Value = "" Then
                                    ProcCancelAction()
                                End If
                            End If

                            'Initialisation and assigning of values to var coltool
                            Dim strPage As Object = FnPageInitFuncs()
                            ' Any result other than "-1" shows a message page keyed by the
                            ' operation tag's first character and exits before the session state
                            ' is saved.
                            If Not strPage = "-1" Then
                                Me.ViewState("IsFromPostBack") = "True"
                                FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                                Exit Sub
                            Else
                                FnRetriveFromDs()
                                ' Puts the current toolbar value and "#P|Y:" in front of the
                                ' existing contents of the hidden field.
                                HdnDynTlBrChange.Value = ToolTxt.Value & "#P|Y:" & HdnDynTlBrChange.Value
                                ' Keeps the starting task group so it can be told apart later from
                                ' the group in use.
                                Me.ViewState("DefaultOMTask") = Me.ViewState("OMTaskGroup")
                            End If
                        End If


                    Else
                        ' Retrieve variables from the viewstate variable 
                        StrDetXmlSchema = CType(Me.ViewState("StrDetXmlSchema"), String)
                        StrXmlCaption = CType(Me.ViewState("StrXmlCaption"), String)
                        objOMan.ScrXmlCaption = StrXmlCaption
                        objOMan.ScrXmlSchema = StrDetXmlSchema
                        GetEntColFrmStorage()
                        GetDsfldsFrmSession()
                    End If
                    ' Saving here keeps session in step with the entity and dataset changes made
                    ' during this request; every Exit Sub above skips it.
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            End If
        Catch ex As Exception
            'Insert Error Handler
            TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub Page_PreRender(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
        Dim strScript As String
        Dim strScrId As String
        Try
            ' The screen id prefixes the session keys that hold state for each screen.
            strScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, ScrId)
            ''FOR EXPANDED VIEW CONSIDER THE LIST FUNCTION TO BE CALLED AND .SET VALUE IN SESSION COLLECTION
            If Not IsPostBack Then
                ' Page_Load has already read these screen-specific entries at this point, so
                ' clearing them here keeps them from carrying over to the next first load.
                If Not (Session(strScrId + "PrntTlBarAXN") Is Nothing) Then
                    Session.Remove(strScrId + "PrntTlBarAXN")
                End If
                If Not Session(strScrId + "CALLED") Is Nothing Then
                    Session.Remove(strScrId + "CALLED")
                End If
            End If
            ' FnExecuteTask runs here only if nothing this request has already registered the
            ' "ExecuteTask" script, which stops a second run.
            If Not IsStartupScriptRegistered("ExecuteTask") Then
                FnExecuteTask(True)
            End If
            'after getting values from database page level tasks within this event are processed
            If Me.ViewState("OMTaskGroup") <> Nothing Then
                ProcRegStartOMTask(CType(Me.ViewState("OMTaskGroup"), String), False)
            End If

            strScript = "<script language=JavaScript>"
            ' Adds a call to fnOnProcessEnd to every rendered response.
            strScript = strScript & "fnOnProcessEnd();<"
            strScript = strScript & "/script>"
            RegisterStartupScript("OnProcessEnd", strScript)

            '----GetIt prerender------

            If (txtGetIt.Value <> "" And txtGetIt.Value = HDNQryVUAcronym.Value) Then
                Session("ACRONYM") = Nothing
                FnGetIt()
            End If


        Catch ex As Exception
            'Insert Error Handler
            TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnToolHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
        Try
            ' Passes the trimmed toolbar code with False as the second argument, while Page_Load
            ' passes True when it replays a parent action.
            FnToolbarActions(ToolTxt.Value.Trim(), False)
        Catch ex As Exception
            'Insert Error Handler
            TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
        Try

            ' The attribute takes effect from the next render, so later clicks call
            ' fnOnProcessStart in the browser.
            btnHidden.Attributes.Add("onclick", "fnOnProcessStart();")
            Dim objOM As Object
            objOM = FnUIEventRtnFuncs("btnHidden", "ServerClick")
            Dim strOM As String
            ' A result other than "-1" marks the event source in ViewState, shows the message
            ' page, loads the OM task group and stops before the retrieve.
            If Not objOM = "-1" Then
                Me.ViewState("IsFromEvent") = "True#btnHidden"
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                FnGetOMTaskGroup(dsFlds)
                Exit Sub
            End If
            FnRetriveFromDs()
            FnAssgnSessValFrmOM()

            ' Any special OM value is sent back as a startup script under the key "btnHidden".
            If Not FnRtnColValue("evOMSplValue") = "" Then
                strOM = FnRtnColValue("evOMSplValue")
                RegisterStartupScript("btnHidden", strOM)
            End If
        Catch ex As Exception
            'Insert Error Handler
            TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnGHUHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
        Try

            ' An error flag of "1" resets both the current and previous toolbar values to "Z" and
            ' goes back to the previous toolbar state, so the GHU action does not run.
            If HdnErrMsgvalue.Value = "1" Then
                ToolTxt.Value = "Z"
                PrevToolTxt.Value = "Z"
                FnChangeToPreTBAction()
            Else
                FnGHUToolBarAction(ToolTxt.Value.Trim(), False)
            End If
        Catch ex As Exception
            'Insert Error Handler
            TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub BtnParent_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick
        Try
            ' A stored acronym is moved into the Get it box and cleared, and a client script
            ' clicks btnGetIt, which posts back again to its server handler.
            If Session("ACRONYM") <> Nothing Then
                txtGetIt.Value = CType(Session("ACRONYM"), String)
                Session("ACRONYM") = Nothing
                Dim strScript As String = "<script language=javascript>document.getElementById('btnGetIt').click();</script>"
                RegisterStartupScript("getAcronym", strScript)
            Else
                ' Without an acronym, the up action runs here and the flag is left for Page_Load
                ' to replay on the next fresh load.
                ProcBtnUp()
                Session("BtnTriggered") = "BtnParent"
            End If
        Catch ex As Exception
            'Insert Error Handler
            TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    Private Sub BtnClose_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick
        Try
            ' All close logic is handed to ProcBtnClose.
            ProcBtnClose()
        Catch ex As Exception
            'Insert Error Handler
            TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnGetIt_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetIt.ServerClick
        Try
            ' Calls FnGetIt directly, without the acronym check that Page_PreRender applies.
            FnGetIt()
        Catch ex As Exception
            'Insert Error Handler
            TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

End Class
End Namespace
