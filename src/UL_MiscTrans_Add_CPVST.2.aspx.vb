' Code-behind for a transaction entry screen that runs the page lifecycle and routes clicks from
' hidden buttons to shared screen functions. Each request checks for a logged-in user and asks the
' security object whether the menu entry is allowed. It then restores the entity column values and
' the dsFlds dataset from storage, and writes them back at the end of Page_Load. The first load
' builds caption XML and the dataset schema, fills two combos and handles a return from a parent
' or child screen. Postbacks instead reload the captions and schema from ViewState, and PreRender
' runs pending tasks and registers the closing client script.
Imports System
Imports Microsoft.VisualBasic
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data
Imports System.IO
Imports System.Data.DataTableReader
Imports System.Web
Imports System.Web.Mail
Imports System.Math
Imports System.Xml
Imports System.Web.Configuration

Imports TTClnCBaseR1.ClnCBaseR1
Imports TTConst.Const                       'TTCommon.Constants
Imports TTClnCommonFn.ClnCommonFn           'TTCommon.CommonFunctions
Imports TTClnCodeDesc.ClnCodeDesc           'TTCommon.CodeToDescription
Imports TTClnCtrlFn.ClnCtrlFn               'Fn related to Controls
Imports TTClnSession.ClnSession             'Session Read/Write
Imports TTClnControlFn.ClnControlFn         'Loadcontrols/BindGrids/Populate Controls.Etc..
Imports TTClnFileOFn.ClnFileOFn             'File/Directory related function
Imports TTClnDateFn.ClnDateFn               'Date Conversion
Imports TTClnTbStrp.ClnTbStrp               'Toolbar Injection
Imports TTClnFASConst.ClnFASConst
Imports TTClnFASCommonFn.ClnFASCommonFn
Imports TTClnSecurity.ClnSecurity

Imports WELNONO.FAS.OM.OM_MiscTrans_CPV
Imports WELNONO.FAS.DB.DB_MiscTrans_CPV
Imports WELNONOFRW.FRW.DB
Imports WELNONOFRW.FRW.TTErrorHandler
Imports WELNONOFRW.FRW.TTAuditTrail
Imports WELNONO.SAM


Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_CPVST
    Inherits System.Web.UI.Page
#Region "DataFeilds"
#End Region
#Region "Class Level variables"
    '******variables used to store Captions from Language file.
