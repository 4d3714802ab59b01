' Code-behind for a web form that checks the login and menu access, then builds or restores the
' screen's dataset, caption XML and schema, and routes toolbar and hidden-button postbacks to
' shared handlers. On a first load it fills the screen from a new dataset or from session. It then
' fills two combo boxes, writes an audit entry and replays any parent or up action left in
' session. On postbacks it reloads the caption and schema from ViewState and the data from
' session. Every request that reaches the end of Page_Load saves the column storage and dataset
' back, so later handlers and requests can read them. Each handler publishes any exception, stores
' a message in Session("TTErrMsg") and redirects to the shared error page.
Option Explicit On
Imports System.Web.UI.Page
Imports WELNONO.FAS.OM
Imports WELNONOFRW.FRW.TTErrorHandler
Imports TTSelectorWeb.TTSelector
Imports WELNONOFRW.FRW.TTAuditTrail
Imports TTDateWeb.TTControl
Imports System.Xml
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.Control
Imports System.Web.UI.BasePartialCachingControl
Imports FASComObjects
Imports System.Web.UI.WebControls
Imports WELNONO.SAM
Imports System.Web.UI.HtmlControls
Imports System.Drawing.Color
Imports System.Web.HttpApplicationState
Imports System.Web.HttpApplication
Imports System.Threading

Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_CRV

    Inherits System.Web.UI.Page


    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        Try
            InitializeComponent()
        Catch ex As Exception
            ' Response.Redirect sits in the Catch block, so any exception it throws is not caught
            ' again by this Try.
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim strScript As String
        Dim arrMnuValid() As String
        Dim strLogin As String
        Dim xmlDoc As XmlDocument
        Dim strPrntAxn As String
        Dim objRtn As Object
        Try
            ' Session.Timeout is in minutes, so the client timer fires in milliseconds: a 20
            ' minute timeout gives 20 * 60 * 1000 = 1,200,000.
            strScript = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & CStr(Session.Timeout * 60 * 1000) & ")</script>"
            RegisterStartupScript("SessionExp", strScript)

            ' With no user id, only the login redirect script is registered, and the sub exits
            ' before any state is loaded or saved.
            If Session("evUsrId") = "" Then
                strLogin = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                RegisterStartupScript("Login", strLogin)
                Exit Sub
            End If

            ' IsChildPage is a field and does not survive between requests, so on postbacks it is
            ' read back from ViewState.
            If Not IsPostBack Then
                FnVerifyChildPage()
                FnInitScrSessions()
            Else
                IsChildPage = CBool(Me.ViewState("IsChildPage"))
            End If

            Session("UNQID") = Session.SessionID

            ' Element 0 holds "-1" when access is granted, and element 1 holds the error text
            ' otherwise.
            arrMnuValid = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), Session("evBrId"), Session("evJobRole"), StrErrMsg)
            If arrMnuValid(0) <> "-1" Then
                ' The first refused request sets the IsFromPostBack flag and shows the message
                ' page; a later request that is still refused goes up through ProcBtnUp instead.
                If Me.ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                    Exit Sub
                End If
                Me.ViewState("IsFromPostBack") = "True"
                StrRtnErrMsg = arrMnuValid(1)
                FnShowMsgPage("PB", False)
                Exit Sub
            End If

            ' The screen type is moved from session into ViewState and then cleared, so it applies
            ' only to the page that picks it up first.
            If Session("evScrType") <> Nothing And Trim(Session("evScrType")) <> "" Then
                Me.ViewState("ScrType") = Trim(Session("evScrType"))
                Session("evScrType") = ""
                HdnScrType.Value = Trim(Me.ViewState("ScrType"))
            End If

            ' Column storage must be loaded before any FnRtnColValue call below reads the
            ' operation tag.
            GetEntColFrmStorage()
            ProcRefreshSessions()

            If Not IsPostBack Then
                If Not IsChildPage Then BtnParent.Visible = False
                BtnClose.Visible = False

                ' An operation tag starting with "V" means the dataset already exists in session;
                ' any other tag builds a fresh dataset and resets the entity variables.
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                    FnInitDataset()
                    procInitEntVar()
                Else
                    GetDsfldsFrmSession()
                End If

                ProcAsgnEntValues()
                ' The caption XML is built, adjusted in place and then kept in the OM object and
                ' ViewState, because postbacks reload it from ViewState instead of rebuilding it.
                StrXmlCaption = FnXMLforCaption()
                xmlDoc = New XmlDocument
                xmlDoc.LoadXml(StrXmlCaption)
                ProcAsgnValToCaptn(xmlDoc)
                StrXmlCaption = xmlDoc.InnerXml
                objOMan.ScrXmlCaption = StrXmlCaption
                Me.ViewState("StrXmlCaption") = StrXmlCaption
                StrDetXmlSchema = dsFlds.GetXmlSchema()
                objOMan.ScrXmlSchema = StrDetXmlSchema
                Me.ViewState("StrDetXmlSchema") = StrDetXmlSchema

                objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "PageLoad")

                FnFillcombo(CBOTxnType, "TXNTYP")
                FnFillcombo(CBOTxnCyID, "CY")
                Format(TTDValueDt.Text, Global_asax.DateFormat)

                If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then ProcViewPgOpenAction()

                ' BtnTriggered is set by BtnParent_ServerClick on an earlier request and is
                ' removed here so it is acted on once only.
                If Not Session("BtnTriggered") Is Nothing Then
                    If Session("BtnTriggered") = "btnGetIt" Then
                        Session.Remove("BtnTriggered")
                        FnGetItAction()
                    ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                        Session.Remove("BtnTriggered")
                        Session.Remove("PrntIDs")
                        ' The parent's toolbar action is keyed by the page value from
                        ' HdnPageQryStrVal; when it is empty the sub exits, which also skips the
                        ' final save of storage and dataset.
                        strPrntAxn = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN")
                        If strPrntAxn = "" Then
                            Exit Sub
                        End If
                        FnChangeColValues("evOprtnTag", strPrntAxn, False)
                        GetEntColFrmStorage()
                        GetDsfldsFrmSession()
                        ' The page-keyed dataset is copied into Session("Dsflds") before the task
                        ' runs, and dsFlds is taken back from that key after the toolbar action,
                        ' then the key is removed.
                        Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "Dsflds")
                        FnExecuteTask(False)
                        FnRetriveFromDs()
                        ToolTxt.Value = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN")
                        FnToolbarActions(ToolTxt.Value, True)
                        dsFlds = CType(Session("Dsflds"), DataSet)
                        Session.Remove("Dsflds")
                        FnRetriveFromDs()
                    End If
                End If

                ' For non-view operations, a child page shows its parent button and reloads values
                ' from session, while a top-level page shows Close and cancels when the toolbar
                ' action is "Z" or empty.
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                    If IsChildPage Then
                        BtnParent.Visible = True
                        FnInitDataset()
                        FnRetSessionVar()
                    Else
                        BtnClose.Visible = True
                        If ToolTxt.Value = "Z" Or ToolTxt.Value = "" Then ProcCancelAction()
                    End If
                    objRtn = FnPageInitFuncs()
                    ' FnPageInitFuncs returns "-1" on success; any other value shows the message
                    ' page for the current operation.
                    If objRtn <> "-1" Then
                        Me.ViewState("IsFromPostBack") = "True"
                        FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                        Exit Sub
                    End If
                    FnRetriveFromDs()
                    ' The current action is prefixed to the earlier value, so ToolTxt "A" and an
                    ' earlier value "X" give "A#P|Y:X".
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#P|Y:" & HdnDynTlBrChange.Value
                    Me.ViewState("DefaultOMTask") = Me.ViewState("OMTaskGroup")
                End If
            Else
                StrDetXmlSchema = Me.ViewState("StrDetXmlSchema")
                StrXmlCaption = Me.ViewState("StrXmlCaption")
                objOMan.ScrXmlCaption = StrXmlCaption
                objOMan.ScrXmlSchema = StrDetXmlSchema
                GetEntColFrmStorage()
                GetDsfldsFrmSession()
            End If

            ' Saving here makes the latest column values and dataset available to the event
            ' handlers and to the next request.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        Dim strScript, strPageId As String
        Try
            strPageId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not IsPostBack Then
                ' On first render, the one-shot parent action and CALLED keys for this page are
                ' cleared after Page_Load has used them.
                If Not Session(strPageId & "PrntTlBarAXN") Is Nothing Then Session.Remove(strPageId & "PrntTlBarAXN")
                If Not Session(strPageId & "CALLED") Is Nothing Then Session.Remove(strPageId & "CALLED")
            End If
            ' The check on the ExecuteTask script key keeps the task script from being registered
            ' twice when a handler has already registered it.
            If Not IsStartupScriptRegistered("ExecuteTask") Then FnExecuteTask(True)
            If Me.ViewState("OMTaskGroup") <> Nothing Then ProcRegStartOMTask(Me.ViewState("OMTaskGroup"), False)
            strScript = "<script language=JavaScript>"
            ' The closing tag is built in two pieces, and the script runs fnOnProcessEnd on the
            ' client after every render.
            strScript &= "fnOnProcessEnd();<"
            strScript &= "/script>"
            RegisterStartupScript("OnProcessEnd", strScript)
            ' GetIt runs here only when the entered value matches the hidden acronym, and the
            ' stored acronym is cleared first.
            If txtGetIt.Value <> "" And txtGetIt.Value = HDNQryVUAcronym.Value Then
                Session("ACRONYM") = Nothing
                FnGetIt()
            End If
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnToolHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
        Try
            ' Toolbar actions from the client pass False, while the replay in Page_Load passes
            ' True.
            FnToolbarActions(ToolTxt.Value.Trim(), False)
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
        Dim objRtn As Object
        Dim strScript As String
        Try
            btnHidden.Attributes.Add("onclick", "fnOnProcessStart();")
            ' A result other than "-1" records the event source in ViewState, shows the message
            ' page and reloads the OM task group.
            objRtn = FnUIEventRtnFuncs("btnHidden", "ServerClick")
            If objRtn <> "-1" Then
                Me.ViewState("IsFromEvent") = "True#btnHidden"
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                FnGetOMTaskGroup(dsFlds)
                Exit Sub
            End If
            FnRetriveFromDs()
            FnAssgnSessValFrmOM()
            ' Any special value the OM layer returned is registered as a raw startup script block.
            If FnRtnColValue("evOMSplValue") <> "" Then
                strScript = FnRtnColValue("evOMSplValue")
                RegisterStartupScript("btnHidden", strScript)
            End If
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnGHUHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
        Try
            ' An error-message flag of "1" resets both the current and the previous toolbar action
            ' to "Z" before reverting, and skips the GHU action.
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
            ' When an acronym is pending, it is placed in txtGetIt and the client clicks btnGetIt;
            ' otherwise the page goes up and leaves BtnTriggered for the next Page_Load to replay.
            If Session("ACRONYM") <> Nothing Then
                txtGetIt.Value = Session("ACRONYM")
                Session("ACRONYM") = Nothing
                Dim strScript As String = "<script language=javascript>document.getElementById('btnGetIt').click();</script>"
                RegisterStartupScript("getAcronym", strScript)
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

    Private Sub BtnClose_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick
        Try
            ' Closing is handled entirely by ProcBtnClose; this handler only adds the shared error
            ' handling.
            ProcBtnClose()
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnGetIt_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetIt.ServerClick
        Try
            ' Runs the same FnGetIt path that Page_PreRender uses when the entered value matches
            ' the hidden acronym.
            FnGetIt()
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

End Class
End Namespace
