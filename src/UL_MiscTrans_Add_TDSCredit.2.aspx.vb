' Runs the server side of a data-entry page, in which every handler shown wraps its work in the
' same catch that publishes the exception, stores a message in Session("TTErrMsg") and redirects
' to the shared error page. Page_Load checks for a logged-in user and validates the menu right,
' then on a first request builds the dataset, caption XML and schema and keeps them in ViewState,
' while postbacks restore them from ViewState and session. State between requests travels through
' hidden fields such as ToolTxt and HdnPageQryStrVal, ViewState flags, and session keys prefixed
' with the page value from FnRetPageHdnVal. Button handlers run after Page_Load, and
' Page_PreRender finishes each request.
Imports WELNONOFRW

Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_TDSCredit
    Inherits System.Web.UI.Page

#Region " Page Events "

    ''' <summary>
    ''' Any failure in InitializeComponent goes to the error page before the load logic runs.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init

        Try
            InitializeComponent()
        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)

            ' The VB Err object is filled from the caught exception, so its number and description
            ' match ex.
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            ' Session.Timeout is in minutes, so it is turned into milliseconds for setTimeout,
            ' e.g. 20 minutes gives 20 * 60 * 1000 = 1,200,000, and FnSessionEnded fires about
            ' when the server session ends.
            Dim strScript As String = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & Session.Timeout * 60 * 1000 & ")</script>"
            Page.RegisterStartupScript("SessionExp", strScript)

            ' In VB a Nothing session value compares equal to "", so a missing user id also counts
            ' as not logged in; only the login script is registered and the rest of Page_Load is
            ' skipped.
            If Session("evUsrId") = "" Then
                Dim StrLoginScript As String = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                Page.RegisterStartupScript("Login", StrLoginScript)
                Exit Sub
            End If

            If Not IsPostBack Then
                'If not postback first time page load
                'codelines to initialize session variables for Scr ctrl to operate in TerminalServer mode
                FnVerifyChildPage()
                FnInitScrSessions()
            Else
                ' On postbacks IsChildPage is read back from ViewState instead of being worked out
                ' again.
                IsChildPage = ViewState("IsChildPage")
            End If

            Session("UNQID") = Session.SessionID
            ' The check gets the page value from position 2 of HdnPageQryStrVal, a timestamp of
            ' the date in Global_asax.DateFormat, two spaces and the time of day, plus branch and
            ' job role; element 0 equal to "-1" means valid, any other value means invalid, with
            ' element 1 as the message.
            Dim MenuVal As String() = objSecurity.FuncisMnuValid(CType(Session("UNQID"), String), CType(Session("evUsrId"), String), FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, CType(Session("evBrId"), String), CType(Session("evJobRole"), String), StrErrMsg)

            ' If RTH is invalid, Go to the error page
            If MenuVal(0) <> "-1" Then
                ' The first invalid result sets IsFromPostBack and shows the message page; a later
                ' request with the flag set calls ProcBtnUp instead, and both paths leave
                ' Page_Load.
                If Me.ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                    Exit Sub
                Else
                    Me.ViewState("IsFromPostBack") = "True"
                    StrRtnErrMsg = MenuVal(1)
                    FnShowMsgPage("PB", False)
                    Exit Sub
                End If
            End If

            ' to trim spaces if StrScrType is passed from global page
            If Session("evScrType") <> Nothing And Trim(CType(Session("evScrType"), String)) <> "" Then
                ' The screen type is passed once through session: it is copied to ViewState and
                ' the hidden field, then cleared so a later page does not pick it up again.
                Me.ViewState("ScrType") = Trim(CType(Session("evScrType"), String))
                Session("evScrType") = ""
                HdnScrType.Value = Trim(Me.ViewState("ScrType"))
            End If


            GetEntColFrmStorage()

            'Steps to be followed while navigating through detail pages
            '*       1. Set Hiddentoolbar value to ToolTxt (client side)
            '"       2. Raise a btnHidden_serverclick event
            '"       3. using ttclick function, trigger the server btn which calls fn_executetask()
            '"       4. Call _PreRender Event (fn_executetask())

            ProcRefreshSessions()

            If Not IsPostBack Then
                If IsChildPage = False Then
                    BtnParent.Visible = False
                End If
                BtnClose.Visible = False
                ' An operation tag starting with "V" reloads the dataset fields from session; any
                ' other tag starts a fresh dataset and entity variables.
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                    FnInitDataset()
                    procInitEntVar()
                Else
                    GetDsfldsFrmSession()
                End If

                ProcAsgnEntValues()

                StrXmlCaption = FnXMLforCaption()
                'code for language translation
                Dim xmldoc As New System.Xml.XmlDocument
                xmldoc.LoadXml(StrXmlCaption)
                ' Captions are translated in the loaded XML and written back from InnerXml, so the
                ' stored string holds the translated text.
                ProcAsgnValToCaptn(xmldoc)

                StrXmlCaption = xmldoc.InnerXml

                objOMan.ScrXmlCaption = StrXmlCaption
                ' Captions and schema are kept in ViewState so the postback branch below can hand
                ' them to objOMan without rebuilding them.
                ViewState("StrXmlCaption") = StrXmlCaption
                StrDetXmlSchema = dsFlds.GetXmlSchema
                objOMan.ScrXmlSchema = StrDetXmlSchema
                ViewState("StrDetXmlSchema") = StrDetXmlSchema
                objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")), "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "PageLoad")
                userrole.Text = Session("evJobRole").ToString()
                user_id.Text = Session("evBrId").ToString()

                ' The attachment controls are shown only when the branch id is "001".
                If Session("evBrId").ToString() = "001" Then
                    attach_div.Visible = True
                    lblattach.Visible = True

                Else
                    attach_div.Visible = False
                    lblattach.Visible = False
                End If

                ' ** Procedure to fill combo
                FnFillcombo(CBOTxnType, "TXNTYP")
                FnFillcombo(CBOTxnCyID, "CY")

                'Date Format ...
                Format(TTDValueDt.Text, Global_asax.DateFormat)

                '= To disable the contorls if opertaion tag is view...

                If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    ProcViewPgOpenAction()
                End If

                'Case of detail page calling popup returns back to detail page and calls btnHidden server click
                If Not Session("BtnTriggered") Is Nothing Then
                    ' BtnTriggered is removed before it is acted on, so a later load does not
                    ' repeat the action; BtnParent_ServerClick sets it to "BtnParent".
                    If Session("BtnTriggered") = "btnGetIt" Then
                        Session.Remove("BtnTriggered")
                        FnGetItAction()
                    ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                        Session.Remove("BtnTriggered")
                        Session.Remove("PrntIDs")

                        Dim strTlbartion As String = CType(Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN"), String)
                        ' With no saved parent toolbar action Page_Load exits here, which also
                        ' skips the storage saves at its end.
                        If strTlbartion = "" Then Exit Sub
                        FnChangeColValues("evOprtnTag", strTlbartion, False)
                        GetEntColFrmStorage()
                        GetDsfldsFrmSession()
                        ' The page-prefixed dataset copy is parked in Session("Dsflds") so it can
                        ' be put back into dsFlds after the tasks and toolbar action below have
                        ' run.
                        Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "Dsflds")

                        FnExecuteTask(False)

                        FnRetriveFromDs()

                        ToolTxt.Value = CType(Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN"), String)
                        FnToolbarActions(ToolTxt.Value, True)

                        dsFlds = CType(Session("Dsflds"), DataSet)
                        Session.Remove("Dsflds")
                        ' The second read runs after dsFlds is reset from the parked copy, so the
                        ' page reflects the restored data.
                        FnRetriveFromDs()
                    End If
                End If

                If Not Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    ' Child pages show BtnParent and reload the dataset and session values;
                    ' top-level pages show BtnClose and cancel when the toolbar value is "Z" or
                    ' empty.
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

                    Dim objOMRetVal As Object

                    objOMRetVal = FnPageInitFuncs()

                    ' FnPageInitFuncs follows the same "-1" means success rule as the menu check;
                    ' otherwise the message page is shown for the operation tag's first letter.
                    If objOMRetVal <> "-1" Then
                        Me.ViewState("IsFromPostBack") = "True"
                        FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                        Exit Sub
                    Else


                        FnRetriveFromDs()
                        ' The current toolbar value and "#P|Y:" are put in front of the old value,
                        ' e.g. ToolTxt "A" and an old value "X" give "A#P|Y:X".
                        HdnDynTlBrChange.Value = ToolTxt.Value & "#P|Y:" & HdnDynTlBrChange.Value

                        ' Remembers the task group of the first load as the default.
                        ViewState("DefaultOMTask") = ViewState("OMTaskGroup")
                    End If
                End If

            Else
                ' Code for - Render Dataset from Viewstate.
                StrDetXmlSchema = CType(ViewState("StrDetXmlSchema"), String)
                StrXmlCaption = CType(ViewState("StrXmlCaption"), String)

                objOMan.ScrXmlCaption = StrXmlCaption
                objOMan.ScrXmlSchema = StrDetXmlSchema
                GetEntColFrmStorage()
                GetDsfldsFrmSession()

            End If
            ' Runs after both branches to write the entity collection and dataset back for the
            ' next request; any earlier Exit Sub skips it.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)

            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub

    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.PreRender

        Try
            ' Remove selected toolbar action from session
            Dim strPgSessVar As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            'remove all the Scr Sessions
            If Not IsPostBack Then
                ' On a first request the parent toolbar action and CALLED keys for this page are
                ' removed, so they serve at most the load that just used them.
                If Not Session(strPgSessVar & "PrntTlBarAXN") Is Nothing Then Session.Remove(strPgSessVar & "PrntTlBarAXN")
                If Not Session(strPgSessVar & "CALLED") Is Nothing Then Session.Remove(strPgSessVar & "CALLED")
            End If
            ' FnExecuteTask is skipped when a startup script keyed "ExecuteTask" is already
            ' registered in this request.
            If Not IsStartupScriptRegistered("ExecuteTask") Then
                FnExecuteTask(True)
            End If

            'Register a startup script to reset the status of
            'a started Task. This can be done only once.
            If ViewState("OMTaskGroup") <> Nothing Then
                ProcRegStartOMTask(CType(ViewState("OMTaskGroup"), String), False)
            End If

            Dim strOnProcessEndScr As String
            strOnProcessEndScr = "<script language=JavaScript>"
            strOnProcessEndScr = strOnProcessEndScr + "fnOnProcessEnd();<"
            strOnProcessEndScr = strOnProcessEndScr + "/script>"

            ' fnOnProcessEnd is registered on every rendered response that reaches this point, the
            ' counterpart of the fnOnProcessStart handler attached to btnHidden.
            Page.RegisterStartupScript("OnProcessEnd", strOnProcessEndScr)

            ' GetIt runs only when the entered value is not empty and equals HDNQryVUAcronym,
            ' clearing the session acronym first.
            If txtGetIt.Value <> "" And txtGetIt.Value = HDNQryVUAcronym.Value Then
                Session("ACRONYM") = Nothing
                FnGetIt()
            End If
        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)

            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub

    Private Sub btnToolHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick

        Try
            FnToolbarActions(ToolTxt.Value.Trim(), False)
        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)

            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub
