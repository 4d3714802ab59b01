Imports System.Xml
Imports OMCOMMON.OMCommon
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Data

Imports System.Web
Imports System.Web.HttpContext
Imports System.Security.Permissions
Imports System.Web.UI.Page
Imports WELNONOFRW
Imports WELNONOFRW.DatAccLayer
Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.TTErrorHandler
Imports WELNONO.SAM
Imports WELNONOFRW.FRWXMLOps
Imports System.Web.SessHndlr
Imports WELNONOFRW.SessionMan
Imports OM_FAS
Imports TTDateWeb

Namespace WELNONO
Partial Public Class UL_ServiceTaxTxn_AddCPV
    Inherits System.Web.UI.Page

#Region "Controls"
#End Region

#Region " Web Form Designer Generated Code "

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Try
            'CODEGEN: This method call is required by the Web Form Designer
            'Do not modify it using the code editor.
            InitializeComponent()
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            ' Every handler follows this failure pattern: the exception is published, the message
            ' is stored in Session("TTErrMsg") for the common error page, and the browser is
            ' redirected there.
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

#End Region

#Region "Page Events"
    '-------- PAGE LEVEL SUBROUTINES ------------
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        '------------------------------------------------------
        'this method handles the page load event.
        '------------------------------------------------------
        Dim StrLoginStatus As String
        Try
            '<----generating a session expired script tag>
            Dim ExpScript As String = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & (Session.Timeout * 60 * 1000).ToString & ")</script>"
            ' The timeout is converted from minutes to milliseconds (for example, 20 minutes gives
            ' 1,200,000), so FnSessionEnded runs on the client when the server session would
            ' expire. It is registered before the login check, so it is sent even when the user is
            ' not logged in.
            RegisterStartupScript("SessionExp", ExpScript)

            '********checking user is valid or not and user must have access rigth************		

            If Session("evUsrId") = "" Then
                ' A missing session value also compares equal to "" here, so an expired session
                ' sends the user to the login page before any ViewState or dataset work.
                StrLoginStatus = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                RegisterStartupScript("Login", StrLoginStatus)
                Exit Sub
            End If

            If Not IsPostBack Then
                'checking whether current page is child page or not
                FnVerifyChildPage()
                FnInitScrSessions()
            Else
                ' FnVerifyChildPage runs only on the first load, so on postbacks the child-page
                ' flag comes back from ViewState.
                IsChildPage = Me.ViewState("IsChildPage")
            End If

            ''----- Assigning Current SessionID to the session
            Session("UNQID") = Session.SessionID

            '**********************************************************		
            'Call the method and pass the requied values for checking
            'a menu rule when the form loads			
            '**********************************************************
            Dim StrScrId As String
            Dim Result() As String

            ' Field 2 of the hidden query-string value is the screen id, and field 1 is the menu
            ' id. Several session keys below are prefixed with this screen id.
            StrScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.ScreenID)

            'Here the date should in a specific format
            'in Calling Function(Check the Code)...

            Result = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), StrScrId, _
                  Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, Session("evBrId"), _
                    Session("evJobRole"), StrErrMsg)

            ' A first element of "-1" means the menu rule passed. On the first refusal, the
            ' message page shows Result(1) and IsFromPostBack is set, so the next refused load
            ' calls ProcBtnUp instead. Either way the Exit Sub skips saving the entities and
            ' dataset at the end.
            If Not Result(0) = "-1" Then
                If Me.ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                Else
                    Me.ViewState("IsFromPostBack") = "True"
                    StrRtnErrMsg = Result(1)
                    FnShowMsgPage("PB", False)
                End If
                Exit Sub
            End If
            '-------Script retrieving the previous state---------

            If Session("evScrType") <> Nothing And Not Trim(Session("evScrType")) = "" Then
                Me.ViewState("ScrType") = Trim(Session("evScrType"))
                Session("evScrType") = ""
                HdnScrType.Value = Trim(Me.ViewState("ScrType"))
            End If

            GetEntColFrmStorage()

            '--calling procedure for sessions--

            ProcRefreshSessions()

            If Not IsPostBack Then
                If Not IsChildPage Then
                    BtnParent.Visible = False
                End If
                BtnClose.Visible = False
                ' An operation tag starting with "V" is view mode, where the dataset is restored
                ' from session instead of being created new.
                If Not Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    FnInitDataset()
                    'Setting the entity column value for every new page.
                    procInitEntVar()

                Else
                    GetDsfldsFrmSession()
                End If

                'enabling & disabling the controls of page
                ProcAsgnEntValues()

                'Fn to load screen fields from database
                StrXmlCaption = FnXMLforCaption()
                Dim xmlDocument As New XmlDocument()
                ' The caption XML is built only on the first load. It is kept in ViewState,
                ' together with the schema, because postbacks restore both from there.
                xmlDocument.LoadXml(StrXmlCaption)
                ProcAsgnValToCaptn(xmlDocument)
                'ScrXmlCaption and ScrXmlSchema for defining DataSet
                StrXmlCaption = xmlDocument.InnerXml
                objOMan.ScrXmlCaption = StrXmlCaption
                Me.ViewState("StrXmlCaption") = StrXmlCaption
                ' The schema is read from dsFlds, so dsFlds must already be set by FnInitDataset
                ' or GetDsfldsFrmSession above.
                StrDetXmlSchema = dsFlds.GetXmlSchema()
                objOMan.ScrXmlSchema = StrDetXmlSchema
                Me.ViewState("StrDetXmlSchema") = StrDetXmlSchema

                '---Inserting Audit records through dll---
                objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), _
                        FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.MenuId), Format(Now.Date, Global_asax.DateFormat), "PageLoad")

                '*********************************************************		
                'Fn for filling the combo boxese
                '*********************************************************

                FnFillcombo(CBOTxnType, "TXNTYP")
                FnFillcombo(CBOTxnCyID, "CY")

                Dim TD As String
                '"Tran Date"

                TD = Format(TTDValueDt.Text, Global_asax.DateFormat)
                If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    ProcViewPgOpenAction()
                End If
                ' BtnTriggered is removed before it is acted on, so the action replays only once.
                ' BtnParent_ServerClick sets "BtnParent".
                If Not Session("BtnTriggered") Is Nothing Then

                    If Session("BtnTriggered") = "btnGetIt" Then
                        Session.Remove("BtnTriggered")
                        FnGetItAction()
                    ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                        Session.Remove("BtnTriggered")
                        Session.Remove("PrntIDs")
                        Dim OprTag As String
                        ' This is the parent's toolbar action saved under the menu id. If it is
                        ' empty, loading stops here without saving the entities and dataset.
                        OprTag = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.ScreenID) & "PrntTlBarAXN")
                        If OprTag = "" Then
                            Exit Sub
                        End If
                        FnChangeColValues("evOprtnTag", OprTag, False)
                        GetEntColFrmStorage()
                        GetDsfldsFrmSession()
                        ' The dataset saved under the menu id is held in Session("Dsflds") while
                        ' the task and toolbar actions run. It is then put back into dsFlds and
                        ' the key is removed. FnRetriveFromDs runs again so the fields show the
                        ' restored dataset.
                        Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.ScreenID) & "Dsflds")
                        FnExecuteTask(False)
                        FnRetriveFromDs()
                        ToolTxt.Value = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.ScreenID) & "PrntTlBarAXN")
                        FnToolbarActions(ToolTxt.Value, True)
                        dsFlds = Session("Dsflds")
                        Session.Remove("Dsflds")
                        FnRetriveFromDs()


                    End If
                End If

                If Not Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then

                    If IsChildPage Then
                        BtnParent.Visible = True
                        FnInitDataset()
                        FnRetSessionVar()
                    Else
                        BtnClose.Visible = True
                        ' A toolbar value of "Z" or empty means no action is pending on a
                        ' top-level page, so it starts in the cancelled state.
                        If ToolTxt.Value = "Z" Or ToolTxt.Value = "" Then ProcCancelAction()
                    End If

                    Dim ObjVal As Object
                    ObjVal = FnPageInitFuncs()

                    ' "-1" means the init functions succeeded. Any other value shows the message
                    ' page and stops the load.
                    If ObjVal <> "-1" Then
                        Me.ViewState("IsFromPostBack") = "True"
                        FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                        Exit Sub
                    End If
                    FnRetriveFromDs()

                    ' The current toolbar value and "#P|Y:" are put in front of any pending
                    ' toolbar change string.
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#P|Y:" + HdnDynTlBrChange.Value

                    ''' Here the Previus state tolbar administration for the efficiency
                    'For the first time oly
                    Me.ViewState("DefaultOMTask") = Me.ViewState("OMTaskGroup")

                End If

            Else
                'Retrive the Structure of Data set & xml String 
                'All through the post back
                StrDetXmlSchema = Me.ViewState("StrDetXmlSchema")
                StrXmlCaption = Me.ViewState("StrXmlCaption")
                objOMan.ScrXmlCaption = StrXmlCaption
                objOMan.ScrXmlSchema = StrDetXmlSchema

                GetEntColFrmStorage()

                GetDsfldsFrmSession()

            End If

            ''For maintaining the Entities and Dataset
            AsgnEntColintoStorage()
            ' These saves run at the end of every load that reaches this point. Each earlier Exit
            ' Sub skips them.
            AsgnDsfldsintoSession()

        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub

    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        '------------------------------------------------------------
        'this method handles the page pre render event. 
        'All methods which are to be execute after server side events 
        'are covered here.
        '------------------------------------------------------------
        Dim strOnProcessEndfn As String
        Dim StrScrId As String
        Try
            StrScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.ScreenID)
            ' PreRender runs after Load has read these per-menu parent keys. Removing them on the
            ' first load makes them apply to that one load only.
            If Not IsPostBack Then
                If Not Session(StrScrId & "PrntTlBarAXN") Is Nothing Then
                    Session.Remove(StrScrId & "PrntTlBarAXN")
                End If
                If Not Session(StrScrId & "CALLED") Is Nothing Then
                    Session.Remove(StrScrId & "CALLED")
                End If

            End If
            ' FnExecuteTask runs here only if no script has already been registered under
            ' "ExecuteTask" during this request.
            If Not IsStartupScriptRegistered("ExecuteTask") Then
                FnExecuteTask(True)
            End If

            If Me.ViewState("OMTaskGroup") <> Nothing Then
                ProcRegStartOMTask(Me.ViewState("OMTaskGroup"), False)
            End If
            strOnProcessEndfn = "<script language=JavaScript>"
            strOnProcessEndfn += "fnOnProcessEnd();<"
            strOnProcessEndfn += "/script>"
            ' This is registered in PreRender, after the event handlers, so fnOnProcessEnd is
            ' emitted after any startup scripts they registered.
            RegisterStartupScript("OnProcessEnd", strOnProcessEndfn)
            ' The fetch runs only when the entered acronym matches the hidden query acronym.
            ' ACRONYM is cleared first, so the Parent button does not reuse it.
            If txtGetIt.Value <> "" And txtGetIt.Value = HDNQryVUAcronym.Value Then
                Session("ACRONYM") = Nothing
                FnGetIt()
            End If

        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

#End Region

    '*-------------------------------------------------------------------------------*
    ' Functions & events which control the exec!
    '*-------------------------------------------------------------------------------*
#Region "tool bar events section starts"

    Private Sub btnToolHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
        '----------------------------------------------------------------------
        'this event handles the action of "button click" 
        'to carry out the defined task  control actions.
        '----------------------------------------------------------------------

        Try
            FnToolbarActions(ToolTxt.Value.Trim, False)
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
        '------------------------------------------------------------
        'this method handles the page button hidden click event
        'this button is act as a place holder(invisible)
        'to carryout the action(if any controle not follows the defined tasks)
        '------------------------------------------------------------
        Dim ObjVal As Object
        Dim strValue As String
        Try
            btnHidden.Attributes.Add("onclick", "fnOnProcessStart();")
            ObjVal = FnUIEventRtnFuncs("btnHidden", "ServerClick")

            ' "-1" means the event functions succeeded. Otherwise IsFromEvent records which
            ' control raised the message page.
            If ObjVal <> "-1" Then
                Me.ViewState("IsFromEvent") = "True#btnHidden"
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                FnGetOMTaskGroup(dsFlds)
                Exit Sub
            Else
                FnRetriveFromDs()
                FnAssgnSessValFrmOM()
                ' evOMSplValue is registered as-is, so it must already be a complete script block.
                If Not FnRtnColValue("evOMSplValue") = "" Then
                    strValue = FnRtnColValue("evOMSplValue")
                    RegisterStartupScript("btnHidden", strValue)
                End If
            End If

        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnGHUHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
        '----------------------------------------------------------------------
        'this event handles the action of "button click" 
        'to carry out the defined task  control actions.
        '----------------------------------------------------------------------
        Try

            ' A value of "1" means an error message was shown. The toolbar is reset to "Z" and the
            ' previous action is restored instead of running the requested one.
            If HdnErrMsgvalue.Value = "1" Then
                ToolTxt.Value = "Z"
                PrevToolTxt.Value = "Z"
                FnChangeToPreTBAction()
            Else
                FnGHUToolBarAction(ToolTxt.Value.Trim, False)
            End If

        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

#End Region

#Region "Procedures for Button Actions"

    'event handler when the user clicks on the parent button
    Private Sub BtnParent_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick
        '------------------------------------------------------------
        'this method handles the action of "button Parent click" 
        'to show the associated Parent screen(if any).
        '------------------------------------------------------------

        Try
            ' If an acronym is pending, the fetch is done by clicking btnGetIt on the client,
            ' which starts a new postback. Otherwise, BtnTriggered makes the next first load
            ' replay the parent's toolbar action.
            If Session("ACRONYM") <> Nothing Then
                txtGetIt.Value = Session("ACRONYM")
                Session("ACRONYM") = Nothing
                Dim jScript As String = "<script language=javascript>document.getElementById('btnGetIt').click();</script>"
                RegisterStartupScript("getAcronym", jScript)
            Else
                ProcBtnUp()
                Session("BtnTriggered") = "BtnParent"
            End If
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    'event handler for close button
    Private Sub BtnClose_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick
        '------------------------------------------------------------
        'this method handles the action of "Close button click" 
        'which closes the  current window
        '------------------------------------------------------------
        Try
            ProcBtnClose()
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

#End Region

    Private Sub btnGetIt_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetIt.ServerClick
        Try
            FnGetIt()
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

End Class
End Namespace
