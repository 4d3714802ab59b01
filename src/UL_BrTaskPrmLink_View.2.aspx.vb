Imports System.Data.SqlClient
Imports System.Xml
Imports TTError = WELNONOFRW.FRW.TTErrorHandler
Imports System.Web.UI

Namespace WELNONO
Partial Public Class UL_BrTaskPrmLink_View
    Inherits Page

#Region " Web Form Designer Generated Code "

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        Try
            InitializeComponent()
        Catch ex As Exception
            ' Any failure is published and its message stored for the error page before
            ' redirecting there. The same handling is used by every event in this page.
            TTError.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTError.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

#End Region

#Region "Page Variable Declaration"

    ' *** Code Section: Decalartions ***
    ' Purpose: This section holds all page level declarations.

#End Region

#Region "Page Load"

    ' *** Method: Page_Load ***
    ' Purpose: Performs security, validity and invokes page level functions. 
    ' Calls: FnVerifyChildPage, ...
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try

            Dim stCheckStartup As String
            Dim StrMnuValid() As String

            'Session Expire Script - Conducted at the start of page load.
            Dim stScript As String = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & _
            Session.Timeout * 60 * 1000 & ")</script>"
            ' The timeout is in minutes and setTimeout takes milliseconds, so a 20 minute session
            ' fires FnSessionEnded after 20 * 60 * 1000 = 1,200,000 ms. It is registered before
            ' the user check so it also reaches the login redirect.
            RegisterStartupScript("SessionExp", stScript)

            'User Id Check
            If Session("evUsrId") = "" Then
                Dim sJavaScript As String = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                RegisterStartupScript("Login", sJavaScript)
                Exit Sub
            End If

            'To Check and Verify Child Screen Loading
            If Not IsPostBack Then
                FnVerifyChildPage()
                FnInitScrSessions()
            Else
                ' FnVerifyChildPage only runs on first load. Postbacks rely on the flag it left in
                ' ViewState.
                IsChildPage = ViewState("IsChildPage")
            End If

            ' UNQID must be set before the menu check and audit entry, which both pass it.
            Session("UNQID") = Session.SessionID

            'Module Validity Check
            StrMnuValid = objSecurity.FuncisMnuValid _
            (Session("UNQID"), Session("evUsrId"), _
            FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), _
            Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, _
            Session("evBrId"), Session("evJobRole"), _
            StrErrMsg)

            ' Any value but "-1" means the menu check failed. The first failure shows the message
            ' page and sets IsFromPostBack, and the postback that follows runs ProcBtnUp instead.
            If StrMnuValid(0) <> "-1" Then
                If ViewState("IsFromPostBack") = "True" Then
                    'Eval ProcBtnUp() Here
                    ProcBtnUp()
                    Exit Sub
                Else
                    ViewState("IsFromPostBack") = "True"
                    StrRtnErrMsg = StrMnuValid(1)
                    'Call the FnShowMessage Page
                    Call FnShowMsgPage("PB", False)
                    Exit Sub
                End If
            End If

            ' The screen type is consumed once. It moves into ViewState and the hidden field, and
            ' it is cleared from Session so the next screen does not inherit it.
            If Session("evScrType") <> Nothing And Trim(Session("evScrType")) <> "" Then
                ViewState("ScrType") = Trim(Session("evScrType"))
                Session("evScrType") = ""
                HdnScrType.Value = Trim(ViewState("ScrType"))
            End If

            GetEntColFrmStorage()
            ProcRefreshSessions()
            If ViewState("OMTaskGroup") <> Nothing Then ProcRegStartOMTask(ViewState("OMTaskGroup"), False)

            'Page Initializations when the page is loaded first time.
            If Not IsPostBack Then
                btnParent.Visible = False
                btnClose.Visible = False

                'Do Page Initializations 
                If Not Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    FnInitDataset()
                    procInitEntVar()
                Else
                    GetDsfldsFrmSession()
                End If
                ProcAsgnEntValues()

                'Create the Screen Caption Xml
                StrXmlCaption = FnXMLforCaption()

                'Update the Caption Xml into the tags as per the database
                Dim xDoc As New System.Xml.XmlDocument()
                ' Malformed caption XML throws here and ends up on the error page.
                xDoc.LoadXml(StrXmlCaption)

                'Assign the Screen Caption Elements into the Screen
                ProcAsgnValToCaptn(xDoc)

                'Assign the final Screen Caption Xml into the Global String varialbe
                StrXmlCaption = xDoc.InnerXml

                'Allocate the XMLCaption to the Global String variable
                objOMan.ScrXmlCaption = StrXmlCaption
                ' Postbacks rebuild the caption from ViewState, so it must be stored on first
                ' load.
                ViewState("StrXmlCaption") = StrXmlCaption

                'Create an Xml Schema so that the schema information will be serailized into it
                StrDetXmlSchema = dsFlds.GetXmlSchema()

                'Allocate the Xml Schema to the Global String variable
                objOMan.ScrXmlSchema = StrDetXmlSchema
                ' Kept for the same reason as the caption: the postback branch restores objOMan
                ' from it.
                ViewState("StrDetXmlSchema") = StrDetXmlSchema

                'Making an entry into the Audit Trail - that the page is loaded.
                objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), _
                                                 "Screen", _
                                                 Session("evUsrId"), _
                                                 FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), _
                                                 Format(Now.Date, Global_asax.DateFormat), _
                                                 "PageLoad")
                FnFillcombo(CBOExecTime, "FREQ")
                ' END oF Bind Dropdowns

                If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then ProcViewPgOpenAction()

                ' The trigger is removed before it is acted on, so it is handled once per return
                ' from a child screen.
                If Not Session("BtnTriggered") Is Nothing Then
                    'TT056: this session variable set from child screen is not quit eventhough the parent screen is quit/cancelled
                    If Session("BtnTriggered") = "btnGetIt" Then
                        Session.Remove("BtnTriggered")

                        'Doing necessary functionalilties before loading the screen
                        FnGetItAction()
                    ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                        'To retain the parent primary key variables in another array
                        Session.Remove("BtnTriggered")
                        ' The order matters. The operation tag is switched to the parent's toolbar
                        ' action before the stored fields are reloaded. Then the prefixed dataset
                        ' is staged in Session("Dsflds"), the task and toolbar action are
                        ' replayed, and only then is dsFlds taken back from that staging key and
                        ' the key removed.
                        Session.Remove("PrntIDs")

                        'Doing necessary functionalilties before loading the screen
                        Call FnChangeColValues("evOprtnTag", Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "PrntTlBarAXN"), False)
                        GetEntColFrmStorage()
                        GetDsfldsFrmSession()
                        Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "Dsflds")
                        FnExecuteTask(False)
                        FnRetriveFromDs()
                        ToolTxt.Value = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "PrntTlBarAXN")
                        FnToolbarActions(ToolTxt.Value, True)
                        dsFlds = Session("Dsflds")
                        Session.Remove("Dsflds")
                        FnRetriveFromDs()
                    End If
                End If
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                    If IsChildPage Then
                        'If the function is called by the user, thn display the parent button.
                        btnParent.Visible = True

                        FnInitDataset()
                        FnRetSessionVar()
                    Else
                        'If the function is called by the user, thn display the Close button.
                        btnClose.Visible = True
                        ' An empty or "Z" toolbar value on a top-level first load resets the
                        ' screen through the cancel action.
                        If ToolTxt.Value = "Z" Or ToolTxt.Value = "" Then
                            ProcCancelAction()
                        End If
                    End If
                    Dim IntHelpList As Object
                    IntHelpList = FnPageInitFuncs()
                    ' "-1" means success, the same as the menu check. Any other value shows the
                    ' message page for the current operation and stops loading.
                    If IntHelpList <> "-1" Then
                        ViewState("IsFromPostBack") = "True"
                        FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                        Exit Sub
                    Else
                        FnRetriveFromDs()
                        ViewState("DefaultOMTask") = ViewState("OMTaskGroup")
                    End If
                End If
            Else
                StrDetXmlSchema = ViewState("StrDetXmlSchema")
                StrXmlCaption = ViewState("StrXmlCaption")
                objOMan.ScrXmlCaption = StrXmlCaption
                objOMan.ScrXmlSchema = StrDetXmlSchema
                GetEntColFrmStorage()
                GetDsfldsFrmSession()
            End If
            ' Storage is written back at the end of every load that gets this far. Every earlier
            ' Exit Sub skips this write.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
        Catch ex As Exception
            TTError.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTError.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region " PreRender "

    ' *** Method: Page_PreRender ***
    ' Purpose: This will be called before the page object is rendered. As a result of that,
    ' if entity binded fields needs to be re rendered with the modified values, thn they can be 
    ' ...done here so that, just before the page gets rendered, screen will be done with latest changes
    ' Calls: FnExecuteTask
    Private Sub Page_PreRender(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.PreRender
        Try
            Dim StrScript As String
            Dim sMyPPfix As String
            ' The prefix keeps this screen's session keys apart from those of other screens.
            sMyPPfix = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            If Not IsPostBack Then
                ' This runs after Page_Load has read the prefixed PrntTlBarAXN key to replay the
                ' parent action. Removing it earlier would break that restore.
                If Session(sMyPPfix + "PrntTlBarAXN") IsNot Nothing Then
                    Session.Remove(sMyPPfix + "PrntTlBarAXN")
                End If
                If Not Session(sMyPPfix + "CALLED") Is Nothing Then Session.Remove(sMyPPfix + "CALLED")
            End If

            ' The task script is only emitted once per request. The first-load restore path
            ' already calls FnExecuteTask(False), so this skips a second call when that script is
            ' already registered.
            If Not IsStartupScriptRegistered("ExecuteTask") Then
                FnExecuteTask(True)
            End If

            StrScript = "<script language=JavaScript>"
            ' The closing tag is split across two strings.
            StrScript = StrScript & "fnOnProcessEnd();<"
            StrScript = StrScript & "/script>"
            RegisterStartupScript("OnProcessEnd", StrScript)
        Catch ex As Exception
            TTError.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTError.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region " Page Events "
    ''' <summary>
    ''' The toolbar value is trimmed here. The restore path passes True instead of False when it
    ''' replays a parent action.
    ''' </summary>
    Private Sub btnToolHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
        Try
            FnToolbarActions(ToolTxt.Value.Trim, False)
        Catch ex As Exception
            TTError.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTError.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

End Class
End Namespace
