' Runs the server side of a transaction entry page: each request checks the login session and menu
' rights, then either builds the screen (caption XML, dataset schema, combos, toolbar state) on
' first load or restores it from ViewState and storage on postback. Browser script posts through
' hidden buttons, and their handlers send toolbar actions, OM events, lookups and message-box
' replies into shared page routines. State moves between requests through Session keys prefixed
' with the page name, ViewState flags such as IsFromPostBack, IsFromEvent and PreTBAction, and
' hidden fields such as ToolTxt. Every handler catches exceptions, publishes them, stores a
' message in Session and redirects to the common error page.
Imports System.Data
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web
Imports System.Xml
Imports System.Data.SqlClient
Imports System.Web.HttpServerUtility
Imports System.Web.HttpContext
Imports System.Web.HttpApplication
Imports System.Security.Cryptography
Imports System.Configuration.DictionarySectionHandler
Imports System.Configuration
Imports System.Data.OleDb
Imports System.EventArgs
Imports System.Reflection.MethodBase
Imports System.Runtime.InteropServices.Marshal
Imports System.Web.Mail
Imports WELNONOFRW.FRW.TTErrorHandler
Imports WELNONOFRW.FRW
Imports WELNONO.FAS.OM

Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_BPVSO
    Inherits System.Web.UI.Page

