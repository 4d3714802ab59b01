Imports System.ComponentModel
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports WELNONO.Util
Imports System.Xml
Imports WELNONO.CTLXSD
Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.TTErrorHandler
Imports System.Web
Imports System.Web.Security
Namespace WELNONO
Partial Public Class UL_EODLog_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Serves a web page that checks the signed-in user and menu rights, restores or builds its
    ''' screen state, and, when the toolbar value is "E", loads log rows from a stored-procedure
    ''' call into a selector grid. Page_Load does most of the work. On a first request it builds
    ''' caption XML and the dataset schema and caches them in ViewState; on postbacks it reads them
    ''' back. State passes between requests and pages through Session keys, many prefixed with the
    ''' page ID taken from HdnPageQryStrVal. PreRender clears the one-shot parent keys and runs the
    ''' pending task script, and the two hidden buttons route toolbar and OM events. Every handler
    ''' publishes any exception, stores a message in Session and redirects to a shared error page.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        Try
            InitializeComponent()
        Catch ex As Exception
            ' The exception is published before the redirect because Response.Redirect ends the
            ' response. The message goes into Session so it is still there after the redirect.
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' Session.Timeout is in minutes, so it is turned into milliseconds for setTimeout. For
            ' example, 20 minutes gives 1,200,000 ms, so FnSessionEnded runs once the server
            ' session would have expired.
            Dim scp As String = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & CStr(Session.Timeout * 60 * 1000) & ")</script>"
            Me.RegisterStartupScript("SessionExp", scp)
            'Access And Security START

            If Session("evUsrId") = "" Then
                Dim scp2 As String
                scp2 = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                Me.RegisterStartupScript("Login", scp2)
                Exit Sub
            End If

            ' Page fields do not survive between requests. So the child-page check runs once, and
            ' postbacks restore IsChildPage from ViewState.
            If Not IsPostBack Then
                FnVerifyChildPage()
                FnInitScrSessions()
            Else
                IsChildPage = Me.ViewState("IsChildPage")
            End If
            'Access And Security END
            Session("UNQID") = Session.SessionID
            Dim StrRtnMsg() As String
            ' Element 0 of the result is "-1" when access is allowed. Any other value is a
            ' refusal, and element 1 then holds the message to show.
            StrRtnMsg = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat) & Space(2) & Now.TimeOfDay.ToString(), Session("evBrId"), Session("evJobRole"), StrErrMsg)
            If StrRtnMsg(0) <> "-1" Then
                ' The first refusal shows the message page and sets IsFromPostBack. The next
                ' request that arrives with the flag set goes to ProcBtnUp instead of showing the
                ' message again.
                If Me.ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                    Exit Sub
                End If
                Me.ViewState("IsFromPostBack") = "True"
                StrRtnErrMsg = StrRtnMsg(1)
                FnShowMsgPage("PB", False)
                Exit Sub
            End If
            ' The screen type handed over in Session is used only once. It is copied into
            ' ViewState and the hidden field, then blanked so later pages do not pick it up.
            If Session("evScrType") <> Nothing And Trim(Session("evScrType")) <> "" Then
                Me.ViewState("ScrType") = Trim(Session("evScrType"))
                Session("evScrType") = ""
                HdnScrType.Value = Trim(Me.ViewState("ScrType"))
            End If
            GetEntColFrmStorage()
            ProcRefreshSessions()
            If Me.ViewState("OMTaskGroup") <> Nothing Then
                ProcRegStartOMTask(Me.ViewState("OMTaskGroup"), False)
            End If

            If Not IsPostBack Then
                BtnParent.Visible = False
                BtnClose.Visible = False

                ' Operation tags that start with "V" reuse the field dataset already held in
                ' Session. Any other tag builds a new dataset and new entity variables.
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                    FnInitDataset()
                    procInitEntVar()
                Else
                    GetDsfldsFrmSession()
                End If

                ProcAsgnEntValues()

                ' The caption XML is loaded into a document so ProcAsgnValToCaptn can fill in its
                ' values, then it is turned back into a string. It is cached in ViewState so
                ' postbacks skip this rebuild.
                StrXmlCaption = FnXMLforCaption()
                Dim DocCaptn As XmlDocument
                DocCaptn = New XmlDocument()
                DocCaptn.LoadXml(StrXmlCaption)

                ProcAsgnValToCaptn(DocCaptn)
                StrXmlCaption = DocCaptn.InnerXml

                objOMan.ScrXmlCaption = StrXmlCaption
                Me.ViewState("StrXmlCaption") = StrXmlCaption

                ' The schema of dsFlds is cached the same way and is read back from ViewState on
                ' postbacks.
                StrDetXmlSchema = dsFlds.GetXmlSchema()
                objOMan.ScrXmlSchema = StrDetXmlSchema

                Me.ViewState("StrDetXmlSchema") = StrDetXmlSchema

                objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "PageLoad")
                Call FnFillcombo(CBOExecTime, "FREQ")

                Dim dbldbusnsdt As String = Format(TTDBusnsDt.Text, Global_asax.DateFormat)

                'To set focus for query activity from parent page
                If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    ProcViewPgOpenAction()
                End If

                ' A button name left in Session is handled once and then removed. btnGetIt reruns
                ' the get action. BtnParent and BtnUp restore the parent's operation tag, dataset
                ' and toolbar action, all stored under this page's ID, and replay them.
                If Not Session("BtnTriggered") Is Nothing Then
                    If Session("BtnTriggered") = "btnGetIt" Then
                        Session.Remove("BtnTriggered")
                        FnGetItAction()
                    ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                        Session.Remove("BtnTriggered")
                        Session.Remove("PrntIDs")
                        FnChangeColValues("evOprtnTag", Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN"), False)
                        GetEntColFrmStorage()
                        GetDsfldsFrmSession()
                        ' Session("Dsflds") holds the parent dataset only while the task and
                        ' toolbar action run. It is then copied into dsFlds and removed, and the
                        ' fields are refilled from it.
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

                ' When not in view mode, a child page shows the Parent button and reloads its
                ' session variables. A top-level page shows Close and cancels when the toolbar
                ' value is empty or "Z".
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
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

                    Dim objOMret As Object
                    objOMret = FnPageInitFuncs()
                    ' "-1" means success, as with the menu check. Any other result shows the
                    ' message page for the current operation and ends the load.
                    If objOMret <> "-1" Then
                        Me.ViewState("IsFromPostBack") = "True"
                        FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                        Exit Sub
                    End If
                    FnRetriveFromDs()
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
            ' The entity columns and the dataset are saved back on every request, so the next
            ' postback can restore them.
            Call AsgnEntColintoStorage()
            Call AsgnDsfldsintoSession()

            If ToolTxt.Value = "E" Then
                ds = New DataSet
                ' The procedure text joins the branch, the execution-time text and the business
                ' date with dots. For example, "B1", "T1" and "D1" give
                ' "FAS_sViewEODLog:B1.T1.D1".
                SPName = "FAS_sViewEODLog:" & Me.TXTBrId.Text & "." & Me.CBOExecTime.SelectedItem.Text & "." & Me.TTDBusnsDt.Text
                HdnScrName.Value = ""

                lblHeading.Text = "EOD Log Details"
                HdnPstBck.Value = "N"
                HdnHide.Value = ""
                HdnBtnName.Value = "btnHidden"
                TTSelector1.IsSeletion = 0 '1(Single Select) 2(Multi-Select)
                ' On a postback, a DataSet already held in GrdValue1 is bound as it is, and the
                ' procedure call below is skipped.
                If Me.Page.IsPostBack = True Then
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
                Call ObjWELNONO.FuncInitComp()
                Dim StrXMLRes(2) As String
                ' Element 0 and element 1 of the XML result are turned into a DataSet, and the
                ' DataSet is kept in Session("GrdValue").
                StrXMLRes = ObjWELNONO.FnRtnXMLForTTSel(Session("UNQID"), SPName)
                ds = objTdll.FnXMLToDS(StrXMLRes(0), StrXMLRes(1))
                Session("GrdValue") = ds
                If ds.Tables.Count > 0 Then
                    ' When exactly one row comes back, HdnSelRow is set to "-1" before binding.
                    ' Both branches take the hidden setting from the HDN query-string value.
                    If ds.Tables(0).Rows.Count = 1 Then
                        TTSelector1.Hidden = Request.QueryString("HDN")
                        TTSelector1.DataSource = ds
                        HdnSelRow.Value = "-1"
                        TTSelector1.DataBind()
                    Else
                        TTSelector1.Hidden = Request.QueryString("HDN")
                        TTSelector1.DataSource = ds
                        TTSelector1.DataBind()
                    End If
                    ' HdnErrMsgvalue is "-1" when at least one table came back and "1" when none
                    ' did.
                    HdnErrMsgvalue.Value = "-1"
                Else
                    HdnErrMsgvalue.Value = "1"
                End If
            End If

        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        Dim StrExecute As String, PageID As String
        Try

            ' Position 2 of the hidden query value is the page ID. It prefixes this page's Session
            ' keys.
            PageID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            ' Page_Load has already read these parent keys by this point. Removing them on the
            ' first render stops them from being replayed on later requests.
            If Not IsPostBack Then
                If Not Session(PageID & "PrntTlBarAXN") Is Nothing Then
                    Session.Remove(PageID & "PrntTlBarAXN")
                End If
                If Not Session(PageID & "CALLED") Is Nothing Then
                    Session.Remove(PageID & "CALLED")
                End If
            End If

            ' FnExecuteTask runs here only if the ExecuteTask script has not already been
            ' registered earlier in the request, so the task is not run twice.
            If Not IsStartupScriptRegistered("ExecuteTask") Then
                FnExecuteTask(True)
            End If

            ' fnOnProcessEnd is registered on every render. It pairs with the fnOnProcessStart
            ' handler that btnHidden attaches to its own click.
            StrExecute = "<script language=JavaScript>"
            StrExecute += "fnOnProcessEnd();<"
            StrExecute += "/script>"
            Me.RegisterStartupScript("OnProcessEnd", StrExecute)

        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnToolHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
        Try
            ' The trimmed toolbar code selects the action. The False argument is what separates
            ' this path from the parent-replay path in Page_Load, which passes True.
            Call FnToolbarActions(ToolTxt.Value.Trim, False)
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
        Dim strOnLoad As String
        Dim objOMRet As Object
        Try
            ' The attribute only takes effect in the next rendered page, so later clicks run
            ' fnOnProcessStart.
            btnHidden.Attributes.Add("onclick", "fnOnProcessStart();")
            objOMRet = FnUIEventRtnFuncs("btnHidden", "ServerClick")
            ' A result other than "-1" is recorded in ViewState as coming from btnHidden. The
            ' message page is then shown and the OM task group is worked out again from dsFlds.
            If objOMRet <> "-1" Then
                Me.ViewState("IsFromEvent") = "True#btnHidden"
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                FnGetOMTaskGroup(dsFlds)
                Exit Sub
            End If

            FnRetriveFromDs()
            FnAssgnSessValFrmOM()

            ' A non-empty evOMSplValue is registered as a startup script exactly as given.
            If FnRtnColValue("evOMSplValue") <> "" Then
                strOnLoad = FnRtnColValue("evOMSplValue")
                Page.RegisterStartupScript("btnHidden", strOnLoad)
            End If
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
End Class
End Namespace
