#Region "Imports"

Imports System.Web.UI
Imports System.Data.SqlClient
Imports System.Xml
Imports TTUtility
Imports System.Security.Cryptography.X509Certificates
Imports TTDateWeb.TTControl
Imports TTDateWeb.TTControl.TTDateWeb
Imports WELNONOFRW.FRW.TTAuditTrail
Imports WELNONOFRW.FRW.TTErrorHandler
Imports WELNONO.FAS.OM
Imports WELNONO.SAM

#End Region

Namespace WELNONO
Partial Public Class UL_TaskBrLink_Add
    Inherits System.Web.UI.Page

#Region "*** Variable Declarations ***"
#End Region

#Region "*** Variable Declaration ***"

#End Region

#Region "*** Controls ***"

#End Region

#Region "Functions/Sub-Routines For Structure"


    ''''''''''''''''''''''''''''''''''''''' Page Load Event '''''''''''''''''''''''''''''''''''''''''''
    ''' 	Event Name	    :	Page_Load
    ''' 	Event Arguments	:	sender, e
    ''' 	Event Handles	:	Me.Load
    ''' 	Purpose			:   Initializes the Screen Level vaiables From the Page Mapper
    '''                         Checks Security
    '''                         Initializes Global Array With Controls Having Dataembed Attribute Set to TRUE

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim StrScript As String
        Dim arrPropValues As String()
        Dim StrLoginScript As String
        Dim XmlCaption As XmlDocument

        Try
            ' Session.Timeout is in minutes and setTimeout wants milliseconds, so a 20 minute
            ' timeout gives 20 * 60 * 1000 = 1,200,000 ms before FnSessionEnded runs on the
            ' client.
            StrScript = "<script language=javascript> window.setTimeout('FnSessionEnded()'," _
                        & Session.Timeout * 60 * 1000 & ")</script>"
            Page.RegisterStartupScript("SessionExp", StrScript)


            ' A missing user id also counts as empty here, because VB compares Nothing equal to
            ' "". Only the login redirect script is registered and nothing else on the page runs.
            If Session("evUsrId") = "" Then
                StrLoginScript = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                Page.RegisterStartupScript("Login", StrLoginScript)
                Exit Sub
            End If

            If Not IsPostBack Then
                FnVerifyChildPage()
                FnInitScrSessions()
            Else
                ' Fields are rebuilt on every request, so on postbacks the child page flag comes
                ' only from ViewState.
                IsChildPage = ViewState("IsChildPage")
            End If

            ' UNQID must be set before the security check and the audit entry, which both read it.
            Session("UNQID") = Session.SessionID

            'Check Menu Security Validity (All the Guidelines for adding menu security validity need be discussed with Security Team)
            arrPropValues = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat) & " " & "" & " " & Now.TimeOfDay.ToString(), Session("evBrId"), Session("evJobRole"), StrErrMsg)

            ' A first element of "-1" means the menu is valid, and element 1 holds the error text.
            ' The first failure shows the message page and sets IsFromPostBack. A failure on a
            ' later request, with that flag already set, goes up to the parent instead. Both paths
            ' exit before any data is loaded.
            If Not arrPropValues(0) = "-1" Then
                If ViewState("IsFromPostBack") = "True" Then 'if security error exists disable the page
                    ProcBtnUp()
                Else
                    ViewState("IsFromPostBack") = "True"
                    StrRtnErrMsg = arrPropValues(1)
                    FnShowMsgPage("PB", False)
                End If
                Exit Sub
            End If

            ' The screen type is consumed once. It moves into ViewState and the hidden field, and
            ' the session copy is cleared so other screens do not inherit it.
            If Session("evScrType") <> Nothing And Trim(Session("evScrType")) <> "" Then
                ViewState("ScrType") = Trim(Session("evScrType"))
                Session("evScrType") = ""
                HdnScrType.Value = Trim(ViewState("ScrType"))
            End If


            ' The entity collection has to be loaded before anything reads evOprtnTag through
            ' FnRtnColValue.
            GetEntColFrmStorage() 'Get the entity collection from Session or ViewState
            ProcRefreshSessions()


            'To rereieve OMTAskgroup from Session() after saving from child page
            If ViewState("OMTaskGroup") <> Nothing Then
                ProcRegStartOMTask(ViewState("OMTaskGroup"), False)
            End If

            If Not IsPostBack Then
                BtnParent.Visible = False
                BtnClose.Visible = False
                ' An operation tag starting with "V" (view) reuses the dataset already in the
                ' session instead of building a fresh copy.
                If Not Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    FnInitDataset() 'Initialize a copy of entity collection that will enable us to check for data modification 
                    procInitEntVar()
                Else
                    GetDsfldsFrmSession()
                End If

                ProcAsgnEntValues() 'Should Come only After fninitdtset cos this will initialize global array with their original values

                StrXmlCaption = FnXMLforCaption() 'Function to contruct xml string for merging with caption schema
                'Merge  caption schema.Global array list 
                XmlCaption = New XmlDocument
                ' The merged caption and the schema below are kept in ViewState so that postbacks
                ' reuse them without rebuilding.
                XmlCaption.LoadXml(StrXmlCaption)
                ProcAsgnValToCaptn(XmlCaption)
                StrXmlCaption = XmlCaption.InnerXml
                objOMan.ScrXmlCaption = StrXmlCaption
                ViewState("StrXmlCaption") = StrXmlCaption

                StrDetXmlSchema = dsFlds.GetXmlSchema()
                objOMan.ScrXmlSchema = StrDetXmlSchema
                ViewState("StrDetXmlSchema") = StrDetXmlSchema

                ' The audit entry is written only on the first load, not on postbacks.
                objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "PageLoad")
                FnFillcombo(CBOExecTime, "FREQ")

                'If its View PgOpen flow then call this function before asgn Values
                'If Not If condition  rsvldtd checking the value created by form enabling... may cause problems
                Format(TTDStartDt.Text, Global_asax.DateFormat)
                Format(TTDEndDt.Text, Global_asax.DateFormat)
                If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    ProcViewPgOpenAction()
                End If
                ' BtnTriggered is set by BtnParent_ServerClick, or by btnHdnErrMsg_ServerClick on
                ' a child page. It is removed before acting so it applies to one load only.
                If Session("BtnTriggered") IsNot Nothing Then
                    If Session("BtnTriggered") = "btnGetIt" Then
                        Session.Remove("BtnTriggered")
                        FnGetItAction()
                    ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                        Session.Remove("BtnTriggered")
                        Session.Remove("PrntIDs")
                        ' The parent's toolbar action is stored under a key prefixed with this
                        ' page's query string value, so each screen instance keeps its own.
                        FnChangeColValues("evOprtnTag", Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN"), False)
                        GetEntColFrmStorage()
                        GetDsfldsFrmSession()
                        ' Dsflds is a temporary copy of the keyed dataset. It is read back into
                        ' dsFlds and removed again once the toolbar action has run.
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

                'This wont be done by btnget page load when came from parent page
                If Not Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    ' Child pages offer BtnParent and parent pages offer BtnClose. Both were
                    ' hidden above.
                    If (IsChildPage) Then
                        BtnParent.Visible = True
                        FnInitDataset()
                        FnRetSessionVar()
                    Else
                        BtnClose.Visible = True

                        'added as going to view pg open
                        If (ToolTxt.Value = "Z") Or (ToolTxt.Value = "") Then
                            ProcCancelAction()
                        End If
                    End If
                    Dim result = FnPageInitFuncs()
                    ' Any value other than "-1" is a failure. The message page gets the first
                    ' letter of the operation tag, and the exit skips the DefaultOMTask snapshot.
                    If result <> "-1" Then
                        ViewState("IsFromPostBack") = "True"
                        FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                        Exit Sub
                    End If
                    FnRetriveFromDs()
                    ' DefaultOMTask keeps the task group as it stood after the initial load.
                    ViewState("DefaultOMTask") = ViewState("OMTaskGroup")
                    ' An action chosen on the view page (UL_TaskBrLink_View) is left under this screen's CALLED key with the
                    ' record in the session: the record's key is taken and the action run.
                    Dim strCalled As String = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "CALLED")
                    Dim dsCalled As DataSet = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "Dsflds")
                    If Len(strCalled) = 1 AndAlso Not dsCalled Is Nothing AndAlso dsCalled.Tables.Contains("FAS_tTaskBrLink") Then
                        With dsCalled.Tables("FAS_tTaskBrLink").Rows(0)
                            TXTBrId.Text = FnChkDBNull(.Item("BrId"), "String")
                            CBOExecTime.SelectedValue = FnChkDBNull(.Item("ExecTime"), "String")
                        End With
                        ToolTxt.Value = strCalled
                        FnToolbarActions(strCalled, True)
                    End If
                End If
            Else
                StrDetXmlSchema = ViewState("StrDetXmlSchema")
                StrXmlCaption = ViewState("StrXmlCaption")
                objOMan.ScrXmlCaption = StrXmlCaption
                objOMan.ScrXmlSchema = StrDetXmlSchema
                GetEntColFrmStorage()
                GetDsfldsFrmSession()
            End If
            ' Both stores run at the end of every successful request so that the next postback
            ' finds the current state. The early exits above skip them.
            AsgnEntColintoStorage()

            AsgnDsfldsintoSession()

        Catch eR As Exception
            ' Any failure is published, its message goes into the session, and the user is sent to
            ' the shared error page.
            ExceptionManager.Publish(eR)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, eR)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''''''''''''''''''''''''''''''''''''''''' PreRender Event '''''''''''''''''''''''''''''''''''''''''
    ''' 	Event Name	    :	Page_PreRender
    ''' 	Event Arguments	:	sender, e
    ''' 	Event Handles	:	Me.PreRender
    ''' 	Purpose			:   Performs Processing at Page Pre-Render

    Private Sub Page_PreRender(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.PreRender

        Dim StrScript As String
        Dim strQryStr As String

        Try
            strQryStr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not IsPostBack Then
                ' These keys were already read during Page_Load. Removing them at first render
                ' stops a later load of the same screen from acting on them again.
                If Not Session(strQryStr & "PrntTlBarAXN") Is Nothing Then
                    Session.Remove(strQryStr & "PrntTlBarAXN")
                End If
                If Not Session(strQryStr & "CALLED") Is Nothing Then
                    Session.Remove(strQryStr & "CALLED")
                End If
            End If

            ' FnExecuteTask(True) runs only when it has not already registered its "ExecuteTask"
            ' script in this request, so it is not emitted twice.
            If Not IsStartupScriptRegistered("ExecuteTask") Then
                FnExecuteTask(True)
            End If

            'The NoTask Processing Status Is Terminated on the Client Side OnLoad of the Page
            StrScript = "<script language=JavaScript>"
            StrScript &= "fnOnProcessEnd();"
            StrScript &= "<" & "/script>"

            Page.RegisterStartupScript("OnProcessEnd", StrScript)



        Catch exp As Exception
            ExceptionManager.Publish(exp)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, exp)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''''''''''''''''''''''''''''''''''' Fire Toolbar Button Action Hidden '''''''''''''''''''''''''''''
    ''' 	Event Name	    :	btnToolHidden_ServerClick
    ''' 	Event Arguments	:	sender, e
    ''' 	Event Handles	:	btnToolHidden.ServerClick
    ''' 	Purpose			:   Implements Server Events For Saving, Fetching ColumnValues 
    ''''''''''''''''''''''''''''''''''' Fire Toolbar Button Action Hidden '''''''''''''''''''''''''''''
    Private Sub btnToolHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
        Try
            FnToolbarActions(ToolTxt.Value.Trim(), False)
        Catch eR As Exception
            ExceptionManager.Publish(eR)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, eR)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''''''''''''''''''''''''''''''''''''''''' Screen Specific Code '''''''''''''''''''''''''''''''''''''''
    ''' 	Event Name	    :	btnHidden_ServerClick
    ''' 	Event Arguments	:	sender, e
    ''' 	Event Handles	:	btnHidden.ServerClick
    ''' 	Purpose			:   Ctrl Specific Server Events like Fetching Records of Another Page etc... (This Function Will Fire Actions For Every Linked Function To The Control)

    Private Sub btnHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
        Dim result As Object
        Dim strScript As String
        Try
            btnHidden.Attributes.Add("onclick", "fnOnProcessStart();")

            result = FnUIEventRtnFuncs("btnHidden", "ServerClick")

            ' A result other than "-1" shows the message page and marks the event so that closing
            ' the message returns focus to btnHidden.
            If Not result = "-1" Then
                ViewState("IsFromEvent") = "True#btnHidden"
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                FnGetOMTaskGroup(dsFlds)
            Else
                FnRetriveFromDs()
                FnAssgnSessValFrmOM()
                ' Any non-empty evOMSplValue is registered exactly as stored, as a startup script.
                If Not FnRtnColValue("evOMSplValue") = "" Then
                    strScript = FnRtnColValue("evOMSplValue")
                    Page.RegisterStartupScript("btnHidden", strScript)
                End If
            End If
        Catch eR As Exception
            ExceptionManager.Publish(eR)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, eR)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''''''''''''''''''''''''''''''''''''''' GHU Toolbar Hidden Event '''''''''''''''''''''''''''''''''''''
    ''' 	Event Name	    :	btnGHUHidden_ServerClick
    ''' 	Event Arguments	:	sender, e
    ''' 	Event Handles	:	btnGHUHidden.ServerClick
    ''' 	Purpose			:   Implements Updates in Get Hash Update Mechanism According TO Tbar Button (This will Fetch Updated Row With Another Instance of XMLDOC,Locate Corresponding Row in Session Dataset And Merge the updated Row)

    Private Sub btnGHUHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
        Try
            ' A value of "1" clears the toolbar to "Z" and returns to the previous action instead
            ' of running the update.
            If HdnErrMsgvalue.Value = "1" Then
                ToolTxt.Value = "Z"
                PrevToolTxt.Value = "Z"
                FnChangeToPreTBAction()
            Else
                FnGHUToolBarAction(Me.ToolTxt.Value.Trim(), False)
            End If
        Catch eR As Exception
            ExceptionManager.Publish(eR)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, eR)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub


    ''''''''''''''''''''''''''' Click of Page Navigationg Button (Child Pages Only) '''''''''''''''''''''''''
    ''' 	Event Name	    :	BtnParent_ServerClick
    ''' 	Event Arguments	:	sender, e
    ''' 	Event Handles	:	BtnParent.ServerClick
    ''' 	Purpose			:   Implements Closure Of The Page and Retains The Control To The Parent Page Along With Parent Page Values

    Private Sub BtnParent_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick
        Try
            ProcBtnUp()
            Session("BtnTriggered") = "BtnParent"
        Catch eR As Exception
            ExceptionManager.Publish(eR)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, eR)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub


    ''''''''''''''''''''''''' Click of Page Navigationg Button (Parent Pages Only) '''''''''''''''''''''''
    ''' 	Event Name	    :	BtnClose_ServerClick
    ''' 	Event Arguments	:	sender, e
    ''' 	Event Handles	:	 BtnClose.ServerClick
    ''' 	Purpose			:   Implements Closure Of The Page and Retains The Control To The Parent Page Along With Parent Page Values

    Private Sub BtnClose_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick
        Try
            ProcBtnClose()
        Catch eR As Exception
            ExceptionManager.Publish(eR)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, eR)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub


    ''''''''''''''''''''''''''''''' Click Mode back to Get it (Child Record Page Only) ''''''''''''''''''''
    ''' 	Event Name	    :	btnGetIt_ServerClick
    ''' 	Event Arguments	:	sender, e
    ''' 	Event Handles	:	btnGetIt.ServerClick
    ''' 	Purpose			:   Implements Getting Back To Get it mode Where a New Order is added or child results are refreshed
    Private Sub btnGetIt_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetIt.ServerClick
        Try
            FnGetIt()
        Catch eR As Exception
            ExceptionManager.Publish(eR)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, eR)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''''''''''''''''''''''''''''''''''''' Page Message BOx Hidden Button '''''''''''''''''''''''''''''''''''
    ''' 	Event Name	    :	btnHdnErrMsg_ServerClick
    ''' 	Event Arguments	:	sender, e
    ''' 	Event Handles	:	btnHdnErrMsg.ServerClick
    ''' 	Purpose			:   Implements Posting in Get Hash Post Mechanism According to Toolbar Button (This wll update session, perform secondary validation and fire get hash post)

    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        Dim strAction As String
        Dim strArg() As String

        Try

            strAction = HdnErrMsgvalue.Value

            ' "Y" is the user accepting the message. blnAllowOverride is a field, so it holds only
            ' for this request's rerun of the toolbar action under the previous operation tag.
            If strAction = "Y" Then
                blnAllowOverride = True
                FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                FnToolbarActions(Me.ToolTxt.Value.Trim(), True)
                HdnErrMsgvalue.Value = ""
            Else
                ' After a security or init failure, closing the message navigates up. Child pages
                ' also set BtnUp so the parent's load restores its own toolbar state.
                If ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                    If IsChildPage Then
                        Session("BtnTriggered") = "BtnUp"
                    End If
                    ViewState("IsFromPostBack") = "False"
                    Exit Sub
                End If

                If Not IsNothing(ViewState("IsFromEvent")) Then
                    ' The string is "True#btnHidden", written by btnHidden_ServerClick. Splitting
                    ' it leaves IsFromEvent as "True" and puts focus back on btnHidden. The "True"
                    ' value then skips the restore of the previous toolbar action below.
                    strArg = ViewState("IsFromEvent").Split("#")
                    Select Case strArg.Length
                        Case 0
                            ViewState("IsFromEvent") = "False"
                        Case 1
                            ViewState("IsFromEvent") = strArg(0)
                        Case 2
                            ViewState("IsFromEvent") = strArg(0)
                            SetFocus(strArg(1))
                    End Select
                End If
                If Not ViewState("IsFromEvent") = "True" Then
                    'evOprtnTag contains'C' and SaveClicked
                    If ToolTxt.Value = "C" Then

                        'Need Not be Called For Save, Refresh and if there are No Tasks

                        If Me.FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("Process")) Then
                            If blnHasChildPage Then
                                ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                                ViewState("PreTBAction") = "M"
                            End If
                        End If
                    End If


                    ' The order matters: field values come back from the dataset first, then the
                    ' operation tag and toolbar are reset to the previous action, and the record
                    ' is marked modified.
                    FnRetriveFromDs() 'Retrieve Values from respective Dataset
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                    ToolTxt.Value = ViewState("PreTBAction")
                    FnRecModifyStatus(True)
                    FnChangeToPreTBAction()
                Else
                    ViewState("IsFromEvent") = "False"
                End If
            End If

        Catch eR As Exception
            ExceptionManager.Publish(eR)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, eR)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

#End Region
End Class

End Namespace