#End Region
#Region "Control Events"

    ''' <summary>
    ''' Every handler here uses the same catch: it publishes the exception, stores a message in
    ''' Session("TTErrMsg") and redirects to the shared error page.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        Try
            InitializeComponent()
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim StrSess As String
        Dim StrSessScript As String
        Try
            '*Testing Session Expired
            StrSess = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & _
                Session.Timeout * 60 * 1000 & ")</script>"
            RegisterStartupScript("SessionExp", StrSess)

            '*Login Check
            If Session("evUsrId") = "" Then
                StrSessScript = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                RegisterStartupScript("Login", StrSessScript)
                Exit Sub
            End If

            Dim arrData() As String

            ' Page fields do not survive between requests, so on postback IsChildPage is read back
            ' from ViewState instead of being worked out again.
            If Not IsPostBack Then
                FnVerifyChildPage()
                FnInitScrSessions()
            Else
                IsChildPage = CType(ViewState("IsChildPage"), Boolean)
            End If

            ' The session id is copied to UNQID because the security and audit calls below take it
            ' as their key.
            Session("UNQID") = Session.SessionID

            'TB strip Authorization Check
            arrData = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, Session("evBrId"), Session("evJobRole"), StrErrMsg)
            ' A first element of "-1" means the user is allowed; any other value leads to the
            ' message page, with arrData(1) as the text.
            If Not arrData(0) = "-1" Then
                '<When user is not authrized to view this page>
                If ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                    Exit Sub
                Else
                    ViewState("IsFromPostBack") = "True"
                End If
                StrRtnErrMsg = arrData(1)
                FnShowMsgPage("PB", False)
                Exit Sub
            End If

            '<Getting Screen Type either from Menu or from Another Screen>
            If (Session("evScrType") <> Nothing) And (Trim(CStr(Session("evScrType"))) <> "") Then
                ViewState("ScrType") = Trim(CStr(Session("evScrType")))
                Session("evScrType") = ""
                HdnScrType.Value = Trim(CStr(ViewState("ScrType")))
            End If

            'For first time and Postback
            GetEntColFrmStorage()
            ProcRefreshSessions()
            If IsPostBack = False Then
                If IsChildPage = False Then
                    BtnParent.Visible = False
                End If
                BtnClose.Visible = False
                ' An operation tag starting with "V" is treated as view mode: the dataset comes
                ' from session instead of being initialised.
                If Not Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    FnInitDataset()
                    procInitEntVar()
                Else
                    GetDsfldsFrmSession()
                End If

                ProcAsgnEntValues()
                ' The caption XML is loaded, filled by ProcAsgnValToCaptn and serialised again;
                ' the caption and the dsFlds schema are both kept in ViewState so that postbacks
                ' (see the Else branch) restore them without rebuilding.
                StrXmlCaption = FnXMLforCaption()
                Dim DocCap As New XmlDocument
                DocCap.LoadXml(StrXmlCaption)
                ProcAsgnValToCaptn(DocCap)
                StrXmlCaption = DocCap.InnerXml
                objOMan.ScrXmlCaption = StrXmlCaption
                ViewState("StrXmlCaption") = StrXmlCaption
                StrDetXmlSchema = dsFlds.GetXmlSchema
                objOMan.ScrXmlSchema = StrDetXmlSchema
                ViewState("StrDetXmlSchema") = StrDetXmlSchema
                objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "PageLoad")
                FnFillcombo(CBOTxnType, "TXNTYP")
                FnFillcombo(CBOTxnCyID, "CY")

                Dim strDValueDt As String
                strDValueDt = Format(TTDValueDt.Text, Global_asax.DateFormat)

                If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    ProcViewPgOpenAction()
                End If

                ''''''''''''''''''''''''''''''''''''''''''''''''''
                '<Handling the Postback for calling operation >
                ''''''''''''''''''''''''''''''''''''''''''''''''''
                If Not Session("BtnTriggered") Is Nothing Then
                    If Session("BtnTriggered") = "btnGetIt" Then
                        Session.Remove("BtnTriggered")
                        FnGetItAction()
                    ElseIf (Session("BtnTriggered") = "BtnParent") Or (Session("BtnTriggered") = "BtnUp") Then
                        Dim StrTBAct As String
                        Session.Remove("BtnTriggered")
                        Session.Remove("PrntIDs")
                        ' The parent's toolbar action is read from a session key prefixed by the
                        ' page value; if it is empty the method exits here, before the storage is
                        ' written back.
                        StrTBAct = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN")
                        If StrTBAct = "" Then Exit Sub
                        FnChangeColValues("evOprtnTag", StrTBAct, False)
                        GetEntColFrmStorage()
                        GetDsfldsFrmSession()

                        ' Session("Dsflds") holds the page's saved dataset while the task and
                        ' toolbar actions run; afterwards dsFlds is taken from it and the
                        ' temporary key is removed.
                        Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "Dsflds")
                        '<<Getting the Parent Ids of Current Action and save it in Session dsflds Table>>
                        FnExecuteTask(False)

                        FnRetriveFromDs()
                        ToolTxt.Value = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN")
                        FnToolbarActions(ToolTxt.Value, True)
                        dsFlds = CType(Session("Dsflds"), DataSet)
                        Session.Remove("Dsflds")
                        FnRetriveFromDs()
                    End If
                End If
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                If Not Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    ' A child page shows the parent button and rebuilds the dataset from session
                    ' values. Otherwise the close button is shown, and a toolbar value of "Z" or
                    ' empty cancels the current action.
                    If IsChildPage Then
                        BtnParent.Visible = True
                        FnInitDataset()
                        FnRetSessionVar()
                    Else
                        BtnClose.Visible = True
                        If ToolTxt.Value = "Z" Or ToolTxt.Value = "" Then
                            ProcCancelAction()
                        End If
                    End If

                    Dim StrReturn As Object
                    StrReturn = FnPageInitFuncs()
                    ' FnPageInitFuncs returns "-1" on success; any other value shows the message
                    ' page for the first letter of the operation tag and stops the load.
                    If StrReturn <> "-1" Then
                        ViewState("IsFromPostBack") = "True"
                        FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                        Exit Sub
                    End If
                    FnRetriveFromDs()
                    ' Puts the current toolbar value and the "#P|Y:" marker in front of the
                    ' existing hidden value; for example, ToolTxt "A" with an empty field gives
                    ' "A#P|Y:".
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#P|Y:" & HdnDynTlBrChange.Value


                    ' Keeps the task group as it stood after the first load.
                    ViewState("DefaultOMTask") = ViewState("OMTaskGroup")
                End If
            Else
                '<Postback occured>
                StrDetXmlSchema = CType(ViewState("StrDetXmlSchema"), String)
                StrXmlCaption = CType(ViewState("StrXmlCaption"), String)
                objOMan.ScrXmlCaption = StrXmlCaption
                objOMan.ScrXmlSchema = StrDetXmlSchema
                GetEntColFrmStorage()
                GetDsfldsFrmSession()
            End If

            ' Any path that reaches this point saves the column values and dataset; the earlier
            ' Exit Sub paths skip this step.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()

        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub

    Private Sub Page_PreRender(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.PreRender
        Dim StrScript As String
        Dim StrPageQryVal As String
        Try
            StrPageQryVal = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' On the first load, the page-prefixed PrntTlBarAXN and CALLED session keys are
            ' cleared after Page_Load has already read them.
            If Not IsPostBack Then
                If Not Session(StrPageQryVal & "PrntTlBarAXN") Is Nothing Then
                    Session.Remove(StrPageQryVal & "PrntTlBarAXN")
                End If
                If Not Session(StrPageQryVal & "CALLED") Is Nothing Then
                    Session.Remove(StrPageQryVal & "CALLED")
                End If
            End If
            ' Runs FnExecuteTask(True) only if no "ExecuteTask" script was registered during this
            ' request, so the task does not run twice.
            If Not IsStartupScriptRegistered("ExecuteTask") Then
                FnExecuteTask(True)
            End If

            ' The task group held in ViewState is registered again on each render while it is set.
            If ViewState("OMTaskGroup") <> Nothing Then
                ProcRegStartOMTask(CStr(ViewState("OMTaskGroup")), False)
            End If

            StrScript = "<script language=JavaScript>"
            StrScript = StrScript & "fnOnProcessEnd();<"
            StrScript = StrScript & "/script>"
            RegisterStartupScript("OnProcessEnd", StrScript)
            ' When the lookup box holds the same non-empty value as HDNQryVUAcronym, the stored
            ' acronym is cleared and the lookup runs.
            If (Not txtGetIt.Value = "") And txtGetIt.Value = HDNQryVUAcronym.Value Then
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
            ' Passes the trimmed toolbar value with False; only the parent-return path in
            ' Page_Load passes True.
            FnToolbarActions(ToolTxt.Value.Trim, False)
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub

    Private Sub btnHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
        Try
            ' Adds a client onclick to the rendered button so that later clicks call
            ' fnOnProcessStart.
            btnHidden.Attributes.Add("onclick", "fnOnProcessStart();")
            Dim RtnObj As Object
            RtnObj = FnUIEventRtnFuncs("btnHidden", "ServerClick")
            ' Any result other than "-1" records the event source in IsFromEvent, shows the
            ' message page and recomputes the task group from dsFlds.
            If RtnObj <> "-1" Then
                '<Error in Function call>
                ViewState("IsFromEvent") = "True#btnHidden"
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                FnGetOMTaskGroup(dsFlds)
                Exit Sub
            End If

            FnRetriveFromDs()

            FnAssgnSessValFrmOM()

            ' A non-empty evOMSplValue is registered as a startup script exactly as it is stored.
            If Not FnRtnColValue("evOMSplValue") = "" Then
                '<There is only one operation ex.popup the Modalwindow>
                Dim StrScriptToRun As String
                StrScriptToRun = FnRtnColValue("evOMSplValue")
                RegisterStartupScript("btnHidden", StrScriptToRun)
            End If

        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub

    Private Sub btnGHUHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
        Try
            '<Verify Whether to show Error Message Page >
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

    Private Sub BtnParent_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick
        Try
            ' A pending acronym is moved into the lookup box and a script clicks btnGetIt. Without
            ' one, ProcBtnUp runs and BtnTriggered is set for a later non-postback load to act on.
            If Session("ACRONYM") <> Nothing Then
                txtGetIt.Value = Session("ACRONYM")
                Session("ACRONYM") = Nothing
                Dim strScript As String
                strScript = "<script language=javascript>document.getElementById('btnGetIt').click();</script>"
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

#End Region

End Class
End Namespace
