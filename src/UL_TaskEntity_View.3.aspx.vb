Imports System.ComponentModel
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Xml
Imports WELNONOFRW
Imports WELNONO.FAS.OM
Imports WELNONO.SAM
Imports TTSelector.UTIL

Namespace WELNONO
    Partial Public Class UL_TaskEntity_View : Inherits System.Web.UI.Page

#Region " Controls "

#End Region
        Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

            Dim strSessionTimeout As String
            Dim strScript As String
            Dim strXmlDoc As XmlDocument

            Try
                ' Session.Timeout is in minutes, so it is turned into milliseconds for the browser
                ' timer. For example, 20 minutes gives 20 * 60 * 1000 = 1,200,000 ms. This is
                ' registered before the login check, so the timer is set even when the user is
                ' sent to the login page.
                strSessionTimeout = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & (Session.Timeout * 60 * 1000) & ")</script>"
                RegisterStartupScript("SessionExp", strSessionTimeout)

                ' The session value is compared as an Object, so a missing evUsrId key also counts
                ' as not logged in.
                If Session("evUsrId") = "" Then  'not login yet so have to go to login page
                    strScript = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                    RegisterStartupScript("Login", strScript)
                    Exit Sub
                End If

                If Not IsPostBack Then
                    FnVerifyChildPage()
                    FnInitScrSessions()
                Else
                    ' Page fields are not kept between requests, so on a postback the child-page
                    ' flag is read back from ViewState.
                    IsChildPage = Me.ViewState("IsChildPage")
                End If

                Dim arrCACheck() As String
                ' UNQID is reset to the current session id on every request, before the menu check
                ' and the audit entry use it.
                Session("UNQID") = Session.SessionID
                arrCACheck = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), _
                                                        FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat) & _
                                                        "  " & Now.TimeOfDay.ToString(), Session("evBrId"), _
                                                        Session("evJobRole"), StrErrMsg)

                ' Only "-1" means the menu is allowed. Any other result is treated as a refusal,
                ' with the message in element 1.
                If arrCACheck(0) <> "-1" Then 'Not authorised 
                    ' A refusal seen again after its message was shown goes up to the parent
                    ' instead of showing the message again.
                    If Me.ViewState("IsFromPostBack") = "True" Then
                        ProcBtnUp()
                        Exit Sub 'No need to handle toolbar from this
                    End If

                    ' The flag is set before the message is shown, so the Deny/Ok postback in
                    ' btnHdnErrMsg_ServerClick goes up to the parent.
                    Me.ViewState("IsFromPostBack") = "True"
                    StrRtnErrMsg = arrCACheck(1)
                    FnShowMsgPage("PB", False)
                    Exit Sub
                End If

                ' evScrType is used once. It is moved into ViewState and cleared from the session,
                ' so later pages do not pick it up.
                If Session("evScrType") <> Nothing And _
                   Trim(Session("evScrType")) <> "" Then
                    Me.ViewState("ScrType") = Trim(Session("evScrType"))
                    Session("evScrType") = ""
                    HdnScrType.Value = Trim(Me.ViewState("ScrType"))
                End If

                GetEntColFrmStorage() 'Retrieve Entity collection from storage
                ProcRefreshSessions()

                ' Events of the task group saved in ViewState are registered again on every
                ' request, after the entity collection has been restored.
                If Me.ViewState("OMTaskGroup") <> Nothing Then
                    ProcRegStartOMTask(Me.ViewState("OMTaskGroup"), False) 'Register events in Task Group
                End If

                If IsPostBack = False Then 'load this part only when the page loads for the 1st time.

