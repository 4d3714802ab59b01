' Members of UL_MiscTrans_Add_BPVRO that none of its pieces holds but its code and the page's events call:
' written from the sibling bank payment voucher screen's (UL_MiscTrans_Add_BPVSO) same members, on this screen's controls.
Imports System.Data
Imports System.Xml
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports TTDateWeb.TTControl
Imports WELNONO.FAS.OM
Imports WELNONO.SAM
Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.TTAuditTrail
Imports WELNONOFRW.FRW.TTDeveloper
Imports WELNONOFRW.FRW.TTErrorHandler
Imports WELNONOFRW.FRW.TTXMLMessage

Imports WELNONO.Global_asax

Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_BPVRO
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs before Load and only builds the page's controls. If InitializeComponent fails, the
    ''' exception is published and turned into a message in the current language (strlang). The
    ''' message is stored in Session("TTErrMsg") and the user is redirected to the shared error
    ''' page. Every handler in this class ends with the same three steps.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Try

            'CODEGEN: Initialize the page
            InitializeComponent()

        Catch ex As Exception
            TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' ******************************************************************************** 
    '''    Description:    Initialise the Page, Setting the Page Title, Form Header. 
    '''                    Protect the Page from being unauthorized ,Disable/Enable the 
    '''                    Links according to the rights of the User
    '''    Actions:        Page Load Event
    '''    Created on:     2008
    '''    <Modifications>
    '''                      <Modified By>
    '''                      <Modified Date>
    '''                      <Brief description about the Modification> 
    '''    </Modifications>
    ''' ********************************************************************************   
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The order here matters. The session timer and the login check come first, then the
        ' menu-rights check, then state loading. On the first request the dataset, captions and
        ' combos are built; on a postback they are restored. Only a run that reaches the end
        ' writes the entity collection and dsFlds back to storage. Each Exit Sub on the way skips
        ' that save.
        Try
            ' Session.Timeout is in minutes, so a 20 minute timeout gives 20 * 60 * 1000 =
            ' 1,200,000 ms. The script is registered again in every response, so the client timer
            ' restarts on each round trip.
            Dim Strscr As String = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & (Session.Timeout * 60 * 1000) & ")</script>"

            RegisterStartupScript("SessionExp", Strscr)
            ' Session values come back as Object, and in this comparison a missing value compares
            ' equal to the empty string. So an absent user id and an empty user id both send the
            ' browser to the login page. Nothing is saved before leaving.
            If Session("evUsrId") = "" Then
                Dim strlogin As String
                strlogin = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                RegisterStartupScript("Login", strlogin)
                Exit Sub
            End If
            ' The child-page flag is worked out only on the first request. On postbacks it is read
            ' back from ViewState, and CBool of a missing entry gives False, so a page without
            ' that entry behaves as a top-level page.
            If Not IsPostBack Then
                FnVerifyChildPage()
                FnInitScrSessions()
            Else
                IsChildPage = CBool(ViewState("IsChildPage"))
            End If 'Not (IsPostBack)
            ' The session id serves as the unique id passed to the security and audit calls below.
            Session("UNQID") = Session.SessionID
            Dim arrMenuRightsWithStatusMsg As String()

            ' Rights are checked on every request, not only the first. The call uses the second
            ' field of HdnPageQryStrVal, which is also the prefix of every page-keyed session
            ' entry in this class. In the returned array, element 0 equal to "-1" means the user
            ' may use the page, and element 1 carries the status message.
            arrMenuRightsWithStatusMsg = objSecurity.FuncisMnuValid(Session("UNQID"), CType(Session("evUsrId"), String), FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, Session("evBrId"), Session("evJobRole"), StrErrMsg)
            If Not (arrMenuRightsWithStatusMsg(0) = "-1") Then 'no rights on Page
                ' When rights are refused, the first request shows the message page with tag "PB"
                ' and sets IsFromPostBack. The request after that (here, or the message handling
                ' in btnHdnErrMsg_ServerClick) sees the flag and leaves through ProcBtnUp instead
                ' of showing the message again.
                If Me.ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                    Exit Sub
                End If
                Me.ViewState("IsFromPostBack") = "True"
                StrRtnErrMsg = arrMenuRightsWithStatusMsg(1)
                FnShowMsgPage("PB", False)
                Exit Sub
            End If
            ' The screen type in the session is consumed once. It is copied to ViewState and to
            ' HdnScrType, then blanked, so a later page opened in the same session does not
            ' inherit it.
            If Session("evScrType") <> Nothing And Not Trim(CType(Session("evScrType"), String)) = "" Then
                ViewState("ScrType") = Trim(CType(Session("evScrType"), String))
                Session("evScrType") = ""
                HdnScrType.Value = Trim(CType(ViewState("ScrType"), String))
            End If
            GetEntColFrmStorage()
            ProcRefreshSessions()
            ' fnOnProcessStart runs on the client when btnHidden is clicked. It is paired with
            ' fnOnProcessEnd, which Page_PreRender registers in every response.
            btnHidden.Attributes.Add("onclick", "fnOnProcessStart();")
            If Not Page.IsPostBack Then
                If Not IsChildPage Then
                    BtnParent.Visible = False
                End If

                BtnClose.Visible = False
                ' An operation tag starting with "V" is the view case. There the dataset comes
                ' from the session. Every other tag builds a fresh empty dataset and initial
                ' entity values.
                If Not Strings.Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    FnInitDataset()
                    procInitEntVar()
                Else
                    GetDsfldsFrmSession()
                End If
                ProcAsgnEntValues()
                ' The caption XML is built once, filled with this screen's values and then kept in
                ' objOMan and in ViewState. Postbacks (the Else branch below) restore it from
                ' ViewState without rebuilding it.
                StrXmlCaption = FnXMLforCaption()
                Dim xmlCaption As New XmlDocument
                xmlCaption.LoadXml(StrXmlCaption)
                ProcAsgnValToCaptn(xmlCaption)
                StrXmlCaption = xmlCaption.InnerXml
                objOMan.ScrXmlCaption = StrXmlCaption
                ViewState("StrXmlCaption") = StrXmlCaption
                ' The schema is taken from dsFlds as it exists at this point. FnInitDataset or
                ' GetDsfldsFrmSession must therefore already have run. The schema is kept in
                ' ViewState for the same reason as the captions.
                StrDetXmlSchema = dsFlds.GetXmlSchema()
                objOMan.ScrXmlSchema = StrDetXmlSchema
                ViewState("StrDetXmlSchema") = StrDetXmlSchema
                ' A "PageLoad" audit entry is written only on the first request. It uses the first
                ' field of HdnPageQryStrVal.
                objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", CType(Session("evUsrId"), String), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "PageLoad")
                ' Both combos must be filled before anything calls FnRetriveFromDs. That method
                ' selects stored values with FindByValue, so the stored transaction type and
                ' currency must be among the list items.
                FnFillcombo(CBOTxnType, "TXNTYP")
                FnFillcombo(CBOTxnCyID, "CY")
                Dim strDate As String = Format((TTDValueDt.Text), Global_asax.DateFormat)
                If Strings.Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then 'To set the initial Combo select for the View Page alone
                    ProcViewPgOpenAction()
                End If
                'blk opp action
                If Not Session("BtnTriggered") Is Nothing Then
                    ' BtnTriggered is left by BtnParent_ServerClick or btnHdnErrMsg_ServerClick on
                    ' the previous request. It is removed as soon as it is read, so it acts only
                    ' once.
                    If Session("BtnTriggered") = "btnGetIt" Then
                        Session.Remove("BtnTriggered")
                        FnGetItAction()
                    ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                        Session.Remove("BtnTriggered")
                        Session.Remove("PrntIDs")
                        ' The parent's toolbar action is kept under "<page>PrntTlBarAXN". When it
                        ' is empty the load stops here, before the storage save. Page_PreRender
                        ' removes the key on this same first request.
                        Dim strTask As String = CType(Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN"), String)
                        If strTask = "" Then
                            Exit Sub
                        Else
                            ' The operation tag is switched to the parent's action before the
                            ' entity collection and dataset are reloaded. The page-keyed dataset
                            ' is also copied to Session("Dsflds"), so it survives the toolbar
                            ' action below.
                            FnChangeColValues("evOprtnTag", strTask, False)
                            GetEntColFrmStorage()
                            GetDsfldsFrmSession()
                            Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "Dsflds")
                        End If
                        ' Steps: run the pending task, show the dataset, then replay the parent's
                        ' action through FnToolbarActions. After that, dsFlds is replaced by the
                        ' copy kept in Session("Dsflds") and the controls are filled again, so the
                        ' screen shows the dataset as it stood before the action ran.
                        FnExecuteTask(False)
                        FnRetriveFromDs()
                        ToolTxt.Value = CType(Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN"), String)
                        FnToolbarActions(ToolTxt.Value, True)
                        dsFlds = CType(Session("Dsflds"), DataSet)
                        Session.Remove("Dsflds")
                        FnRetriveFromDs()
                    End If

                End If
                ' Outside view mode a child page shows BtnParent, rebuilds an empty dataset and
                ' reads its values from the session. A top-level page shows BtnClose and cancels
                ' when no toolbar action is pending ("Z" or empty).
                If Not Strings.Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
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
                    Dim objRet As Object
                    ' FnPageInitFuncs returns "-1" on success. Any other value shows the message
                    ' page, tagged with the operation's first letter, and marks IsFromPostBack so
                    ' that the next request leaves the page.
                    objRet = FnPageInitFuncs()
                    If Not objRet = "-1" Then 'no rights on Page
                        Me.ViewState("IsFromPostBack") = "True"
                        FnShowMsgPage(Strings.Left(FnRtnColValue("evOprtnTag"), 1), False)
                        Exit Sub
                    Else
                        FnRetriveFromDs()
                        ' The current toolbar letter is prefixed to the dynamic-toolbar value. For
                        ' example, ToolTxt "A" and an existing value "X" give "A#P|Y:X".
                        HdnDynTlBrChange.Value = ToolTxt.Value & "#P|Y:" & HdnDynTlBrChange.Value
                        ' The task group in force after the first load is kept as the default for
                        ' later requests.
                        ViewState("DefaultOMTask") = ViewState("OMTaskGroup")
                        ' A toolbar action chosen here in view mode is left under this screen's CALLED key with the
                        ' voucher in the session (see FnToolbarActions): the voucher's number is taken and the action run.
                        Dim strCalled As String = CType(Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "CALLED"), String)
                        Dim dsCalled As DataSet = CType(Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "Dsflds"), DataSet)
                        ' Len = 1 accepts only a single toolbar letter. The table check ensures
                        ' the session entry is a voucher dataset, and that table must hold at
                        ' least one row for Rows(0) to be read.
                        If Len(strCalled) = 1 AndAlso Not dsCalled Is Nothing AndAlso dsCalled.Tables.Contains("INT_tMiscTxnHdr") Then
                            TXTFASTxnID.Text = FnChkDBNull(dsCalled.Tables("INT_tMiscTxnHdr").Rows(0).Item("FASTxnID"), "String")
                            ToolTxt.Value = strCalled
                            FnToolbarActions(strCalled, True)
                        End If
                    End If
                End If
            Else
                ' On postback the caption and schema strings come back from ViewState into
                ' objOMan. Postbacks therefore depend on the first request having stored them.
                StrDetXmlSchema = CType(ViewState("StrDetXmlSchema"), String)
                StrXmlCaption = CType(ViewState("StrXmlCaption"), String)
                objOMan.ScrXmlCaption = StrXmlCaption
                objOMan.ScrXmlSchema = StrDetXmlSchema

                GetEntColFrmStorage()
                GetDsfldsFrmSession()
            End If
            ' Saving here keeps the session copies in step with whatever this request changed. The
            ' postback handlers run after Load and read the same fields.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()


        Catch ex As Exception
            ' Any failure in loading goes to the error page. The storage save above is then
            ' skipped for this request.
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try  ' End of try  
    End Sub 'End of Page_Load

    ''' **********************************************************************************
    '''    Description:    Registering the startup script for avoiding options when we try
    '''                    to modify the record while some other process is active.
    '''    Actions:        Page PreRender Event
    '''    Created on:     2008
    '''    <Modifications>
    '''                      <Modified By>
    '''                      <Modified Date>
    '''                      <Brief description about the Modification> 
    '''    End Modifications
    ''' ***********************************************************************************
    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        ' Runs after the postback handlers, so it sees their changes to ViewState and to the
        ' registered scripts.
        Try


            Dim strScr As String
            Dim strPageName As String
            strPageName = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' On a first request the parent action and CALLED entries have already been used by
            ' Page_Load. They are removed here, so a later first load of this page does not replay
            ' them.
            If Not IsPostBack Then
                If Not Session(strPageName & "PrntTlBarAXN") Is Nothing Then
                    Session.Remove(strPageName & "PrntTlBarAXN")
                End If
                If Not Session(strPageName & "CALLED") Is Nothing Then
                    Session.Remove(strPageName & "CALLED")
                End If
            End If
            ' FnExecuteTask(True) runs only when no "ExecuteTask" script has been registered
            ' earlier in the request. This keeps the task script from being registered twice.
            If Not IsStartupScriptRegistered("ExecuteTask") Then
                FnExecuteTask(True)
            End If
            ' Re-registers the client script for the current task group on every response where a
            ' group is set. The client keeps that state across round trips.
            If Not ViewState("OMTaskGroup") = Nothing Then
                ProcRegStartOMTask(CType(ViewState("OMTaskGroup"), String), False)
            End If

            ' Ends the busy state that fnOnProcessStart began on the client.
            strScr = "<script language=JavaScript>"
            strScr = strScr + "fnOnProcessEnd();<"
            strScr = strScr + "/script>"
            RegisterStartupScript("OnProcessEnd", strScr)

            ' When the value typed in txtGetIt matches this screen's own acronym, the stored
            ' acronym is cleared and the record is fetched directly. An empty txtGetIt never
            ' triggers this.
            If txtGetIt.Value <> "" And txtGetIt.Value = HDNQryVUAcronym.Value Then
                Session("ACRONYM") = Nothing
                FnGetIt()
            End If

        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try  ' End of try  
    End Sub 'End of Page_PreRender

    ''' ********************************************************************************
    '''    Description:    Calling the ToolBar Events as per Toolbar Action
    '''    Actions:        Click Event of btnToolHidden Link Button
    '''    Created on:     2008
    '''    <Modifications>
    '''                      <Modified By>
    '''                      <Modified Date>
    '''                      <Brief description about the Modification> 
    '''    End Modifications
    ''' ********************************************************************************
    Private Sub btnToolHidden_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnToolHidden.ServerClick
        ' Every toolbar click posts back through this hidden button. The chosen action letter
        ' travels in ToolTxt. Passing False differs from the calls in Page_Load, which pass True.
        Try
            FnToolbarActions(ToolTxt.Value.Trim, False)
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try  ' End of try  
    End Sub 'End of btnToolHidden_ServerClick

    ''' ********************************************************************************
    '''    Description:    Triggers when btnHidden button is fired 
    '''    Actions:        Click Event of btnHidden Link Button 
    '''    Created on:     2008
    '''    <Modifications>
    '''                      <Modified By>
    '''                      <Modified Date>
    '''                      <Brief description about the Modification> 
    '''    End Modifications
    ''' ********************************************************************************
    Private Sub btnHidden_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnHidden.ServerClick
        ' FnUIEventRtnFuncs returns "-1" on success.
        Try
            Dim objRet As Object
            objRet = FnUIEventRtnFuncs("btnHidden", "ServerClick")
            ' On failure, IsFromEvent is set to "True#btnHidden". btnHdnErrMsg_ServerClick later
            ' splits this value to restore the flag and put focus back on btnHidden.
            If Not objRet = "-1" Then 'error
                Me.ViewState("IsFromEvent") = "True#btnHidden"
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                FnGetOMTaskGroup(dsFlds)
                Exit Sub
            Else
                ' On success the controls are refilled from dsFlds and session values are taken
                ' from the returned data. Any special value left in evOMSplValue is emitted as a
                ' startup script.
                FnRetriveFromDs()
                FnAssgnSessValFrmOM()
                If Not FnRtnColValue("evOMSplValue") = "" Then
                    Dim strSplValue As String
                    strSplValue = FnRtnColValue("evOMSplValue")
                    RegisterStartupScript("btnHidden", strSplValue)
                End If
            End If
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try  ' End of try  
    End Sub 'end of btnHidden_ServerClick

    Private Sub btnGHUHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
        Try
            ' A value of "1" means the message came from a stored procedure. Both the current and
            ' previous toolbar actions are reset to "Z" before returning to the previous toolbar
            ' state. Any other value runs the requested toolbar action.
            If (HdnErrMsgvalue.Value = "1") Then 'Implemented for ErrorMsgFromSPCalled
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

    ''' ********************************************************************************
    '''    Description:    Generating a RefreshData On clicking BtnParent
    '''    Actions:        Click Event of BtnParent Link Button
    '''    Created on:     2008
    '''    <Modifications>
    '''                      <Modified By>
    '''                      <Modified Date>
    '''                      <Brief description about the Modification> 
    '''    End Modifications
    ''' *********************************************************************************   
    Private Sub BtnParent_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles BtnParent.ServerClick
        ' A pending acronym is moved into txtGetIt and cleared from the session. A client script
        ' then clicks btnGetIt, so the fetch happens on the next postback. Without an acronym the
        ' page goes up a level and leaves BtnTriggered for the next Page_Load to act on.
        Try
            If Not Session("ACRONYM") = Nothing Then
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
        End Try  ' End of try  
    End Sub 'End of BtnParent_ServerClick

    ''' ********************************************************************************
    '''    Description:    Generating a RefreshData On clicking BtnClose
    '''    Actions:        Click Event of BtnClose Link Button
    '''    Created on:     2008
    '''    <Modifications>
    '''                      <Modified By>
    '''                      <Modified Date>
    '''                      <Brief description about the Modification> 
    ''' End Modifications
    ''' *************************************************************************************
    Private Sub BtnClose_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles BtnClose.ServerClick
        ' Closing is left entirely to ProcBtnClose.
        Try
            ProcBtnClose()
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try  ' End of try  
    End Sub 'End of BtnClose_ServerClick

    ''' <summary>
    ''' Clears the page's fields at the end of the request. Anything that must survive was already
    ''' written to the session or ViewState during Load and the handlers.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload

        Try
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
        End Try  ' End of try  
    End Sub 'End of Page_Unload

    ''' <summary>
    ''' Fetches the record for the value in txtGetIt; Page_PreRender calls the same method when the
    ''' acronym matches.
    ''' </summary>
    Private Sub btnGetIt_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetIt.ServerClick
        Try
            FnGetIt()

        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub

    ''' <summary>
    ''' Handles the client's reply to a message box. Three cases are tried in order: an override of
    ''' business-rule exceptions, the follow-up to a rights or initialisation refusal, and a return
    ''' to the previous toolbar action.
    ''' </summary>
    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnHdnErrMsg.ServerClick
        'Implemented for OverRideErrMsgFromSQLRules: Start
        Dim errMsgVal As String
        ' Set only when the reply "N" answers a Process message during toolbar action "C". It
        ' makes the handler cancel instead of restoring the earlier action.
        Dim boolEXitFun As Boolean = False
        Try
            errMsgVal = HdnErrMsgvalue.Value
            ' A "Y" reply is honoured only when the stored message contains the BRExceptions type.
            ' The type nodes are upper case, as the OM writes them. The operation tag
            ' goes back to the action before the toolbar, and the action runs again with override
            ' allowed. The hidden value is cleared so a later postback does not override again.
            If errMsgVal = "Y" And FnIsMsgTypeExist(Me.ViewState("StrRtnErrMsg"), UCase("BRExceptions")) Then
                blnAllowOverride = True
                FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                FnToolbarActions(ToolTxt.Value.Trim, True)
                HdnErrMsgvalue.Value = "" 'Reset the value
                Exit Sub
            End If
            'Implemented for OverRideErrMsgFromSQLRules: End
            If Me.ViewState("IsFromPostBack") = "True" Then
                ProcBtnUp()
                If IsChildPage Then
                    Session("BtnTriggered") = "BtnUp"
                End If

                Me.ViewState("IsFromPostBack") = "False"
                Dim strPageName As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                Session(strPageName & "EntColl") = Nothing
                Session(strPageName & "Dsflds") = Nothing

                Exit Sub
            End If
            ' IsFromEvent holds "True" or "True#<control>". For example, "True#btnHidden" becomes
            ' "True", and focus goes to btnHidden.
            If Not IsNothing(Me.ViewState("IsFromEvent")) Then
                Dim StrArray() As String = Me.ViewState("IsFromEvent").Split("#")
                Select Case StrArray.Length
                    Case 0
                        Me.ViewState("IsFromEvent") = "False"
                    Case 1
                        Me.ViewState("IsFromEvent") = StrArray(0)
                    Case 2
                        Me.ViewState("IsFromEvent") = StrArray(0)
                        'Set focus
                        SetFocus(StrArray(1))
                End Select
            End If
            ' Runs when the message did not come from a failed btnHidden event.
            If Not Me.ViewState("IsFromEvent") = "True" Then
                ' For toolbar action "C" with a Process message: a reply of "N" cancels.
                ' Otherwise, when a child page exists, the current operation tag is saved and the
                ' previous action becomes "M".
                If ToolTxt.Value = "C" Then
                    If FnIsMsgTypeExist(Me.ViewState("StrRtnErrMsg"), UCase("Process")) Then
                        If errMsgVal = "N" Then
                            boolEXitFun = True
                        ElseIf blnHasChildPage Then
                            Me.ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                            Me.ViewState("PreTBAction") = "M"
                        End If
                    End If
                End If
                FnRetriveFromDs()
                ' Example: ToolTxt "C", a Process message and the reply "N". PreTBAction becomes
                ' "Z" and the record is cancelled, so the lines below then set both the operation
                ' tag and ToolTxt to "Z".
                If boolEXitFun Then
                    Me.ViewState("PreTBAction") = "Z"
                    ProcCancelAction()
                ElseIf (StrScrType = "V") And (Me.ViewState("PreTBAction") = "V") Then
                    Me.ViewState("PreTBAction") = "Z"
                    FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"), False)
                    FnToolbarActions(Me.ViewState("PreTBAction"), True)
                End If
                ' Whatever branch ran, the operation tag and ToolTxt end up equal to PreTBAction.
                ' The record is then marked as modified and the toolbar returns to that action.
                FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"), False)
                ToolTxt.Value = Me.ViewState("PreTBAction")
                FnRecModifyStatus(True)
                FnChangeToPreTBAction()
            Else
                ' Clears the event flag after the message from btnHidden, so the next message
                ' follows the normal path.
                Me.ViewState("IsFromEvent") = "False"
            End If

        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Builds an empty dataset named DETAIL with five tables, each holding one row. The table and
    ''' column names must match FnAssignToDataset and FnRetriveFromDs, which use row 0 of each
    ''' table. Page_Load takes the XML schema from this shape. Columns are added after the row, so
    ''' every field of the new row starts as DBNull.
    ''' </summary>
    Function FnInitDataset()
        Try
            Dim dr1, dr2, dr3, dr4, dr5, dr6, dr7 As DataRow
            Dim dc As DataColumnCollection

            ' Replaces any dataset held in dsFlds; earlier contents are lost.
            dsFlds = New DataSet
            dsFlds.DataSetName = "DETAIL"

            '----- Control Table
            dsFlds.Tables.Add("TBLCONTROL")
            dr1 = dsFlds.Tables("TBLCONTROL").NewRow
            dsFlds.Tables("TBLCONTROL").Rows.Add(dr1)
            dc = dsFlds.Tables("TBLCONTROL").Columns
            With dc
                .Add("IBTNo", Type.GetType("System.String"))
                .Add("TranDet_GrdXml", Type.GetType("System.String"))
                .Add("TranDet_TotXml", Type.GetType("System.String"))
                .Add("TranDet_DelRows", Type.GetType("System.String"))
                ' Only the grid count and the two amounts are typed as numbers. Every other field,
                ' including the cheque amount in the header table, is stored as text.
                .Add("TranDet_GridRecCnt", Type.GetType("System.Int32"))
                .Add("DrAmt", Type.GetType("System.Double"))
                .Add("CrAmt", Type.GetType("System.Double"))
                .Add("OprBrID", Type.GetType("System.String"))
                .Add("BOID", Type.GetType("System.String"))
            End With

            '----- Table Data: FAS MISC Hdr
            dsFlds.Tables.Add("INT_tMiscTxnHdr")
            dr2 = dsFlds.Tables("INT_tMiscTxnHdr").NewRow
            dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(dr2)
            dc = dsFlds.Tables("INT_tMiscTxnHdr").Columns
            With dc
                .Add("FASTxnID", Type.GetType("System.String"))
                .Add("IsRvrsl", Type.GetType("System.String"))
                .Add("BusnDt", Type.GetType("System.String"))
                .Add("InsGrpID", Type.GetType("System.String"))
                .Add("Attach", Type.GetType("System.String"))
                .Add("cashamt", Type.GetType("System.String"))
                .Add("TXTtrBrID", Type.GetType("System.String"))
                .Add("TXTTrnACNo", Type.GetType("System.String"))
                .Add("TXTCHQSlNo", Type.GetType("System.String"))
                .Add("TXTCHQNo", Type.GetType("System.String"))
                .Add("TTDCHQDt", Type.GetType("System.String"))
                .Add("TXTInFavour", Type.GetType("System.String"))
                .Add("TTNDAcctlsas", Type.GetType("System.String"))
            End With

            '----- Table Data: FAS MISC Det
            dsFlds.Tables.Add("INT_tMiscTxnDet")
            dr3 = dsFlds.Tables("INT_tMiscTxnDet").NewRow
            dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(dr3)
            dc = dsFlds.Tables("INT_tMiscTxnDet").Columns
            With dc
                .Add("TxnType", Type.GetType("System.String"))
                .Add("TxnCyID", Type.GetType("System.String"))
                .Add("ValueDt", Type.GetType("System.String"))
                .Add("DBrID", Type.GetType("System.String"))
                .Add("BrID", Type.GetType("System.String"))
                .Add("DPrdID", Type.GetType("System.String"))
                .Add("PrdID", Type.GetType("System.String"))
                .Add("DGlHeadID", Type.GetType("System.String"))
                .Add("GlHeadID", Type.GetType("System.String"))
                .Add("DAcctID", Type.GetType("System.String"))
                .Add("AcctID", Type.GetType("System.String"))
                .Add("Narration", Type.GetType("System.String"))
                .Add("TxnInsGrpSlNo", Type.GetType("System.String"))
                .Add("TxnIDHdr", Type.GetType("System.String"))
                .Add("OptnType", Type.GetType("System.String"))
                .Add("OptnTypeID", Type.GetType("System.String"))
                .Add("OptnID", Type.GetType("System.String"))
                .Add("TTNDAcctlsas", Type.GetType("System.String"))
            End With

            '----- Table ControlsDef
            dsFlds.Tables.Add("TBLCONTROLDEF")
            dr6 = dsFlds.Tables("TBLCONTROLDEF").NewRow
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dr6)
            dc = dsFlds.Tables("TBLCONTROLDEF").Columns
            With dc
                .Add("HDU_PK_ID", Type.GetType("System.String"))
                .Add("URL", Type.GetType("System.String"))
                .Add("DynTlBrChange", Type.GetType("System.String"))
                .Add("DisableAll", Type.GetType("System.String"))
            End With

            dsFlds.Tables.Add("TBLOMTASK")
            dr7 = dsFlds.Tables("TBLOMTASK").NewRow
            dsFlds.Tables("TBLOMTASK").Rows.Add(dr7)
            dc = dsFlds.Tables("TBLOMTASK").Columns
            With dc
                .Add("CTLID", Type.GetType("System.String"))
                .Add("ENABLE", Type.GetType("System.String"))
                .Add("VISIBLE", Type.GetType("System.String"))
                .Add("READONLY", Type.GetType("System.String"))
                .Add("ROWHIDE", Type.GetType("System.String"))
                .Add("CLEARCTL", Type.GetType("System.String"))
                .Add("FOCUSTOCTRL", Type.GetType("System.String"))
            End With


        Catch Ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Copies the controls into row 0 of each table. An empty table gets a new row first, so the
    ''' method also works on a dataset whose rows were removed. FnRetriveFromDs performs the reverse
    ''' copy, so a field added here must also be added there and in FnInitDataset.
    ''' </summary>
    Function FnAssignToDataset()
        Try
            Dim dr1, dr2, dr3, dr4, dr5, dr6, dr7 As DataRow
            Dim dc As DataColumnCollection

            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                dr1 = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(dr1)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("IBTNo") = HDNIBTNo.Value
                ' The grid is stored as four values: its XML, its totals XML, the deleted rows and
                ' the record count.
                .Item("TranDet_GrdXml") = GRDTranDet.GetGridXml
                .Item("TranDet_TotXml") = GRDTranDet.GetTotXml
                .Item("TranDet_DelRows") = GRDTranDet.GetDelRows
                .Item("TranDet_GridRecCnt") = GRDTranDet.GetRecCnt
                .Item("DrAmt") = TTNDrAmt.NumericValue
                .Item("CrAmt") = TTNCrAmt.NumericValue
                .Item("OprBrID") = HDNOprBrID.Value
                .Item("BOID") = HDNBOID.Value '' Unit Node Matuirity BPV- VSO
            End With

            If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then
                dr2 = dsFlds.Tables("INT_tMiscTxnHdr").NewRow
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(dr2)
            End If
            With dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)
                .Item("FASTxnID") = TXTFASTxnID.Text
                ' The check box is stored through FnRtnBlnValue and read back through
                ' FnSetBlnValue in FnRetriveFromDs.
                .Item("IsRvrsl") = FnRtnBlnValue(CHKIsRvrsl)
                .Item("BusnDt") = LBLBusnDt.Text
                .Item("InsGrpID") = HDNInsGrpID.Value
                .Item("Attach") = lblfilename.Text

                .Item("cashamt") = TTNChquehAmt.NumericValue '' Added  for 2540
                .Item("TXTtrBrID") = TXTtrBrID.Text '' Added  for 2540
                .Item("TXTTrnACNo") = TXTTrnACNo.Text '' Added  for 2540
                .Item("TXTCHQSlNo") = TXTCHQSlNo.Text '' Added  for 2540
                .Item("TXTCHQNo") = TXTCHQNo.Text '' Added  for 2540
                .Item("TTDCHQDt") = TTDCHQDt.Text '' Added  for 2540
                .Item("TXTInFavour") = TXTInFavour.Text '' Added  for 2540

            End With

            If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                dr3 = dsFlds.Tables("INT_tMiscTxnDet").NewRow
                dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(dr3)
            End If
            With dsFlds.Tables("INT_tMiscTxnDet").Rows(0)
                ' Stores the selected values of the combos, not their visible text.
                .Item("TxnType") = CBOTxnType.SelectedItem.Value
                .Item("TxnCyID") = CBOTxnCyID.SelectedItem.Value
                .Item("ValueDt") = TTDValueDt.Text
                .Item("DBrID") = DTXTBrID.Text
                .Item("BrID") = TXTBrID.Text
                .Item("DPrdID") = DTXTPrdID.Text
                .Item("PrdID") = TXTPrdID.Text
                .Item("DGlHeadID") = DTXTGlHeadID.Text
                .Item("GlHeadID") = TXTGlHeadID.Text
                .Item("DAcctID") = DTXTAcctID.Text
                .Item("AcctID") = TXTAcctID.Text
                ' The narration is stored encoded and decoded again by FnRetriveFromDs.
                .Item("Narration") = objEncoder.Encode(MULNarration.Text)
                .Item("TxnInsGrpSlNo") = HDNTxnInsGrpSlNo.Value
                .Item("TxnIDHdr") = HDNTxnIDHdr.Value
                .Item("OptnType") = HDNOptnType.Value
                .Item("OptnTypeID") = HDNOptnTypeID.Value
                .Item("OptnID") = HDNOptnID.Value
                .Item("TTNDAcctlsas") = TTNDAcctlsas.Text '' Added  for 2440 

            End With

            'Assign to table Controls

            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                dr6 = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dr6)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = HDN_HDU_PK_ID.Value
                .Item("URL") = HDN_URL.Value
                .Item("DynTlBrChange") = HdnDynTlBrChange.Value
                .Item("DisableAll") = HDNDisableAll.Value
            End With

            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                dr7 = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(dr7)
            End If
            ' The task table is given a row, then ProcClearOMTaskDS runs on the dataset.
            ProcClearOMTaskDS(dsFlds)
        Catch Ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Fills the status bar and the controls from the entity collection and row 0 of each table.
    ''' FnChkDBNull converts each field to the named type, so fields still DBNull since
    ''' FnInitDataset can be shown.
    ''' </summary>
    Function FnRetriveFromDs()
        Try
            sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")

            '----- Control Table
            Dim dr1, dr2, dr3, dr4, dr5, dr6, dr7 As DataRow

            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                dr1 = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(dr1)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                HDNIBTNo.Value = FnChkDBNull(.Item("IBTNo"), "String")
                GRDTranDet.GetGridXml = FnChkDBNull(.Item("TranDet_GrdXml"), "String")
                GRDTranDet.GetTotXml = FnChkDBNull(.Item("TranDet_TotXml"), "String")
                GRDTranDet.GetDelRows = FnChkDBNull(.Item("TranDet_DelRows"), "String")
                GRDTranDet.GetRecCnt = FnChkDBNull(.Item("TranDet_GridRecCnt"), "Int32")
                ' The amounts are written into the Text property, while FnAssignToDataset reads
                ' them from NumericValue.
                TTNDrAmt.Text = FnChkDBNull(.Item("DrAmt"), "Double")
                TTNCrAmt.Text = FnChkDBNull(.Item("CrAmt"), "Double")
                HDNOprBrID.Value = FnChkDBNull(.Item("OprBrID"), "String")
                HDNBOID.Value = FnChkDBNull(.Item("BOID"), "String")
            End With

            If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then
                dr2 = dsFlds.Tables("INT_tMiscTxnHdr").NewRow
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(dr2)
            End If
            With dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)
                TXTFASTxnID.Text = FnChkDBNull(.Item("FASTxnID"), "String")
                FnSetBlnValue(CHKIsRvrsl, FnChkDBNull(.Item("IsRvrsl"), "String"))
                LBLBusnDt.Text = FnChkDBNull(.Item("BusnDt"), "String")
                HDNInsGrpID.Value = FnChkDBNull(.Item("InsGrpID"), "String")
                lblfilename.Text = FnChkDBNull(.Item("Attach"), "String")

                TTNChquehAmt.Text = FnChkDBNull(.Item("cashamt"), "Double")
                TXTtrBrID.Text = (FnChkDBNull(.Item("TXTtrBrID"), "String"))
                TXTTrnACNo.Text = (FnChkDBNull(.Item("TXTTrnACNo"), "String"))
                TXTCHQSlNo.Text = (FnChkDBNull(.Item("TXTCHQSlNo"), "String"))
                TXTCHQNo.Text = (FnChkDBNull(.Item("TXTCHQNo"), "String"))
                TTDCHQDt.Text = (FnChkDBNull(.Item("TTDCHQDt"), "String"))
                TXTInFavour.Text = (FnChkDBNull(.Item("TXTInFavour"), "String"))

            End With

            If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                dr3 = dsFlds.Tables("INT_tMiscTxnDet").NewRow
                dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(dr3)
            End If
            With dsFlds.Tables("INT_tMiscTxnDet").Rows(0)
                CBOTxnType.ClearSelection()
                ' The stored transaction type and currency must be present among the combo items.
                ' FindByValue returns Nothing for a value that is not there, and setting Selected
                ' on it then fails, sending the request to the error page.
                CBOTxnType.Items.FindByValue(FnChkDBNull(.Item("TxnType"), "String")).Selected = True
                CBOTxnCyID.ClearSelection()
                CBOTxnCyID.Items.FindByValue(FnChkDBNull(.Item("TxnCyID"), "String")).Selected = True
                TTDValueDt.Text = FnChkDBNull(.Item("ValueDt"), "String")
                DTXTBrID.Text = FnChkDBNull(.Item("DBrID"), "String")
                TXTBrID.Text = FnChkDBNull(.Item("BrID"), "String")
                DTXTPrdID.Text = FnChkDBNull(.Item("DPrdID"), "String")
                TXTPrdID.Text = FnChkDBNull(.Item("PrdID"), "String")
                DTXTGlHeadID.Text = FnChkDBNull(.Item("DGlHeadID"), "String")
                TXTGlHeadID.Text = FnChkDBNull(.Item("GlHeadID"), "String")
                DTXTAcctID.Text = FnChkDBNull(.Item("DAcctID"), "String")
                TXTAcctID.Text = FnChkDBNull(.Item("AcctID"), "String")
                ' Decodes the narration that FnAssignToDataset encoded.
                MULNarration.Text = objEncoder.Decode(FnChkDBNull(.Item("Narration"), "String"))
                HDNTxnInsGrpSlNo.Value = FnChkDBNull(.Item("TxnInsGrpSlNo"), "String")
                HDNTxnIDHdr.Value = FnChkDBNull(.Item("TxnIDHdr"), "String")
                HDNOptnType.Value = FnChkDBNull(.Item("OptnType"), "String")
                HDNOptnTypeID.Value = FnChkDBNull(.Item("OptnTypeID"), "String")
                HDNOptnID.Value = FnChkDBNull(.Item("OptnID"), "String")
                TTNDAcctlsas.Text = FnChkDBNull(.Item("TTNDAcctlsas"), "String") '' Added  for 2440 
            End With

            ''Assign to Control Table Def
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                dr6 = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dr6)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                HDN_HDU_PK_ID.Value = FnChkDBNull(.Item("HDU_PK_ID"), "String")
                HDN_URL.Value = FnChkDBNull(.Item("URL"), "String")
                HdnDynTlBrChange.Value = FnChkDBNull(.Item("DynTlBrChange"), "String")
                HDNDisableAll.Value = FnChkDBNull(.Item("DisableAll"), "String")
            End With

            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                dr7 = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(dr7)
            End If
            ' The task table is read last, after all controls have been filled.
            FnGetOMTaskGroup(dsFlds)

        Catch Ex As Exception
            Throw
        End Try
    End Function

    Function FnClearParentFrmCtls()
        Try
        Catch Ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Resets the data-entry controls and hidden fields for a new entry. The currency, value date,
    ''' branch, IBT number and transaction id keep their values. FnClearKeyCtls clears the last two.
    ''' </summary>
    Function FnClearCtls()
        Try

            FnSetBlnValue(CHKIsRvrsl, False)
            GRDTranDet.ClearGrid()

            CBOTxnType.ClearSelection()
            TTNDrAmt.Text = ""
            TTNCrAmt.Text = ""
            DTXTPrdID.Text = ""
            TXTPrdID.Text = ""
            DTXTGlHeadID.Text = ""
            TXTGlHeadID.Text = ""
            DTXTAcctID.Text = ""
            TXTAcctID.Text = ""
            MULNarration.Text = objEncoder.Decode("")
            HDNInsGrpID.Value = ""
            lblfilename.Text = ""
            HDNTxnInsGrpSlNo.Value = ""
            HDNTxnIDHdr.Value = ""
            HDNOptnType.Value = ""
            HDNOptnTypeID.Value = ""
            HDNOptnID.Value = ""
            HDNBOID.Value = ""
            '----- Control Table
            HDN_HDU_PK_ID.Value = ""
            HDN_URL.Value = ""
            HdnDynTlBrChange.Value = ""
            HDNDisableAll.Value = ""
            TTNChquehAmt.Text = "" ''Added
            TXTtrBrID.Text = "" ''Added
            TXTTrnACNo.Text = "" ''Added
            TXTCHQSlNo.Text = "" ''Added
            TXTCHQNo.Text = "" ''Added
            TTDCHQDt.Text = "" ''Added
            TXTInFavour.Text = "" ''Added
        Catch Ex As Exception
            Throw
        End Try
    End Function

    Function FnClearParentFrmKeyCtls()
        Try
        Catch Ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Clears the key values, the IBT number and the transaction id.
    ''' </summary>
    Function FnClearKeyCtls()
        Try
            HDNIBTNo.Value = ""
            TXTFASTxnID.Text = ""
        Catch Ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Focus goes to the transaction type combo in both page kinds, and only when it is enabled.
    ''' </summary>
    Function FnFocusToFirstCtl()
        Try
            If IsChildPage Then
                If CBOTxnType.Enabled Then
                    SetFocus("CBOTxnType")
                End If
            Else
                If CBOTxnType.Enabled Then
                    SetFocus("CBOTxnType")

                End If
            End If

        Catch Ex As Exception
            Throw
        End Try
    End Function

    Function FnEnableParentFrmCtls(ByVal Enabled As Boolean)
        Try
        Catch Ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Switches the data-entry controls together. The add-to-grid button is an HTML control, so its
    ''' Disabled is set to the inverse of Enabled.
    ''' </summary>
    Function FnEnableCtls(ByVal Enabled As Boolean)
        Try
            CHKIsRvrsl.Enabled = Enabled
            GRDTranDet.Enabled = Enabled
            btnAddToGRDTranDet.Disabled = Not (Enabled)
            CBOTxnType.Enabled = Enabled
            TTNDrAmt.Enabled = Enabled
            TTNCrAmt.Enabled = Enabled
            CBOTxnCyID.Enabled = Enabled
            TTDValueDt.Enabled = Enabled
            TXTBrID.Enabled = Enabled
            TXTPrdID.Enabled = Enabled
            TXTGlHeadID.Enabled = Enabled
            TXTAcctID.Enabled = Enabled
            MULNarration.Enabled = Enabled
        Catch Ex As Exception
            Throw
        End Try
    End Function


    Function FnEnableBtnCtls(ByVal Enabled As Boolean)
        Try
        Catch Ex As Exception
            Throw
        End Try

    End Function

    Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean)
        Try
        Catch Ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The transfer and cheque fields are enabled with the key controls, not with FnEnableCtls.
    ''' They therefore stay editable or locked together with the transaction id.
    ''' </summary>
    Function FnEnableKeyCtls(ByVal Enabled As Boolean)
        Try
            TXTFASTxnID.Enabled = Enabled
            LBLBusnDt.Enabled = Enabled
            TXTtrBrID.Enabled = Enabled
            TXTTrnACNo.Enabled = Enabled
            TXTCHQSlNo.Enabled = Enabled
            TXTCHQNo.Enabled = Enabled
            TTDCHQDt.Enabled = Enabled
            TXTInFavour.Enabled = Enabled
        Catch Ex As Exception
            Throw
        End Try

    End Function

    Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean)
        Try
        Catch Ex As Exception
            Throw
        End Try
    End Function

End Class
End Namespace
