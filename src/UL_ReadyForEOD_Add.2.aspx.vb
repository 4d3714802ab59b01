' Code-behind for a web page that runs a fixed request cycle: Init builds the controls, Load
' checks the login and menu rights, then either sets up the screen on the first request or
' restores it on a postback, and PreRender clears one-time session keys and registers client
' scripts. The button handlers hand their work to helper routines shared with Load. State moves
' between requests through Session keys (some prefixed with the page name from the hidden field's
' second slot), ViewState, the dsFlds dataset and hidden fields. Every handler publishes any
' exception, stores a message in Session("TTErrMsg") and redirects to the common error page.
Imports System.Web.UI

Namespace WELNONO
Partial Public Class UL_ReadyForEOD_Add
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

#End Region

#Region "Local Variable"

#End Region


    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        Try
            InitializeComponent()
        Catch objException As Exception

            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(objException)
            ' Err.Number and Err.Description are filled from the caught exception by the Visual
            ' Basic runtime, so they describe objException.
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, objException)
            Response.Redirect("/Includes/TTErrPage.aspx")

        End Try
    End Sub


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            Dim StrSessionExp As String
            ' Session.Timeout is in minutes, so 20 minutes gives 20 * 60 * 1000 = 1,200,000 ms
            ' before FnSessionEnded runs on the client; each rendered response starts the timer
            ' again.
            StrSessionExp = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & (Session.Timeout * 60 * 1000) & ")</script>"
            RegisterStartupScript("SessionExp", StrSessionExp)

            ' A missing key also passes this test, because Visual Basic treats Nothing as an empty
            ' string here; only the login redirect script is added, and the rest of Load is
            ' skipped.
            If Session("evUsrId") = "" Then
                Dim script As String
                script = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                RegisterStartupScript("Login", script)
                Exit Sub
            End If

            If Not IsPostBack Then
                FnVerifyChildPage()
                FnInitScrSessions()
            Else
                ' Page fields do not survive between requests, so the child-page flag is read back
                ' from ViewState on every postback.
                IsChildPage = CBool(ViewState("IsChildPage"))
            End If

            Session("UNQID") = Session.SessionID
            Dim UnqId As String
            UnqId = CStr(Session("UNQID"))
            ' The rights check receives the page key from slot 1 of the hidden field, plus the
            ' current date, two spaces and the time of day, the branch and the job role.
            Dim rights() As String = objSecurity.FuncisMnuValid(UnqId, CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(System.DateTime.Now.Date, Global_asax.DateFormat) & "  " & System.DateTime.Now.TimeOfDay.ToString, CStr(Session("evBrId")), CStr(Session("evJobRole")), StrErrMsg)
            ' Any first element other than "-1" takes this path: the first pass sets
            ' IsFromPostBack and shows rights(1) as the message, and a later load with the flag
            ' set calls ProcBtnUp instead; both end Load at once.
            If rights(0) <> "-1" Then
                If ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                    Exit Sub
                Else
                    ViewState("IsFromPostBack") = "True"
                    StrRtnErrMsg = rights(1)
                    FnShowMsgPage("PB", False)
                    Exit Sub
                End If
            End If


            ' The screen type is used only once: it is copied to ViewState and the hidden field,
            ' then cleared so other pages do not pick it up. And does not short-circuit, but
            ' CStr(Nothing) gives "", so the Trim is harmless.
            If Session("evScrType") <> Nothing And Trim(CStr(Session("evScrType"))) <> "" Then
                ViewState("ScrType") = Trim(CStr(Session("evScrType")))
                Session("evScrType") = ""
                HdnScrType.Value = Trim(CStr(ViewState("ScrType")))
            End If
            GetEntColFrmStorage()
            ProcRefreshSessions()
            If ViewState("OMTaskGroup") <> Nothing Then
                ProcRegStartOMTask(CStr(ViewState("OMTaskGroup")), False)
            End If

            If Not IsPostBack Then
                BtnParent.Visible = False
                BtnClose.Visible = False
                'If child Initialize Dataset
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                    FnInitDataset()
                    procInitEntVar()
                Else
                    GetDsfldsFrmSession()
                End If
                ProcAsgnEntValues()
                StrXmlCaption = FnXMLforCaption()
                Dim XmlDoc As New Xml.XmlDocument()
                ' The caption XML is parsed so ProcAsgnValToCaptn can fill values into it, then
                ' serialized again.
                XmlDoc.LoadXml(StrXmlCaption)
                ProcAsgnValToCaptn(XmlDoc)
                StrXmlCaption = XmlDoc.InnerXml()
                objOMan.ScrXmlCaption = StrXmlCaption
                ' Caption and schema are kept in ViewState so postbacks (the Else branch below)
                ' can restore objOMan without building them again.
                ViewState("StrXmlCaption") = StrXmlCaption
                StrDetXmlSchema = dsFlds.GetXmlSchema()

                objOMan.ScrXmlSchema = StrDetXmlSchema
                ViewState("StrDetXmlSchema") = StrDetXmlSchema
                objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")), "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Date.Now.Date, Global_asax.DateFormat), "PageLoad")

                FnFillcombo(CBOFreq, "FREQ")

                If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    ProcViewPgOpenAction()
                End If


                ' BtnTriggered is set by an earlier request (for example by the BtnParent handler)
                ' and removed here, so it acts only once.
                If Not Session("BtnTriggered") Is Nothing Then
                    If CStr(Session("BtnTriggered")) = "btnGetIt" Then
                        Session.Remove("BtnTriggered")
                        FnGetItAction()
                    ElseIf CStr(Session("BtnTriggered")) = "BtnParent" Or CStr(Session("BtnTriggered")) = "BtnUp" Then
                        Session.Remove("BtnTriggered")
                        Session.Remove("PrntIDs")
                        Dim ParentTageValue As String = CStr(Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN"))
                        ' An empty parent toolbar action ends Load here, which also skips saving
                        ' the state at the end of Load.
                        If ParentTageValue = "" Then
                            Exit Sub
                        Else
                            FnChangeColValues("evOprtnTag", ParentTageValue, False)
                            GetEntColFrmStorage()

                            GetDsfldsFrmSession()
                            ' The page-prefixed dataset is copied into the shared "Dsflds" key for
                            ' FnExecuteTask and the toolbar replay.
                            Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "Dsflds")

                            FnExecuteTask(False)
                            FnRetriveFromDs()
                            ToolTxt.Value = CStr(Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN"))
                            FnToolbarActions(ToolTxt.Value, True)
                            ' dsFlds is reloaded from Session after the toolbar replay, so the
                            ' dataset stored before the replay wins, and the temporary key is then
                            ' removed.
                            dsFlds = CType(Session("Dsflds"), Data.DataSet)
                            Session.Remove("Dsflds")
                            FnRetriveFromDs()
                        End If
                    End If
                End If
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                    If IsChildPage Then
                        BtnParent.Visible = True
                        FnInitDataset()
                        FnRetSessionVar()
                    Else
                        BtnClose.Visible = True
                        ' A toolbar value of "Z" or an empty one triggers the cancel action on a
                        ' top-level page.
                        If ToolTxt.Value = "Z" Or ToolTxt.Value = "" Then
                            ProcCancelAction()
                        End If
                    End If

                    Dim IntPgInitFuncs As Object
                    IntPgInitFuncs = FnPageInitFuncs()

                    ' The result is an Object compared late-bound with "-1"; any other value sends
                    ' the screen to the message page and ends Load.
                    If IntPgInitFuncs <> "-1" Then
                        'Code For Reversing the screen back to Previous State
                        ViewState("IsFromPostBack") = "True"
                        FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                        Exit Sub
                    End If

                    FnRetriveFromDs()
                    ' The current toolbar value and "#" are put in front of the earlier content,
                    ' so "A" and "X" give "A#X".
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                    ViewState("DefaultOMTask") = ViewState("OMTaskGroup")



                End If
            Else

                StrDetXmlSchema = CStr(ViewState("StrDetXmlSchema"))
                StrXmlCaption = CStr(ViewState("StrXmlCaption"))
                objOMan.ScrXmlCaption = StrXmlCaption
                objOMan.ScrXmlSchema = StrDetXmlSchema
                GetEntColFrmStorage()
                GetDsfldsFrmSession()
            End If
            ' These two calls save the state only when Load reaches its end; each Exit Sub above
            ' skips them.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()


        Catch objException As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(objException)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, objException)
            Response.Redirect("/Includes/TTErrPage.aspx")

        End Try

    End Sub

    Private Sub Page_PreRender(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
        Try
            Dim ChildPageName, StrInitScript As String
            ChildPageName = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            If Not Me.IsPostBack Then
                ' Load has already read these page-prefixed keys in this same request, so they are
                ' removed on the first request and do not leak into a later page load.
                If Not Session(ChildPageName & "PrntTlBarAXN") Is Nothing Then
                    Session.Remove(ChildPageName & "PrntTlBarAXN")
                End If
                If Not Session(ChildPageName & "CALLED") Is Nothing Then
                    Session.Remove(ChildPageName & "CALLED")
                End If
            End If

            ' FnExecuteTask runs here only if no script was registered under the "ExecuteTask" key
            ' earlier in the request.
            If Not IsStartupScriptRegistered("ExecuteTask") Then
                FnExecuteTask(True)
            End If

            StrInitScript = "<script language=JavaScript>"
            ' The pieces join into a complete script element that calls fnOnProcessEnd once the
            ' page has loaded.
            StrInitScript = StrInitScript & "fnOnProcessEnd();<"
            StrInitScript = StrInitScript & "/script>"
            RegisterStartupScript("OnProcessEnd", StrInitScript)

        Catch objException As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(objException)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, objException)
            Response.Redirect("/Includes/TTErrPage.aspx")


        End Try
    End Sub

    Private Sub btnToolHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
        Try
            ' The toolbar code comes from the hidden field, trimmed; False is the same flag Load
            ' passes as True when it replays a parent action.
            FnToolbarActions(ToolTxt.Value.Trim(), False)
        Catch objException As Exception

            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(objException)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, objException)
            Response.Redirect("/Includes/TTErrPage.aspx")


        End Try

    End Sub

    Private Sub btnHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick

        Try
            ' The attribute is written into the next rendered page, so the client calls
            ' fnOnProcessStart on later clicks of this button.
            btnHidden.Attributes.Add("onclick", "fnOnProcessStart();")
            Dim RetVal As Object
            RetVal = FnUIEventRtnFuncs("btnHidden", "ServerClick")

            ' A result other than "-1" marks the event source as "True#btnHidden" in ViewState
            ' before the message page is shown.
            If RetVal <> "-1" Then
                ViewState("IsFromEvent") = "True" + "#" + "btnHidden"
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                FnGetOMTaskGroup(dsFlds)
                Exit Sub
            Else

                FnRetriveFromDs()
                FnAssgnSessValFrmOM()
                ' A non-empty evOMSplValue is registered unchanged as a startup script.
                If FnRtnColValue("evOMSplValue") <> "" Then
                    Dim StrScr As String = FnRtnColValue("evOMSplValue")
                    RegisterStartupScript("btnHidden", StrScr)
                End If
            End If

        Catch objException As Exception

            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(objException)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, objException)
            Response.Redirect("/Includes/TTErrPage.aspx")


        End Try
    End Sub

    Private Sub btnGHUHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
        Try
            ' An error value of "1" sets both toolbar fields to "Z" and returns to the previous
            ' toolbar state without running the action.
            If HdnErrMsgvalue.Value = "1" Then
                ToolTxt.Value = "Z"
                PrevToolTxt.Value = "Z"
                FnChangeToPreTBAction()
                Exit Sub
            End If
            FnGHUToolBarAction(ToolTxt.Value.Trim, False)
        Catch objException As Exception

            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(objException)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, objException)
            Response.Redirect("/Includes/TTErrPage.aspx")


        End Try

    End Sub

    Private Sub BtnParent_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick
        Try

            ProcBtnUp()
            ' The flag is set after ProcBtnUp and is handled by the next first-request Load, which
            ' replays the parent toolbar action.
            Session("BtnTriggered") = "BtnParent"
        Catch objException As Exception

            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(objException)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, objException)
            Response.Redirect("/Includes/TTErrPage.aspx")


        End Try
    End Sub

    Private Sub BtnClose_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick
        Try

            ProcBtnClose()
        Catch objException As Exception

            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(objException)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, objException)
            Response.Redirect("/Includes/TTErrPage.aspx")


        End Try
    End Sub

    Private Sub btnGetIt_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetIt.ServerClick
        Try
            ' The "btnGetIt" value of BtnTriggered is handled by Load, which then calls
            ' FnGetItAction.
            FnGetIt()
        Catch objException As Exception

            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(objException)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, objException)
            Response.Redirect("/Includes/TTErrPage.aspx")


        End Try
    End Sub
End Class

End Namespace
