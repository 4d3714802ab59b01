' Implements the server side of an ASP.NET web form: it checks the login and menu access, builds
' or restores a dataset and a set of entity status columns, and routes toolbar and hidden-button
' postbacks to shared handlers. Page_Load runs first. On the first request it builds the captions,
' combos and dataset. On a postback it restores them from ViewState and Session. At the end of
' Load it writes the status columns and dataset back to Session, and the next request reads them
' from there. Page_PreRender then clears one-time session handoffs and registers the client
' scripts. Every handler reports failures the same way: publish the exception, store a message in
' Session, and redirect to the error page.
Imports TTDateWeb.TTDateWeb.ClientDateFormat
Imports TTDateWeb.TTDateWeb
Imports System.Data
Imports System.Threading
Imports System.Web
Imports System.Xml
Imports System.Xml.XPath
Imports WELNONOFRW.FRW.TTErrorHandler
Namespace WELNONO
Partial Public Class UL_ServiceTaxTxn
    Inherits System.Web.UI.Page
#Region " Web Form Designer Generated Code "
#End Region
    ''' <summary>
    ''' Runs before Load, so if control setup fails the request goes to the error page before any
    ''' session or menu checks run.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init

        Try
            '******************************************************************************************************************
            'called Function InitializeComponent() to initialize the control
            '******************************************************************************************************************
            InitializeComponent()

        Catch ex As Exception
            '*************************************************************************************
            'Unhandled exceptions are published here and page is redirected to error message page
            '*************************************************************************************
            ExceptionManager.Publish(ex)
            ' The error page is reached through a redirect, so the message has to be in Session
            ' before Response.Redirect is called; strlang selects the message language.
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub
    ''' <summary>
    ''' Load follows a fixed order: session and login check, menu validation, screen type, restoring
    ''' stored state, first-request setup or postback restore, and finally saving the state back to
    ''' Session for the next round trip.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim SessionExp As String
        Dim LoginUp As String
        Dim strMenuValid As String()                                'Declares the variable used to valid the menu
        Dim xmlDoc As XmlDocument
        Dim TtlAct As String
        Dim monPrevDate As Object
        Try
            ' Session.Timeout is in minutes and setTimeout needs milliseconds. A 20-minute timeout
            ' becomes 20*60*1000 = 1,200,000 ms, after which the browser calls FnSessionEnded.
            SessionExp = "<script language=javascript> window.setTimeout(" & Chr(39) & "FnSessionEnded()" & Chr(39) & "," & Session.Timeout * 60 * 1000 & ")</script>"
            RegisterStartupScript("SessionExp", SessionExp)
            '***********************************************************************************
            'On Page load of every screen this is the sequence of methods call to be follow
            '***********************************************************************************
            If Session("evUsrId") = "" Then
                ' With no user id in Session, the client is sent to the login page and Load
                ' returns before any state is read or stored.
                LoginUp = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                Call RegisterStartupScript("Login", LoginUp)
                Exit Sub
            End If
            ' IsChildPage is worked out only on the first request; postbacks read it back from
            ' ViewState.
            If Not IsPostBack Then
                '****************************************************************************************************************
                'called Function FnVerifyChildPage() to verify whether current page is invoked from another Page or from MDIMain
                '****************************************************************************************************************
                Call FnVerifyChildPage()

                '*********************************************************************
                'called sub routine FnInitScrSessions()to Initialises the Screen Level Variables
                '*********************************************************************
                Call FnInitScrSessions()
            Else
                '**********************************************************
                '*Assign the IsChildPage flag value from view state variable
                '**********************************************************
                IsChildPage = Me.ViewState("IsChildPage")
            End If
            '********************************************************************
            'Set the Unique ID
            '********************************************************************
            Session("UNQID") = Session.SessionID
            ' The menu check uses the second part of the hidden query-string value as the page
            ' code, plus a timestamp made of the formatted date, two spaces and the time of day;
            ' element 0 is the status and element 1 the message.
            strMenuValid = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2), Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, Session("evBrId"), Session("evJobRole"), StrErrMsg)

            ' Any status other than "-1" ends Load here. The first time, it sets the
            ' IsFromPostBack flag and shows the message page; on a later pass with the flag
            ' already set, ProcBtnUp runs instead.
            If Not strMenuValid(0) = "-1" Then

                If ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                    Exit Sub
                End If

                ViewState("IsFromPostBack") = "True"
                StrRtnErrMsg = strMenuValid(1)
                ' "PB" is passed as the operation letter to the message page; StrRtnErrMsg carries
                ' the menu check's message.
                FnShowMsgPage("PB", False)
                Exit Sub
            End If

            ' The screen type from Session is used once: it is copied to ViewState and the hidden
            ' field, then the Session value is emptied so a later load does not reapply it.
            If Session("evScrType") <> Nothing And Not Trim(CStr(Session("evScrType"))) = "" Then
                Me.ViewState("ScrType") = Trim(CStr(Session("evScrType")))
                Session("evScrType") = ""
                HdnScrType.Value = Trim(CStr(Me.ViewState("ScrType")))
            End If
            '***************************************************
            '*Get the Entity Status Columns From storage
            '****************************************************
            Call GetEntColFrmStorage()
            '*************************************************************************************************************************************
            'Called procRefreshSessions() Refresh the Webform Variables from Session variables if it has already passed through the page
            '**************************************************************************************************************************************
            Call ProcRefreshSessions()

            ' First-request setup; postbacks take the Else branch at the bottom and restore from
            ' ViewState instead.
            If Not IsPostBack Then

                If Not IsChildPage Then      'IsChildPage will come from View Stste Object

                    BtnParent.Visible = False

                End If
                BtnClose.Visible = False

                ' An operation tag beginning with "V" means the dataset already in Session is
                ' reused; any other tag starts a fresh dataset and entity variables.
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then

                    '****************************************************************************************************************
                    ' * called sub routine FnInitDataset() to initialize the the data for dataset
                    '****************************************************************************************************************
                    Call FnInitDataset()
                    Call procInitEntVar()
                Else
                    Call GetDsfldsFrmSession()
                End If
                Call ProcAsgnEntValues()

                'loading the Caption and binding the xml data with xmlDocument
                StrXmlCaption = FnXMLforCaption()
                ' The caption XML is parsed, adjusted by ProcAsgnValToCaptn and serialized back,
                ' so the stored caption string includes those changes.
                xmlDoc = New XmlDocument
                xmlDoc.LoadXml(StrXmlCaption)

                Call ProcAsgnValToCaptn(xmlDoc)
                StrXmlCaption = xmlDoc.InnerXml
                objOMan.ScrXmlCaption = StrXmlCaption
                ' The caption and schema are kept in ViewState so that postbacks can hand them to
                ' objOMan again without rebuilding them.
                Me.ViewState("StrXmlCaption") = StrXmlCaption
                StrDetXmlSchema = dsFlds.GetXmlSchema()
                objOMan.ScrXmlSchema = StrDetXmlSchema
                Me.ViewState("StrDetXmlSchema") = StrDetXmlSchema


                ' Writes a page-load audit entry that uses the first part of the hidden
                ' query-string value.
                Call objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "PageLoad")
                'Following are call to fill the combo
                Call FnFillcombo(CBOTxnType, "TXNTYP")

                Call FnFillcombo(CBOTxnCyID, "CY")
                '***********************************************************************
                'called procViewPgOpenAction() to change the mode to view for view only
                '*********************************************************************
                monPrevDate = Format(TTDValueDt.Text, Global_asax.DateFormat)
                ' View-mode handling runs after the combos are filled, so it applies to the
                ' populated controls.
                If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    Call ProcViewPgOpenAction()
                End If

                ' BtnTriggered is a handoff from an earlier request; each branch removes it before
                ' acting so it is handled only once.
                If Session("BtnTriggered") Is Nothing = False Then

                    If (Session("BtnTriggered") = "btnGetIt") Then

                        Session.Remove("BtnTriggered")
                        Call FnGetItAction()

                    ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then

                        Session.Remove("BtnTriggered")

                        Session.Remove("PrntIDs")
                        ' The parent's toolbar action is stored under the page code plus
                        ' "PrntTlBarAXN". If it is empty, Load returns here and skips the Session
                        ' save at the end.
                        TtlAct = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "PrntTlBarAXN")
                        If TtlAct = "" Then
                            Exit Sub
                        End If

                        Call FnChangeColValues("evOprtnTag", TtlAct, False)
                        Call GetEntColFrmStorage()
                        Call GetDsfldsFrmSession()
                        ' The page-coded dataset is copied into the shared "Dsflds" key for
                        ' FnExecuteTask and the toolbar action, then read back into dsFlds and
                        ' removed at 175–176, and the controls are refilled from it.
                        Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "Dsflds")
                        Call FnExecuteTask(False)
                        Call FnRetriveFromDs()
                        ' ToolTxt is set to the parent's action so the toolbar action and later
                        ' client state use the same code.
                        Me.ToolTxt.Value = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "PrntTlBarAXN")
                        Call FnToolbarActions(Me.ToolTxt.Value, True)

                        dsFlds = CType(Session("Dsflds"), DataSet)
                        Session.Remove("Dsflds")
                        Call FnRetriveFromDs()
                    End If

                End If

                ' Everything below applies only outside view mode: child pages show BtnParent and
                ' reload session values, while top-level pages show BtnClose.
                If Not Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    If IsChildPage Then

                        BtnParent.Visible = True
                        Call FnInitDataset()
                        Call FnRetSessionVar()

                    Else
                        BtnClose.Visible = True
                        ' "Z" or an empty toolbar value means no toolbar action is active, so the
                        ' entry is cancelled back to its default state.
                        If ToolTxt.Value = "Z" Or ToolTxt.Value = "" Then
                            Call ProcCancelAction()
                        End If
                    End If

                    Dim objPageInit = FnPageInitFuncs()
                    ' This uses the same "-1" convention as the menu check: any other result shows
                    ' the message page for the current operation letter and ends Load.
                    If objPageInit <> "-1" Then
                        Me.ViewState("IsFromPostBack") = "True"
                        FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                        Exit Sub
                    Else
                        Call FnRetriveFromDs()
                        ' Prepends the current toolbar code and a "#P|Y:" marker to the existing
                        ' value. For example, ToolTxt "A" and a hidden value "B" give "A#P|Y:B".
                        HdnDynTlBrChange.Value = ToolTxt.Value & "#P|Y:" & HdnDynTlBrChange.Value
                        ' The task group in effect after page setup is saved as the default for
                        ' this page.
                        ViewState("DefaultOMTask") = ViewState("OMTaskGroup")
                    End If
                End If

            Else
                ' On postback, the caption and schema saved on the first request are restored, and
                ' the status columns and dataset are reloaded from Session.
                StrDetXmlSchema = Me.ViewState("StrDetXmlSchema")
                StrXmlCaption = Me.ViewState("StrXmlCaption")
                objOMan.ScrXmlCaption = StrXmlCaption
                objOMan.ScrXmlSchema = StrDetXmlSchema
                Call GetEntColFrmStorage()
                Call GetDsfldsFrmSession()
            End If
            '********************************************************************
            'Assign the Entity Status Columns data in the session storage
            '********************************************************************
            Call AsgnEntColintoStorage()

            '***********************************************************************************************************
            'Assign the Dataset data into the session storage to maintain the data in the page roundtrip
            '**********************************************************************************************************
            Call AsgnDsfldsintoSession()
        Catch ex As Exception
            '*************************************************************************************
            'Unhandled exceptions are published here and page is redirected to error message page
            '*************************************************************************************
            ExceptionManager.Publish(ex)
            ' This handler is the same as the one in Page_Init and redirects to the same error
            ' page.
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    ''' <summary>
    ''' PreRender runs after Load and the button handlers, so it sees whatever task group, toolbar
    ''' value and GetIt input they left behind.
    ''' </summary>
    Private Sub Page_PreRender(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.PreRender
        Dim RegS As String
        Dim strPageCode As String
        Try
            ' The page code is the session-key prefix used by the parent handoff in Load.
            strPageCode = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2)

            If Not IsPostBack Then
                ' Load has already read the parent's action on the first request, so the
                ' page-coded keys are dropped here to stop them being replayed on a later first
                ' load.
                If Not Session(strPageCode + "PrntTlBarAXN") Is Nothing Then
                    Session.Remove(strPageCode + "PrntTlBarAXN")
                End If

                If Not Session(strPageCode + "CALLED") Is Nothing Then
                    Session.Remove(strPageCode + "CALLED")
                End If
            End If
            ' FnExecuteTask(True) runs only if no "ExecuteTask" startup script has been registered
            ' during this request, which avoids a second registration.
            If Not Page.IsStartupScriptRegistered("ExecuteTask") Then
                '*******************************************************************
                'Call FnExecuteTask() to execute the deed task 
                '*******************************************************************

                Call FnExecuteTask(True)
            End If
            ' A missing or empty task group compares equal to Nothing and is skipped.
            If Not Me.ViewState("OMTaskGroup") = Nothing Then
                Call ProcRegStartOMTask(Me.ViewState("OMTaskGroup"), False)
            End If
            ' fnOnProcessEnd is registered on every render and pairs with the fnOnProcessStart
            ' handler that btnHidden attaches.
            RegS = "<script language=JavaScript>"
            RegS = RegS & "fnOnProcessEnd();<"
            RegS = RegS & "/script>"
            Call RegisterStartupScript("OnProcessEnd", RegS)

            ' GetIt runs only when the entered text is not empty and equals the stored acronym;
            ' Session("ACRONYM") is cleared first.
            If (Me.txtGetIt.Value <> "" And Me.txtGetIt.Value = Me.HDNQryVUAcronym.Value) Then
                Session("ACRONYM") = Nothing
                Call FnGetIt()
            End If
        Catch ex As Exception
            '*************************************************************************************
            'Unhandled exceptions are published here and page is redirected to error message page
            '*************************************************************************************
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    ''' <summary>
    ''' Passes the trimmed toolbar code to the shared toolbar handler; False is the same flag value
    ''' passed by the other buttons, while the parent replay in Load passes True.
    ''' </summary>
    Private Sub btnToolHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
        Try
            Call FnToolbarActions(ToolTxt.Value.Trim, False)
        Catch ex As Exception
            '*************************************************************************************
            'Unhandled exceptions are published here and page is redirected to error message page
            '*************************************************************************************
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    '************************************************************
    'called at click of hidden button
    '************************************************************
    Private Sub btnHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
        ' objOMReturn follows the page's "-1" success convention.
        Dim objOMReturn As Object
        Dim strOMRtnExeStr As String
        Try
            ' The onclick attribute is added on the server, so it takes effect only after this
            ' response is rendered.
            Call btnHidden.Attributes.Add("onclick", "fnOnProcessStart();")
            objOMReturn = FnUIEventRtnFuncs("btnHidden", "ServerClick")
            ' On a failed event result, the event source is recorded in ViewState as
            ' "True#btnHidden", the message page is shown, and the task group is recomputed from
            ' the dataset.
            If Not objOMReturn = "-1" Then

                Me.ViewState("IsFromEvent") = "True" & "#" & "btnHidden"
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                FnGetOMTaskGroup(dsFlds)
                Exit Sub
            End If
            ' On success, the controls are refilled from the dataset before the session values are
            ' assigned.
            Call FnRetriveFromDs()
            Call FnAssgnSessValFrmOM()
            ' A non-empty evOMSplValue is treated as script text and registered for the client to
            ' run.
            If FnRtnColValue("evOMSplValue") <> "" Then
                strOMRtnExeStr = FnRtnColValue("evOMSplValue")
                'Exeucutes the java script function
                RegisterStartupScript("btnHidden", strOMRtnExeStr)
            End If
        Catch ex As Exception
            '*************************************************************************************
            'Unhandled exceptions are published here and page is redirected to error message page
            '*************************************************************************************
            ExceptionManager.Publish(ex)
            ' Errors in the hidden-button handlers go to the same error page as the load errors.
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' When the error flag is "1", the current and previous toolbar values are both reset to "Z"
    ''' and the previous toolbar action is restored; otherwise the toolbar code is passed on to the
    ''' other toolbar handler.
    ''' </summary>
    Private Sub btnGHUHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
        Try
            If HdnErrMsgvalue.Value = "1" Then
                Me.ToolTxt.Value = "Z"
                Me.PrevToolTxt.Value = "Z"
                Call FnChangeToPreTBAction()
            Else
                Call FnGHUToolBarAction(ToolTxt.Value.Trim, False)
            End If
        Catch ex As Exception
            '*************************************************************************************
            'Unhandled exceptions are published here and page is redirected to error message page
            '*************************************************************************************
            ExceptionManager.Publish(ex)
            ' This handler is the same as those above.
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

#Region "ScreenSpecificCode"

#End Region

End Class
End Namespace