#End Region

#Region " Control Events "


    Private Sub btnHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick

        Try
            btnHidden.Attributes.Add("onclick", "fnOnProcessStart();")
            Dim objOMRetVal As Object
            ' The same "-1" rule applies; on any other result IsFromEvent records the source
            ' button and the message page is shown for the trimmed toolbar value.
            objOMRetVal = FnUIEventRtnFuncs("btnHidden", "ServerClick")

            If objOMRetVal <> "-1" Then
                Me.ViewState("IsFromEvent") = "True#btnHidden"
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                ' For enabling tabs. Defect Id: 7282
                FnGetOMTaskGroup(dsFlds)
                Exit Sub
            End If
            FnRetriveFromDs()
            FnAssgnSessValFrmOM()

            ''''''To Execute a Javascript Function from Server Side
            If FnRtnColValue("evOMSplValue") <> "" Then
                Dim StrRetVal As String
                StrRetVal = FnRtnColValue("evOMSplValue")
                Page.RegisterStartupScript("btnHidden", StrRetVal)
            End If

        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)

            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub

    Private Sub btnGHUHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
        Try
            ' An error flag of "1" resets both toolbar fields to "Z" and returns to the previous
            ' toolbar action; any other value runs the toolbar action.
            If HdnErrMsgvalue.Value = "1" Then
                ToolTxt.Value = "Z"
                PrevToolTxt.Value = "Z"
                FnChangeToPreTBAction()
            Else
                FnGHUToolBarAction(ToolTxt.Value.Trim(), False)
            End If
        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)

            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub

    Private Sub BtnParent_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick

        Try
            ' With an acronym in session, a client script clicks btnGetIt, which posts back to
            ' btnGetIt_ServerClick; otherwise ProcBtnUp runs and BtnTriggered tells the next
            ' first-time load to restore the parent state.
            If Session("ACRONYM") <> Nothing Then
                txtGetIt.Value = CType(Session("ACRONYM"), String)
                Session("ACRONYM") = Nothing
                Dim strGetAcronymScript As String = "<script language=javascript>document.getElementById('btnGetIt').click();</script>"
                Page.RegisterStartupScript("getAcronym", strGetAcronymScript)
            Else
                ProcBtnUp()
                Session("BtnTriggered") = "BtnParent"
            End If
        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)

            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub

    Private Sub BtnClose_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick

        Try
            ProcBtnClose()
        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)

            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub

    Private Sub btnGetIt_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetIt.ServerClick

        Try
            FnGetIt()
        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)

            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub
#End Region


End Class
End Namespace