#Region "Retrieving ScrXmlCaption and ScrXmlSchema "
                    BtnParent.Visible = False
                    BtnClose.Visible = False
                    ' For an operation tag starting with "V" the dataset comes from the session.
                    ' Any other tag builds a new schema and resets the entity variables.
                    If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                        FnInitDataset()  'Define the schema for the screen dataset
                        procInitEntVar()
                    Else
                        GetDsfldsFrmSession() 'Retrieve DS 4rm session
                    End If

                    ProcAsgnEntValues() 'Assign the values in the collection to the variables which are linked

                    'Binding external captions
                    StrXmlCaption = FnXMLforCaption()
                    strXmlDoc = New XmlDocument
                    strXmlDoc.LoadXml(StrXmlCaption) 'Load a copy of the external caption for internal use

                    ProcAsgnValToCaptn(strXmlDoc) 'Assign the values not from buffer to external captions
                    StrXmlCaption = strXmlDoc.InnerXml 'Get xml value

                    objOMan.ScrXmlCaption = StrXmlCaption 'To Externalise Captions
                    ' Captions and schema are kept in ViewState because postbacks do not rebuild
                    ' them. The postback branch below reads them back.
                    Me.ViewState("StrXmlCaption") = StrXmlCaption

                    'Dataset is loaded from the XML schema generated
                    'Setting the xml for the DS as the XML schema stored in ViewState
                    StrDetXmlSchema = dsFlds.GetXmlSchema
                    objOMan.ScrXmlSchema = StrDetXmlSchema 'for externalising xml schema
                    Me.ViewState("StrDetXmlSchema") = StrDetXmlSchema
