' Runs the add/edit screen for a general ledger head, the FAS_tGLHead table keyed by GLHeadId.
' Page_Load first checks the session login and menu access, then restores the entity collection
' and the dsFlds dataset. On a first request it builds captions and the schema, fills the combos,
' and replays any action handed over in the session by a parent or view page; on a postback it
' restores those values from ViewState. Hidden buttons carry client-side toolbar, event and
' message-dialog results to server handlers. PreRender consumes one-shot session keys and runs the
' pending task, and Unload releases the page fields.
Option Strict Off
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System
Imports System.Data

Imports WELNONOFRW.FRW.TTAuditTrail
Imports WELNONO.SAM
Imports WELNONO.DAL_WELNONO
Imports WELNONOFRW.FRW.TTXMLMessage
Imports WELNONO.FAS.OM
Imports WELNONOFRW.FRW.TTDeveloper
Imports WELNONOFRW.FRW.TTErrorHandler
Imports System.Web.UI.Page
Imports System.Xml

Namespace WELNONO
Partial Public Class UL_GLHeadCode_Add
    Inherits System.Web.UI.Page

#Region " Instantiate Class Files "

#End Region

#Region " WebControls/HTMLControls "

#End Region

#Region "Page Load"
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            'Added for Session Time Out Script             

            Dim strTemp As String = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & (Session.Timeout * 60 * 1000) & ")</script>"
            RegisterStartupScript("SessionExp", strTemp)
            ' A missing user id means no login, so only the redirect script is registered and the
            ' rest of the load, including the storage writes at the end, is skipped.
            If Session("evUsrId") = "" Then
                Dim StrTempPath As String = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                RegisterStartupScript("Login", StrTempPath)
                Exit Sub
            End If

            'Checks whether Current Page is Child Page ... 
            If IsPostBack = False Then
                ' The child-page check runs only on the first request, and later postbacks read
                ' the flag back from ViewState.
                FnVerifyChildPage()
                FnInitScrSessions()
            Else
                IsChildPage = CBool(ViewState("IsChildPage"))
            End If
            'Changes for Session Management
            Session("UNQID") = Session.SessionID
            'Code change for Menu Validation
            Dim StrRetVal() As String
            ' Element 0 of the result is "-1" when the menu is valid for this user, branch and
            ' role; otherwise element 1 carries the error text. The page id is part 1 of the
            ' hidden query string value.
            StrRetVal = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Date.Now.Date, Global_asax.DateFormat) & "  " & Date.Now.TimeOfDay.ToString, Session("evBrId"), Session("evJobRole"), StrErrMsg)
            If Not StrRetVal(0) = "-1" Then
                ' The first denial shows the message and sets IsFromPostBack, so a later load with
                ' the flag still set goes up with ProcBtnUp instead of showing the message again.
                If ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                    Exit Sub
                Else
                    ViewState("IsFromPostBack") = "True"
                    StrRtnErrMsg = StrRetVal(1)   'returned error message
                    FnShowMsgPage("PB", False)
                    Exit Sub
                End If
            Else
                ' The screen type passed in the session is consumed once: it is copied to
                ' ViewState and the hidden field, then blanked so it does not carry over to later
                ' loads.
                If Not Session("evScrType") = Nothing And Not Trim(Session("evScrType")) = "" Then
                    ViewState("ScrType") = Trim(Session("evScrType"))
                    Session("evScrType") = ""
                    HdnScrType.Value = Trim(ViewState("ScrType"))
                End If
            End If
            'Changes For Multiple Company Branch 28-Dec-2005
            GetEntColFrmStorage()
            ProcRefreshSessions()

            If IsPostBack = False Then
                If IsChildPage = False Then
                    BtnParent.Visible = False
                End If
                BtnClose.Visible = False

                ' A first letter of "V" in evOprtnTag means view mode, so the dataset is taken
                ' from the session instead of being initialised fresh.
                If Not Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    FnInitDataset()
                    procInitEntVar()
                Else
                    GetDsfldsFrmSession()
                End If
                ProcAsgnEntValues()

                ''Binding of Captions
                'Caption XMl Schema         
                StrXmlCaption = FnXMLforCaption()
                ' The caption XML is filled by ProcAsgnValToCaptn and serialised back. It is then
                ' handed to objOMan and kept in ViewState, which is where postbacks reload it
                ' from.
                Dim objDocuDom As New XmlDocument
                objDocuDom.LoadXml(StrXmlCaption)
                ProcAsgnValToCaptn(objDocuDom)
                StrXmlCaption = objDocuDom.InnerXml
                objOMan.ScrXmlCaption = StrXmlCaption
                ViewState("StrXmlCaption") = StrXmlCaption

                ''Detail DataSet Schema   'detail 
                StrDetXmlSchema = dsFlds.GetXmlSchema()
                ' dsFlds has to exist by this point, coming from FnInitDataset or
                ' GetDsfldsFrmSession above; its schema is kept in ViewState in the same way as
                ' the captions.
                objOMan.ScrXmlSchema = StrDetXmlSchema
                ViewState("StrDetXmlSchema") = StrDetXmlSchema
                objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Date.Now.Date, Global_asax.DateFormat), "PageLoad")

                ' In Child page populate combo from session
                FnFillcombo(CBOHeadType, "TXNTYP")
                FnFillcombo(CBOHeadCatg, "HDCTG")
                FnFillcombo(CBOCyId, "CY")

                '--code for multiple branches
                CHKMultiCyId.AutoPostBack = True
                If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    ProcViewPgOpenAction()
                End If
                ' BtnTriggered is set by BtnParent_ServerClick or btnHdnErrMsg_ServerClick. It is
                ' removed before acting so the replay happens only once.
                If Not Session("BtnTriggered") Is Nothing Then    'Toolbar clicked
                    'GOTO Button
                    If Session("BtnTriggered") = "btnGetIt" Then
                        Session.Remove("BtnTriggered")
                        FnGetItAction()
                    ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                        Session.Remove("BtnTriggered")
                        Session.Remove("PrntIDs")
                        Dim strPreviousAction As String

                        ' Session keys for this screen are prefixed with part 2 of the hidden
                        ' query string value. An empty saved action ends the load here, which also
                        ' skips the storage writes at the end.
                        strPreviousAction = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "PrntTlBarAXN")
                        If strPreviousAction = "" Then      'No record found in parent page
                            Exit Sub
                        Else
                            ' The steps run in order: set the operation tag, reload the collection
                            ' and dataset, park the screen's saved dataset in Session("Dsflds"),
                            ' run the task, and replay the parent's toolbar action. The parked
                            ' dataset is then taken back into dsFlds and its key removed before
                            ' rebinding.
                            FnChangeColValues("evOprtnTag", strPreviousAction, False)
                            GetEntColFrmStorage()
                            GetDsfldsFrmSession()
                            Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "Dsflds")
                            FnExecuteTask(False)
                            FnRetriveFromDs()
                            ToolTxt.Value = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "PrntTlBarAXN")
                            FnToolbarActions(ToolTxt.Value, True)
                            dsFlds = Session("Dsflds")
                            Session.Remove("Dsflds")
                            FnRetriveFromDs()
                        End If
                    End If
                End If
                If Not Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    ' A child page shows the Parent button and rebuilds its dataset from session
                    ' variables. A top page shows Close and runs the cancel action when the
                    ' toolbar value is blank or "Z".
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

                    ' "-1" means the init functions succeeded; any other value shows the message
                    ' page for the first letter of the operation tag.
                    Dim StrMsg As Object = FnPageInitFuncs()
                    If Not StrMsg = "-1" Then
                        ViewState("IsFromPostBack") = "True"
                        FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                        Exit Sub
                    Else
                        FnRetriveFromDs()
                        ' The current toolbar value is prefixed with a "#" separator, so a toolbar
                        ' value of "A" and a hidden value of "X" give "A#X".
                        HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                        ViewState("DefaultOMTask") = ViewState("OMTaskGroup")
                        ' An action chosen on the view page (UL_GLHeadCode_View) is left under this screen's CALLED
                        ' key with the head in the session: the head's id is taken and the action run.
                        Dim dsCalled As DataSet = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "Dsflds")
                        ' Len of a missing key is 0, so the action runs only when CALLED holds
                        ' exactly one character and the session dataset contains the head table;
                        ' row 0 supplies the id.
                        If Len(Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "CALLED")) = 1 AndAlso Not dsCalled Is Nothing AndAlso dsCalled.Tables.Contains("FAS_tGLHead") Then
                            TXTGLHeadId.Text = FnChkDBNull(dsCalled.Tables("FAS_tGLHead").Rows(0).Item("GLHeadId"), "String")
                            ToolTxt.Value = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "CALLED")
                            FnToolbarActions(ToolTxt.Value, True)
                        End If
                    End If
                End If

            Else    'POSTBACK = true
                'Retrieving the Caption and Schema
                StrDetXmlSchema = ViewState("StrDetXmlSchema")
                StrXmlCaption = ViewState("StrXmlCaption")
                objOMan.ScrXmlCaption = StrXmlCaption
                objOMan.ScrXmlSchema = StrDetXmlSchema
                'Retrieving entcol and dsflds
                GetEntColFrmStorage()
                GetDsfldsFrmSession()
            End If
            ' Every load that reaches this point writes the entity collection and dataset back,
            ' and the early exits above skip these writes.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()

        Catch ex As Exception
            ' Every handler in this class follows the same failure path: the exception is
            ' published, its message is stored in TTErrMsg, and the browser is sent to the shared
            ' error page.
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region " Page PreRender "
    'Execute any Task Start page drilling
    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
        Dim strScript As String
        Dim PrntPgHdnval As String
        Try
            ' This is the same screen prefix Page_Load uses for its one-shot session keys.
            PrntPgHdnval = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' The parent action and CALLED keys have already been consumed by Page_Load. They are
            ' removed on the first render so a later first load does not replay them.
            If IsPostBack = False Then
                If Not Session(PrntPgHdnval + "PrntTlBarAXN") Is Nothing Then
                    Session.Remove(PrntPgHdnval + "PrntTlBarAXN")
                End If
                If Not Session(PrntPgHdnval + "CALLED") Is Nothing Then
                    Session.Remove(PrntPgHdnval + "CALLED")
                End If
            End If
            ' FnExecuteTask(True) runs only when nothing has been registered under the ExecuteTask
            ' key during this request.
            If Not IsStartupScriptRegistered("ExecuteTask") Then
                FnExecuteTask(True)
            End If
            'Register the start of the OMTask
            If Not ViewState("OMTaskGroup") = Nothing Then
                ProcRegStartOMTask(ViewState("OMTaskGroup"), False)
            End If
            ' fnOnProcessEnd is registered on every render, pairing with the fnOnProcessStart
            ' handlers attached to controls in the event methods.
            strScript = "<script language=JavaScript>"
            strScript = strScript & "fnOnProcessEnd();<" & "/script>"
            RegisterStartupScript("OnProcessEnd", strScript)
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region " Toolbar Actions "
    ''' <summary>
    ''' The hidden button is the server entry point for client toolbar clicks. ToolTxt carries the
    ''' chosen action into FnToolbarActions.
    ''' </summary>
    Private Sub btnToolHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
        Try
            'This V.imp. to understand.. 
            'ToolTxt value may be any toolbar control present on the page (Controls like the LookUp /Dropdown etc..)
            FnToolbarActions(ToolTxt.Value.Trim(), False)
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region " Handles all the Control events of the page "
    Private Sub btnHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
        Dim ReturnValue As Object
        Dim StrEventTrap As String
        Try
            ' The onclick attribute added here takes effect in the next rendered page, not in the
            ' current click.
            btnHidden.Attributes.Add("onclick", "fnOnProcessStart();")
            ' "-1" means the UI event functions succeeded. On failure, IsFromEvent records
            ' "True#btnHidden" so btnHdnErrMsg_ServerClick can refocus this control after the
            ' message.
            ReturnValue = FnUIEventRtnFuncs("btnHidden", "ServerClick")
            If Not ReturnValue = "-1" Then   'OMTask returns with some Error.. 
                ViewState("IsFromEvent") = "True#btnHidden"
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                FnGetOMTaskGroup(dsFlds)
                Exit Sub
            End If
            FnRetriveFromDs()
            FnAssgnSessValFrmOM()
            'Any JScript SetTabOrder or TBTn Change ToolTXT Value assignment
            If Not FnRtnColValue("evOMSplValue") = "" Then
                StrEventTrap = FnRtnColValue("evOMSplValue")
                Me.RegisterStartupScript("btnHidden", StrEventTrap)
            End If

        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub


