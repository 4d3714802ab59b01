' Serves a screen that lists end-of-day log details in a TTSelector grid, after checking the login
' session and menu rights. Page_Load drops to the login page when no user is in session, validates
' the menu, and on a first request builds the caption XML and dataset schema. It keeps them in
' ViewState so postbacks can restore them. Screen state is passed between requests through Session
' and ViewState keys, including one-shot flags such as BtnTriggered and IsFromPostBack. PreRender
' runs any pending task and the end-of-process script. Every handler publishes exceptions and
' redirects to the shared error page.
#Region " Namespace "
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Xml
Imports System.Configuration.ConfigurationManager

Imports WELNONO.FAS.DAL.OM_ViewEODStatus
Imports WELNONOFRW.FRW.TTDeveloper.StrManip
Imports WELNONO.DAL_WELNONO.clsWELNONO
Imports TTSelector
Imports WELNONOFRW.FRW.TTErrorHandler
Imports System.Data
#End Region

Namespace WELNONO
Partial Public Class UL_ViewEODStatus_Add
    Inherits System.Web.UI.Page

#Region " Declarations "

#End Region

    ''' <summary>
    ''' Err.Number and Err.Description hold the VB Err object's values for the caught exception, and
    ''' they are passed to the error text builder with the exception itself.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        'Put user code to initialize the page here
        Try
            InitializeComponent()
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim strScrName As String
            ' Session.Timeout is in minutes, so it is scaled to milliseconds for setTimeout; for
            ' example, 20 minutes gives 20*60*1000 = 1,200,000 ms before FnSessionEnded runs in
            ' the browser.
            strScrName = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & Session.Timeout * 60 * 1000 & ")</script>"
            RegisterStartupScript("SessionExp", strScrName)
            Dim StrArr() As String
            ' In VB a missing session item compares equal to "", so an absent user id also sends
            ' the browser to the login page, and the method stops before any session-dependent
            ' work.
            If Session("evUsrId") = "" Then
                strScrName = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                RegisterStartupScript("Login", strScrName)
                Exit Sub
            End If
            ' Only the first request verifies the child page and sets up screen sessions; a
            ' postback reads the IsChildPage flag back from ViewState instead.
            If IsPostBack = False Then
                FnVerifyChildPage()
                FnInitScrSessions()
            Else
                IsChildPage = Me.ViewState("IsChildPage")
            End If
            Session("UNQID") = Session.SessionID
            ' Menu rights are checked with the session id as the unique id, the user, the menu id
            ' taken from the hidden query-string value, the current date and time, branch and job
            ' role.
            StrArr = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.MID), Format(System.DateTime.Now.Date, Global_asax.DateFormat) & "  " & System.DateTime.Now.TimeOfDay.ToString, Session("evBrId"), Session("evJobRole"), StrErrMsg)
            ' A first element other than "-1" means the check failed, and the second element
            ' carries the message text.
            If StrArr(0) <> "-1" Then
                ' This is a two-step path: the first failure shows the message page and sets the
                ' flag, and the next request with the flag set goes up through ProcBtnUp.
                If Me.ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                    Exit Sub
                Else
                    Me.ViewState("IsFromPostBack") = "True"
                    StrRtnErrMsg = StrArr(1)
                    FnShowMsgPage("PB", False)
                    Exit Sub
                End If
            End If
            ' The screen type is moved out of Session into ViewState and a hidden field, and the
            ' session copy is cleared so it is consumed only once.
            If Session("evScrType") <> Nothing And Trim(Session("evScrType")) <> "" Then
                Me.ViewState("ScrType") = Trim(Session("evScrType"))
                Session("evScrType") = ""
                HdnScrType.Value = Trim(Me.ViewState("ScrType"))
            End If
            GetEntColFrmStorage()
            ProcRefreshSessions()
            ' A task group stored in ViewState by an earlier request is registered again on every
            ' request that reaches here.
            If Me.ViewState("OMTaskGroup") <> Nothing Then
                ProcRegStartOMTask(Me.ViewState("OMTaskGroup"), False)
            End If
            If Not IsPostBack Then
                Me.BtnParent.Visible = False
                Me.BtnClose.Visible = False
                ' An operation tag starting with "V" is view mode, which reuses the dataset fields
                ' held in session instead of creating a fresh dataset.
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                    FnInitDataset()
                    procInitEntVar()
                Else
                    GetDsfldsFrmSession()
                End If
                ProcAsgnEntValues()
                Dim XmlDoc As XmlDocument
                StrXmlCaption = FnXMLforCaption()
                XmlDoc = New XmlDocument
                XmlDoc.LoadXml(StrXmlCaption)
                ProcAsgnValToCaptn(XmlDoc)
                ' The caption XML is serialized back after values are assigned. Both it and the
                ' schema go into objOMan and ViewState, so later postbacks can restore them from
                ' ViewState without rebuilding.
                StrXmlCaption = XmlDoc.InnerXml
                objOMan.ScrXmlCaption = StrXmlCaption
                Me.ViewState("StrXmlCaption") = StrXmlCaption
                StrDetXmlSchema = dsFlds.GetXmlSchema()
                objOMan.ScrXmlSchema = StrDetXmlSchema
                Me.ViewState("StrDetXmlSchema") = StrDetXmlSchema
                objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.MID), Format(System.DateTime.Now.Date, Global_asax.DateFormat), "PageLoad")
                If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    ProcViewPgOpenAction()
                End If
                ' BtnTriggered is set by a button handler on an earlier request, for example
                ' BtnParent_ServerClick, and is removed here so it acts only once.
                If Not Session("BtnTriggered") Is Nothing Then
                    If Session("BtnTriggered") = "btnGetIt" Then
                        Session.Remove("BtnTriggered")
                        FnGetItAction()
                    ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                        Session.Remove("BtnTriggered")
                        Session.Remove("PrntIDs")
                        ' Returning from a parent or up action puts the parent's toolbar action,
                        ' stored under the screen key, into the operation tag. Data is then
                        ' reloaded and that toolbar action is replayed, and dsFlds is finally
                        ' taken from the screen-keyed Dsflds copy.
                        FnChangeColValues("evOprtnTag", Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.SCR) & "PrntTlBarAXN"), False)
                        GetEntColFrmStorage()
                        GetDsfldsFrmSession()
                        Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.SCR) & "Dsflds")
                        FnExecuteTask(False)
                        FnRetriveFromDs()
                        ToolTxt.Value = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.SCR) & "PrntTlBarAXN")
                        FnToolbarActions(ToolTxt.Value, True)
                        dsFlds = Session("Dsflds")
                        Session.Remove("Dsflds")
                        FnRetriveFromDs()

                    End If
                End If
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                    ' A child page gets the Parent button and reloads its session values.
                    ' Otherwise the Close button is shown, and a toolbar value of "Z" or empty
                    ' runs the cancel action.
                    If IsChildPage = True Then
                        Me.BtnParent.Visible = True
                        FnInitDataset()
                        FnRetSessionVar()
                    Else
                        Me.BtnClose.Visible = True
                        If ToolTxt.Value = "Z" Or ToolTxt.Value = "" Then
                            ProcCancelAction()
                        End If
                    End If
                    Dim ObjPageInitFuncs
                    ObjPageInitFuncs = FnPageInitFuncs()
                    ' Any result other than "-1" marks IsFromPostBack and shows the message page
                    ' for the current operation type instead of loading data.
                    If ObjPageInitFuncs <> "-1" Then
                        Me.ViewState("IsFromPostBack") = "True"
                        FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                        Exit Sub
                    Else
                        FnRetriveFromDs()
                        Me.ViewState("DefaultOMTask") = Me.ViewState("OMTaskGroup")
                    End If
                End If
            Else
                StrDetXmlSchema = Me.ViewState("StrDetXmlSchema")
                StrXmlCaption = Me.ViewState("StrXmlCaption")
                objOMan.ScrXmlCaption = StrXmlCaption
                objOMan.ScrXmlSchema = StrDetXmlSchema
                GetEntColFrmStorage()
                GetDsfldsFrmSession()
            End If
            ' The entity collection and dsFlds are written back to storage on every request that
            ' gets this far, so the next request's Get calls see them.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()

            ds = New DataSet

            '----- Search Screen
            SPName = "FAS_sViewEODLog:ADY.EOD.31-12-2005"
            ' These hidden fields are reset on each request that reaches here; HdnBtnName points
            ' the client at btnHidden, whose server handler is below.
            HdnScrName.Value = ""
            lblHeading.Text = "EOD Log Details"
            HdnPstBck.Value = "N"
            HdnHide.Value = ""
            HdnBtnName.Value = "btnHidden"

            ' Rows in the selector are chosen by double-click.
            TTSelector1.IsSeletion = TTSelector.TTSelector.IsSelect.DoubleClick

            If Me.Page.IsPostBack = True Then

                ' On a postback, a dataset with at least one table under GrdValue1 is rebound and
                ' the method returns without querying again.
                If Not Session("GrdValue1") Is Nothing Then
                    ds = Session("GrdValue1")
                    TTSelector1.Hidden = ""
                    If ds.Tables.Count > 0 Then
                        TTSelector1.DataSource = ds
                        TTSelector1.DataBind()
                        Exit Sub
                    End If
                End If

            End If

            ObjWELNONO.FuncInitComp()
            Dim ArrToGetSelData() As String
            ReDim ArrToGetSelData(2)
            ' The selector helper returns an array whose first two elements are passed to
            ' FnXMLToDS to build the dataset.
            ArrToGetSelData = ObjWELNONO.FnRtnXMLForTTSel(Session("UNQID"), SPName)
            ds = objTdll.FnXMLToDS(ArrToGetSelData(0), ArrToGetSelData(1))
            Session("GrdValue") = ds
            If ds.Tables.Count > 0 Then
                ' Only a result of exactly one row is bound here; with other row counts the data
                ' source is set but DataBind is not called in this method.
                If ds.Tables(0).Rows.Count = 1 Then
                    TTSelector1.Hidden = Request.QueryString("HDN")
                    TTSelector1.DataSource = ds
                    TTSelector1.DataBind()
                Else
                    TTSelector1.Hidden = Request.QueryString("HDN")
                    TTSelector1.DataSource = ds

                End If
                ' "-1" records that data came back and "1" that no table was returned;
                ' btnGHUHidden_ServerClick reads "1" to reset the toolbar.
                HdnErrMsgvalue.Value = "-1"
            Else
                HdnErrMsgvalue.Value = "1"

            End If
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try


    End Sub

    ''' <summary>
    ''' PreRender runs after Page_Load, so the screen-keyed parent action and CALLED entries read
    ''' during a first load are removed only after use.
    ''' </summary>
    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        Try
            Dim StrScrName, StrPrevPgId As String
            StrPrevPgId = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.SCR)
            If Not IsPostBack Then
                If Not Session(StrPrevPgId & "PrntTlBarAXN") Is Nothing Then Session.Remove((StrPrevPgId & "PrntTlBarAXN"))
                If Not Session(StrPrevPgId & "CALLED") Is Nothing Then Session.Remove(StrPrevPgId & "CALLED")
            End If
            ' The task runs here only if no ExecuteTask script was registered earlier in the
            ' request, which keeps it from running twice.
            If Not IsStartupScriptRegistered("ExecuteTask") Then
                FnExecuteTask(True)
            End If
            StrScrName = "<script language=JavaScript>"
            ' The closing tag is built in two parts, "<" and "/script>", and together they form a
            ' complete script block that calls fnOnProcessEnd.
            StrScrName += "fnOnProcessEnd();<"
            StrScrName += "/script>"
            RegisterStartupScript("OnProcessEnd", StrScrName)
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub
    Private Sub btnToolHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
        Try
            ' The toolbar code is taken from the hidden ToolTxt field, trimmed of the padding the
            ' client may leave.
            FnToolbarActions(ToolTxt.Value.Trim(), False)
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    Private Sub btnHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
        Try
            Dim strReturn, strOMvalue
            btnHidden.Attributes.Add("onclick", "fnOnProcessStart();")
            ' A result other than "-1" records the event in ViewState as "True#btnHidden", shows
            ' the message page, loads the task group and stops. On "-1" the data is reloaded and
            ' session values are copied from the OM layer.
            strOMvalue = FnUIEventRtnFuncs("btnHidden", "ServerClick")
            If strOMvalue <> "-1" Then
                Me.ViewState("IsFromEvent") = "True#btnHidden"
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                FnGetOMTaskGroup(dsFlds)
                Exit Sub
            Else
                FnRetriveFromDs()
                FnAssgnSessValFrmOM()
            End If
            ' A non-empty evOMSplValue is registered as startup script, so it runs in the browser
            ' after the postback.
            If FnRtnColValue("evOMSplValue") <> "" Then
                strReturn = FnRtnColValue("evOMSplValue")
                RegisterStartupScript("btnHidden", strReturn)
            End If

        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    Private Sub btnGHUHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
        Try
            ' When the last load returned no table, the toolbar is set back to "Z" and the
            ' previous action is restored instead of running the requested action.
            If HdnErrMsgvalue.Value = "1" Then
                ToolTxt.Value = "Z"
                PrevToolTxt.Value = "Z"
                FnChangeToPreTBAction()
            Else
                FnGHUToolBarAction(ToolTxt.Value.Trim(), False)
            End If
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    Private Sub BtnParent_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick
        Try
            ProcBtnUp()
            ' The flag is read on the next first load of a page, which replays the parent toolbar
            ' action there.
            Session("BtnTriggered") = "BtnParent"
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    Private Sub BtnClose_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick
        Try
            ProcBtnClose()
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    Private Sub btnGetIt_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetIt.ServerClick
        Try
            FnGetIt()
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
End Class
End Namespace