#Region "Declarations"
    Dim objUIFunctions As clsUIFunctions
    Dim StrSeperator As String
    Dim dsXML As DataSet
    Dim StrErrMsg As String
    ''' <summary>
    ''' Set to True only in btnHdnErrMsg_ServerClick, just before the toolbar action is run again
    ''' after the user accepts a BRExceptions message.
    ''' </summary>
    Dim blnAllowOverride As Boolean
    Dim StrRtnErrMsg As String
    Dim StrXmlCaption As String
    Dim StrDetXmlSchema As String
    Dim dsFlds As DataSet
    Dim objAudTrl As WELNONOFRW.FRW.TTAuditTrail.DAL_AuditTrial
    Dim objSecurity As SAM.ClsSecurity
    Dim ObjWELNONO As DAL_WELNONO.clsWELNONO
    Dim objXmlMsg As WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
    Dim ObjOmMgr As OM_MainPage
    ''' <summary>
    ''' Cleared in Page_Unload along with the other fields, so nothing held here survives the
    ''' request; the page saves state explicitly at the end of Page_Load.
    ''' </summary>
    Dim ColnEntVar() As Collection
    Dim StrScrType As String
    Dim objOMan As OM_MiscTrans_BPVSO
    ''' <summary>
    ''' On postbacks this is read back from ViewState("IsChildPage"). It decides whether BtnParent
    ''' or BtnClose is shown and whether btnHdnErrMsg_ServerClick leaves a "BtnUp" trigger in
    ''' Session.
    ''' </summary>
    Dim IsChildPage As Boolean
    Dim ActionTag As String
    Dim objErr As ErrorHandler
    Dim objTdll As WELNONOFRW.FRW.TTDeveloper.StrManip
    ''' <summary>
    ''' Read in btnHdnErrMsg_ServerClick, where a Process message on a "C" action switches
    ''' PreTBAction to "M" when this is True.
    ''' </summary>
    Dim blnHasChildPage As Boolean
    Dim StrOpenPageName, StrAddPageName As String
#End Region   'Declarations

#Region "Controls"
    ''' <summary>
    ''' Declared WithEvents so the ServerClick handlers below can bind to these buttons with Handles
    ''' clauses.
    ''' </summary>
    Protected WithEvents BtnParent As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnClose As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btnGetIt As Global.System.Web.UI.HtmlControls.HtmlInputButton
#End Region   'Controls

#Region " Page_Load "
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

        Try
            ' The timer is given in milliseconds: a 20 minute Session.Timeout gives 20 * 60 * 1000
            ' = 1,200,000. It is registered on every request, so each response restarts the client
            ' countdown.
            Dim Strscr As String = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & (Session.Timeout * 60 * 1000) & ")</script>"

            RegisterStartupScript("SessionExp", Strscr)
            ' A missing key counts as empty too, because VB compares Nothing as equal to "". The
            ' request stops before any rights check or storage access.
            If Session("evUsrId") = "" Then
                Dim strlogin As String
                strlogin = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                RegisterStartupScript("Login", strlogin)
                Exit Sub
            End If
            ' Fields do not survive between requests, so on postbacks IsChildPage must come from
            ' ViewState, where the first-load path is expected to have stored it.
            If Not IsPostBack Then
                FnVerifyChildPage()
                FnInitScrSessions()
            Else
                IsChildPage = CBool(ViewState("IsChildPage"))
            End If 'Not (IsPostBack)
            ' The session id serves as the unique id for both the rights check and the audit call
            ' below.
            Session("UNQID") = Session.SessionID
            Dim arrMenuRightsWithStatusMsg As String()

            ' Element 0 equal to "-1" means the user has rights to the page, and element 1 carries
            ' the status message. The page name comes from the second part of HdnPageQryStrVal and
            ' is also the prefix for this page's Session keys.
            arrMenuRightsWithStatusMsg = objSecurity.FuncisMnuValid(Session("UNQID"), CType(Session("evUsrId"), String), FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, Session("evBrId"), Session("evJobRole"), StrErrMsg)
            If Not (arrMenuRightsWithStatusMsg(0) = "-1") Then 'no rights on Page
                ' On the first denied request the flag is set and the message page is shown with
                ' tag "PB". If the page is denied again once the flag is set, ProcBtnUp runs
                ' instead. btnHdnErrMsg_ServerClick reads the same flag.
                If Me.ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                    Exit Sub
                End If
                Me.ViewState("IsFromPostBack") = "True"
                StrRtnErrMsg = arrMenuRightsWithStatusMsg(1)
                FnShowMsgPage("PB", False)
                Exit Sub
            End If
            ' The screen type is handed over once through Session. It is copied into ViewState and
            ' the hidden field and then blanked in Session, so later requests read it from
            ' ViewState.
            If Session("evScrType") <> Nothing And Not Trim(CType(Session("evScrType"), String)) = "" Then
                ViewState("ScrType") = Trim(CType(Session("evScrType"), String))
                Session("evScrType") = ""
                HdnScrType.Value = Trim(CType(ViewState("ScrType"), String))
            End If
            ' Runs on every authorised request, first load or postback, before the branches below.
            GetEntColFrmStorage()
            ProcRefreshSessions()
            ' Pairs with the fnOnProcessEnd script that Page_PreRender registers on every
            ' response.
            btnHidden.Attributes.Add("onclick", "fnOnProcessStart();")
            If Not Page.IsPostBack Then
                If Not IsChildPage Then
                    BtnParent.Visible = False
                End If

                BtnClose.Visible = False
                ' An operation tag starting with "V" (view) reuses the field dataset kept in
                ' Session. Any other tag builds a fresh dataset and entity variables.
                If Not Strings.Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    FnInitDataset()
                    procInitEntVar()
                Else
                    GetDsfldsFrmSession()
                End If
                ProcAsgnEntValues()
                ' The caption XML is loaded, filled with values, serialised back, and then passed
                ' to objOMan and to ViewState. The postback branch near the end of this method
                ' reads these ViewState keys back, so they must be set here on first load.
                StrXmlCaption = FnXMLforCaption()
                Dim xmlCaption As New XmlDocument
                xmlCaption.LoadXml(StrXmlCaption)
                ProcAsgnValToCaptn(xmlCaption)
                StrXmlCaption = xmlCaption.InnerXml
                objOMan.ScrXmlCaption = StrXmlCaption
                ViewState("StrXmlCaption") = StrXmlCaption
                ' The schema is taken from dsFlds after the dataset has been prepared above and is
                ' kept in ViewState for postbacks, like the caption.
                StrDetXmlSchema = dsFlds.GetXmlSchema()
                objOMan.ScrXmlSchema = StrDetXmlSchema
                ViewState("StrDetXmlSchema") = StrDetXmlSchema
                objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", CType(Session("evUsrId"), String), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "PageLoad")
                ' The combos are filled before the view-page action, which sets their initial
                ' selection.
                FnFillcombo(CBOTxnType, "TXNTYP")
                FnFillcombo(CBOTxnCyID, "CY")
                Dim strDate As String = Format((TTDValueDt.Text), Global_asax.DateFormat)
                If Strings.Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then 'To set the initial Combo select for the View Page alone
                    ProcViewPgOpenAction()
                End If
                'blk opp action
                If Not Session("BtnTriggered") Is Nothing Then
                    ' BtnTriggered is set by BtnParent_ServerClick or btnHdnErrMsg_ServerClick
                    ' before the page reloads. It is removed as soon as it is read, so it takes
                    ' effect on only one load.
                    If Session("BtnTriggered") = "btnGetIt" Then
                        Session.Remove("BtnTriggered")
                        FnGetItAction()
                    ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                        Session.Remove("BtnTriggered")
                        Session.Remove("PrntIDs")
                        ' The toolbar action to replay is stored under the page-name prefix.
                        ' Page_PreRender removes that key on first load, after this code has used
                        ' it.
                        Dim strTask As String = CType(Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN"), String)
                        ' With no stored action the whole load ends here, which also skips the
                        ' storage saves at the end of this method.
                        If strTask = "" Then
                            Exit Sub
                        Else
                            ' The operation tag is switched to the stored action before storage is
                            ' reloaded. The page-prefixed dataset is then copied to the plain
                            ' "Dsflds" key, to be picked up after the toolbar replay.
                            FnChangeColValues("evOprtnTag", strTask, False)
                            GetEntColFrmStorage()
                            GetDsfldsFrmSession()
                            Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "Dsflds")
                        End If
                        FnExecuteTask(False)
                        FnRetriveFromDs()
                        ToolTxt.Value = CType(Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN"), String)
                        ' The stored action is replayed with True as the second argument. dsFlds
                        ' is then replaced by the saved copy, its Session key is removed, and the
                        ' fields are filled again from it.
                        FnToolbarActions(ToolTxt.Value, True)
                        dsFlds = CType(Session("Dsflds"), DataSet)
                        Session.Remove("Dsflds")
                        FnRetriveFromDs()
                    End If

                End If
                ' Outside view mode, a child page gets BtnParent and a fresh dataset restored from
                ' session variables. A top-level page gets BtnClose and, when no action (or "Z")
                ' is pending, runs the cancel action.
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
                    ' page for the first letter of the operation tag and sets IsFromPostBack so
                    ' that btnHdnErrMsg_ServerClick can react.
                    objRet = FnPageInitFuncs()
                    If Not objRet = "-1" Then 'no rights on Page
                        Me.ViewState("IsFromPostBack") = "True"
                        FnShowMsgPage(Strings.Left(FnRtnColValue("evOprtnTag"), 1), False)
                        Exit Sub
                    Else
                        FnRetriveFromDs()
                        ' The current toolbar action and "#P|Y:" are placed in front of any
                        ' existing value; with ToolTxt "A" and an empty field the result is
                        ' "A#P|Y:".
                        HdnDynTlBrChange.Value = ToolTxt.Value & "#P|Y:" & HdnDynTlBrChange.Value
                        ' Records the OM task group present at first load as the default.
                        ViewState("DefaultOMTask") = ViewState("OMTaskGroup")
                    End If
                End If
            Else
                ' Postback path: schema and caption come from ViewState, because this request
                ' never built them.
                StrDetXmlSchema = CType(ViewState("StrDetXmlSchema"), String)
                StrXmlCaption = CType(ViewState("StrXmlCaption"), String)
                objOMan.ScrXmlCaption = StrXmlCaption
                objOMan.ScrXmlSchema = StrDetXmlSchema

                GetEntColFrmStorage()
                GetDsfldsFrmSession()
            End If
            ' Saves the entity collection and the dataset so that the next postback restores this
            ' request's changes. Paths that leave early with Exit Sub skip both saves.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()


        Catch ex As Exception
            ' The error message is built from Err as well as the exception, then the user is sent
            ' to the shared error page.
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try  ' End of try  
    End Sub 'End of Page_Load

#End Region  '  End of Page_Load 
#Region " Page_PreRender "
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
        Try


            Dim strScr As String
            Dim strPageName As String
            ' This page name is the prefix of every page-specific Session key.
            strPageName = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' On first load the parent action and the CALLED marker are cleared here, after
            ' Page_Load has read them, so they apply to a single load only.
            If Not IsPostBack Then
                If Not Session(strPageName & "PrntTlBarAXN") Is Nothing Then
                    Session.Remove(strPageName & "PrntTlBarAXN")
                End If
                If Not Session(strPageName & "CALLED") Is Nothing Then
                    Session.Remove(strPageName & "CALLED")
                End If
            End If
            ' The task runs with True only when no "ExecuteTask" startup script has been
            ' registered earlier in this request.
            If Not IsStartupScriptRegistered("ExecuteTask") Then
                FnExecuteTask(True)
            End If
            ' A pending OM task group, set by this request or carried in ViewState, is registered
            ' again on every render.
            If Not ViewState("OMTaskGroup") = Nothing Then
                ProcRegStartOMTask(CType(ViewState("OMTaskGroup"), String), False)
            End If

            strScr = "<script language=JavaScript>"
            ' Registered on every response to close the processing state that btnHidden's onclick
            ' opens with fnOnProcessStart.
            strScr = strScr + "fnOnProcessEnd();<"
            strScr = strScr + "/script>"
            RegisterStartupScript("OnProcessEnd", strScr)

            ' A lookup runs only when the typed value matches the acronym in HDNQryVUAcronym. The
            ' pending ACRONYM in Session is cleared first, so BtnParent_ServerClick does not
            ' replay it.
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

#End Region   'End of  Page_PreRender
#Region " btnToolHidden_ServerClick "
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
        Try
            ' Toolbar clicks arrive here with the action code in ToolTxt; False is passed as the
            ' second argument, while Page_Load and btnHdnErrMsg pass True when they replay an
            ' action.
            FnToolbarActions(ToolTxt.Value.Trim, False)
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try  ' End of try  
    End Sub 'End of btnToolHidden_ServerClick

#End Region  'End btnToolHidden_ServerClick
#Region " btnHidden_ServerClick "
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
        Try
            Dim objRet As Object
            ' The OM event routine returns "-1" on success.
            objRet = FnUIEventRtnFuncs("btnHidden", "ServerClick")
            If Not objRet = "-1" Then 'error
                ' The "True#btnHidden" marker is split by btnHdnErrMsg_ServerClick when the user
                ' closes the message: the first part resets the flag and the second names the
                ' control to focus.
                Me.ViewState("IsFromEvent") = "True#btnHidden"
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                FnGetOMTaskGroup(dsFlds)
                Exit Sub
            Else
                FnRetriveFromDs()
                FnAssgnSessValFrmOM()
                ' A special value returned by the OM is emitted unchanged as a startup script
                ' under the "btnHidden" key.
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

#End Region  'btnHidden_ServerClick 
#Region " btnGHUHidden_ServerClick "
    ''' ********************************************************************************
    '''    Description:    Calling the ToolBar Events as per Toolbar Action
    '''    Actions:        Click Event of btnGHUHidden Link Button
    '''    Created on:     2008
    '''    <Modifications>
    '''                      <Modified By>
    '''                      <Modified Date>
    '''                      <Brief description about the Modification> 
    '''    End Modifications
    ''' ********************************************************************************

    Private Sub btnGHUHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
        Try
            ' A "1" in the hidden error field means the message came from a stored procedure. The
            ' toolbar is reset to "Z" and returned to its previous action instead of running the
            ' GHU action.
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

#End Region ' btnGHUHidden_ServerClick 
#Region " BtnParent_ServerClick "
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
        Try
            ' A pending acronym is moved into txtGetIt and cleared, and a script clicks btnGetIt,
            ' so the lookup runs on the next postback. Without one, the page goes up and leaves
            ' "BtnParent" for Page_Load to pick up on the next first load.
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
#End Region  'End of BtnParent_ServerClick

#Region " BtnClose_ServerClick "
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
        Try
            ' Closing is left entirely to ProcBtnClose; only the error handling is local.
            ProcBtnClose()
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try  ' End of try  
    End Sub 'End of BtnClose_ServerClick
#End Region  'End of BtnClose_ServerClick
#Region " Page_Unload "
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload

        Try
            ' Every field is reset at the end of the request; state that must persist has already
            ' been saved to Session or ViewState.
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

#End Region   'End of Page_Unload



#Region "btnGetIt_ServerClick"

    ''' ********************************************************************************
    '''    Description:    Registering the startup script for avoiding options when we try
    '''                    to modify the record while some other process is active.
    '''    Actions:        Click Event of btnGetIt Link Button
    '''    Created on:     4-Jun-2008
    '''    <Modifications>
    '''                      <Modified By>
    '''                      <Modified Date>
    '''                      <Brief description about the Modification> 
    '''    End Modifications
    ''' ********************************************************************************

    Private Sub btnGetIt_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetIt.ServerClick
        Try
            ' The same lookup runs from Page_PreRender when txtGetIt matches the view acronym.
            FnGetIt()

        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub

