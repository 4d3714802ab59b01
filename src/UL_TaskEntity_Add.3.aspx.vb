' Runs the server side of a page that edits one FAS_tTaskEntity record. Page_Load checks the login
' and menu rights first. On the first request it builds the caption XML and the dataset schema,
' fills the combos and replays any action handed over by another screen. On a postback it reads
' the schema and caption back from ViewState and the dataset from session. The click handlers send
' toolbar and hidden-button events into shared helpers, and Page_PreRender runs a last task step
' and registers the client end-of-process script. Screens share state through Session keys that
' begin with the screen id from HdnPageQryStrVal, and through ViewState flags (IsFromPostBack,
' IsFromEvent, PreTBAction) that link a message-page round trip to the btnHdnErrMsg postback that
' follows it.
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Data.SqlClient
Imports System.Xml
Imports System.Math

Imports System.Diagnostics
Imports System.Exception

Imports WELNONO.SAM
Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.TTErrorHandler
Imports WELNONO.FAS.OM

Namespace WELNONO
Partial Public Class UL_TaskEntity_Add
    Inherits System.Web.UI.Page

#Region "Page Level Variable Declaration"

#End Region

#Region "Page_Load"

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            Dim strSession As String
            ' Session.Timeout is in minutes, so it is turned into milliseconds for setTimeout; for
            ' example, a 20-minute session schedules FnSessionEnded after 20*60*1000 = 1,200,000
            ' ms.
            strSession = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & Session.Timeout * 60 * 1000 & ")</script>"
            RegisterStartupScript("SessionExp", strSession)
            Dim ReturnVal() As String

            ' With no user id in session, the client is sent to the login page and the rest of the
            ' load is skipped.
            If Session("evUsrId") = "" Then
                Dim strScript As String = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                RegisterStartupScript("Login", strScript)
                Exit Sub
            End If
            ' IsChildPage is worked out only on the first request and kept in ViewState, so each
            ' postback reads it back rather than checking again.
            If Not Page.IsPostBack Then
                FnVerifyChildPage()
                FnInitScrSessions()
            Else
                IsChildPage = CType(ViewState("IsChildPage"), Boolean)
            End If
            Session("UNQID") = Session.SessionID
            ' A first element of "-1" lets the load go on; any other value is handled as a
            ' refusal, with element 1 used as the message text.
            ReturnVal = objSecurity.FuncisMnuValid(CStr(Session("UNQID")), CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), _
                                                    Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, CStr(Session("evBrId")), CStr(Session("evJobRole")), StrErrMsg)
            If ReturnVal(0) <> "-1" Then
                ' IsFromPostBack makes a refusal a two-step case: the first load shows the message
                ' page and sets the flag, and a later load that is refused again goes straight to
                ' ProcBtnUp.
                If ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                    Exit Sub
                Else
                    ViewState("IsFromPostBack") = "True"
                    StrRtnErrMsg = ReturnVal(1)
                    FnShowMsgPage("PB", False)
                    Exit Sub
                End If
            End If

            ' The screen type handed over in session is used once: it is copied to ViewState and
            ' the hidden field, then cleared so another page does not pick it up.
            If Session("evScrType") <> Nothing And Trim(CStr(Session("evScrType"))) <> "" Then
                ViewState("ScrType") = Trim(CStr(Session("evScrType")))
                Session("evScrType") = ""
                HdnScrType.Value = Trim(CStr(ViewState("ScrType")))
            End If
            '28TH AUG 2009
            GetEntColFrmStorage()
            '28th Aug 2009
            ProcRefreshSessions()

            If ViewState("OMTaskGroup") <> Nothing Then
                ProcRegStartOMTask(CType(ViewState("OMTaskGroup"), String), False)

            End If
            If Page.IsPostBack = False Then
                BtnParent.Visible = False
                BtnClose.Visible = False
                ' An operation tag that starts with "V" loads the dataset from session; any other
                ' tag starts a new dataset and new entity values.
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                    FnInitDataset()
                    Call procInitEntVar()
                Else
                    GetDsfldsFrmSession()
                End If
                ProcAsgnEntValues()

                ' The caption XML is loaded into a document so ProcAsgnValToCaptn can edit it. The
                ' edited XML and the dataset schema then go to objOMan and ViewState, which is
                ' where the postback branch below reads them back.
                StrXmlCaption = FnXMLforCaption()
                Dim MyCaptn As New XmlDocument
                MyCaptn.LoadXml(StrXmlCaption)
                Call ProcAsgnValToCaptn(MyCaptn)
                StrXmlCaption = MyCaptn.InnerXml
                objOMan.ScrXmlCaption = StrXmlCaption
                ViewState("StrXmlCaption") = StrXmlCaption
                StrDetXmlSchema = dsFlds.GetXmlSchema
                objOMan.ScrXmlSchema = StrDetXmlSchema
                ViewState("StrDetXmlSchema") = StrDetXmlSchema
                objAudTrl.FnCallFrmUIInsertAudit(CType(Session("UNQID"), String), "Screen", _
                        CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), _
                        Format(Now.Date, Global_asax.DateFormat), "PageLoad")

                FnFillcombo(CBOBasedOn, "BSDON")
                FnFillcombo(CBOTaskType, "TSKTY")
                FnFillcombo(CBOCompFnRtnType, "DATTYP")
                FnFillcombo(CBOPrmType, "DATTYP")


                CBOTaskType.AutoPostBack = True

                If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    Call ProcViewPgOpenAction()

                End If
                ' BtnTriggered is removed as soon as it is read, so the handed-over action is
                ' replayed only once.
                If Not Session("BtnTriggered") Is Nothing Then
                    If Session("BtnTriggered") = "btnGetIt" Then
                        Session.Remove("BtnTriggered")
                        FnGetItAction()
                    ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                        Session.Remove("BtnTriggered")
                        Session.Remove("PrntIDs")
                        ' On a return from a child screen, the parent's saved toolbar action
                        ' becomes the operation tag, and the parent's dataset is staged in
                        ' Session("Dsflds") for the task run. It is then copied into dsFlds and
                        ' removed from that key.
                        FnChangeColValues("evOprtnTag", CStr(Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN")), False)
                        GetEntColFrmStorage()
                        GetDsfldsFrmSession()
                        Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "Dsflds")
                        FnExecuteTask(False)
                        FnRetriveFromDs()

                        ToolTxt.Value = CStr(Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN"))
                        FnToolbarActions(ToolTxt.Value, True)
                        dsFlds = CType(Session("Dsflds"), DataSet)
                        Session.Remove("Dsflds")

                        FnRetriveFromDs()
                    End If
                End If
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                    If IsChildPage Then
                        BtnParent.Visible = True
                        FnInitDataset()
                        FnRetSessionVar()

                    Else
                        BtnClose.Visible = True
                        ' A top-level page with an empty or "Z" toolbar value starts in the
                        ' cancelled state.
                        If ToolTxt.Value = "Z" Or ToolTxt.Value = "" Then
                            ProcCancelAction()
                        End If

                    End If
                    Dim FunResult As Object
                    FunResult = FnPageInitFuncs()
                    ' FnPageInitFuncs returns "-1" on success. Any other result shows the message
                    ' page, keyed by the first letter of the operation tag, and sets
                    ' IsFromPostBack so the follow-up postback goes up a level.
                    If FunResult <> "-1" Then
                        ViewState("IsFromPostBack") = "True"
                        FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                        Exit Sub
                    End If
                    FnRetriveFromDs()
                    ViewState("DefaultOMTask") = ViewState("OMTaskGroup")
                    ' An action chosen on the view page (UL_TaskEntity_View) is left under this screen's CALLED key with the
                    ' record in the session: the record's key is taken and the action run.
                    Dim strCalled As String = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "CALLED")
                    Dim dsCalled As DataSet = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "Dsflds")
                    ' Only a single-letter action code is replayed; a missing session value has
                    ' length 0 and is skipped. The table must hold at least one row, because
                    ' Rows(0) is read.
                    If Len(strCalled) = 1 AndAlso Not dsCalled Is Nothing AndAlso dsCalled.Tables.Contains("FAS_tTaskEntity") Then
                        TXTTaskId.Text = FnChkDBNull(dsCalled.Tables("FAS_tTaskEntity").Rows(0).Item("TaskId"), "String")
                        ToolTxt.Value = strCalled
                        FnToolbarActions(strCalled, True)
                    End If
                End If

            Else

                ' On a postback, the schema and caption come back from ViewState, and the entity
                ' collection and dataset come back from storage and session, before any event
                ' handler runs.
                StrDetXmlSchema = CType(ViewState("StrDetXmlSchema"), String)
                StrXmlCaption = CType(ViewState("StrXmlCaption"), String)
                objOMan.ScrXmlCaption = StrXmlCaption
                objOMan.ScrXmlSchema = StrDetXmlSchema
                GetEntColFrmStorage()
                GetDsfldsFrmSession()
            End If
            'making entity datarow and collection in storage care of postbacks
            AsgnEntColintoStorage()
            'making dsflds in session available after postback
            AsgnDsfldsintoSession()

        Catch ex As Exception
            ' Each handler in this page ends the same way on error: the exception is published, a
            ' message for TTErrPage is stored in session, and the response is redirected.
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

