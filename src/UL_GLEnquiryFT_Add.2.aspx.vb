' Runs a data-entry screen. On every request it checks for a logged-in user and menu access, then
' restores field columns, the dataset, captions and the schema from session and view state. On the
' first load it builds captions, fills the date combo and replays any toolbar action a parent page
' left behind. Postbacks from hidden buttons go to toolbar, task, navigation and error-message
' handlers, which re-read field values through FnRetriveFromDs. Page_Load writes entity columns
' and the dataset back to storage at its end, but its early returns skip that write. Every handler
' sends errors to the shared error page.
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Math
Imports System
Imports System.IO.StringWriter
Imports WELNONO.clsUIFunctions
Imports System.Web
Imports WELNONOFRW.FRW.TTErrorHandler

Imports System.Xml
Namespace WELNONO
Partial Public Class UL_GLEnquiryFT_Add
    Inherits System.Web.UI.Page

    ' OM declaration


#Region "Eventss"
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Dim ds As New Data.DataSet
            ' Grid contents saved in Session("GrdValue") are reattached on postback only when
            ' Session("flg") is 3; only the DataSource is set here, with no DataBind call.
            If Page.IsPostBack = True And Session("flg") = 3 Then
                If Not Session("GrdValue") Is Nothing Then
                    ds = Session("GrdValue")
                    TTSFieldDtls.DataSource = ds
                End If
            End If
            ' Session.Timeout is in minutes and setTimeout takes milliseconds, so a 20 minute
            ' timeout gives 20 * 60 * 1000 = 1,200,000.
            Dim strTimeout As String = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & Session.Timeout * 60 * 1000 & ")</script>"

            RegisterStartupScript("SessionExp", strTimeout)
            ' With no user id in session, the client is sent to the login page and the rest of the
            ' load, including the storage write at the end, is skipped.
            If Session("evUsrId") = "" Then
                Dim StrConfirm As String = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                RegisterStartupScript("Login", StrConfirm)
                Return
            End If
            ' IsChildPage is worked out only on the first request and kept in ViewState, because
            ' page fields do not survive between requests.
            If Not IsPostBack Then
                FnVerifyChildPage()
                FnInitScrSessions()
            Else
                Me.IsChildPage = ViewState("IsChildPage")
            End If
            Session("UNQID") = Session.SessionID
            ' The session ID becomes the unique id passed to the menu check. A first element other
            ' than "-1" means access is refused, and the second element carries the message to
            ' show.
            Dim StrIsValid() As String = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, Session("evBrId"), Session("evJobRole"), StrErrMsg)
            ' On the first refusal, the message is shown and IsFromPostBack is set. When
            ' btnHdnErrMsg later sees that flag, it goes up a level instead of restoring the
            ' screen.
            If Not StrIsValid(0) = "-1" Then
                If Me.ViewState("IsFromPostBack") = "True" Then
                    Call ProcBtnUp()
                Else
                    Me.ViewState("IsFromPostBack") = "True"
                    Me.StrRtnErrMsg = StrIsValid(1)
                    FnShowMsgPage("PB", False) 'Message coming from the backend is invalid.I.e no message text
                End If

                ' Leaving here skips AsgnEntColintoStorage and AsgnDsfldsintoSession, so nothing
                ' from this request is saved.
                Exit Sub
            End If
            ' The screen type is read from session only once: it is copied into ViewState and
            ' HdnScrType, and the session value is cleared so later pages do not reuse it.
            If Session("evScrType") <> Nothing And Trim(Session("evScrType")) <> "" Then
                Me.ViewState("ScrType") = Trim(Session("evScrType"))
                Session("evScrType") = ""
                HdnScrType.Value = Trim(Me.ViewState("ScrType"))
            End If
            'DB field array to store column values 
            GetEntColFrmStorage()
            ' For getting Parent key values from the session variables.
            Call ProcRefreshSessions()
            ' A stored task group is registered again on every request, because ViewState keeps it
            ' across postbacks.
            If Me.ViewState("OMTaskGroup") <> Nothing Then
                Call ProcRegStartOMTask(Me.ViewState("OMTaskGroup"), False)
            End If
            If Not IsPostBack Then
                BtnParent.Visible = False 'False in Main page Load.
                BtnClose.Visible = False 'False in Main page Load.
                ' An operation tag starting with "V" means view mode. The dataset is then taken
                ' from session instead of being initialised fresh.
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                    FnInitDataset()
                    Call procInitEntVar()
                Else
                    Call GetDsfldsFrmSession()
                End If
                ProcAsgnEntValues()
                ' Captions must be built before controls are loaded. The XML is parsed, filled in
                ' by ProcAsgnValToCaptn, and its updated InnerXml is kept.
                StrXmlCaption = FnXMLforCaption() 'To get Caption Xml before loading the data into controls
                Dim xmlDocCaptn As New XmlDocument
                xmlDocCaptn.LoadXml(StrXmlCaption)
                ProcAsgnValToCaptn(xmlDocCaptn) 'This sub routine is used to assign values to TTTextbox && TTDatagrid Column Caption before page loading
                StrXmlCaption = xmlDocCaptn.InnerXml
                objOMan.ScrXmlCaption = StrXmlCaption
                ' Caption XML and schema are saved in ViewState because the postback branch below
                ' reloads them from there instead of rebuilding them.
                ViewState("StrXmlCaption") = StrXmlCaption
                'To get Xml Schema before loading the data into Datagrid
                StrDetXmlSchema = dsFlds.GetXmlSchema
                objOMan.ScrXmlSchema = StrDetXmlSchema
                ViewState("StrDetXmlSchema") = StrDetXmlSchema
                ' AuditTrail Code start
                objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "PageLoad")
                ' AuditTrail Code end
                Call FnFillcombo(CBOCboDate, "GLRep")
                Format(TTDBusnsDt.Text, Global_asax.DateFormat)
                Format(TTDFromDate.Text, Global_asax.DateFormat)
                Format(TTDToDate.Text, Global_asax.DateFormat)


                ' Turning on AutoPostBack makes a date selection post back and run
                ' CBOCboDate_SelectedIndexChanged.
                CBOCboDate.AutoPostBack = True

                If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    ProcViewPgOpenAction()
                End If
                ' BtnTriggered is set in session by BtnParent_ServerClick, or by btnHdnErrMsg on a
                ' child page. It is removed here, so it acts only once.
                If Not Session("BtnTriggered") Is Nothing Then 'Toolbar Action via Parent Key Press
                    If (Session("BtnTriggered") = "btnGetIt") Then
                        Session.Remove("BtnTriggered")
                        FnGetItAction()
                    ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                        Session.Remove("BtnTriggered")
                        Session.Remove("PrntIDs")
                        'TBAction should be re-executed to page which is triggered
                        Dim StrPrntPageBarAXN As String = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN")
                        If Not StrPrntPageBarAXN = "" Then
                            Call FnChangeColValues("evOprtnTag", StrPrntPageBarAXN, False)
                            Call GetEntColFrmStorage()
                            Call GetDsfldsFrmSession()
                            ' The parent's dataset is parked in Session("Dsflds") while the task
                            ' and toolbar action replay. It is then moved back into dsFlds and the
                            ' temporary key is removed.
                            Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "Dsflds")
                            Call FnExecuteTask(False)
                            FnRetriveFromDs()
                            ToolTxt.Value = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN")
                            FnToolbarActions(ToolTxt.Value, True)
                            dsFlds = Session("Dsflds")
                            Session.Remove("Dsflds")
                            FnRetriveFromDs()
                        Else
                            ' Returning here also skips the storage write at the end of Page_Load.
                            Exit Sub ' If the parent action is set to null then return without processing
                        End If

                    End If
                End If
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                    If Me.IsChildPage Then 'Check the page is child or single if child page then make the visible of Parent or Close button
                        BtnParent.Visible = True
                        Call FnInitDataset()
                        Call FnRetSessionVar()
                    Else
                        BtnClose.Visible = True
                        ' "Z" is the reset toolbar value set in btnGHUHidden_ServerClick. A
                        ' standalone page with "Z" or no action runs the cancel action on first
                        ' load.
                        If ToolTxt.Value = "Z" Or ToolTxt.Value = "" Then
                            Call ProcCancelAction()
                        End If
                    End If
                    'Function for page functions that are set before the page is loading
                    Dim objPage As Object = Nothing
                    objPage = FnPageInitFuncs()
                    ' FnPageInitFuncs returns "-1" when the setup steps pass. Any other result
                    ' shows a message and stops the load. IsFromPostBack = "True" makes the
                    ' error-message button go up a level afterwards.
                    If Not objPage = "-1" Then
                        Me.ViewState("IsFromPostBack") = "True"
                        FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False) 'Show only if customized process fails
                        Return
                    Else
                        FnRetriveFromDs()
                        ' The current toolbar action is prepended to the hidden field, with "#" as
                        ' the separator.
                        HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                        ' The task group in effect after a clean first load is kept as the
                        ' default.
                        Me.ViewState("DefaultOMTask") = Me.ViewState("OMTaskGroup")
                    End If
                End If

            Else
                'postbacks
                StrDetXmlSchema = ViewState("StrDetXmlSchema")
                StrXmlCaption = ViewState("StrXmlCaption")
                objOMan.ScrXmlCaption = StrXmlCaption
                objOMan.ScrXmlSchema = StrDetXmlSchema
                Call GetEntColFrmStorage()
                Call GetDsfldsFrmSession()
            End If
            'Assigning entity column values into the Storage.
            Call AsgnEntColintoStorage()
            Call AsgnDsfldsintoSession()
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        Try
            Dim StrOnload As String, StrPageQrystrpart As String
            StrPageQrystrpart = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not IsPostBack Then
                'Deleting session variables added of child pages
                If Not Session(StrPageQrystrpart & "PrntTlBarAXN") Is Nothing Then
                    Session.Remove(StrPageQrystrpart & "PrntTlBarAXN")
                End If
                If Not Session(StrPageQrystrpart & "CALLED") Is Nothing Then
                    Session.Remove(StrPageQrystrpart & "CALLED")
                End If
            End If
            ' A task runs here only if nothing registered an "ExecuteTask" script earlier in the
            ' request, which stops it from running twice.
            If Not IsStartupScriptRegistered("ExecuteTask") Then
                FnExecuteTask(True)
            End If
            StrOnload = "<script language=JavaScript>"
            StrOnload = StrOnload & "fnOnProcessEnd();<"
            StrOnload = StrOnload & "/script>"
            ' fnOnProcessEnd is registered on every response to close the client-side processing
            ' state.
            RegisterStartupScript("OnProcessEnd", StrOnload)
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "Page Events"
    Private Sub btnToolHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
        Try
            ' The toolbar action code travels in the hidden ToolTxt field and is trimmed before
            ' dispatch.
            Call FnToolbarActions(ToolTxt.Value.Trim, False)
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
        Try
            Dim ObjFuncReturns As Object
            ' The onclick attribute is added on the server, so it takes effect only in the markup
            ' rendered by this response.
            btnHidden.Attributes.Add("onclick", "fnOnProcessStart();")
            ' "-1" means the custom event functions passed. Otherwise the message is shown and
            ' IsFromEvent is set to "True#btnHidden", which btnHdnErrMsg later splits to restore
            ' focus.
            ObjFuncReturns = FnUIEventRtnFuncs("btnHidden", "ServerClick")
            If Not ObjFuncReturns = "-1" Then
                Me.ViewState("IsFromEvent") = "True#" + "btnHidden"
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Call FnGetOMTaskGroup(dsFlds)
                Exit Sub
            End If
            Call FnRetriveFromDs()
            Call FnAssgnSessValFrmOM()
            ' A special value from the OM layer is registered as a startup script exactly as
            ' returned.
            If FnRtnColValue("evOMSplValue") <> "" Then 'ReturningOM Special Value
                Dim StrOMOnLoad As String
                StrOMOnLoad = FnRtnColValue("evOMSplValue")
                RegisterStartupScript("btnHidden", StrOMOnLoad)
            End If
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnGHUHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
        Try
            ' A value of "1" resets both the current and previous toolbar tags to "Z" before
            ' returning to the previous action.
            If HdnErrMsgvalue.Value = "1" Then
                'Reset Toolbar Action Tag
                ToolTxt.Value = "Z"
                PrevToolTxt.Value = "Z"
                FnChangeToPreTBAction()
            Else
                Call FnGHUToolBarAction(ToolTxt.Value.Trim, False)
            End If

        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub BtnParent_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick
        Try
            Call ProcBtnUp()
            ' The flag is set after ProcBtnUp and read by the next non-postback Page_Load.
            Session("BtnTriggered") = "BtnParent"
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub BtnClose_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick
        Try
            Call ProcBtnClose()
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

    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        Try
            Dim strAllow As String, StrTmp As String() 'Stores modify after save response
            strAllow = HdnErrMsgvalue.Value 'Getting whether save is to be over-ridden
            ' "Y" means the user chose to override the save check. The operation tag goes back to
            ' the previous action and that toolbar action runs again with the override flag set.
            If strAllow = "Y" Then
                blnAllowOverride = True
                Call FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"), False)
                FnToolbarActions(ToolTxt.Value.Trim(), True)
                HdnErrMsgvalue.Value = ""
                Exit Sub
            ElseIf Me.ViewState("IsFromPostBack") = "True" Then
                ProcBtnUp()
                If Me.IsChildPage Then
                    Session("BtnTriggered") = "BtnUp"
                End If
                Me.ViewState("IsFromPostBack") = "False"
                Exit Sub
            ElseIf Not IsNothing(Me.ViewState("IsFromEvent")) Then
                ' "True#CBOCboDate" splits into two parts, so IsFromEvent becomes "True" and focus
                ' returns to CBOCboDate. A plain "True" gives one part and stays unchanged.
                StrTmp = Me.ViewState("IsFromEvent").Split("#")
                Select Case StrTmp.Length
                    Case 0
                        Me.ViewState("IsFromEvent") = "False"
                    Case 1
                        Me.ViewState("IsFromEvent") = StrTmp(0)
                    Case 2
                        Me.ViewState("IsFromEvent") = StrTmp(0)
                        SetFocus(StrTmp(1))
                End Select
            End If
            ' A message from an event only clears the flag. Any other message restores the screen
            ' to the previous toolbar action.
            If Not Me.ViewState("IsFromEvent") = "True" Then
                ' After a "C" action that returned a Process-type message, a page with child pages
                ' records its operation tag and forces the previous action to "M". This lets the
                ' record appear in the same fields.
                If ToolTxt.Value = "C" Then
                    If FnIsMsgTypeExist(Me.ViewState("StrRtnErrMsg"), UCase("Process")) Then
                        If blnHasChildPage Then
                            Me.ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                            Me.ViewState("PreTBAction") = "M" ' Here it consider as merge as we are display record in same fields
                        End If
                    End If
                End If
                Call FnRetriveFromDs()
                Call FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"), False)
                ToolTxt.Value = Me.ViewState("PreTBAction")
                ' The record is marked as modified before switching back to the previous toolbar
                ' action.
                Call FnRecModifyStatus(True)
                FnChangeToPreTBAction()
            Else
                Me.ViewState("IsFromEvent") = "False"
            End If
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        Try
            ' All page-level references are released at the end of each request. Anything needed
            ' by the next request must already be in session or ViewState.
            ActionTag = Nothing
            objErr = Nothing
            objTdll = Nothing
            objUIFunctions = Nothing
            StrSeperator = Nothing
            strlang = Nothing
            dsXML = Nothing
            StrErrMsg = Nothing
            blnAllowOverride = Nothing
            StrRtnErrMsg = Nothing
            StrXmlCaption = Nothing
            StrDetXmlSchema = Nothing
            dsFlds = Nothing
            objAudTrl = Nothing
            objSecurity = Nothing
            ObjWELNONO = Nothing
            objXmlMsg = Nothing
            ObjOmMgr = Nothing
            ColnEntVar = Nothing
            objOMan = Nothing
            IsChildPage = Nothing
            blnHasChildPage = Nothing
            StrOpenPageName = Nothing
            StrAddPageName = Nothing
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region



    Private Sub CBOCboDate_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBOCboDate.SelectedIndexChanged
        Try
            Dim ObjFuncReturns As Object
            CBOCboDate.Attributes.Add("OnSelectedIndexChanged", "fnOnProcessStart();")
            ' This follows the btnHidden pattern: any result other than "-1" shows a message and
            ' tags the event, while "-1" refreshes fields and values from the OM layer.
            ObjFuncReturns = FnUIEventRtnFuncs("CBOCboDate", "SelectedIndexChanged")
            If Not ObjFuncReturns = "-1" Then
                Me.ViewState("IsFromEvent") = "True#" + "CBOCboDate"
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Call FnGetOMTaskGroup(dsFlds)
                Exit Sub
            End If
            Call FnRetriveFromDs()
            Call FnAssgnSessValFrmOM()
            If FnRtnColValue("evOMSplValue") <> "" Then 'ReturningOM Special Value
                Dim StrOMOnLoad As String
                StrOMOnLoad = FnRtnColValue("evOMSplValue")
                RegisterStartupScript("CBOCboDate", StrOMOnLoad)
            End If
            ' Focus goes back to the combo after the postback it caused.
            SetFocus("CBOCboDate")
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
End Class
End Namespace