#End Region 'End of btnGetIt_ServerClick

#Region "btnHdnErrMsg_ServerClick"
    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnHdnErrMsg.ServerClick
        'Implemented for OverRideErrMsgFromSQLRules: Start
        Dim errMsgVal As String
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
            ' A marker such as "True#btnHidden" splits into two parts: the flag becomes "True" and
            ' focus moves to btnHidden. A single part only resets the flag.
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
            ' Messages raised by UI events only reset the flag. Other messages roll the toolbar
            ' back to the action that was in use before the toolbar click.
            If Not Me.ViewState("IsFromEvent") = "True" Then
                ' For a "C" action that produced a Process message, an "N" reply cancels.
                ' Otherwise, if the page has a child page, the current tag is kept in OprtnTagTemp
                ' and the rollback target becomes "M".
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
                If boolEXitFun Then
                    Me.ViewState("PreTBAction") = "Z"
                    ProcCancelAction()
                ElseIf (StrScrType = "V") And (Me.ViewState("PreTBAction") = "V") Then
                    Me.ViewState("PreTBAction") = "Z"
                    FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"), False)
                    FnToolbarActions(Me.ViewState("PreTBAction"), True)
                End If
                ' Whatever branch ran, the operation tag and ToolTxt end up equal to PreTBAction.
                ' After a cancel this is "Z".
                FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"), False)
                ToolTxt.Value = Me.ViewState("PreTBAction")
                FnRecModifyStatus(True)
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
#End Region  'End of btnHdnErrMsg_ServerClick

End Class 'End of Class

End Namespace