#End Region

#Region "Page_PreRender"

    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
        Try
            Dim strScript As String
            Dim StrScrId As String
            StrScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' The handed-over keys are removed only at PreRender of the first request, after
            ' Page_Load has used them, so a later first request does not replay the same action.
            If Not Page.IsPostBack Then
                If Not Session(StrScrId & "PrntTlBarAXN") Is Nothing Then
                    Session.Remove(StrScrId & "PrntTlBarAXN")
                End If
                If Not Session(StrScrId & "CALLED") Is Nothing Then
                    Session.Remove(StrScrId & "CALLED")
                End If

            End If
            ' FnExecuteTask(True) runs only when nothing earlier in this request registered the
            ' "ExecuteTask" startup script.
            If Not IsStartupScriptRegistered("ExecuteTask") Then
                FnExecuteTask(True)
            End If
            'Following included to perform client script execution at end of 
            'process irrespective of end via server side or client side
            strScript = "<script language=JavaScript>"
            ' fnOnProcessEnd is registered on every request, postback or not, so the client end
            ' hook always runs after rendering.
            strScript += "fnOnProcessEnd();<"
            strScript += "/script>"
            RegisterStartupScript("OnProcessEnd", strScript)

        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub

#End Region

#Region "btnToolHidden_ServerClick"

    Private Sub btnToolHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
        Try
            ' The whole toolbar action is chosen by the trimmed letter in ToolTxt.
            FnToolbarActions(ToolTxt.Value.Trim, False)
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

