Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Math
Imports System.Web.HttpServerUtility
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Xsl
Imports System.Web.Util

Imports WELNONOFRW
Imports WELNONOFRW.FRW

Namespace WELNONO
Partial Public Class UL_BrTaskPrmLink_Add
    Inherits System.Web.UI.Page

#Region "Page Level Variables"


#End Region

#Region "Page Events"

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '---------Object Initialisation for Security----------------------
        Dim usrvalid As String()
        Dim StrJavaLogin As String

        Try

            ' Session.Timeout is in minutes and setTimeout needs milliseconds. For example, 20
            ' minutes gives 20 * 60 * 1000 = 1,200,000. This is registered before the login check,
            ' so the expiry script is always emitted.
            StrJavaLogin = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & CStr(Session.Timeout * 60 * 1000) & ")</script>"
            Page.RegisterStartupScript("SessionExp", StrJavaLogin)
            ' With no user id, only the login redirect script is registered and nothing else in
            ' Page_Load runs.
            If Session("evUsrId") = "" Then
                StrJavaLogin = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                Page.RegisterStartupScript("Login", StrJavaLogin)
                Exit Sub
            End If

            If Not IsPostBack Then    'flag initialisations 
                FnVerifyChildPage()
                FnInitScrSessions()
            Else
                ' Page-level fields do not survive between requests, so the child-page flag is
                ' read back from ViewState on every postback.
                IsChildPage = ViewState("IsChildPage")
            End If

            ' UNQID must be set before the security and audit calls below, which both take it.
            Session("UNQID") = Session.SessionID
            '------------------------------------------------------------
            '   Page authentication start here
            '------------------------------------------------------------

            usrvalid = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now().Date, Global_asax.DateFormat) & "  " & Now().TimeOfDay.ToString, Session("evBrId"), Session("evJobRole"), StrErrMsg)

            ' "-1" means the menu is valid for this user. Otherwise usrvalid(1) holds the message.
            ' The first violation shows it and sets IsFromPostBack; a violation on a later request
            ' just goes up a level.
            If usrvalid(0) <> "-1" Then
                '----------------------Security Violation----------------------------------------------------------

                If ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                Else
                    ViewState("IsFromPostBack") = "True"
                    StrRtnErrMsg = usrvalid(1)
                    FnShowMsgPage("PB", False)
                End If

            Else

                '------------------------------------------------------------
                '   Page authentication ends here
                '------------------------------------------------------------

                'To Get ScrType Value from Session Object
                If Session("evScrType") <> Nothing And Not Trim(Session("evScrType")) = "" Then
                    ' Screen type is handed over through Session once and cleared, so only the
                    ' first page to read it gets it. ViewState and the hidden field keep it for
                    ' later postbacks.
                    ViewState("ScrType") = Trim(Session("evScrType"))
                    Session("evScrType") = ""
                    'Storing viewstate in hidden variable
                    HdnScrType.Value = Trim(ViewState("ScrType"))
                End If


                '-----------------------------------------------------------------------
                '   Entry Level Rtns Begin
                '-----------------------------------------------------------------------
                GetEntColFrmStorage()
                '-----------------------------------------------------------------------
                '   Entry Level Rtns End
                '-----------------------------------------------------------------------


                ProcRefreshSessions()


                'It will register the OMTaskGroup.
                '******************************************************
                If ViewState("OMTaskGroup") <> Nothing Then
                    ProcRegStartOMTask(ViewState("OMTaskGroup"), False)
                End If
                '******************************************************


                If Not IsPostBack Then

                    'Visibility for Parent,Close,GetIt Button
                    BtnParent.Visible = False
                    BtnClose.Visible = False

                    ' An operation tag starting with "V" means view mode. The dataset then comes
                    ' from Session instead of being initialised.
                    If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                        'Condition for checking whether the user has clicked 'View'
                        'Get the DsFlds from Session Object to PageLevel Var
                        GetDsfldsFrmSession()

                    Else  'case when the user has clicked New, if not called from Parent Screen

                        '1. Initialize Dsflds
                        FnInitDataset()

                        '2. Initialize PageLevelVariables
                        procInitEntVar()

                        '------------------------

                    End If

                    '1. Assign Values(Entry,Output) to the Coll Objects

                    ProcAsgnEntValues()
                    '2. Replace the Script CallerValue of the caption from the returned string.

                    StrXmlCaption = FnXMLforCaption()

                    Dim DocCap As New XmlDocument
                    ' With no resolver, external entities and DTDs referenced in the caption XML
                    ' are not fetched while it loads.
                    DocCap.XmlResolver = Nothing

                    DocCap.LoadXml(StrXmlCaption)

                    ProcAsgnValToCaptn(DocCap)

                    StrXmlCaption = DocCap.InnerXml

                    objOMan.ScrXmlCaption = StrXmlCaption
                    ' Caption and schema are kept in ViewState so postbacks restore them without
                    ' rebuilding.
                    ViewState("StrXmlCaption") = StrXmlCaption

                    StrDetXmlSchema = dsFlds.GetXmlSchema()
                    objOMan.ScrXmlSchema = StrDetXmlSchema
                    ViewState("StrDetXmlSchema") = StrDetXmlSchema

                    'Calling Audit Trial Method for Logging Page Load
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now().Date, Global_asax.DateFormat), "PageLoad")


                    FnFillcombo(CBOExecTime, "FREQ")


                    'Calling the procedure to format the screen if the user selected the view mode
                    If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                        ProcViewPgOpenAction()
                    End If

                    '-------------------------------------------------------
                    'Code added for the Getit action.
                    'Need to check whether the btnGetIt is pressed.
                    'If button pressed then will call the Getit() actin and the btnClick is removed
                    If Not (Session("BtnTriggered") Is Nothing) Then
                        ' BtnTriggered is set on the page we navigated away from and is consumed
                        ' once here. Removing it stops a later fresh load from repeating the GetIt
                        ' or parent action.
                        If Session("BtnTriggered") = "btnGetIt" Then
                            Session.Remove("BtnTriggered")
                            FnGetItAction()
                        ElseIf (Session("BtnTriggered") = "BtnParent") Or (Session("BtnTriggered") = "BtnUp") Then
                            Session.Remove("BtnTriggered")
                            Session.Remove("PrntIDs")
                            ' Session keys are prefixed with the full menu id, so each screen
                            ' keeps its own saved toolbar action and dataset. The stored parent
                            ' action is read here during Load, before PreRender clears it for this
                            ' menu.
                            FnChangeColValues("evOprtnTag", Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN"), False)
                            GetEntColFrmStorage()
                            GetDsfldsFrmSession()
                            ' The saved dataset is parked in Session("Dsflds") so the task and the
                            ' toolbar action run against it. It is then copied back into dsFlds
                            ' and removed, so the screen is refreshed twice: once after the task
                            ' and once from the restored copy.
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
                    'Code added for the Getit and BtnParent action.
                    '------------------------------------------------------

                    'Visibility for Parent,Close,GetIt Button
                    If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                        If IsChildPage Then
                            BtnParent.Visible = True
                            FnInitDataset()
                            FnRetSessionVar()
                        Else

                            BtnClose.Visible = True
                            ' "Z" or an empty toolbar value means no action is pending, so a
                            ' top-level page starts in the cancelled state.
                            If ToolTxt.Value = "Z" Or ToolTxt.Value = "" Then
                                ProcCancelAction()
                            End If

                        End If

                        '-------------------------------------------------------------------
                        'Page initialisation validation messages
                        'for confimation message
                        '-------------------------------------------------------------------

                        Dim Retval As Object
                        Retval = FnPageInitFuncs()

                        ' Any value other than "-1" means a confirmation message must be shown
                        ' first. Exit Sub leaves Page_Load before the storage and session
                        ' assignments at the end run.
                        If Retval <> "-1" Then
                            'Please change the first parameter when you are pasting this function into the Main Page. 
                            'This request is coming from Child Page if it is going to be pasted into the child page 
                            'then please pass "B" as a first parameter to fnshowmsgpage function.
                            ViewState("IsFromPostBack") = "True"
                            FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                            Exit Sub
                        Else
                            FnRetriveFromDs()
                        End If
                        '--------------------End-----------------------------------------------------
                        ViewState("DefaultOMTask") = ViewState("OMTaskGroup")
                        ' An action chosen on the view page (UL_BrTaskPrmLink_View) is left under this screen's CALLED key with the
                        ' record in the session: the record's key is taken and the action run.
                        Dim strCalled As String = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "CALLED")
                        Dim dsCalled As DataSet = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "Dsflds")
                        If Len(strCalled) = 1 AndAlso Not dsCalled Is Nothing AndAlso dsCalled.Tables.Contains("FAS_tTaskPrmLink") Then
                            With dsCalled.Tables("FAS_tTaskPrmLink").Rows(0)
                                TXTBrId.Text = FnChkDBNull(.Item("BrId"), "String")
                                TXTTaskId.Text = FnChkDBNull(.Item("TaskId"), "String")
                                CBOExecTime.SelectedValue = FnChkDBNull(.Item("ExecTime"), "String")
                            End With
                            ToolTxt.Value = strCalled
                            FnToolbarActions(strCalled, True)
                        End If


                    End If
                Else 'postback case

                    '1. Get the required items from ViewState
                    StrDetXmlSchema = ViewState("StrDetXmlSchema")
                    StrXmlCaption = ViewState("StrXmlCaption")

                    objOMan.ScrXmlCaption = StrXmlCaption
                    objOMan.ScrXmlSchema = StrDetXmlSchema

                    ' 2. For Btn/Keyword Navigations
                    GetEntColFrmStorage()


                    '3. Get the DsFlds from Session Object to PageLevel Var
                    GetDsfldsFrmSession()


                End If

                ' 4. To Assign PageLevel Collection Objects to Storage var of Entry Level
                AsgnEntColintoStorage()
                ' 5. To Assign PageLevel DsFrlds to Session var
                AsgnDsfldsintoSession()

            End If
        Catch ex As Exception
            ' Response.Redirect ends the request here, so nothing after the Try block runs once an
            ' error is published.
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try



    End Sub

    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender

        Dim strClientScript As String
        Dim StrFullMenuid As String
        Try
            StrFullMenuid = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)


            'Code added for executing the PLOAD task when the page is loaded and not postback.
            If IsPostBack = False Then

                'Code added to remove previously existing ToolBar Action when a new page loaded
                If Not (Session.Item(StrFullMenuid & "PrntTlBarAXN") Is Nothing) Then
                    Session.Remove(StrFullMenuid & "PrntTlBarAXN")
                End If

                If Not (Session.Item(StrFullMenuid & "CALLED") Is Nothing) Then
                    Session.Remove(StrFullMenuid & "CALLED")
                End If

            End If

            ' The task runs here only if nothing earlier in this request registered the
            ' ExecuteTask script, so it is not queued twice.
            If Not IsStartupScriptRegistered("ExecuteTask") Then

                FnExecuteTask(True)

            End If


            strClientScript = "<" + "script language=JavaScript>"
            strClientScript += "fnOnProcessEnd();<"
            strClientScript += "/script>"
            ' Registered last in PreRender, after any task script.
            RegisterStartupScript("OnProcessEnd", strClientScript)

        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

