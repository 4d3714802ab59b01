' Code-behind for a miscellaneous-transaction data-entry page that restores screen state from
' Session and ViewState, checks the user and the menu, and answers toolbar and hidden-button
' postbacks. Page_Load gates the request on login and menu validity, then either builds the XML
' caption and dataset schema (first request) or reloads them from ViewState (postback), and
' finally saves the entity columns and dataset back to storage. Hand-offs between requests pass
' through Session keys such as BtnTriggered, ACRONYM and the screen-name-prefixed PrntTlBarAXN,
' which later loads read and then remove. Page_PreRender queues task scripts and fnOnProcessEnd
' after the event handlers have run. Every handler sends exceptions to the shared error page.
Imports TTDateWeb
Imports System.Xml
Imports WELNONOFRW.FRW.TTErrorHandler
Imports System.IO
Imports WELNONOFRW.FRW.TTForms

Namespace WELNONO
Partial Public Class UL_MiscTrans_SO_Add
    Inherits System.Web.UI.Page

    '   **********************  SCREEN DESCRIPTION ********************
    '   ****** Used for Data entry relating to Miscellaneous 
    '          Transaction
    '   *************************************************************


#Region " PAGEINIT "
    ''' <summary>
    ''' Runs the designer setup before any Load or event handler, so later stages can rely on the
    ''' controls existing.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Try
            'CODEGEN: This required by the Web Form Designer.
            InitializeComponent()
        Catch ex As Exception
            ' Shared error path: the exception is published, a readable message is stored in
            ' Session for TTErrPage, and the browser is redirected there.
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region 'PAGE INIT

#Region " PAGELOAD "
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim strscript As String

        '*   Stuff to be done in Page_Load :- 
        '*       Check user validity,
        '*       ReWrite HTML,
        '*       Initialise Dataset
        '*       Check optag value for Change event or else set to query,
        '*       create dataset structure
        '*       Assign Dataset value to screen
        Try
            'Code for SessionTimeOut
            strscript = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & Session.Timeout * 60 * 1000 & ")</" & "script>"
            ' The client timer is set in milliseconds from the session timeout in minutes; for
            ' example, a 20-minute timeout gives 20 * 60 * 1000 = 1,200,000 ms before
            ' FnSessionEnded runs.
            RegisterStartupScript("SessionExp", strscript)
            'check whether user login
            If Session("evUsrId") = "" Then
                Dim strscript1 As String

                ' With no user id, the login link is run as a client script, and Exit Sub skips
                ' all state loading, so nothing is saved back to storage for this request.
                strscript1 = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</" & "SCRIPT>"
                RegisterStartupScript("Login", strscript1)
                Exit Sub
            End If

            'child browser page
            If IsPostBack = False Then
                ' Child-page detection and screen session setup happen only on the first request;
                ' later postbacks take IsChildPage from ViewState instead.
                FnVerifyChildPage()
                FnInitScrSessions()
            Else
                IsChildPage = Me.ViewState("IsChildPage")
            End If
            '-----------------------------------------
            Session("UNQID") = Session.SessionID
            ' The menu check gets the screen name (part 2 of the hidden query-string value), the
            ' current date and time, the branch and the job role. Element 0 equal to "-1" means
            ' the menu is valid; any other value means element 1 carries the message to show.
            Dim StrMnuValid() As String = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, Session("evBrId"), Session("evJobRole"), StrErrMsg)
            If StrMnuValid(0) <> "-1" Then
                ' The first failed check sets IsFromPostBack and shows the message page. A failed
                ' check on a later request finds the flag set and goes up through ProcBtnUp
                ' instead of showing the message again.
                If Me.ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                    Exit Sub
                End If
                Me.ViewState("IsFromPostBack") = "True"
                StrRtnErrMsg = StrMnuValid(1)
                FnShowMsgPage("PB", False)
                Exit Sub
            End If

            ' The screen type is passed through Session only once: it is copied into ViewState and
            ' the hidden field, then the Session value is blanked so later pages do not pick it
            ' up.
            If Session("evScrType") <> Nothing And Trim(Session("evScrType")) <> "" Then
                Me.ViewState("ScrType") = Trim(Session("evScrType"))
                Session("evScrType") = ""
                HdnScrType.Value = Trim(Me.ViewState("ScrType"))
            End If

            ' The entity column collection must be loaded before the sessions are refreshed and
            ' before FnRtnColValue reads evOprtnTag below.
            GetEntColFrmStorage()
            ProcRefreshSessions()

            If IsPostBack = False Then
                'child browser page
                If Not IsChildPage Then
                    BtnParent.Visible = False
                End If
                '-------------------------------------------------------
                BtnClose.Visible = False
                ' An operation tag that starts with "V" (view) takes its dataset fields from
                ' Session. Any other tag starts a fresh dataset with blank entity values.
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                    'Initialize the dataset variable for Child master file.
                    FnInitDataset()
                    'Initialize entity variable to null
                    procInitEntVar()
                Else
                    GetDsfldsFrmSession()
                End If
                'Asign entity values to the xmlcaption and xml Schema for the dataset variable
                ProcAsgnEntValues()
                StrXmlCaption = FnXMLforCaption()
                Dim xmlCaptnDoc As New XmlDocument
                xmlCaptnDoc.LoadXml(StrXmlCaption)
                ProcAsgnValToCaptn(xmlCaptnDoc)
                StrXmlCaption = xmlCaptnDoc.InnerXml
                objOMan.ScrXmlCaption = StrXmlCaption
                Me.ViewState("StrXmlCaption") = StrXmlCaption
                StrDetXmlSchema = dsFlds.GetXmlSchema()
                objOMan.ScrXmlSchema = StrDetXmlSchema
                Me.ViewState("StrDetXmlSchema") = StrDetXmlSchema
                'Call Audit trail function
                objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "PageLoad")

                userrole.Text = Session("evJobRole").ToString
                user_id.Text = Session("evBrId").ToString

                ' The attachment area is shown only when the session branch id is exactly "001".
                If Session("evBrId").ToString = "001" Then
                    attach_div.Visible = True
                    lblattach.Visible = True
                Else
                    attach_div.Visible = False
                    lblattach.Visible = False
                End If

                FnFillcombo(CBOTxnType, "TXNTYP")
                FnFillcombo(CBOTxnCyID, "CY")
                Format(TTDValueDt.Text, Global_asax.DateFormat)

                If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    ProcViewPgOpenAction()
                End If
                If Session("BtnTriggered") Is Nothing = False Then
                    If Session("BtnTriggered") = "btnGetIt" Then
                        Session.Remove("BtnTriggered")
                        FnGetItAction()
                    ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                        Session.Remove("BtnTriggered")
                        Session.Remove("PrntIDs")
                        ' The parent's toolbar action is stored under the screen name plus
                        ' "PrntTlBarAXN". If it is empty, loading stops here, which also skips the
                        ' save to storage at the end.
                        Dim PrntTlbarAct As String = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN")
                        If PrntTlbarAct = "" Then
                            Exit Sub
                        End If
                        FnChangeColValues("evOprtnTag", PrntTlbarAct, False)
                        GetEntColFrmStorage()
                        GetDsfldsFrmSession()
                        ' Session("Dsflds") holds the dataset while the task runs and the parent
                        ' toolbar action is replayed. dsFlds is then taken back from it, the key
                        ' is removed, and the screen is refilled from the result.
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

                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                    'solving child master screen problem 
                    If IsChildPage Then
                        ' A child page shows the Parent button and rebuilds its dataset from the
                        ' parent's session variables, instead of cancelling as a top-level screen
                        ' does.
                        BtnParent.Visible = True
                        FnInitDataset()     'load into Dataset for collection class
                        FnRetSessionVar()
                    Else
                        BtnClose.Visible = True
                        'if the screen is child master then if the user click toolbar new then we need to persist the parent screen variable
                        'so initialize the session variable to null.
                        If ToolTxt.Value = "Z" Or ToolTxt.Value = "" Then
                            ProcCancelAction()
                        End If
                    End If
                    Dim RtnMsgId As Object
                    ' FnPageInitFuncs returns "-1" on success. Any other value flags the page and
                    ' shows the message for the first letter of the operation tag, which skips the
                    ' refill below.
                    RtnMsgId = FnPageInitFuncs()
                    If RtnMsgId <> "-1" Then
                        Me.ViewState("IsFromPostBack") = "True"
                        FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                        Exit Sub
                    End If
                    '-----------------------
                    FnRetriveFromDs()
                    ' The current toolbar value and "#P|Y:" are put before the existing hidden
                    ' value; for example, ToolTxt "N" with an empty field gives "N#P|Y:".
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#P|Y:" & HdnDynTlBrChange.Value
                    ' The task group set up during load is kept as the default for later OM
                    ' handling.
                    Me.ViewState("DefaultOMTask") = Me.ViewState("OMTaskGroup")
                End If
            Else
                ' Postbacks reload the cached caption and schema into the object manager before
                ' the entity columns and dataset are restored.
                StrDetXmlSchema = Me.ViewState("StrDetXmlSchema")
                StrXmlCaption = Me.ViewState("StrXmlCaption")
                objOMan.ScrXmlCaption = StrXmlCaption
                objOMan.ScrXmlSchema = StrDetXmlSchema
                GetEntColFrmStorage()
                GetDsfldsFrmSession()
            End If

            '=================Prev n Next btn======================
            AsgnEntColintoStorage()
            ' Whatever this load changed in the entity columns and dataset is written back, so the
            ' next request and the Prev/Next navigation see it.
            AsgnDsfldsintoSession()
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub
#End Region 'PAGE LOAD

#Region " PAGEPRERENDER "
    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        Dim script As String
        Dim strScrName As String

        'Trap if any error occured.
        Try
            strScrName = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If IsPostBack = False Then
                If Session(strScrName & "PrntTlBarAXN") Is Nothing = False Then
                    Session.Remove(strScrName & "PrntTlBarAXN")
                End If
                If Session(strScrName & "CALLED") Is Nothing = False Then
                    Session.Remove(strScrName & "CALLED")
                End If
            End If
            'Code for opening of new screen on top od calling screen
            If IsStartupScriptRegistered("ExecuteTask") = False Then
                ' FnExecuteTask(True) runs only if no handler already registered the ExecuteTask
                ' script, so the task script is not registered twice.
                FnExecuteTask(True)


            End If

            If Me.ViewState("OMTaskGroup") <> Nothing Then
                ' Any OM task group set earlier in the request is registered as a startup script
                ' here, after all event handlers have run.
                ProcRegStartOMTask(Me.ViewState("OMTaskGroup"), False)
            End If

            script = "<script language=JavaScript>"
            script = script & "fnOnProcessEnd();<"
            script = script & "/script>"
            ' fnOnProcessEnd is queued on each request that reaches this point, to pair with the
            ' fnOnProcessStart that btnHidden attaches on click.
            RegisterStartupScript("OnProcessEnd", script)

            ' When the Get-It box matches the acronym in the hidden query field, the stored
            ' acronym is cleared and the lookup runs during rendering.
            If txtGetIt.Value <> "" And txtGetIt.Value = (HDNQryVUAcronym.Value) Then
                Session("ACRONYM") = Nothing
                FnGetIt()
            End If
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region 'PAGE PRERENDER

#Region " TOOLBAR CHG WITHOUT VALIDATION "
    Private Sub btnToolHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
        Try
            ' Runs the trimmed toolbar code with False, the same flag this file's comments call
            ' toolbar change without validation.
            FnToolbarActions(ToolTxt.Value.Trim, False)
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region 'TOOLBAR CHG WITHOUT VALIDATION

#Region " CONTROLS CLICK ACTIONS "
    Private Sub btnHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
        Dim RtnMsgId As Object
        Dim SpecialJScript As String
        Try
            btnHidden.Attributes.Add("onclick", "fnOnProcessStart();") 'System JS function 

            '<------------------------ UserDefFunBtnClk starts ------------------>
            'check if screen level functions is defined in the screen 
            RtnMsgId = FnUIEventRtnFuncs("btnHidden", "ServerClick") '"btnHidden" is the ID of the button.
            ' A result other than "-1" from the screen-level hook marks the event as coming from
            ' btnHidden, shows its message, sets up the OM task group and skips the normal refill.
            If RtnMsgId <> "-1" Then
                Me.ViewState("IsFromEvent") = "True#btnHidden"
                FnShowMsgPage(ToolTxt.Value.Trim, False)

                FnGetOMTaskGroup(dsFlds)
                Exit Sub
            End If
            '<------------------------ UserDefFunBtnClk Ends ------------------>

            FnRetriveFromDs()

            '<======OM Changes Code=====->
            FnAssgnSessValFrmOM()
            '<===========================->

            '<=================== OnProcessEnd JS Execution starts ========================>
            'execute the special JS string from the module
            If FnRtnColValue("evOMSplValue") <> "" Then
                ' The special script stored in evOMSplValue is registered under the key
                ' "btnHidden", so it runs once the postback returns to the browser.
                SpecialJScript = FnRtnColValue("evOMSplValue")
                RegisterStartupScript("btnHidden", SpecialJScript)
            End If
            '<===================== OnProcessEnd JS Execution Ends ========================>
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub


    Private Sub btnGHUHidden_ServerClick(sender As Object, e As EventArgs) Handles btnGHUHidden.ServerClick
        Try
            ' An error flag of "1" sets both the current and the previous toolbar code to "Z"
            ' before the previous toolbar action is restored. Otherwise the GHU toolbar action
            ' runs on the trimmed code.
            If HdnErrMsgvalue.Value = "1" Then
                ToolTxt.Value = "Z"

                PrevToolTxt.Value = "Z"
                FnChangeToPreTBAction()
            Else
                FnGHUToolBarAction(ToolTxt.Value.Trim, False)
            End If
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub BtnParent_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick
        Try
            If Session("ACRONYM") <> Nothing Then

                txtGetIt.Value = Session("ACRONYM")
                Session("ACRONYM") = Nothing
                Dim script As String
                script = "<script language=javascript>document.getElementById('btnGetIt').click();</" & "script>"
                RegisterStartupScript("getAcronym", script)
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
    'Child Master File close
    Private Sub BtnClose_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick
        Try
            ' Closing a child master screen is handled entirely by ProcBtnClose.
            ProcBtnClose()

        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region 'CONTROLS CLICK ACTIONS

#Region " FUNCTION TO FETCH THE COLUMN NAME VALUES "
    Private Sub btnGetIt_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetIt.ServerClick
        Try
            FnGetIt()
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

End Class
End Namespace
