' Code-behind for a transaction entry screen that drives its work through page lifecycle events
' and hidden postback buttons. Page_Load checks the login and menu rights, then builds or restores
' the entity collection and the dsFlds dataset, builds caption XML and a schema, fills combos, and
' replays any pending parent or up navigation. Page_PreRender consumes one-shot session keys and
' registers client task scripts. The button handlers pass toolbar, event and retrieval requests to
' helper methods. State moves between requests through Session, ViewState and hidden fields, and
' every handler publishes exceptions and redirects to a shared error page.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Math
Imports System.Web.UI
Imports System.Xml
Imports System.Xml.Xsl
Imports TTUtils.CommonUtils
Imports TTUtils.CultureInfoUtils
Imports System.Web
Imports Reports


Imports TTActions.Actions
Imports System.Web.UI.WebControls
Imports WELNONOFRW.FRW

Imports System.Web.UI.HtmlControls
Imports System.Threading
Namespace WELNONO

Partial Public Class UL_MiscTrans_Add_CPVSO
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Only builds the designer components; if that fails, the exception is published, a message is
    ''' stored in Session("TTErrMsg") and the browser is sent to the error page, the same pattern
    ''' every handler here uses.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        Try   'anything that needs to be done on the server before the controls is added to the page tree
            '
            'CODEGEN: This method call is required by the Web Form Designer
            'Do not modify it using the code editor.
            '

            InitializeComponent()


        Catch Excep As Exception


            TTErrorHandler.ExceptionManager.Publish(Excep)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, Excep)
            Response.Redirect("/Includes/TTErrPage.aspx")

        End Try

    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Dim StrScript As String
            Dim StrRtnMnu() As String
            'Set the Timeout hook in Client side with Session timeout value
            StrScript = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & Session.Timeout * 60 * 1000 & ")</script>"
            RegisterStartupScript("SessionExp", StrScript)
            ' An empty user id means no login, so the browser is sent to the login page and the
            ' rest of the load is skipped, leaving no entity or dataset state stored.
            If Session("evUsrId") = "" Then
                Dim StrLoginScript = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                RegisterStartupScript("Login", StrLoginScript)
                Exit Sub
            End If

            ' Private fields do not survive between requests, so the child-page flag is worked out
            ' on the first request and read back from ViewState on postbacks.
            If Not IsPostBack Then

                'For Remembering the previous state whether it is child screen or not during sorting.
                FnVerifyChildPage()

                FnInitScrSessions()

            Else

                'Retrieve this value to the private variable from view state
                IsChildPage = Me.ViewState("IsChildPage")

            End If

            ' The session id serves as the unique key for the rights check and audit calls below.
            Session("UNQID") = Session.SessionID

            'Send the page name, UI Tag details to the Stored procedure to check the user rights
            StrRtnMnu = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Format(Now().Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), Session("evBrId"), Session("evJobRole"), StrErrMsg)

            'If User not Authorised and screen called directly from address bar
            If Not StrRtnMnu(0) = "-1" Then 'Access denied
                ' A first element of "-1" means access is granted. On the first denial the flag is
                ' set and the message from element 1 is shown; when a request returns with the
                ' flag already set, ProcBtnUp navigates away instead of showing the message again.
                If Me.ViewState("IsFromPostBack") = "True" Then ' Refresh said Cancel
                    ProcBtnUp()
                    Exit Sub
                Else
                    Me.ViewState("IsFromPostBack") = "True"
                    StrRtnErrMsg = StrRtnMnu(1)
                    FnShowMsgPage("PB", False)
                    Exit Sub
                End If
            End If

            ' The screen type handed over in Session is used once: it is copied into ViewState and
            ' the hidden field, then cleared so later pages do not pick it up.
            If Session("evScrType") <> Nothing And Not Trim(Session("evScrType")) = "" Then
                Me.ViewState("ScrType") = Trim(Session("evScrType"))
                Session("evScrType") = ""
                HdnScrType.Value = Trim(Me.ViewState("ScrType"))
            End If

            ' The entity collection must be restored before any FnRtnColValue call reads from it.
            GetEntColFrmStorage()
            ProcRefreshSessions()
            btnHidden.Attributes.Add("onclick", "fnOnProcessStart();")

            If Not IsPostBack Then
                If IsChildPage = False Then
                    BtnParent.Visible = False
                End If
                BtnClose.Visible = False

                ' An operation tag starting with "V" marks view mode, which reloads dataset fields
                ' from Session instead of building a new dataset.
                If Not Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    FnInitDataset()
                    procInitEntVar()
                Else
                    GetDsfldsFrmSession()
                End If


                ''Assign the EntCol values here , if the Entcol value has to bind in Caption 
                ProcAsgnEntValues()

                ' The caption XML is parsed, filled with values and serialized again, then kept in
                ' objOMan and ViewState so postbacks reuse it without rebuilding.
                StrXmlCaption = FnXMLforCaption()

                Dim XmlDoc As New XmlDocument()
                XmlDoc.LoadXml(StrXmlCaption)
                ProcAsgnValToCaptn(XmlDoc)
                StrXmlCaption = XmlDoc.InnerXml

                objOMan.ScrXmlCaption = StrXmlCaption
                Me.ViewState("StrXmlCaption") = StrXmlCaption

                ' The dataset schema is cached the same way as the captions for the postback
                ' branch.
                StrDetXmlSchema = dsFlds.GetXmlSchema()
                objOMan.ScrXmlSchema = StrDetXmlSchema
                Me.ViewState("StrDetXmlSchema") = StrDetXmlSchema
                objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now().Date, Global_asax.DateFormat), "PageLoad")

                FnFillcombo(CBOTxnType, "TXNTYP")
                FnFillcombo(CBOTxnCyID, "CY")

                Dim varTTDValueDt As String
                varTTDValueDt = Format(TTDValueDt.Text, Global_asax.DateFormat)

                If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    ProcViewPgOpenAction() 'ViewPage Accessed directly thru the address bar
                End If

                ' BtnTriggered is set by a button handler before navigation and removed as soon as
                ' it is handled, so a refresh does not replay the action.
                If Not Session("BtnTriggered") Is Nothing Then 'Btn Clicked then only for the first time
                    If Session("BtnTriggered") = "btnGetIt" Then
                        Session.Remove("BtnTriggered")
                        FnGetItAction()
                    ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                        Session.Remove("BtnTriggered")
                        Session.Remove("PrntIDs")

                        ' The parent's toolbar action is stored under a key prefixed with the page
                        ' query value. If it is empty the load ends here, which also skips storing
                        ' the entity collection and dataset at the end of this method.
                        Dim strPrntTlBarAXN As String = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN")
                        If strPrntTlBarAXN = "" Then Exit Sub

                        ' Replay order: set the operation tag to the saved action, reload state,
                        ' run the task, then apply the toolbar action. After that, dsFlds is taken
                        ' back from the session copy made just before, and the controls are bound
                        ' again.
                        FnChangeColValues("evOprtnTag", strPrntTlBarAXN, False)
                        GetEntColFrmStorage()
                        GetDsfldsFrmSession()
                        Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "Dsflds")
                        FnExecuteTask(False)
                        FnRetriveFromDs()
                        ToolTxt.Value = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN")
                        FnToolbarActions(ToolTxt.Value, True)
                        dsFlds = Session("Dsflds")
                        Session.Remove("Dsflds")
                        FnRetriveFromDs()
                    End If
                End If

                ' A child page shows Parent and reinitializes its dataset. A top-level page shows
                ' Close and cancels when no toolbar action is chosen ("Z" or empty).
                If Not Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    If IsChildPage = True Then
                        BtnParent.Visible = True
                        FnInitDataset()
                        FnRetSessionVar()
                    Else
                        BtnClose.Visible = True
                        If ToolTxt.Value = "Z" Or ToolTxt.Value = "" Then
                            ProcCancelAction()
                        End If
                    End If

                    ' FnPageInitFuncs returns "-1" on success; any other value shows the message
                    ' page for the operation tag's first letter.
                    Dim objIfErr = FnPageInitFuncs()
                    If Not objIfErr = "-1" Then
                        Me.ViewState("IsFromPostBack") = "True"
                        FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                        Exit Sub
                    End If

                    FnRetriveFromDs()

                    ' The current toolbar value and "#P|Y:" are put in front of the existing
                    ' value; ToolTxt "A" with a field value "X" gives "A#P|Y:X".
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#P|Y:" & HdnDynTlBrChange.Value
                    Me.ViewState("DefaultOMTask") = Me.ViewState("OMTaskGroup")

                End If


            Else
                ' On postback, captions and schema come from ViewState and are given back to
                ' objOMan before state is restored.
                StrDetXmlSchema = Me.ViewState("StrDetXmlSchema")
                StrXmlCaption = Me.ViewState("StrXmlCaption")
                objOMan.ScrXmlCaption = StrXmlCaption
                objOMan.ScrXmlSchema = StrDetXmlSchema
                GetEntColFrmStorage()
                GetDsfldsFrmSession()
            End If

            ' Saving at the end of each completed load lets the next request and the event
            ' handlers see the current entity collection and dataset.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()

        Catch Excep As Exception

            TTErrorHandler.ExceptionManager.Publish(Excep)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, Excep)
            Response.Redirect("/Includes/TTErrPage.aspx")

        End Try

    End Sub

    ''' <summary>
    ''' The client puts the chosen toolbar action in ToolTxt before posting back through this hidden
    ''' button.
    ''' </summary>
    Private Sub btnToolHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
        Try
            FnToolbarActions(ToolTxt.Value.Trim(), False)
        Catch Excep As Exception
            TTErrorHandler.ExceptionManager.Publish(Excep)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, Excep)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        Try
            Dim StrScript, StrPgQrystr As String

            ' The second part of the page query value prefixes the session keys this page owns.
            StrPgQrystr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' These keys are read during the first load only, so they are removed at render time
            ' to keep them from carrying over to later requests.
            If Not IsPostBack Then
                If Not Session(StrPgQrystr & "PrntTlBarAXN") Is Nothing Then Session.Remove(StrPgQrystr & "PrntTlBarAXN")

                If Not Session(StrPgQrystr & "CALLED") Is Nothing Then Session.Remove(StrPgQrystr & "CALLED")
            End If

            ' Skips running the task again if a startup script with that key is already registered
            ' in this request.
            If Not IsStartupScriptRegistered("ExecuteTask") Then
                FnExecuteTask(True)
            End If

            If Me.ViewState("OMTaskGroup") <> Nothing Then ProcRegStartOMTask(Me.ViewState("OMTaskGroup"), False)

            StrScript = "<script language=JavaScript>"
            ' Together the pieces form "<script language=JavaScript>fnOnProcessEnd();</script>",
            ' which ends the process started by fnOnProcessStart on btnHidden.
            StrScript += "fnOnProcessEnd();<"
            StrScript += "/script>"
            RegisterStartupScript("OnProcessEnd", StrScript)

            ' When the pick list returns the query-view acronym, the pending acronym is cleared
            ' and retrieval runs during render.
            If Not txtGetIt.Value = "" And txtGetIt.Value = HDNQryVUAcronym.Value Then 'Acronym for Query View is selected in the Pick List 
                Session("ACRONYM") = Nothing
                FnGetIt()
            End If
        Catch Excep As Exception


            TTErrorHandler.ExceptionManager.Publish(Excep)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, Excep)
            Response.Redirect("/Includes/TTErrPage.aspx")

        End Try
    End Sub


    Private Sub btnHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
        Try
            ' FnUIEventRtnFuncs returns "-1" on success. Otherwise ViewState records which event
            ' failed, the message page is shown and the OM task group is taken again from dsFlds.
            Dim varOMRef = FnUIEventRtnFuncs("btnHidden", "ServerClick")
            If varOMRef <> "-1" Then 'Error in Access code
                Me.ViewState("IsFromEvent") = "True#btnHidden"
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                FnGetOMTaskGroup(dsFlds)
                Exit Sub
            End If

            FnRetriveFromDs()
            FnAssgnSessValFrmOM()
            ' A non-empty evOMSplValue is registered as a startup script exactly as stored.
            If Not FnRtnColValue("evOMSplValue") = "" Then
                Dim varOMSplValue = FnRtnColValue("evOMSplValue")
                RegisterStartupScript("btnHidden", varOMSplValue)
            End If
        Catch Excep As Exception
            TTErrorHandler.ExceptionManager.Publish(Excep)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, Excep)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    Private Sub btnGHUHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
        Try
            ' The value "1" resets both the current and previous toolbar actions to "Z" and
            ' returns to the previous action; otherwise the GHU toolbar action is run.
            If HdnErrMsgvalue.Value = "1" Then
                ToolTxt.Value = "Z"
                PrevToolTxt.Value = "Z"
                FnChangeToPreTBAction()
            Else
                FnGHUToolBarAction(ToolTxt.Value.Trim(), False)
            End If
        Catch Excep As Exception
            TTErrorHandler.ExceptionManager.Publish(Excep)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, Excep)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub
    Private Sub BtnParent_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick
        Try
            ' A pending acronym is moved into txtGetIt and a script clicks btnGetIt, so retrieval
            ' happens on the next postback instead of going up.
            If Session("ACRONYM") <> Nothing Then
                txtGetIt.Value = Session("ACRONYM")
                Session("ACRONYM") = Nothing
                Dim strScript = "<script language=javascript>document.getElementById('btnGetIt').click();</script>"
                RegisterStartupScript("getAcronym", strScript)
                Exit Sub
            End If
            ' BtnTriggered is set after ProcBtnUp so the Page_Load that follows replays the
            ' parent's toolbar action.
            ProcBtnUp()
            Session("BtnTriggered") = "BtnParent"
        Catch Excep As Exception

            TTErrorHandler.ExceptionManager.Publish(Excep)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, Excep)
            Response.Redirect("/Includes/TTErrPage.aspx")

        End Try
    End Sub

    Private Sub BtnClose_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick
        Try
            ProcBtnClose()
        Catch Excep As Exception

            TTErrorHandler.ExceptionManager.Publish(Excep)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, Excep)
            Response.Redirect("/Includes/TTErrPage.aspx")

        End Try
    End Sub

    Private Sub btnGetIt_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetIt.ServerClick
        Try
            ' Retrieval is delegated to FnGetIt, the same routine PreRender calls for a query-view
            ' acronym.
            FnGetIt()
        Catch Excep As Exception
            TTErrorHandler.ExceptionManager.Publish(Excep)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, Excep)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

End Class
End Namespace