#End Region

#Region "Control Events"
    Private Sub btnToolHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick


        Try

            FnToolbarActions(ToolTxt.Value.Trim, False)


        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub
    Private Sub btnHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick

        Dim retval As Object
        Dim strSplVal As String

        'This button click is used to raise the TR,PB,NB event proc calls after Alert Message.
        Try
            btnHidden.Attributes.Add("onclick", "fnOnProcessStart();")
            retval = FnUIEventRtnFuncs("btnHidden", "ServerClick")
            If retval <> "-1" Then
                ' The event name after "#" is used by the confirmation handler to put the focus
                ' back on this button.
                ViewState("IsFromEvent") = "True#btnHidden"
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                FnGetOMTaskGroup(dsFlds)
                Exit Sub
            Else
                FnRetriveFromDs()
                '-------------------------------------------------
                'Assigning the values in to OMSpl session if there 
                'are casading set property defined
                FnAssgnSessValFrmOM()
                ' If an OM special value exists, it is registered as a startup script under the
                ' btnHidden key.
                If FnRtnColValue("evOMSplValue") <> "" Then
                    strSplVal = FnRtnColValue("evOMSplValue")
                    RegisterStartupScript("btnHidden", strSplVal)
                End If
            End If
        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnGHUHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
        Try

            '----------------------------------------------------------
            'Error has occured while building the component values 
            'to set it as current values. You need to change the 
            'current toolbar action to pretoolbar action and start
            'firing the old toolbar action
            '----------------------------------------------------------
            If HdnErrMsgvalue.Value = "1" Then
                ' On a build error, both the current and the previous toolbar actions are reset to
                ' "Z" before falling back to the previous action.
                ToolTxt.Value = "Z"
                PrevToolTxt.Value = "Z"
                FnChangeToPreTBAction()
            Else
                FnGHUToolBarAction(ToolTxt.Value.Trim, False)
            End If


            '----------------------------------------------------------
        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    Private Sub BtnParent_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick
        'Code added for the Up-Arrow nAvigatin presently configued for only one level
        '---------------------------------------------------------
        Try
            ProcBtnUp()
            ' The marker is picked up on the next fresh load of the target page.
            Session("BtnTriggered") = "BtnParent"
        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub BtnClose_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick
        Try
            ProcBtnClose()
        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    Private Sub btnGetIt_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetIt.ServerClick
        Try

            '--------------------------
            'To implement the GetIt functionality
            '--------------------------
            FnGetIt()
        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        Dim ButtonType As String
        Dim ConfirmType() As String

        Try

            ButtonType = HdnErrMsgvalue.Value
            ' "Y" is the confirmation reply. The operation tag is restored to the action held
            ' before the message, and the toolbar action is rerun as confirmed.
            If ButtonType = "Y" Then
                'To avoid the Alert msg when user clicks the TR after viewing
                blnAllowOverride = True
                '------------------------------------------------------------------------------------
                FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                FnToolbarActions(ToolTxt.Value.Trim, True)
                ' Cleared so the next round trip does not reuse this reply.
                HdnErrMsgvalue.Value = ""
            Else


                ' IsFromPostBack is "True" only when the message came from a security violation or
                ' from the page initialisation check. A "No" reply then moves up a level and
                ' clears the flag.
                If ViewState("IsFromPostBack") = "True" Then

                    ProcBtnUp()
                    If IsChildPage Then
                        Session("BtnTriggered") = "BtnUp"
                    End If
                    ViewState("IsFromPostBack") = "False"

                Else
                    If Not IsNothing(ViewState("IsFromEvent")) Then
                        ' The value has the form "Flag#ControlId", as set to "True#btnHidden" in
                        ' btnHidden_ServerClick. After splitting, the first part becomes the flag
                        ' again and the second part gets the focus back. A value with more than
                        ' two parts is left as it is.
                        ConfirmType = ViewState("IsFromEvent").Split("#")   'ViewState("IsFromEvent") should only contain the Type of Function and Name of the Event being raised
                        Select Case ConfirmType.Length
                            Case 0
                                ViewState("IsFromEvent") = "False"
                            Case 1
                                ViewState("IsFromEvent") = ConfirmType(0)
                            Case 2
                                ViewState("IsFromEvent") = ConfirmType(0)
                                SetFocus(ConfirmType(1))
                        End Select
                    End If
                    ' A value of "True" means the message came from a control event, so the flag
                    ' is only reset. Any other value reverts the screen to the toolbar action that
                    ' was in force before the message.
                    If ViewState("IsFromEvent") <> "True" Then

                        If ToolTxt.Value = "C" Then
                            ' For a "Process" message on a screen that has a child page, the
                            ' current tag is kept and the previous action is forced to modify
                            ' ("M") before the revert below.
                            If FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("Process")) Then
                                If blnHasChildPage Then
                                    'this flag for checking whether current tabaction is new/modify or not
                                    ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                                    ViewState("PreTBAction") = "M"

                                End If
                            End If
                        End If
                        FnRetriveFromDs()
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                        ToolTxt.Value = ViewState("PreTBAction")
                        FnRecModifyStatus(True)
                        FnChangeToPreTBAction()
                    Else
                        'Reset the ViewState for next event
                        ViewState("IsFromEvent") = "False"
                    End If
                End If


            End If

            '-------------------------------------------------------------------                

        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub
#End Region

End Class
End Namespace