#Region " Code for GHUpdate on error messages "
    Private Sub btnGHUHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
        Try

            ' A dialog value of "1" resets both toolbar fields to "Z" and returns to the previous
            ' action; any other value runs the GHU toolbar action for the current toolbar value.
            If HdnErrMsgvalue.Value = "1" Then
                ToolTxt.Value = "Z"
                PrevToolTxt.Value = "Z"
                FnChangeToPreTBAction()
            Else
                FnGHUToolBarAction(ToolTxt.Value.Trim(), False)
            End If
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region
    'Add your Button control events here 
    Private Sub BtnParent_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick
        Try
            ' The up action runs first, then BtnTriggered tells the next first-request Page_Load
            ' to replay the parent's saved toolbar action.
            ProcBtnUp()
            Session("BtnTriggered") = "BtnParent"
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub
    Private Sub BtnClose_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick
        Try
            ProcBtnClose()
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    ''' <summary>
    ''' The GoTo button only calls FnGetIt; the btnGetIt value of BtnTriggered is handled in
    ''' Page_Load.
    ''' </summary>
    Private Sub btnGetIt_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetIt.ServerClick
        Try
            FnGetIt()
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "Code for GHUpdate on error messages"
    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        Dim disablectrl As Boolean
        Dim StrScrId As String
        Dim ScrOpenFlg As String
        Dim arrSplitVar() As String
        Try
            disablectrl = False
            ScrOpenFlg = HdnErrMsgvalue.Value
            ' A "Y" answer to a BRExceptions message allows override. The previous toolbar action
            ' is restored as the operation tag and the toolbar action is replayed.
            If ScrOpenFlg = "Y" And FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("BRExceptions")) Then
                blnAllowOverride = True

                FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                FnToolbarActions(ToolTxt.Value.Trim(), True)
                HdnErrMsgvalue.Value = ""
            Else
                ' IsFromPostBack was set when a menu or init failure message was shown. The page
                ' goes up, a child page marks BtnTriggered, and this screen's stored collection
                ' and dataset are cleared.
                If ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                    If IsChildPage = True Then
                        Session("BtnTriggered") = "BtnUp"
                    End If
                    ViewState("IsFromPostBack") = "False"
                    StrScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                    Session(StrScrId + "EntColl") = Nothing
                    Session(StrScrId + "Dsflds") = Nothing
                    Exit Sub
                ElseIf Not IsNothing(ViewState("IsFromEvent")) Then
                    ' For example, "True#btnHidden" splits into "True" and "btnHidden", so
                    ' IsFromEvent becomes "True" and focus goes to btnHidden. The check below then
                    ' only resets the flag to "False".
                    arrSplitVar = ViewState("IsFromEvent").Split("#")

                    Select Case arrSplitVar.Length
                        Case 0
                            ViewState("IsFromEvent") = "False"
                        Case 1
                            ViewState("IsFromEvent") = arrSplitVar(0)
                        Case 2
                            ViewState("IsFromEvent") = arrSplitVar(0)
                            SetFocus(arrSplitVar(1))
                    End Select
                End If
                'Condition added to verify that if control is from events, then donot call following (explicitly) 
                If Not ViewState("IsFromEvent") = "True" Then

                    ' When a cancel ("C") meets a Process message, an "N" answer blocks the
                    ' cancel. Otherwise, on a page with child pages, the operation tag is saved
                    ' and the previous action becomes "M".
                    If ToolTxt.Value = "C" Then
                        If FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("Process")) Then
                            If ScrOpenFlg = "N" Then
                                disablectrl = True      'Donot Allow Cancel  
                            Else
                                If blnHasChildPage Then
                                    ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                                    ViewState("PreTBAction") = "M"
                                End If
                            End If

                        End If
                    End If

                    FnRetriveFromDs()
                    ' A blocked cancel sets the previous action to "Z" and runs the cancel action.
                    ' A view screen whose previous action was "V" is reset to "Z" and that action
                    ' is replayed.
                    If disablectrl = True Then
                        ViewState("PreTBAction") = "Z"
                        ProcCancelAction()
                    ElseIf StrScrType = "V" And ViewState("PreTBAction") = "V" Then
                        ViewState("PreTBAction") = "Z"
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                        FnToolbarActions(ViewState("PreTBAction"), True)
                    End If
                    ' The operation tag and toolbar are both set from PreTBAction. The record is
                    ' then marked modified and the previous toolbar state is restored.
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                    ToolTxt.Value = ViewState("PreTBAction")
                    FnRecModifyStatus(True)
                    FnChangeToPreTBAction()
                Else
                    ViewState("IsFromEvent") = "False"
                End If
            End If

        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region " Page UnLoad "
    ''' <summary>
    ''' The page instance lasts only one request, so these fields are released at unload. State
    ''' needed later must already be in ViewState or the session.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        Try
            'clearing the class level variables added later on.
            ActionTag = Nothing
            objErr = Nothing                      '***Error Handler***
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
            'Unhandled exceptions. 
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "Check Box click events"

    ''' <summary>
    ''' The checkbox change follows the same path as btnHidden_ServerClick, with the event name
    ''' passed to the UI event functions. On success, focus is put back on the checkbox.
    ''' </summary>
    Private Sub CHKMultiCyId_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CHKMultiCyId.CheckedChanged
        Dim ReturnValue As Object
        Dim StrEventTrap As String
        Try
            CHKMultiCyId.Attributes.Add("OnCheckedChanged", "fnOnProcessStart();")
            ReturnValue = FnUIEventRtnFuncs("CHKMultiCyId", "CheckedChanged")
            If Not ReturnValue = "-1" Then   'OMTask returns with some Error.. 
                ViewState("IsFromEvent") = "True#CHKMultiCyId"
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                FnGetOMTaskGroup(dsFlds)
                Exit Sub
            End If
            FnRetriveFromDs()
            FnAssgnSessValFrmOM()
            'Any JScript SetTabOrder or TBTn Change ToolTXT Value assignment
            If Not FnRtnColValue("evOMSplValue") = "" Then
                StrEventTrap = FnRtnColValue("evOMSplValue")
                Me.RegisterStartupScript("CHKMultiCyId", StrEventTrap)
            End If
            Me.SetFocus("CHKMultiCyId")
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

#End Region

End Class
End Namespace
