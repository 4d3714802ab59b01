Imports System.Xml
Imports System.Data
Imports System.Web
Imports System.Web.UI.WebControls
Imports TTDateWeb
Imports TTtext.FRW
Imports WELNONOFRW.FRW.TTErrorHandler

Namespace WELNONO
Partial Public Class UL_TaskBrLink_View
    Inherits System.Web.UI.Page

#Region "    Global Variable Decalaration "

#Region "      Web Control Decalaration "

#End Region

#Region "      Custom Class Decalaration "

#End Region

#Region "      Other Global Declarations "

#End Region

#End Region

#Region "    Custom Page_Load Procedures"
    ' ************************************************************************
    ' Name      :   Page_Init
    ' Content   :   Procedure called when a page is being initialized for 
    '               display.In this procedure user controls initialization
    '               handled.
    ' Called    :   Triggered When Page is being initialized
    ' ************************************************************************
#End Region

#Region "    Init"
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Try
            InitializeComponent()
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)  'Find Error
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "    Page_Load"
    ' ************************************************************************
    ' Name      :   Page_Load
    ' Content   :   Procedure called when a page is being loaded for display
    '               In this procedure admin loading control initialization
    '               related functions handled and control event assigned.
    ' Called    :   Triggered When Page is being loaded
    ' ************************************************************************

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' Session.Timeout is in minutes and setTimeout takes milliseconds, so a 20-minute
            ' timeout gives 20 * 60 * 1000 = 1,200,000. The client calls FnSessionEnded when the
            ' server session would run out.
            Dim StrSessTimeoutScr As String = "<script language=javascript> window.setTimeout('FnSessionEnded()'," _
            & (Session.Timeout * 60 * 1000) & ")</script>"
            ' This is registered before the session check, so the timer script is also sent on the
            ' response that sends the user to login.
            Page.RegisterStartupScript("SessionExp", StrSessTimeoutScr)
            ''*****Begin Session Check*****
            If Session("evUsrId") = "" Then
                ' An empty user id means no valid session. The login redirect is done by client
                ' script, and the rest of the load is skipped.
                Dim strScript As String = "<SCRIPT language='javascript'>" & _
                                           "FnLinkUp('/UI_login.aspx')" & _
                                           "</SCRIPT>"
                Page.RegisterStartupScript("Login", strScript)
            Else
                ' IsChildPage is only worked out on first load. Postbacks take it from ViewState.
                If Not IsPostBack Then
                    ''''*****Check whether current form is a Child form*****
                    FnVerifyChildPage()
                    ''''*****Initialize Screen Sessions*****
                    FnInitScrSessions()
                Else
                    ''''***** For the page load from Child form*****
                    IsChildPage = ViewState("IsChildPage")
                End If
                ''Assign Session ID For Security Check
                Session("UNQID") = Session.SessionID
                ''****************Security Check
                Dim arrFunRes As String()
                ' Session("UNQID") must be set just above, because it is passed as the session key
                ' for this menu-rights check.
                arrFunRes = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), _
                                                  Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, Session("evBrId"), Session("evJobRole"), StrErrMsg)
                ' "-1" in the first element means the rights check passed. Any other value is a
                ' failure, and element 1 holds its message.
                If Not arrFunRes(0) = "-1" Then
                    ' The first failure shows the message page and sets the flag. A later failure
                    ' on the same page, with the flag set in ViewState, goes up through ProcBtnUp
                    ' instead of showing the message again.
                    If ViewState("IsFromPostBack") = "True" Then
                        ProcBtnUp()
                        Exit Sub
                    Else
                        ViewState("IsFromPostBack") = "True"
                        StrRtnErrMsg = arrFunRes(1)
                        FnShowMsgPage("PB", False)
                        Exit Sub
                    End If
                Else
                    ''''*****Assign Screen Type*****
                    If Session("evScrType") <> Nothing And Not Trim(Session("evScrType")) = "" Then
                        ' The screen type is read once and then cleared from the session, so later
                        ' screens do not pick it up. ViewState keeps it for this page's postbacks.
                        ViewState("ScrType") = Trim(Session("evScrType"))
                        Session("evScrType") = ""
                        HdnScrType.Value = Trim(ViewState("ScrType"))
                    End If
                    GetEntColFrmStorage()
                    ProcRefreshSessions()

                    '''' For refreshing the value od ScrType session , while swiching from Type1 screen to Tyep 2 screen.
                    If ViewState("OMTaskGroup") <> Nothing Then
                        ' The task group is registered again on every load that passes the checks,
                        ' not only the first.
                        ProcRegStartOMTask(ViewState("OMTaskGroup"), False)
                    End If
                    ''''*****If Form Initialization (Not Postback Actions)*****
                    If Not IsPostBack Then
                        '''' Button Special status assigning starts
                        BtnParent.Visible = False
                        ' Both buttons start hidden. Outside view mode, exactly one of them is
                        ' shown further down.
                        BtnClose.Visible = False
                        ' View mode takes the fields stored in the session. Other modes build a
                        ' new dataset and entity values.
                        If Not Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                            ''''*****Initialize Dataset*****
                            FnInitDataset()
                            ''''*****Initialize Entity Variables*****
                            procInitEntVar()
                        Else
                            GetDsfldsFrmSession()
                        End If
                        ''''*****Set Entity Values to Screen*****
                        ProcAsgnEntValues()
                        ''XML Form Creation starts here
                        StrXmlCaption = FnXMLforCaption()
                        ''XML Form Creation starts here
                        Dim objXmlDoc As XmlDocument = New XmlDocument 'CReate a new object of XMLDocument class
                        ' Malformed caption XML throws here and ends on the error page.
                        objXmlDoc.LoadXml(StrXmlCaption)
                        ProcAsgnValToCaptn(objXmlDoc) 'Sub call to create the entity captions 
                        ''''Assign XML captions if schema is not checked as Dynamic
                        StrXmlCaption = objXmlDoc.InnerXml
                        objOMan.ScrXmlCaption = StrXmlCaption
                        ' The caption XML and grid schema are kept in ViewState so postbacks can
                        ' restore them below without rebuilding.
                        ViewState("StrXmlCaption") = StrXmlCaption

                        ''For the XML stucture creation
                        ''Save the Schema of the Grid to ViewState
                        StrDetXmlSchema = DsFlds.GetXmlSchema()
                        objOMan.ScrXmlSchema = StrDetXmlSchema
                        'then save the whole schema string to ViewState 
                        ViewState("StrDetXmlSchema") = StrDetXmlSchema

                        '''' Audit Trail Insertion                        
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "PageLoad")

                        '****** fill combo box
                        FnFillcombo(CBOExecTime, "FREQ")
                        ''''*****If opertion tag is View*****
                        If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                            ProcViewPgOpenAction()
                        End If

                        ''*****Checking the Child Form nad setting the visibility of Parent and close Button*****
                        If Not Session("BtnTriggered") Is Nothing Then
                            ' The trigger is removed before it is acted on, so it fires only once.
                            If Session("BtnTriggered") = "btnGetIt" Then
                                Session.Remove("BtnTriggered")
                                FnGetItAction()
                            ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                                ''Call the called master page form 
                                Session.Remove("BtnTriggered")
                                Session.Remove("PrntIDs")
                                ' The operation tag is restored from the toolbar action the parent
                                ' stored under this page's key prefix.
                                FnChangeColValues("evOprtnTag", Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN"), False)
                                GetEntColFrmStorage()

                                GetDsfldsFrmSession()
                                ' This holds the parent's dataset until after the toolbar actions.
                                ' It is then copied into dsFlds, removed, and the screen is filled
                                ' again.
                                Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "Dsflds")
                                'Execute Method for Duplicate Screen 
                                FnExecuteTask(False)
                                FnRetriveFromDs()
                                ToolTxt.Value = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN")
                                FnToolbarActions(ToolTxt.Value, True)
                                dsFlds = Session("Dsflds")
                                Session.Remove("Dsflds")
                                FnRetriveFromDs()
                            End If
                        End If

                        '''***** SP_BTN_ATTV *****
                        If Not Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                            If IsChildPage Then
                                BtnParent.Visible = True
                                FnInitDataset()
                                FnRetSessionVar()
                            Else
                                BtnClose.Visible = True
                                ' A toolbar value of "Z" or an empty one runs the cancel action.
                                ' Other values are left as they are.
                                If ToolTxt.Value = "Z" Or ToolTxt.Value = "" Then
                                    ProcCancelAction()
                                End If
                            End If
                            ''''*****End of Special status Assignment*****

                            ''*****Calling to Form initialization functions*****"
                            Dim objFunRes As Object
                            objFunRes = FnPageInitFuncs()
                            ' Only "-1" counts as success. Any other result shows a message page
                            ' based on the first letter of the operation tag and stops the load.
                            If objFunRes <> "-1" Then
                                ViewState("IsFromPostBack") = "True"
                                '' Handle the Error generate is  FnPageInitFuncs
                                FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                                Exit Sub
                            End If
                            FnRetriveFromDs()
                            ' This records the task group as it stands once first load has
                            ' finished.
                            ViewState("DefaultOMTask") = ViewState("OMTaskGroup")
                        End If ' IF  SCreenType <> V to do the fill the grid on Page_load
                    Else ''Not page.ispostback
                        ' On postback the schema and captions come back from ViewState, not from
                        ' the session.
                        StrDetXmlSchema = ViewState("StrDetXmlSchema")
                        StrXmlCaption = ViewState("StrXmlCaption")
                        objOMan.ScrXmlCaption = StrXmlCaption
                        objOMan.ScrXmlSchema = StrDetXmlSchema
                        GetEntColFrmStorage()
                        GetDsfldsFrmSession()
                    End If '' Not page.ispostback()
                End If ''End-Security Check
                '''' To do the session storage and fetching of the grid data to storage
                AsgnEntColintoStorage()
                ' The returns at the rights-failure and init-failure branches skip this storage
                ' step for that request.
                AsgnDsfldsintoSession()
            End If '' Session is nothing
        Catch ex As Exception
            ' A failure anywhere in the load is published, its message is put in the session, and
            ' the user is sent to the shared error page.
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)  'Find Error
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