#End Region

#Region "btnHidden_ServerClick"

    Private Sub btnHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
        Try

            Dim FunResult As Object
            Dim strSplValue As String
            ' The onclick hook is added during the click, so it is in the markup rendered for the
            ' next round trip.
            btnHidden.Attributes.Add("onclick", "fnOnProcessStart();")
            FunResult = FnUIEventRtnFuncs("btnHidden", "ServerClick")
            ' Any result other than "-1" shows the message page. The value "True#btnHidden" in
            ' IsFromEvent later tells btnHdnErrMsg to leave the record as it is and put focus back
            ' on btnHidden.
            If FunResult <> "-1" Then
                ViewState("IsFromEvent") = "True#btnHidden"
                FnShowMsgPage(ToolTxt.Value.Trim, False)

                FnGetOMTaskGroup(dsFlds)
                Exit Sub
            Else
                FnRetriveFromDs()
                FnAssgnSessValFrmOM()
                ' A non-empty evOMSplValue is sent to the client as a startup script under the
                ' "btnHidden" key.
                If FnRtnColValue("evOMSplValue") <> "" Then
                    strSplValue = FnRtnColValue("evOMSplValue")
                    RegisterStartupScript("btnHidden", strSplValue)
                End If
            End If

        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub

#End Region

#Region "btnGHUHidden_ServerClick"

    Private Sub btnGHUHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
        Try
            ' A "1" in HdnErrMsgvalue sets both toolbar fields to "Z" and returns to the previous
            ' action instead of running the GHU action.
            If HdnErrMsgvalue.Value = "1" Then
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
#End Region