#End Region
                    'Audit trail
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), _
                                                     FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "PageLoad")

                    If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                        ProcViewPgOpenAction()
                    End If

                    ' BtnTriggered is set by the Parent and Up actions before the page is
                    ' reloaded, and it is used only on the next first load. It is removed before
                    ' the action runs, so a failure cannot replay it.
                    If Session("BtnTriggered") IsNot Nothing Then
                        If Session("BtnTriggered") = "btnGetIt" Then
                            Session.Remove("BtnTriggered")
                            FnGetItAction()
                        ElseIf Session("BtnTriggered") = "BtnParent" Or _
                               Session("BtnTriggered") = "BtnUp" Then
                            Session.Remove("BtnTriggered")
                            Session.Remove("PrntIDs")
                            ' The parent's saved toolbar action is read here, during Load, because
                            ' PreRender removes that key on the first load.
                            FnChangeColValues("evOprtnTag", Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN"), False)
                            GetEntColFrmStorage()
                            GetDsfldsFrmSession() 'COmmon dataset
                            ' The parent's dataset is copied into the shared Dsflds key before the
                            ' task runs. It is read back after the toolbar change, so the fields
                            ' show the parent's data, and then the key is dropped.
                            Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "Dsflds")
                            FnExecuteTask(False) 'To execute task in parent page
                            FnRetriveFromDs()
                            ToolTxt.Value = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN")
                            FnToolbarActions(ToolTxt.Value, True) 'To change toolbar states
                            dsFlds = Session("Dsflds")
                            Session.Remove("Dsflds")
                            FnRetriveFromDs()
                        End If
                    End If

                    If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                        If IsChildPage Then 'Setting visibility of the Parent/Close toolbar button
                            BtnParent.Visible = True
                            FnInitDataset()
                            FnRetSessionVar()
                        Else
                            BtnClose.Visible = True
                            'For New and Default mode
                            If (ToolTxt.Value = "Z") Or (ToolTxt.Value = "") Then
                                ProcCancelAction()
                            End If
                        End If

                        Dim objReturn As Object = FnPageInitFuncs()
                        ' Any result other than "-1" stops the load and shows a message. The flag
                        ' makes the Deny/Ok answer go up to the parent.
                        If objReturn <> "-1" Then
                            Me.ViewState("IsFromPostBack") = "True"
                            FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                            Exit Sub 'No need to process further
                        End If

                        FnRetriveFromDs()
                        ' The task group as it stands after the first load is kept as the default.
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

                'Buffer DS is not retrieved from view state...it is done from session...
                AsgnEntColintoStorage() 'Assign Entity collection into storage
                AsgnDsfldsintoSession()

            Catch ex As Exception
                FRW.TTErrorHandler.ExceptionManager.Publish(ex)
                Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, _
                                                                     strlang, ex)
                'In web  case we have to redirect to error page 
                Response.Redirect("/Includes/TTErrPage.aspx")
            End Try

        End Sub

        Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
            Dim strScript As String, StrParPgMode As String

            Try
                StrParPgMode = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                ' The parent keys are removed only after Load has used them, so a later reload of
                ' this page does not apply the parent's action again.
                If Not IsPostBack Then
                    If Session(StrParPgMode & "PrntTlBarAXN") IsNot Nothing Then
                        Session.Remove(StrParPgMode & "PrntTlBarAXN")
                    End If

                    If Session(StrParPgMode & "CALLED") IsNot Nothing Then
                        Session.Remove(StrParPgMode & "CALLED")
                    End If

                End If

                'For Execute Task
                If Not IsStartupScriptRegistered("ExecuteTask") Then
                    FnExecuteTask(True)
                End If

                strScript = "<script language=JavaScript>"
                strScript &= "fnOnProcessEnd();<"
                strScript &= "/script>"
                ' fnOnProcessEnd is registered on every request, including postbacks, after the
                ' task script.
                RegisterStartupScript("OnProcessEnd", strScript)

            Catch ex As Exception
                FRW.TTErrorHandler.ExceptionManager.Publish(ex)
                Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, _
                                                                     strlang, ex)
                'In web  case we have to redirect to error page 
                Response.Redirect("/Includes/TTErrPage.aspx")
            End Try

        End Sub

        'Toolbar events, this code for is generic, no need to change this.
        Private Sub btnToolHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick

            Try
                FnToolbarActions(ToolTxt.Value.Trim, False)

            Catch ex As Exception
                FRW.TTErrorHandler.ExceptionManager.Publish(ex)
                Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, _
                                                                     strlang, ex)
                'In web  case we have to redirect to error page 
                Response.Redirect("/Includes/TTErrPage.aspx")
            End Try

        End Sub

        Private Sub btnHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
            Dim StrSplValue As String, objReturn As Object

            Try
                btnHidden.Attributes.Add("onclick", "fnOnProcessStart();")
                objReturn = FnUIEventRtnFuncs("btnHidden", "ServerClick")
                ' Any result other than "-1" shows a message. IsFromEvent uses the form
                ' "flag#controlId", which btnHdnErrMsg_ServerClick splits to restore focus to this
                ' button.
                If objReturn <> "-1" Then
                    'Triggered by Event handlers
                    Me.ViewState("IsFromEvent") = "True#btnHidden"
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                    FnGetOMTaskGroup(dsFlds)
                    Exit Sub 'No need to process further
                Else
                    FnRetriveFromDs()
                    FnAssgnSessValFrmOM()
                    ' The special value is written out as is, so it must already be complete
                    ' script markup.
                    If FnRtnColValue("evOMSplValue") <> "" Then
                        StrSplValue = FnRtnColValue("evOMSplValue")
                        RegisterStartupScript("btnHidden", StrSplValue)
                    End If
                End If

            Catch ex As Exception
                FRW.TTErrorHandler.ExceptionManager.Publish(ex)
                Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, _
                                                                     strlang, ex)
                'In web  case we have to redirect to error page 
                Response.Redirect("/Includes/TTErrPage.aspx")
            End Try
        End Sub

        Private Sub btnGHUHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick

            Try
                ' A value of "1" resets both the current and the previous toolbar action to "Z".
                If HdnErrMsgvalue.Value = "1" Then
                    ToolTxt.Value = "Z"
                    PrevToolTxt.Value = "Z"
                    FnChangeToPreTBAction()
                Else
                    FnGHUToolBarAction(ToolTxt.Value.Trim, False)
                End If

            Catch ex As Exception
                FRW.TTErrorHandler.ExceptionManager.Publish(ex)
                Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, _
                                                                     strlang, ex)
                'In web  case we have to redirect to error page 
                Response.Redirect("/Includes/TTErrPage.aspx")
            End Try

        End Sub

        Private Sub BtnParent_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick

            Try
                ProcBtnUp()
                Session("BtnTriggered") = "BtnParent"

            Catch ex As Exception
                FRW.TTErrorHandler.ExceptionManager.Publish(ex)
                Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, _
                                                                     strlang, ex)
                'In web  case we have to redirect to error page 
                Response.Redirect("/Includes/TTErrPage.aspx")
            End Try
        End Sub

        Private Sub BtnClose_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick

            Try
                ProcBtnClose()

            Catch ex As Exception
                FRW.TTErrorHandler.ExceptionManager.Publish(ex)
                Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, _
                                                                     strlang, ex)
                'In web  case we have to redirect to error page 
                Response.Redirect("/Includes/TTErrPage.aspx")
            End Try

        End Sub

        'For fetching details of Parent screens - "GetIt" is clicked
        Private Sub btnGetIt_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetIt.ServerClick

            Try
                FnGetIt()

            Catch ex As Exception
                FRW.TTErrorHandler.ExceptionManager.Publish(ex)
                Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, _
                                                                     strlang, ex)
                'In web  case we have to redirect to error page 
                Response.Redirect("/Includes/TTErrPage.aspx")
            End Try

        End Sub

        Private Sub btnHdnErrMsg_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
            'On Post Back Error Message Occured
            Dim strMsgValue As String
            Dim strSplit() As String

            Try
                strMsgValue = HdnErrMsgvalue.Value
                ' The override flag is a page field, so it holds only for the toolbar action run
                ' in this request. The operation tag is restored from PreTBAction before that
                ' action runs again.
                If strMsgValue = "Y" Then 'Allow

                    blnAllowOverride = True
                    FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"), False)
                    FnToolbarActions(ToolTxt.Value.Trim, True)
                    ' The hidden value is cleared so a later postback does not repeat the
                    ' override.
                    HdnErrMsgvalue.Value = ""

                Else ' Deny or Ok Button
                    If Me.ViewState("IsFromPostBack") = "True" Then 'From PostBack
                        ProcBtnUp()

                        ' On a child page, BtnUp makes the parent's next first load restore its
                        ' own toolbar action and dataset.
                        If IsChildPage Then
                            Session("BtnTriggered") = "BtnUp"
                        End If
                        Me.ViewState("IsFromPostBack") = "False"
                        Exit Sub 'No need to handle toolbar from this
                    End If

                    If Not IsNothing(Me.ViewState("IsFromEvent")) Then
                        strSplit = Me.ViewState("IsFromEvent").Split("#")
                        Select Case strSplit.Length
                            Case 0
                                Me.ViewState("IsFromEvent") = "False"
                            ' For example, "True#btnHidden" keeps the flag "True" and puts focus
                            ' back on btnHidden.
                            Case 1 'Called from Not Events section
                                Me.ViewState("IsFromEvent") = strSplit(0)
                            Case 2 'Called from Events ,repopulates the focus
                                Me.ViewState("IsFromEvent") = strSplit(0)
                                SetFocus(strSplit(1))
                        End Select
                    End If

                    ' From here on IsFromEvent is "True" only when an event handler set it. Any
                    ' other value means the message came from a toolbar button.
                    If Me.ViewState("IsFromEvent") <> "True" Then 'Called from othe clicking of toolbar button
                        If ToolTxt.Value = "C" Then 'Change
                            ' A process error during Change on a page with a child page keeps the
                            ' current tag and sets the previous action to "M".
                            If FnIsMsgTypeExist(Me.ViewState("StrRtnErrMsg"), UCase("Process")) Then 'process error message
                                If blnHasChildPage Then  'The page has child page
                                    Me.ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                                    Me.ViewState("PreTBAction") = "M"
                                End If
                            End If
                        End If

                        ' Fields are reloaded from the dataset before the tag and the toolbar are
                        ' put back to the previous action.
                        FnRetriveFromDs()
                        FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"), False)
                        ToolTxt.Value = Me.ViewState("PreTBAction")
                        FnRecModifyStatus(True)
                        FnChangeToPreTBAction()

                    Else 'Called from Events
                        ' An event message changes no toolbar state. Only the flag is reset.
                        Me.ViewState("IsFromEvent") = "False"
                        Exit Sub
                    End If
                End If

            Catch ex As Exception
                FRW.TTErrorHandler.ExceptionManager.Publish(ex)
                Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, _
                                                                     strlang, ex)
                'In web  case we have to redirect to error page 
                Response.Redirect("/Includes/TTErrPage.aspx")
            End Try

        End Sub

    End Class
End Namespace