#End Region

#Region "    Private Sub Page_PreRender"
    ' ************************************************************************
    ' Name      :   Page_PreRender
    ' Content   :   Procedure called after Page Laod 
    '               Generally In this procedure, all events / methods are 
    '               handled which should be executed at the last.In this 
    '               procedure Dynamic java script registration,function calls 
    '               are implemented.
    ' Called    :   Triggered When Page Prerender fired
    ' ************************************************************************
#End Region

#Region "    Prerender"
    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        Try
            Dim StrScript As String
            Dim StrScrId As String

            ' Index 2 of the hidden query value is the session key prefix that Page_Load uses for
            ' the parent handoff keys.
            StrScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) ''SP_BTN_ATTV
            ''''*****SP_BTN_ATTV*****
            If Not IsPostBack Then
                ' On first render the parent handoff keys are removed, after Page_Load has read
                ' them, so a later load does not act on them again.
                If Session(StrScrId & "PrntTlBarAXN") IsNot Nothing Then Session.Remove(StrScrId & "PrntTlBarAXN")
                If Session(StrScrId & "CALLED") IsNot Nothing Then Session.Remove(StrScrId & "CALLED")
            End If
            ''''*****Call To Execute Task*****        
            If Not IsStartupScriptRegistered("ExecuteTask") Then
                FnExecuteTask(True)
            End If
            ''''' Javascript function fired on page load -Start
            StrScript = "<script language=JavaScript>"
            StrScript += "fnOnProcessEnd();<"
            StrScript += "/script>"
            'Register JavaScript
            ''''' Javascript function fired on page load -End
            Page.RegisterStartupScript("OnProcessEnd", StrScript)
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)  'Find Error
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region
End Class
End Namespace