#Region "BtnParent_ServerClick"

    Private Sub BtnParent_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick
        Try
            ProcBtnUp()
            ' The flag is set after ProcBtnUp, so the next first-request load takes the BtnParent
            ' branch and replays the parent's toolbar action.
            Session("BtnTriggered") = "BtnParent"

        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

#End Region

#Region "BtnClose_ServerClick"

    Private Sub BtnClose_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick
        Try
            ProcBtnClose()

        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

#End Region

#Region "btnGetIt_ServerClick"

    Private Sub btnGetIt_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetIt.ServerClick
        Try
            FnGetIt()
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

#End Region

#Region "btnHdnErrMsg_ServerClick"

    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        Try
            Dim strErrval As String
            strErrval = HdnErrMsgvalue.Value

            ' "Y" confirms an override: the saved previous action becomes the operation tag again,
            ' the toolbar action runs again with blnAllowOverride set, and the answer is cleared.
            If strErrval = "Y" Then
                blnAllowOverride = True
                FnChangeColValues("evOprtnTag", CType(ViewState("PreTBAction"), String), False)
                FnToolbarActions(ToolTxt.Value.Trim, True)

                HdnErrMsgvalue.Value = ""
            ElseIf ViewState("IsFromPostBack") = "True" Then
                ProcBtnUp()
                If IsChildPage Then
                    Session("BtnTriggered") = "BtnUp"
                End If
                ViewState("IsFromPostBack") = "False"
                Exit Sub
            Else
                If Not IsNothing(ViewState("IsFromEvent")) Then
                    Dim SplitStr() As String
                    ' For example, "True#btnHidden" splits into 2 parts, so the flag becomes
                    ' "True" and focus moves to btnHidden; a value with no "#" gives 1 part and is
                    ' kept as it is.
                    SplitStr = ViewState("IsFromEvent").Split("#")
                    Select Case SplitStr.Length
                        Case 0
                            ViewState("IsFromEvent") = "False"
                        Case 1
                            ViewState("IsFromEvent") = SplitStr(0)
                        Case 2
                            ViewState("IsFromEvent") = SplitStr(0)
                            Call SetFocus(SplitStr(1))
                    End Select
                End If
                ' When the message did not come from an event, the dataset is restored and the
                ' operation tag and toolbar roll back to PreTBAction. For "C" with a Process
                ' message and a child page, PreTBAction is first forced to "M", and the current
                ' tag is kept in OprtnTagTemp.
                If ViewState("IsFromEvent") <> "True" Then
                    If ToolTxt.Value = "C" Then
                        If FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("Process")) Then
                            'Modified dt. 18.01.2005
                            If blnHasChildPage Then
                                'Modified dt. 18.01.2005
                                ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                                ViewState("PreTBAction") = "M"
                            End If
                        End If
                    End If
                    FnRetriveFromDs()
                    FnChangeColValues("evOprtnTag", CStr(ViewState("PreTBAction")), False)
                    ToolTxt.Value = ViewState("PreTBAction")
                    FnRecModifyStatus(True)
                    FnChangeToPreTBAction()
                Else
                    ' A message raised by an event leaves the record as it is, and only the flag
                    ' is reset for the next message.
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

End Class
End Namespace
