' An ASP.NET page that checks the login and menu access, keeps a screen's field dataset and
' caption XML across requests, and sends hidden-button postbacks to toolbar and framework
' routines. Each request runs Page_Init, then Page_Load, then any button handler, then
' Page_PreRender. These steps share state through ViewState flags (IsChildPage, IsFromPostBack,
' StrXmlCaption, StrDetXmlSchema, OMTaskGroup) and through Session keys prefixed with the page ID
' taken from HdnPageQryStrVal. Several one-shot Session keys, such as BtnTriggered, ACRONYM and
' evScrType, are written in one request and removed when a later request consumes them. Every
' handler publishes its exceptions, stores a message in Session("TTErrMsg") and redirects to the
' shared error page.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web

Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_CPV
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Language passed to the error-message builder in every catch block.
    ''' </summary>
    Dim strlang As String
    Dim StrRtnErrMsg As String
    Dim StrXmlCaption As String
    Dim StrDetXmlSchema As String
    ''' <summary>
    ''' Screen field dataset. Its XML schema is captured on the first load, and it is replaced from
    ''' Session("Dsflds") when returning from a parent action.
    ''' </summary>
    Dim dsFlds As DataSet
    ''' <summary>
    ''' On postbacks this is read back from ViewState("IsChildPage"). It decides whether BtnParent
    ''' or BtnClose is made visible on the first load.
    ''' </summary>
    Dim IsChildPage As Boolean
    Protected WithEvents BtnParent As HtmlControls.HtmlInputButton
    Protected WithEvents BtnClose As HtmlControls.HtmlInputButton
    Protected WithEvents btnGetIt As HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Carries the page's query values. Position 2 of this field is the page ID used for the menu
    ''' check and as a prefix for Session keys, and position 1 is sent to the audit call.
    ''' </summary>
    Protected WithEvents HdnPageQryStrVal As HtmlControls.HtmlInputHidden
    Protected WithEvents HdnScrType As HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' A value of "1" makes the GHU postback reset the toolbar to "Z" instead of running the
    ''' action.
    ''' </summary>
    Protected WithEvents HdnErrMsgvalue As HtmlControls.HtmlInputHidden
    Protected WithEvents _
     VCBOTxnCyID As Label
    Protected WithEvents _
     VCBOTxnType As Label
    Protected WithEvents _
     VGRDTranDet As Label
    Protected WithEvents _
     VLBLBusnDt As Label
    Protected WithEvents _
     VTTDValueDt_TEXT As Label
    Protected WithEvents _
     VTTNCrAmt As Label
    Protected WithEvents _
     VTTNDrAmt As Label
    Protected WithEvents _
     VTXTAcctID As Label
    Protected WithEvents _
     VTXTBrID As Label
    Protected WithEvents _
     VTXTFASTxnID As Label
    Protected WithEvents _
     VTXTGlHeadID As Label
    Protected WithEvents _
     VTXTPrdID As Label
    Protected WithEvents LTXTPGCaption As Label
    Protected WithEvents btnHidden As HtmlControls.HtmlInputButton
    Protected WithEvents divDet As HtmlControls.HtmlGenericControl
    Protected WithEvents divKeyF As HtmlControls.HtmlGenericControl
    ''' <summary>
    ''' Compared with txtGetIt in Page_PreRender to decide whether to run the GetIt lookup
    ''' automatically.
    ''' </summary>
    Protected WithEvents HDNQryVUAcronym As HtmlControls.HtmlInputHidden

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        ' Wraps InitializeComponent so a setup failure takes the same publish-and-redirect path as
        ' the other handlers.
        Try
            InitializeComponent()
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim strScript As String
        Dim arrRtn() As String
        Dim strLoginScript As String
        Dim xmlCaption As System.Xml.XmlDocument
        Dim strPrntAxn As String
        Dim objRtn As Object
        Try
            ' Session.Timeout is in minutes, so 20 becomes 20*60*1000 = 1200000 ms, and the client
            ' calls FnSessionEnded when the server session expires.
            strScript = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & CStr(Session.Timeout * 60 * 1000) & ")</script>"
            RegisterStartupScript("SessionExp", strScript)
            ' An empty user ID means no login. The page registers a redirect script and stops
            ' before the access check, while the timeout script registered above is still emitted.
            If Session("evUsrId") = "" Then
                strLoginScript = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                RegisterStartupScript("Login", strLoginScript)
                Exit Sub
            End If
            If Not IsPostBack Then
                FnVerifyChildPage()
                FnInitScrSessions()
            Else
                IsChildPage = CBool(ViewState("IsChildPage"))
            End If
            ' The session ID serves as the unique ID for the security and audit calls.
            Session("UNQID") = Session.SessionID
            arrRtn = objSecurity.FuncisMnuValid(CStr(Session("UNQID")), CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), CStr(Session("evBrId")), CStr(Session("evJobRole")), StrErrMsg)
            ' Any result other than "-1" is a failure. The first time, arrRtn(1) is shown on the
            ' message page and a flag is set, so the next postback runs ProcBtnUp instead.
            If arrRtn(0) <> "-1" Then
                If ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                    Exit Sub
                End If
                ViewState("IsFromPostBack") = "True"
                StrRtnErrMsg = arrRtn(1)
                FnShowMsgPage("PB", False)
                Exit Sub
            End If
            ' Screen type is handed over once: it is copied into ViewState and the hidden field,
            ' then cleared in Session so a later page does not pick it up.
            If Session("evScrType") <> Nothing And Trim(CStr(Session("evScrType"))) <> "" Then
                ViewState("ScrType") = Trim(CStr(Session("evScrType")))
                Session("evScrType") = ""
                HdnScrType.Value = Trim(CStr(ViewState("ScrType")))
            End If
            ' Entity columns must be loaded before any FnRtnColValue call below reads them.
            GetEntColFrmStorage()
            ProcRefreshSessions()
            btnHidden.Attributes.Add("onclick", "fnOnProcessStart();")
            If Not IsPostBack Then
                If Not IsChildPage Then BtnParent.Visible = False
                BtnClose.Visible = False
                ' When the operation tag starts with "V", the dataset is reloaded from Session
                ' instead of being built fresh.
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                    FnInitDataset()
                    procInitEntVar()
                Else
                    GetDsfldsFrmSession()
                End If
                ProcAsgnEntValues()
                ' The caption XML is built, filled with values, then stored on objOMan and in
                ' ViewState so postbacks can restore it without rebuilding.
                StrXmlCaption = FnXMLforCaption()
                xmlCaption = New System.Xml.XmlDocument
                xmlCaption.LoadXml(StrXmlCaption)
                ProcAsgnValToCaptn(xmlCaption)
                StrXmlCaption = xmlCaption.InnerXml
                objOMan.ScrXmlCaption = StrXmlCaption
                ViewState("StrXmlCaption") = StrXmlCaption
                StrDetXmlSchema = dsFlds.GetXmlSchema()
                objOMan.ScrXmlSchema = StrDetXmlSchema
                ViewState("StrDetXmlSchema") = StrDetXmlSchema
                ' Records an audit entry for the first load of the screen.
                objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")), "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "PageLoad")
                FnFillcombo(CBOTxnType, "TXNTYP")
                FnFillcombo(CBOTxnCyID, "CY")
                Format(TTDValueDt.Text, Global_asax.DateFormat)
                If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then ProcViewPgOpenAction()
                ' BtnTriggered is written by a handler in the previous request and consumed
                ' exactly once here.
                If Not Session("BtnTriggered") Is Nothing Then
                    If Session("BtnTriggered") = "btnGetIt" Then
                        Session.Remove("BtnTriggered")
                        FnGetItAction()
                    ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                        Session.Remove("BtnTriggered")
                        Session.Remove("PrntIDs")
                        strPrntAxn = CStr(Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN"))
                        ' With no stored parent action, Exit Sub also skips the storage writes at
                        ' the end of the method.
                        If strPrntAxn = "" Then
                            Exit Sub
                        End If
                        FnChangeColValues("evOprtnTag", strPrntAxn, False)
                        GetEntColFrmStorage()
                        GetDsfldsFrmSession()
                        ' The page-specific dataset is parked in Session("Dsflds") while the task
                        ' runs and the parent toolbar action is replayed. It is then restored into
                        ' dsFlds, the key is removed, and the fields are refreshed again.
                        Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "Dsflds")
                        FnExecuteTask(False)
                        FnRetriveFromDs()
                        ToolTxt.Value = CStr(Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN"))
                        FnToolbarActions(ToolTxt.Value, True)
                        dsFlds = CType(Session("Dsflds"), DataSet)
                        Session.Remove("Dsflds")
                        FnRetriveFromDs()
                    End If
                End If
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                    If IsChildPage Then
                        BtnParent.Visible = True
                        FnInitDataset()
                        FnRetSessionVar()
                    Else
                        BtnClose.Visible = True
                        ' A toolbar value of "Z" or an empty one is treated as a cancel on a
                        ' top-level page.
                        If ToolTxt.Value = "Z" Or ToolTxt.Value = "" Then ProcCancelAction()
                    End If
                    objRtn = FnPageInitFuncs()
                    ' A result other than "-1" shows the message page and leaves the method,
                    ' skipping the storage writes at the end.
                    If objRtn <> "-1" Then
                        ViewState("IsFromPostBack") = "True"
                        FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                        Exit Sub
                    End If
                    FnRetriveFromDs()
                    ' Prepends the current toolbar code with a "#P|Y:" marker, so "A" and an
                    ' existing value "X" give "A#P|Y:X".
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#P|Y:" & HdnDynTlBrChange.Value
                    ViewState("DefaultOMTask") = ViewState("OMTaskGroup")
                End If
            Else
                ' On postbacks the caption and schema come back from ViewState and are handed to
                ' objOMan again.
                StrDetXmlSchema = CStr(ViewState("StrDetXmlSchema"))
                StrXmlCaption = CStr(ViewState("StrXmlCaption"))
                objOMan.ScrXmlCaption = StrXmlCaption
                objOMan.ScrXmlSchema = StrDetXmlSchema
                GetEntColFrmStorage()
                GetDsfldsFrmSession()
            End If
            ' Entity columns and the dataset are written back on every request that reaches this
            ' point. The early exits above skip these writes.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        Dim strScript As String
        Dim strPageID As String
        Try
            strPageID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not IsPostBack Then
                ' On the first load the parent-action and CALLED keys are cleared so they act only
                ' once.
                If Not Session(strPageID & "PrntTlBarAXN") Is Nothing Then Session.Remove(strPageID & "PrntTlBarAXN")
                If Not Session(strPageID & "CALLED") Is Nothing Then Session.Remove(strPageID & "CALLED")
            End If
            ' The task runs here only if no "ExecuteTask" startup script was registered earlier in
            ' the request.
            If Not IsStartupScriptRegistered("ExecuteTask") Then FnExecuteTask(True)
            If ViewState("OMTaskGroup") <> Nothing Then ProcRegStartOMTask(CStr(ViewState("OMTaskGroup")), False)
            strScript = "<script language=JavaScript>"
            ' Emits the end-of-processing call that pairs with fnOnProcessStart, which is attached
            ' to btnHidden's onclick.
            strScript &= "fnOnProcessEnd();<"
            strScript &= "/script>"
            RegisterStartupScript("OnProcessEnd", strScript)
            ' When txtGetIt matches the acronym hidden field, the lookup runs automatically and
            ' the pending acronym is cleared.
            If txtGetIt.Value <> "" And txtGetIt.Value = HDNQryVUAcronym.Value Then
                Session("ACRONYM") = Nothing
                FnGetIt()
            End If
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnToolHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
        Try
            ' The toolbar code posted from the client is trimmed before it is dispatched.
            FnToolbarActions(ToolTxt.Value.Trim(), False)
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
        Dim objRtn As Object
        Dim strScript As String
        Try
            objRtn = FnUIEventRtnFuncs("btnHidden", "ServerClick")
            ' A result other than "-1" records which event caused it, shows the message page,
            ' reloads the task group from dsFlds and stops. Otherwise the fields are refreshed and
            ' any special script from the OM layer is registered.
            If objRtn <> "-1" Then
                ViewState("IsFromEvent") = "True#btnHidden"
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                FnGetOMTaskGroup(dsFlds)
                Exit Sub
            End If
            FnRetriveFromDs()
            FnAssgnSessValFrmOM()
            If FnRtnColValue("evOMSplValue") <> "" Then
                strScript = FnRtnColValue("evOMSplValue")
                RegisterStartupScript("btnHidden", strScript)
            End If
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnGHUHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
        Try
            ' An error flag of "1" resets both the current and previous toolbar codes to "Z" and
            ' reverts the toolbar. Otherwise the trimmed code is passed to the GHU toolbar
            ' routine.
            If HdnErrMsgvalue.Value = "1" Then
                ToolTxt.Value = "Z"
                PrevToolTxt.Value = "Z"
                FnChangeToPreTBAction()
            Else
                FnGHUToolBarAction(ToolTxt.Value.Trim(), False)
            End If
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub BtnParent_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick
        Try
            ' A pending acronym is moved into txtGetIt and a client script clicks btnGetIt, so the
            ' next postback runs btnGetIt_ServerClick. Without an acronym the page goes up, and
            ' BtnTriggered tells the next Page_Load to replay the parent's toolbar action.
            If Session("ACRONYM") <> Nothing Then
                txtGetIt.Value = CStr(Session("ACRONYM"))
                Session("ACRONYM") = Nothing
                Dim strScript As String = "<script language=javascript>document.getElementById('btnGetIt').click();</script>"
                RegisterStartupScript("getAcronym", strScript)
            Else
                ProcBtnUp()
                Session("BtnTriggered") = "BtnParent"
            End If
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub BtnClose_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick
        Try
            ' Close handling is delegated entirely to ProcBtnClose.
            ProcBtnClose()
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnGetIt_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetIt.ServerClick
        Try
            ' Runs the GetIt lookup with the value currently in txtGetIt.
            FnGetIt()
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

End Class
End Namespace
