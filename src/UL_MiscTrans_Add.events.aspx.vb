' Members of UL_MiscTrans_Add that none of its pieces holds but its code and the page's events call:
' written from the sibling voucher screen's (UL_MiscTrans_Add_CRV) same members, on this screen's controls.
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

Namespace WELNONO
Partial Public Class UL_MiscTrans_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Created with the page. In this file only ProcAsgnValToCaptn uses it: when no page caption
    ''' resource is found, it fills the heading with the product name that FnGetPrdName returns for
    ''' the menu id.
    ''' </summary>
    Dim ObjDAL As New DAL_SAMCommon

    ''' <summary>
    ''' Runs InitializeComponent before Load. A failure is published, its message is kept in
    ''' Session("TTErrMsg") and the browser goes to the error page. Every event handler in this file
    ''' closes with the same catch.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        Try
            InitializeComponent()
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Fixed order: timeout script, sign-in check, query-string state on first load, menu rights,
    ''' entity collection from storage. Then a first load builds the dataset, captions and combos
    ''' and replays any parent or called action, while a postback restores schema and captions from
    ''' ViewState. Both end by putting the entities and dataset back into storage.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim strScript As String
        Dim arrMnuValid() As String
        Dim strLogin As String
        Dim xmlDoc As XmlDocument
        Dim strPrntAxn As String
        Dim objRtn As Object
        Dim strCalled As String
        Dim dsCalled As DataSet
        Try
            ' Session.Timeout is in minutes, and setTimeout wants milliseconds. A 20-minute
            ' timeout gives 20*60*1000 = 1200000, so FnSessionEnded runs in the browser when the
            ' server session would lapse.
            strScript = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & CStr(Session.Timeout * 60 * 1000) & ")</script>"
            RegisterStartupScript("SessionExp", strScript)

            ' With no user in the session, a client script sends the browser to the login page.
            ' Exit Sub skips everything below, so nothing is read from or written to storage on
            ' this request.
            If Session("evUsrId") = "" Then
                strLogin = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                RegisterStartupScript("Login", strLogin)
                Exit Sub
            End If

            ' Both calls read the query string, so they run only on the first request. A postback
            ' takes IsChildPage from the ViewState value that FnVerifyChildPage stored.
            If Not IsPostBack Then
                FnVerifyChildPage()
                FnInitScrSessions()
            Else
                IsChildPage = CBool(Me.ViewState("IsChildPage"))
            End If

            ' The session id is copied into UNQID on every request and is passed as the unique id
            ' to the rights check and the audit call.
            Session("UNQID") = Session.SessionID

            ' Rights are checked on every request against the screen id, part 2 of
            ' HdnPageQryStrVal. The time is sent as the date in Global_asax.DateFormat, two spaces
            ' and the time of day. Element 0 equal to "-1" means the user may open the screen.
            arrMnuValid = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), Session("evBrId"), Session("evJobRole"), StrErrMsg)
            ' On a first refusal the text in element 1 goes to StrRtnErrMsg, the message is shown
            ' with tag PB and IsFromPostBack is set. A refusal on a later request, with the flag
            ' already set, calls ProcBtnUp instead of showing the message again.
            If arrMnuValid(0) <> "-1" Then
                If Me.ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                    Exit Sub
                End If
                Me.ViewState("IsFromPostBack") = "True"
                StrRtnErrMsg = arrMnuValid(1)
                FnShowMsgPage("PB", False)
                Exit Sub
            End If

            ' evScrType is a one-shot hand-off. It is copied into ViewState("ScrType") and
            ' HdnScrType and then blanked in the session, so only the first page that reads it
            ' uses it. FnChangeToPreTBAction prefers this ViewState value when it picks the
            ' toolbar type.
            If Session("evScrType") <> Nothing And Trim(Session("evScrType")) <> "" Then
                Me.ViewState("ScrType") = Trim(Session("evScrType"))
                Session("evScrType") = ""
                HdnScrType.Value = Trim(Me.ViewState("ScrType"))
            End If

            ' The entity collection must be loaded before the evOprtnTag reads below, because
            ' FnRtnColValue reads from it.
            GetEntColFrmStorage()
            ProcRefreshSessions()

            If Not IsPostBack Then
                If Not IsChildPage Then BtnParent.Visible = False
                BtnClose.Visible = False

                ' A tag starting with V means the screen was opened to view a record. The field
                ' dataset is then taken from the session. Any other tag builds empty tables with
                ' FnInitDataset and fresh entity values with procInitEntVar.
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                    FnInitDataset()
                    procInitEntVar()
                Else
                    GetDsfldsFrmSession()
                End If

                ProcAsgnEntValues()
                ' The caption XML is rewritten with resource captions by ProcAsgnValToCaptn. It is
                ' handed to the OM and kept in ViewState, so postbacks restore it without
                ' rebuilding it.
                StrXmlCaption = FnXMLforCaption()
                xmlDoc = New XmlDocument
                xmlDoc.LoadXml(StrXmlCaption)
                ProcAsgnValToCaptn(xmlDoc)
                StrXmlCaption = xmlDoc.InnerXml
                objOMan.ScrXmlCaption = StrXmlCaption
                Me.ViewState("StrXmlCaption") = StrXmlCaption
                ' The schema of the freshly built or restored dataset is kept. FuncGetXMLString
                ' needs it to read each OM reply back into dsFlds with the same tables and column
                ' types.
                StrDetXmlSchema = dsFlds.GetXmlSchema()
                objOMan.ScrXmlSchema = StrDetXmlSchema
                Me.ViewState("StrDetXmlSchema") = StrDetXmlSchema

                ' One audit entry is written per first load, with the menu id (part 1 of
                ' HdnPageQryStrVal) and the date only.
                objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "PageLoad")

                ' The lists must be filled before any FnRetriveFromDs call, because that method
                ' selects combo items by value and needs the items to be present. TXNTYP and CY
                ' are the purpose codes the OM answers for transaction types and currencies.
                FnFillcombo(CBOTxnType, "TXNTYP")
                FnFillcombo(CBOTxnCyID, "CY")
                Format(TTDValueDt.Text, Global_asax.DateFormat)

                ' View mode: the record already in dsFlds is displayed with entry controls and
                ' finders disabled.
                If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then ProcViewPgOpenAction()

                ' BtnTriggered is left by the previous page: "btnGetIt" fetches the record named
                ' in the CALLED hand-off, while "BtnParent" or "BtnUp" replays the toolbar action
                ' stored under screen id + "PrntTlBarAXN". The key is removed first, so the replay
                ' happens only once.
                If Not Session("BtnTriggered") Is Nothing Then
                    If Session("BtnTriggered") = "btnGetIt" Then
                        Session.Remove("BtnTriggered")
                        FnGetItAction()
                    ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                        Session.Remove("BtnTriggered")
                        Session.Remove("PrntIDs")
                        strPrntAxn = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN")
                        ' With no stored parent action, Exit Sub also skips the closing
                        ' AsgnEntColintoStorage and AsgnDsfldsintoSession calls.
                        If strPrntAxn = "" Then
                            Exit Sub
                        End If
                        ' Replay order: put the parent action into evOprtnTag, reload the entities
                        ' and dataset, keep the stored dataset in Session("Dsflds"), run the OM
                        ' task, show the values and run the toolbar action. Then dsFlds is set
                        ' back from Session("Dsflds") and shown again, so the controls end on the
                        ' stored record.
                        FnChangeColValues("evOprtnTag", strPrntAxn, False)
                        GetEntColFrmStorage()
                        GetDsfldsFrmSession()
                        Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "Dsflds")
                        FnExecuteTask(False)
                        FnRetriveFromDs()
                        ToolTxt.Value = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN")
                        FnToolbarActions(ToolTxt.Value, True)
                        dsFlds = CType(Session("Dsflds"), DataSet)
                        Session.Remove("Dsflds")
                        FnRetriveFromDs()
                    End If
                End If

                ' Only outside view mode. A child page shows the Parent button, rebuilds the
                ' dataset and takes its action from the parent through FnRetSessionVar. A
                ' top-level page shows Close and is cleared when no action is pending.
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                    If IsChildPage Then
                        BtnParent.Visible = True
                        FnInitDataset()
                        FnRetSessionVar()
                    Else
                        BtnClose.Visible = True
                        ' "Z" or an empty toolbar value means no action is in progress, so the
                        ' page starts from a cleared state.
                        If ToolTxt.Value = "Z" Or ToolTxt.Value = "" Then ProcCancelAction()
                    End If
                    ' FnPageInitFuncs follows the OM convention: "-1" is success. Anything else
                    ' shows the message under the first letter of the operation tag and stops the
                    ' load.
                    objRtn = FnPageInitFuncs()
                    If objRtn <> "-1" Then
                        Me.ViewState("IsFromPostBack") = "True"
                        FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                        Exit Sub
                    End If
                    FnRetriveFromDs()
                    ' HdnDynTlBrChange holds "<action>#<entries>", with entries such as P|Y joined
                    ' by colons. For ToolTxt "A" and an empty field the result is "A#P|Y:".
                    ' FnRecModifyStatus compares the part before '#' with ToolTxt.
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#P|Y:" & HdnDynTlBrChange.Value
                    ' The task group registered during this load is remembered as the default for
                    ' the screen.
                    Me.ViewState("DefaultOMTask") = Me.ViewState("OMTaskGroup")
                    ' A toolbar action chosen on the view page (UL_MiscTrans_View), or here in view
                    ' mode, is left under this screen's CALLED key with the record in the session
                    ' (see FnToolbarActions): the record's number is taken and the action run.
                    strCalled = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "CALLED")
                    dsCalled = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "Dsflds")
                    ' Only a one-character CALLED value is treated as an action code, and only
                    ' when the stored dataset has the header table. Longer CALLED values are
                    ' separator-joined key lists that FnGetItAction passes to
                    ' ProcRetKeyFldValFrmSes. The transaction id comes from header row 0 and is
                    ' put into the key box before the action runs.
                    If Len(strCalled) = 1 AndAlso Not dsCalled Is Nothing AndAlso dsCalled.Tables.Contains("INT_tMiscTxnHdr") Then
                        TXTFASTxnID.Text = FnChkDBNull(dsCalled.Tables("INT_tMiscTxnHdr").Rows(0).Item("FASTxnID"), "String")
                        ToolTxt.Value = strCalled
                        FnToolbarActions(strCalled, True)
                    End If
                End If
            Else
                ' On a postback the schema and captions come only from ViewState, so they are
                ' handed to the OM again before any OM call in the event handlers.
                StrDetXmlSchema = Me.ViewState("StrDetXmlSchema")
                StrXmlCaption = Me.ViewState("StrXmlCaption")
                objOMan.ScrXmlCaption = StrXmlCaption
                objOMan.ScrXmlSchema = StrDetXmlSchema
                GetEntColFrmStorage()
                GetDsfldsFrmSession()
            End If

            ' Every path that reaches here saves the current entities and dataset, so the next
            ' request and any screen opened from here read this state. The early Exit Sub paths
            ' above skip this save.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Runs after the event handlers. It clears the one-shot hand-offs, registers the scripts the
    ''' browser needs, and may trigger the get-it fetch.
    ''' </summary>
    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        Dim strScript, strPageId As String
        Try
            strPageId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' Page_Load has already used the parent action and CALLED hand-offs on this first
            ' load. Removing them here keeps a later reload of the screen from replaying them.
            If Not IsPostBack Then
                If Not Session(strPageId & "PrntTlBarAXN") Is Nothing Then Session.Remove(strPageId & "PrntTlBarAXN")
                If Not Session(strPageId & "CALLED") Is Nothing Then Session.Remove(strPageId & "CALLED")
            End If
            ' FnExecuteTask(True) runs only when nothing earlier in this request registered the
            ' ExecuteTask script.
            If Not IsStartupScriptRegistered("ExecuteTask") Then FnExecuteTask(True)
            ' Startup scripts last for one response only, so the task group kept in ViewState is
            ' registered again on every render. If FnGetOMTaskGroup already used the "OMTask" key
            ' in this request, RegisterStartupScript ignores the repeat.
            If Me.ViewState("OMTaskGroup") <> Nothing Then ProcRegStartOMTask(Me.ViewState("OMTaskGroup"), False)
            ' fnOnProcessEnd is registered on every render. The closing tag is built in two pieces
            ' that join into an ordinary "</script>".
            strScript = "<script language=JavaScript>"
            strScript &= "fnOnProcessEnd();<"
            strScript &= "/script>"
            RegisterStartupScript("OnProcessEnd", strScript)
            ' The fetch runs only when txtGetIt is non-empty and equals the acronym that
            ' ProcRetKeyFldValFrmSes stored in HDNQryVUAcronym. ACRONYM is cleared first so it is
            ' used only once.
            If txtGetIt.Value <> "" And txtGetIt.Value = HDNQryVUAcronym.Value Then
                Session("ACRONYM") = Nothing
                FnGetIt()
            End If
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' The client toolbar writes the chosen action letter into ToolTxt and clicks this hidden
    ''' button. Trimming keeps stray spaces from changing which action FnToolbarActions picks.
    ''' </summary>
    Private Sub btnToolHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
        Try
            FnToolbarActions(ToolTxt.Value.Trim(), False)
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Runs the page's own server event functions. On failure the message is shown and the OM's
    ''' control instructions in dsFlds are still applied. On success the controls are refilled,
    ''' session values the OM asked for are set, and any script text the OM put in evOMSplValue is
    ''' registered as is.
    ''' </summary>
    Private Sub btnHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
        Dim objRtn As Object
        Dim strScript As String
        Try
            ' The attribute takes effect in the rendered button, so later clicks call
            ' fnOnProcessStart in the browser before posting.
            btnHidden.Attributes.Add("onclick", "fnOnProcessStart();")
            objRtn = FnUIEventRtnFuncs("btnHidden", "ServerClick")
            ' IsFromEvent records that the message came from this button ("True#btnHidden").
            If objRtn <> "-1" Then
                Me.ViewState("IsFromEvent") = "True#btnHidden"
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                FnGetOMTaskGroup(dsFlds)
                Exit Sub
            End If
            FnRetriveFromDs()
            FnAssgnSessValFrmOM()
            If FnRtnColValue("evOMSplValue") <> "" Then
                strScript = FnRtnColValue("evOMSplValue")
                RegisterStartupScript("btnHidden", strScript)
            End If
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' HdnErrMsgvalue "1" means the user dismissed an error. The action and previous action are
    ''' reset to "Z" and the pre-transaction toolbar is rebuilt. Otherwise the GHU toolbar handler
    ''' runs the chosen action.
    ''' </summary>
    Private Sub btnGHUHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
        Try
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

    ''' <summary>
    ''' When an acronym is pending, it is put in txtGetIt and a client script clicks btnGetIt, which
    ''' fetches by that acronym on the next postback. Otherwise ProcBtnUp runs, and BtnTriggered
    ''' makes the next page load replay the parent action in Page_Load.
    ''' </summary>
    Private Sub BtnParent_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick
        Try
            If Session("ACRONYM") <> Nothing Then
                txtGetIt.Value = Session("ACRONYM")
                Session("ACRONYM") = Nothing
                Dim strScript As String = "<script language=javascript>document.getElementById('btnGetIt').click();</script>"
                RegisterStartupScript("getAcronym", strScript)
            Else
                ProcBtnUp()
                Session("BtnTriggered") = "BtnParent"
            End If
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
    ''' Fetches the record named by the acronym in txtGetIt.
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

    ''' <summary>
    ''' Each Proc*Action below calls one Fn*Values function and treats "-1" as success; any other
    ''' result shows the message under the current toolbar action. A saved draft sets both clear
    ''' flags that ProcClearAction reads, and it marks HdnErrMsgTxt "-1" before the success message
    ''' with tag F.
    ''' </summary>
    Private Sub ProcDraftAction()

        Try

            If FnSaveValues() <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            Else

                ' The reply from the OM is shown first, then the toolbar change string is prefixed
                ' with the current action.
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                Me.ViewState("ClrKeyFlds") = True
                Me.ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("F", True)

            End If

        Catch
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' A history fetch keeps all field values (both clear flags False) and leaves the cursor on the
    ''' get-it box so another record can be asked for.
    ''' </summary>
    Private Sub ProcGetHistoryAction()

        Try

            If FnGetHistoryValues() <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                Me.ViewState("ClrKeyFlds") = False
                Me.ViewState("ClrNonKeyFlds") = False

                FnShowNonKeyFlds(False, True)
                FnEnableBtnCtls(True)

                SetFocus("txtGetIt")
            End If

        Catch
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Same flow as the history fetch. FnShowNonKeyFlds gets True as its first argument here, and
    ''' the cursor is not moved.
    ''' </summary>
    Private Sub ProcGetDraftAction()

        Try


            If FnGetDraftValues() <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                Me.ViewState("ClrKeyFlds") = False
                Me.ViewState("ClrNonKeyFlds") = False

                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)

            End If

        Catch
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Once an unauthorised record is shown, the key box and its finder are disabled, so the
    ''' displayed key cannot be changed while the record is on screen.
    ''' </summary>
    Private Sub ProcGetUnauthorised()

        Try


            If FnGetUnauthorised() <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else

                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                Me.ViewState("ClrKeyFlds") = False
                Me.ViewState("ClrNonKeyFlds") = False

                FnShowNonKeyFlds(False, False)

                FnEnableKeyCtls(False)
                FnEnableSubKeyCtls(False)
                FnEnableBtnCtls(True)

                SetFocus("txtGetIt")
            End If

        Catch
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Approval saves through FnSetToDB like a draft and shows the success message with tag AP.
    ''' Both clear flags are set so the next clear empties the screen.
    ''' </summary>
    Private Sub ProcApprovalAction()

        Try
            If FnSaveValues() <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                Me.ViewState("ClrKeyFlds") = True
                Me.ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("AP", True)
            End If
        Catch
            Throw
        End Try


    End Sub

    ''' <summary>
    ''' Rejection follows the approval flow with message tag R.
    ''' </summary>
    Private Sub ProcRejectAction()

        Try


            If FnSaveValues() <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)

                Exit Sub
            Else


                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                Me.ViewState("ClrKeyFlds") = True
                Me.ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("R", True)
            End If
        Catch
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' After a successful save, FnLSASMSG is asked for a reference. Element 0 "NO" means none.
    ''' Otherwise element 0 is appended after each place where the text of element 1 appears in
    ''' StrRtnErrMsg. With ("123", "Saved") the message "Saved" becomes "Saved - LS AS Reference No
    ''' :123".
    ''' </summary>
    Private Sub ProcConfirmAction()

        Try
            Dim arrMsg() As String
            Dim AckMsg As String
            If FnSaveValues() <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            Else
                arrMsg = objOMan.FnLSASMSG(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
                If arrMsg(0) <> "NO" Then
                    AckMsg = arrMsg(1).ToString
                    StrRtnErrMsg = StrRtnErrMsg.Replace(AckMsg, AckMsg & " - LS AS Reference No :" & arrMsg(0).ToString)
                End If

                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                Me.ViewState("ClrKeyFlds") = True
                Me.ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"

                FnShowMsgPage("CN", True)
            End If
        Catch
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Execution shows only the success message with tag E. The controls are not refilled from the
    ''' reply.
    ''' </summary>
    Private Sub ProcExecuteAction()

        Try
            If FnExecuteValues() <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            Else


                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("E", True)
            End If
        Catch
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' The report address comes from TBLCONTROLDEF row 0, where the OM reply placed it, and is
    ''' opened in a pop-up window. The cursor then goes back to the first entry control.
    ''' </summary>
    Private Sub ProcPrintAction()

        Try
            If FnPrintValues() <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            Else

                With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                    ProcGenerateRpt(.Item("URL"))
                End With

                FnFocusToFirstCtl()

            End If
        Catch
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Deletion refills the controls from the reply and shows message D. The clear flags are left
    ''' unchanged, so the next clear uses whatever the earlier action set.
    ''' </summary>
    Private Sub ProcDeleteAction()

        Try
            If FnDeleteValues() <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            Else


                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("D", True)
            End If

        Catch
            Throw

        End Try

    End Sub

    ''' <summary>
    ''' Returns the screen to its empty pre-transaction state. It blanks the status bar and the
    ''' entity status values, hides Xml2 and drops the stored parent action. It also drops the task
    ''' group, so PreRender registers no task script. Finally it clears controls, dataset and keys.
    ''' </summary>
    Private Sub ProcCancelAction()

        Try


            If Not IsChildPage Then
                FnClearParentFrmCtls()
                FnClearParentFrmKeyCtls()
            End If

            sbRecStatus.InnerText = ""
            sbRecModifiedStatus.InnerText = ""
            sbModifiedBy.InnerText = ""
            sbModifiedDate.InnerText = ""

            FnChangeColValues("evRecStatus", "", False)
            FnChangeColValues("evRecModifiedStatus", "", False)
            FnChangeColValues("evModifiedBy", "", False)
            FnChangeColValues("evModifiedDate", "", False)

            Xml2.Visible = False

            Me.ViewState("ClrKeyFlds") = True
            Me.ViewState("ClrNonKeyFlds") = True
            Me.ViewState("FocusToCtrl") = Nothing

            ' The parent action is dropped so a later load of this screen does not replay it.
            Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN") = Nothing

            Me.ViewState("OMTaskGroup") = Nothing
            FnChangeColValues("evTaskName", "", False)

            FnClearCtls()
            FnClearDataset()
            FnClearKeyCtls()

            FnShowNonKeyFlds(False, True)

        Catch
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Which fields are cleared is decided by the flags the last action set in ViewState. SetFocus
    ''' always uses the "focus" key, so only the first focus request counts: with both flags set,
    ''' the first key control gets the cursor and the non-key focus is skipped.
    ''' </summary>
    Private Sub ProcClearAction()

        Try

            If Me.ViewState("ClrKeyFlds") = True Then
                FnClearKeyCtls()
                If Not IsChildPage Then FnClearParentFrmKeyCtls()
                If Not IsStartupScriptRegistered("focus") Then FnFocusToFirstKCtl()
            End If

            If Me.ViewState("ClrNonKeyFlds") = True Then
                FnClearCtls()
                If Not IsChildPage Then FnClearParentFrmCtls()
                If Not IsStartupScriptRegistered("focus") Then FnFocusToFirstCtl()
            End If

            ' The dataset is cleared whatever the flags say.
            FnClearDataset()

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Fetches the record for modification. If the OM marks it modified ("Y"), two entries are
    ''' added in front of the existing ones: with ToolTxt "M" and an empty field the result is
    ''' "M#D|Y:P|Y:". HDNDisableAll "Y", set from the reply, disables every entry control and
    ''' finder.
    ''' </summary>
    Private Sub ProcEditAction()

        Try
            If FnRetValues() <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            Else

                FnRetriveFromDs()

                If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & "D|Y" & ":" & "P|Y" & ":" & HdnDynTlBrChange.Value
                Else
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                End If
                Me.ViewState("ClrKeyFlds") = False
                Me.ViewState("ClrNonKeyFlds") = False

                FnShowNonKeyFlds(True, True)

                FnEnableBtnCtls(True)

                If HDNDisableAll.Value = "Y" Then
                    FnEnableCtls(False)
                    FnEnableSubCtls(False)
                End If


            End If
        Catch
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Add asks the OM first. On success the non-key controls are emptied and then refilled from
    ''' the reply, so only values the OM returned remain. Keys stay and non-keys are cleared at the
    ''' next clear.
    ''' </summary>
    Private Sub ProcAddAction()

        Try

            If FnRetValues() <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            Else

                If Not IsChildPage Then
                    FnClearParentFrmCtls()
                End If

                FnClearCtls()
                FnRetriveFromDs()

                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value

                Me.ViewState("ClrKeyFlds") = False
                Me.ViewState("ClrNonKeyFlds") = True

                FnShowNonKeyFlds(True, True)

                FnEnableBtnCtls(True)

            End If

        Catch
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' The OM validates the entered record before any page opens. On success the state is saved,
    ''' DoLdCMenu becomes "Y", and the browser goes to StrOpenPageName with the four page values and
    ''' SCRTYP; CHILD=YES is added on a child page. Redirect is called with False, so the rest of
    ''' this request still runs.
    ''' </summary>
    Private Sub ProcMainPgOpenAction()

        Try
            Dim Strmenucode, StrScript, StrACr, StrMPt As String
            Dim ReturnValue As Object

            ' HdnPageQryStrVal holds MID|SCR|MPT|ACR, split by FnRetPageHdnVal into parts 1 to 4.
            Dim StrPageQry = HdnPageQryStrVal.Value
            Strmenucode = FnRetPageHdnVal(StrPageQry, 1)
            StrScript = FnRetPageHdnVal(StrPageQry, 2)
            StrMPt = FnRetPageHdnVal(StrPageQry, 3)
            StrACr = FnRetPageHdnVal(StrPageQry, 4)

            ReturnValue = FnRetValues()
            If ReturnValue <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Me.ViewState("DoLdCMenu") = "N"
                Exit Sub
            End If

            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
            Me.ViewState("DoLdCMenu") = "Y"

            If IsChildPage Then
                Response.Redirect(StrOpenPageName & "?ACR=" & StrACr & "&MID=" & Strmenucode & "&SCR=" & StrScript & "&MPT=" & StrMPt & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
            Else
                Response.Redirect(StrOpenPageName & "?ACR=" & StrACr & "&MID=" & Strmenucode & "&SCR=" & StrScript & "&MPT=" & StrMPt & "&SCRTYP=" & StrScrType, False)
            End If

        Catch
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Puts the screen into view mode: action V, pre-transaction toolbar, values from dsFlds, and
    ''' entry controls and finders disabled. The cursor goes to the get-it box.
    ''' </summary>
    Private Sub ProcViewPgOpenAction()

        Try

            ToolTxt.Value = "V"

            FnChangeToPreTBAction()

            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value

            Me.ViewState("ClrKeyFlds") = False
            Me.ViewState("ClrNonKeyFlds") = False

            FnShowNonKeyFlds(True, False)

            FnEnableCtls(False)
            FnEnableSubCtls(False)
            FnEnableBtnCtls(True)

            SetFocus("txtGetIt")

        Catch
            Throw
        End Try


    End Sub

    '************************************************************************************************
    'Description    :   To clear the screen and set to Pre Trasaction Screen.
    '************************************************************************************************
    Private Sub FnChangeToPreTBAction()

        Try
            Dim StrScript, ScrTyp As String

            ' Toolbar type: ViewState("ScrType") when set, otherwise "Y" for a screen with a child
            ' page, otherwise "N". The client toolbar is rebuilt with that type.
            If Me.ViewState("ScrType") <> Nothing Then
                ScrTyp = Me.ViewState("ScrType")
            ElseIf blnHasChildPage Then
                ScrTyp = "Y"
            Else
                ScrTyp = "N"
            End If
            HdnScrType.Value = Trim(ScrTyp)
            StrScript = "<SCRIPT language='javascript'>objTB." & "Build" & "('" & Trim(ScrTyp) & "');" & "objTB.fnChangeTBBtn('" & Trim(ScrTyp) & "');</SCRIPT>"

            RegisterStartupScript("ChangeToPreTBAction", StrScript)
        Catch
            Throw
        End Try

    End Sub

    '************************************************************************************************
    'Description	:  Sets the focus(cursor) to the control
    '************************************************************************************************
    Private Sub SetFocus(ByVal ctrl As String)
        ' The browser sets focus only if the control is enabled. The script uses the fixed key
        ' "focus", and a repeated key is ignored by RegisterStartupScript, so the first SetFocus
        ' in a request decides where the cursor goes.
        Try
            Dim ScriptString As String

            ScriptString = "<SCRIPT language='javascript'>" & _
                           "if (document.getElementById('" & ctrl & "').disabled == false){document.getElementById('" & ctrl & "').focus()}" & _
                           ";" & "</SCRIPT>"
            RegisterStartupScript("focus", ScriptString)
        Catch
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' strTaskGroup is script text of FnTaskGroupsProp calls. A second group in the same request
    ''' uses the "DefaultOMTask" key, so it is not dropped as a duplicate of "OMTask".
    ''' </summary>
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)

        Try
            Dim ScriptString As String

            ScriptString = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"

            If Not IsFromPB Then
                RegisterStartupScript("OMTask", ScriptString)
            Else
                RegisterStartupScript("DefaultOMTask", ScriptString)
            End If

        Catch
            Throw
        End Try

    End Sub

    '************************************************************************************************
    'Description    :   Clears the OMT task in a dataset.
    '************************************************************************************************
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)

        ' The TBLOMTASK rows stay but every field is blanked. The OM's control instructions from
        ' the last reply are therefore not sent back on the next call. FnAssignToDataset calls
        ' this before each OM request.
        Try
            Dim i As Integer
            With dsFlds
                For i = 0 To .Tables("TBLOMTASK").Rows.Count - 1
                    With .Tables("TBLOMTASK").Rows(i)
                        .Item("CTLID") = ""
                        .Item("ENABLE") = ""
                        .Item("VISIBLE") = ""
                        .Item("READONLY") = ""
                        .Item("ROWHIDE") = ""
                        .Item("CLEARCTL") = ""
                        .Item("FOCUSTOCTRL") = ""
                    End With
                Next
            End With
        Catch
            Throw
        End Try
    End Sub



    '************************************************************************************************
    'Description    :   Procedure to generate reports.
    '************************************************************************************************
    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)
        ' The path is placed inside a JavaScript string, so each backslash is doubled: a\b becomes
        ' a\\b in the script, which the browser reads back as a\b. The pop-up is named OpenReport,
        ' so a later report reuses the same window.
        Dim Str As String
        Try
            StrReportPath = StrReportPath.Replace("\", "\\")
            Str = "<script language='javascript'>window.open('" + StrReportPath + "','OpenReport'," & _
                            "'width=450,height=400,menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes')</script>"
            RegisterStartupScript("OpenReport", Str)

        Catch
            Throw
        End Try
    End Sub

    '************************************************************************************************
    'Description    :   Process to assign captions from resource file.
    '************************************************************************************************
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As XmlDocument)
        ' Resource keys are "<menu id>_<field>", where the menu id is part 1 of HdnPageQryStrVal.
        ' FnAsgnCaptn returns the resource text when both it and the caption node exist, otherwise
        ' the English default. The page caption's default is "", which leads to the product name
        ' fallback.
        Dim StrCaption, PrdPrefix As String
        Try
            PrdPrefix = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            StrCaption = FnAsgnCaptn(xmlDoc, "", "PGCaption", objTdll.FNReadResource(PrdPrefix & "_PGCaption", strlang, "CAPTION"))
            If StrCaption = "" Then
                LTXTPGCaption.Text = ObjDAL.FnGetPrdName(PrdPrefix)
            Else
                LTXTPGCaption.Text = StrCaption
            End If
            LLBLBusnDt.Text = FnAsgnCaptn(xmlDoc, "Business Date", "BusnDt", objTdll.FNReadResource(PrdPrefix & "_BusnDt", strlang, "CAPTION"))
            LTXTFASTxnID.Text = FnAsgnCaptn(xmlDoc, "Transaction ID", "FASTxnID", objTdll.FNReadResource(PrdPrefix & "_FASTxnID", strlang, "CAPTION"))
            LTXTBrID.Text = FnAsgnCaptn(xmlDoc, "Branch ID", "BrID", objTdll.FNReadResource(PrdPrefix & "_BrID", strlang, "CAPTION"))
            LTXTPrdID.Text = FnAsgnCaptn(xmlDoc, "Product ID", "PrdID", objTdll.FNReadResource(PrdPrefix & "_PrdID", strlang, "CAPTION"))
            LTXTAcctID.Text = FnAsgnCaptn(xmlDoc, "Account ID", "AcctID", objTdll.FNReadResource(PrdPrefix & "_AcctID", strlang, "CAPTION"))
            LTXTGlHeadID.Text = FnAsgnCaptn(xmlDoc, "GL Head ID", "GlHeadID", objTdll.FNReadResource(PrdPrefix & "_GlHeadID", strlang, "CAPTION"))
            LCBOTxnType.Text = FnAsgnCaptn(xmlDoc, "Transaction Type", "TxnType", objTdll.FNReadResource(PrdPrefix & "_TxnType", strlang, "CAPTION"))
            LCBOTxnCyID.Text = FnAsgnCaptn(xmlDoc, "Currency ID", "TxnCyID", objTdll.FNReadResource(PrdPrefix & "_TxnCyID", strlang, "CAPTION"))
            LMULNarration.Text = FnAsgnCaptn(xmlDoc, "Narration", "Narration", objTdll.FNReadResource(PrdPrefix & "_Narration", strlang, "CAPTION"))
            LTTNDrAmt.Text = FnAsgnCaptn(xmlDoc, "Debit Txn. Amount", "DrAmt", objTdll.FNReadResource(PrdPrefix & "_DrAmt", strlang, "CAPTION"))
            LTTNCrAmt.Text = FnAsgnCaptn(xmlDoc, "Credit Txn. Amount", "CrAmt", objTdll.FNReadResource(PrdPrefix & "_CrAmt", strlang, "CAPTION"))
            LTTDValueDt_TEXT.Text = FnAsgnCaptn(xmlDoc, "Value Date", "ValueDt", objTdll.FNReadResource(PrdPrefix & "_ValueDt", strlang, "CAPTION"))
            LCHKIsRvrsl.Text = FnAsgnCaptn(xmlDoc, "Reversal", "IsRvrsl", objTdll.FNReadResource(PrdPrefix & "_IsRvrsl", strlang, "CAPTION"))
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds HdnPageQryStrVal as MID|SCR|MPT|ACR. Each part comes from the query string when it
    ''' is given there, otherwise from the hidden field's earlier value. With MID=M1, SCR=S1, no MPT
    ''' and ACR=A1 the result is "M1|S1|&lt;old part 3&gt;|A1". A non-empty ACR is also copied to
    ''' HdnStrTag.
    ''' </summary>
    Private Function FnInitScrSessions()
        Try
            Dim StrPgUrl As String = HdnPageQryStrVal.Value
            If Request.QueryString("MID") <> "" Then
                HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(StrPgUrl, 1) & "|"
            End If
            If Request.QueryString("SCR") <> "" Then
                HdnPageQryStrVal.Value += Request.QueryString("SCR") & "|"
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrPgUrl, 2) & "|"
            End If
            If Request.QueryString("MPT") <> "" Then
                HdnPageQryStrVal.Value += Request.QueryString("MPT") & "|"
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrPgUrl, 3) & "|"
            End If
            If Request.QueryString("ACR") <> "" Then
                HdnPageQryStrVal.Value += Request.QueryString("ACR")
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrPgUrl, 4)
            End If
            If FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) <> "" Then
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The control is late-bound, so any object with a Checked property works. Checked gives "Y",
    ''' anything else "N".
    ''' </summary>
    Private Function FnRtnBlnValue(ByVal Ctrl As Object) As String
        Try
            If Ctrl.Checked = True Then
                Return "Y"
            Else
                Return "N"
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Only the exact string "Y" ticks the box. FnClearCtls passes False, which arrives as "False"
    ''' and unticks it.
    ''' </summary>
    Private Function FnSetBlnValue(ByRef Ctrl As Object, ByVal CtrlValue As String)
        Try
            If CtrlValue = "Y" Then
                Ctrl.Checked = True
            Else
                Ctrl.Checked = False
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' DBNull becomes "" for String and 0 for the numeric type names; other type names leave the
    ''' value as passed. Line breaks are then removed and the text trimmed, so the result is a
    ''' string: DBNull as "Double" gives "0", and " ab" followed by a line break gives "ab".
    ''' </summary>
    Public Function FnChkDBNull(ByVal strValue As Object, ByVal StrType As Object)
        Try
            Select Case UCase(Trim(StrType))
                Case UCase("String")
                    If IsDBNull(strValue) Then strValue = ""
                Case UCase("Int16"), UCase("Int32"), UCase("Int64"), UCase("Double")
                    If IsDBNull(strValue) Then strValue = 0
            End Select
            strValue = Replace(strValue, vbCrLf, "")
            strValue = Replace(strValue, vbCr, "")
            strValue = Replace(strValue, vbLf, "")
            Return Trim(strValue)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' No CHILD value or "NO" gives False, "YES" gives True, and any other value leaves IsChildPage
    ''' as it was. ViewState keeps it for postbacks, where the query string is not read again.
    ''' </summary>
    Private Function FnVerifyChildPage()
        Try
            If Request.QueryString("CHILD") Is Nothing Then
                IsChildPage = False
            ElseIf Request.QueryString("CHILD") = "YES" Then
                IsChildPage = True
            ElseIf Request.QueryString("CHILD") = "NO" Then
                IsChildPage = False
            End If
            ViewState("IsChildPage") = IsChildPage
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Acts only when both the parent action and CALLED hand-offs exist for this screen id. The
    ''' action becomes the operation tag, and the CALLED key list fills the key controls and may run
    ''' the action.
    ''' </summary>
    Private Function FnGetItAction()
        Try
            Dim StrPgUrl As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not Session(StrPgUrl & "PrntTlBarAXN") Is Nothing Then
                If Not Session(StrPgUrl & "CALLED") Is Nothing Then
                    FnChangeColValues("evOprtnTag", Session(StrPgUrl & "PrntTlBarAXN"), False)
                    ProcRetKeyFldValFrmSes(Session(StrPgUrl & "CALLED"))
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Builds one FnTaskGroupsProp('control','enable','visible','readonly','rowhide','clear') line
    ''' per TBLOMTASK row with a non-empty CTLID; flags are lowercased. A row (TXTAcctID, ENABLE
    ''' "N") gives FnTaskGroupsProp('TXTAcctID','n','','','',''). With no such row the result is
    ''' Nothing, which callers compare as "".
    ''' </summary>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Try
            Dim StrTskScripts As String
            Dim intCount, intDsRwCnt As Integer
            Dim Action, EnblCtrl, HideCtrl, RdOnlyCtrl, RwHdCtrl, ClrCtrl, FocusToCtrl As String
            Dim DSrow As DataRow
            intDsRwCnt = dsFlds.Tables("TBLOMTASK").Rows.Count - 1
            For intCount = 0 To intDsRwCnt
                DSrow = dsFlds.Tables("TBLOMTASK").Rows(intCount)
                Action = ""
                Action = Trim(FnChkDBNull(DSrow.Item("CTLID"), "String"))
                EnblCtrl = LCase(Trim(FnChkDBNull(DSrow.Item("ENABLE"), "String")))
                HideCtrl = LCase(Trim(FnChkDBNull(DSrow.Item("VISIBLE"), "String")))
                RdOnlyCtrl = LCase(Trim(FnChkDBNull(DSrow.Item("READONLY"), "String")))
                RwHdCtrl = LCase(Trim(FnChkDBNull(DSrow.Item("ROWHIDE"), "String")))
                ClrCtrl = LCase(Trim(FnChkDBNull(DSrow.Item("CLEARCTL"), "String")))
                FocusToCtrl = Trim(FnChkDBNull(DSrow.Item("FOCUSTOCTRL"), "String"))
                If Action <> "" Then
                    StrTskScripts = StrTskScripts & "FnTaskGroupsProp('" & _
                        Action & "','" & EnblCtrl & "','" & HideCtrl & "','" & _
                        RdOnlyCtrl & "','" & RwHdCtrl & "','" & ClrCtrl & "')" & vbNewLine
                    ' Each row with a focus target calls SetFocus, but only the first registration
                    ' counts. ViewState("FocusToCtrl") ends up holding the last one.
                    If FocusToCtrl <> "" Then
                        ViewState("FocusToCtrl") = FocusToCtrl
                        SetFocus(FocusToCtrl)
                    End If
                End If
                DSrow = Nothing
            Next
            Return StrTskScripts
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The script is kept in ViewState so PreRender can register it on later renders. It goes under
    ''' "DefaultOMTask" when "OMTask" is already taken in this request.
    ''' </summary>
    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Try
            Dim StrTskScripts As String
            StrTskScripts = FnOMTaskGroupsProp(dsFlds)
            If StrTskScripts <> "" Then
                If Not IsStartupScriptRegistered("OMTask") Then
                    ViewState("OMTaskGroup") = StrTskScripts
                    ProcRegStartOMTask(StrTskScripts, False)
                Else
                    ViewState("OMTaskGroup") = StrTskScripts
                    ProcRegStartOMTask(StrTskScripts, True)
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Looks up DETAIL/Table[PageCtlName='name'] in the caption XML and writes the resource text
    ''' into that entry's first PageCtlCaption. The document handed to the OM therefore carries the
    ''' resource captions too. An empty or missing resource, or no matching entry, returns the
    ''' default caption.
    ''' </summary>
    Private Function FnAsgnCaptn(ByRef xmlDoc As System.Xml.XmlDocument, _
                                 ByVal strCaptn As String, _
                                 ByVal StrName As String, _
                                 ByVal ResValue As String) As String
        Try
            Dim nodPgeCtls As System.Xml.XmlNodeList
            Dim nodPgeCtl As System.Xml.XmlNode
            Dim Value As String
            Dim cvalue As Boolean = False
            'Multilingual Display Message
            If ResValue <> Nothing Then
                Value = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                nodPgeCtl = xmlDoc.SelectSingleNode(Value)
                If Not IsNothing(nodPgeCtl) Then
                    nodPgeCtls = nodPgeCtl.ParentNode.SelectNodes("PageCtlCaption")
                    If nodPgeCtls.Count > 0 Then
                        nodPgeCtls.Item(0).InnerText = ResValue
                        cvalue = True
                    End If
                End If
            End If
            If cvalue = True Then
                Return ResValue
            Else
                Return strCaptn
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' evOMSessionValue holds comma-separated name|value pairs. "A|1,B|2" sets Session("A") to "1"
    ''' and Session("B") to "2". Empty items, items without "|" and items with an empty name are
    ''' skipped, and parts after the second are ignored.
    ''' </summary>
    Private Function FnAssgnSessValFrmOM()
        Try
            Dim intSessVarCount As Integer
            Dim IntCount As Integer
            Dim whereArray() As String
            Dim parameters() As String
            If FnRtnColValue("evOMSessionValue") <> "" Then
                whereArray = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                intSessVarCount = whereArray.Length - 1
                For IntCount = 0 To intSessVarCount
                    If whereArray(IntCount) <> "" Then
                        ReDim parameters(2)
                        parameters = FnSplit(whereArray(IntCount), "|")
                        If parameters.Length > 1 AndAlso parameters(0) <> "" Then
                            Session(parameters(0)) = parameters(1)
                        End If
                    End If
                Next IntCount
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Thin wrapper over VB Split. An empty value gives a one-element array holding "".
    ''' </summary>
    Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()
        Try
            Return Split(Value, Splitter)
        Catch
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Called normally: a toolbar change string that belongs to a different action than ToolTxt is
    ''' moved to ViewState and the field is emptied. "E#D|Y" with ToolTxt "A" is parked. Called
    ''' after an error message: the parked string comes back when its action matches ToolTxt again,
    ''' here "E".
    ''' </summary>
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        Try
            Dim StrCompare() As String
            Dim HdnStrCompare() As String
            If Not IsFrmErrMsg Then
                If HdnDynTlBrChange.Value <> "" Then
                    StrCompare = Split(HdnDynTlBrChange.Value, "#")
                    If StrCompare(0) <> ToolTxt.Value Then
                        ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else
                If ViewState("DynTlBar") <> "" Then
                    HdnStrCompare = Split(ViewState("DynTlBar"), "#")
                    If HdnStrCompare(0) = ToolTxt.Value Then
                        HdnDynTlBrChange.Value = ViewState("DynTlBar")
                        ViewState("DynTlBar") = ""
                    End If
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The list is rebuilt from the OM answer for the purpose code, with "&lt;Select&gt;" (value
    ''' "") first. Two or more columns give text from column 0 and value from column 1; one column
    ''' serves as both. The value selected before the rebuild is selected again if it is still
    ''' present.
    ''' </summary>
    Private Function FnFillcombo(ByVal ctrlName As DropDownList, ByVal strPurpose As String)
        Try
            Dim Ds As DataSet
            Dim strSelect As String = "<Select>"
            Dim strSelectedValue As String = ""
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Ds = objTdll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), False), "")
            Dim dsItemList As DataTable
            If Not IsNothing(ctrlName.SelectedItem) Then
                strSelect = ctrlName.SelectedItem.Text
                strSelectedValue = ctrlName.SelectedItem.Value
            End If
            ctrlName.Items.Clear()
            ctrlName.Items.Add(New ListItem("<Select>", ""))
            If Ds.Tables.Count > 0 Then
                dsItemList = Ds.Tables(0)
                If dsItemList.Rows.Count > 0 Then
                    Dim nCount As Integer
                    For nCount = 0 To dsItemList.Rows.Count - 1
                        If dsItemList.Columns.Count > 1 Then
                            ctrlName.Items.Add(New ListItem(dsItemList.Rows(nCount).Item(0), dsItemList.Rows(nCount).Item(1)))
                        Else
                            ctrlName.Items.Add(New ListItem(dsItemList.Rows(nCount).Item(0), dsItemList.Rows(nCount).Item(0)))
                        End If
                    Next
                End If
                dsItemList = Nothing
            End If
            If Not IsNothing(ctrlName.Items.FindByValue(FnChkDBNull(strSelectedValue, "String"))) Then ctrlName.Items.FindByValue(FnChkDBNull(strSelectedValue, "String")).Selected = True

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The CALLED string is split on StrSeperator. Parts 3, 4 and 5 fill the IBT number,
    ''' transaction id and business date. Part 2 is the action: "C" becomes "M", "" becomes "Z", and
    ''' other letters stay. With parts a, b, C, I1, T1, BD the result is HDNIBTNo "I1", TXTFASTxnID
    ''' "T1", LBLBusnDt "BD" and ToolTxt "M".
    ''' </summary>
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        Try
            Dim intSessVarCount As Integer
            Dim IntCount As Integer
            Dim whereArray() As String
            whereArray = Split(KeyWords, StrSeperator)
            intSessVarCount = whereArray.Length - 1
            For IntCount = 3 To intSessVarCount
                Select Case IntCount
                    Case 3
                        HDNIBTNo.Value = whereArray(3).ToString
                    Case 4
                        TXTFASTxnID.Text = whereArray(4).ToString
                    Case 5
                        LBLBusnDt.Text = whereArray(5).ToString
                End Select
            Next
            ' Fewer than three parts means there is no action part, so the screen goes to "Z".
            If whereArray.Length > 2 Then
                Select Case whereArray(2)
                    Case "C"
                        ToolTxt.Value = "M"
                    Case ""
                        ToolTxt.Value = "Z"
                    Case Else
                        ToolTxt.Value = whereArray(2)
                End Select
                ' The action is run only when a primary key was handed over. The key, the Parent
                ' button and the acronym for the later get-it check are set first. PRIMARYKEY is
                ' cleared either way so it is used once.
                If Not Session("PRIMARYKEY") Is Nothing Then
                    HDN_HDU_PK_ID.Value = Session("PRIMARYKEY")
                    BtnParent.Visible = True
                    HDNQryVUAcronym.Value = Session("ACRONYM")
                    FnToolbarActions(ToolTxt.Value, True)
                End If
                Session("PRIMARYKEY") = Nothing
            Else
                ToolTxt.Value = "Z"
            End If
        Catch
            Throw
        End Try
    End Function


    ''' <summary>
    ''' On a view-type screen the child always opens in view mode. Otherwise it takes the parent's
    ''' action from Session("ParentPgAction"). The action is written into evOprtnTag before the
    ''' controls are copied into the dataset.
    ''' </summary>
    Public Function FnRetSessionVar()
        Try
            If StrScrType = "V" Then
                ToolTxt.Value = "V"
            Else
                ToolTxt.Value = Session("ParentPgAction")
            End If
            FnChangeColValues("evOprtnTag", ToolTxt.Value, False)
            FnAssignToDataset()
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Shared OM round trip: controls into dsFlds, timestamp, entities and dataset as XML, OM save.
    ''' The reply is read back into dsFlds with the screen schema before the status is looked at, so
    ''' the OM's messages and values are present even on failure. Element 0 is returned ("-1"
    ''' success), then the task script is built.
    ''' </summary>
    Public Function FnSaveValues()
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strRes() As String
            strRes = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strRes(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnSaveValues = strRes(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same round trip through FnFetchFrmDB. The three fetchers below use the same call with the
    ''' same arguments, so what the OM returns is decided by the values carried in the entity
    ''' collection and dataset.
    ''' </summary>
    Public Function FnRetValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strRes() As String
            strRes = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strRes(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnRetValues = strRes(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    Public Function FnGetUnauthorised() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strRes() As String
            strRes = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strRes(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetUnauthorised = strRes(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    Public Function FnGetHistoryValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strRes() As String
            strRes = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strRes(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetHistoryValues = strRes(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    Public Function FnGetDraftValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strRes() As String
            strRes = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strRes(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetDraftValues = strRes(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same round trip through FnDeleteFrmDB.
    ''' </summary>
    Public Function FnDeleteValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strRes() As String
            strRes = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strRes(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = strRes(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

        ''' <summary>
        ''' Builds the DETAIL dataset with five tables, each holding one row. The readers and
        ''' writers below always use row 0. The row is added before the columns, so every new column
        ''' starts as DBNull in that row; FnChkDBNull turns that into "" or 0 when the controls are
        ''' filled.
        ''' </summary>
        Public Function FnInitDataset()
            Try
                Dim objdt As Data.DataTable
                Dim objdr As Data.DataRow
                Dim objdc As Data.DataColumnCollection
                dsFlds = New Data.DataSet
                dsFlds.DataSetName = "DETAIL"

                ' TBLCONTROL carries screen-only values: the IBT number, the transaction grid's
                ' XML, totals, deleted rows and row count, the debit and credit amounts, and two
                ' hidden ids.
                dsFlds.Tables.Add("TBLCONTROL")
                objdr = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(objdr)
                objdc = dsFlds.Tables("TBLCONTROL").Columns
                With objdc
                    .Add("IBTNo", Type.GetType("System.String"))
                    .Add("TranDet_GrdXml", Type.GetType("System.String"))
                    .Add("TranDet_TotXml", Type.GetType("System.String"))
                    .Add("TranDet_DelRows", Type.GetType("System.String"))
                    .Add("TranDet_GridRecCnt", Type.GetType("System.Int32"))
                    .Add("DrAmt", Type.GetType("System.Double"))
                    .Add("CrAmt", Type.GetType("System.Double"))
                    .Add("OprBrID", Type.GetType("System.String"))
                    .Add("BOID", Type.GetType("System.String"))
                End With

                ' The header and detail tables carry the transaction fields. Page_Load looks for
                ' the header table by this name in the stored dataset.
                dsFlds.Tables.Add("INT_tMiscTxnHdr")
                objdr = dsFlds.Tables("INT_tMiscTxnHdr").NewRow
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(objdr)
                objdc = dsFlds.Tables("INT_tMiscTxnHdr").Columns
                With objdc
                    .Add("FASTxnID", Type.GetType("System.String"))
                    .Add("IsRvrsl", Type.GetType("System.String"))
                    .Add("BusnDt", Type.GetType("System.String"))
                    .Add("InsGrpID", Type.GetType("System.String"))
                    .Add("Attach", Type.GetType("System.String"))
                    .Add("TTNDAcctlsas", Type.GetType("System.String"))
                End With

                dsFlds.Tables.Add("INT_tMiscTxnDet")
                objdr = dsFlds.Tables("INT_tMiscTxnDet").NewRow
                dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(objdr)
                objdc = dsFlds.Tables("INT_tMiscTxnDet").Columns
                With objdc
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

                'TBLCONTROLDEF
                dsFlds.Tables.Add("TBLCONTROLDEF")
                objdr = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(objdr)
                objdc = dsFlds.Tables("TBLCONTROLDEF").Columns
                With objdc
                    .Add("HDU_PK_ID", Type.GetType("System.String"))
                    .Add("URL", Type.GetType("System.String"))
                    .Add("DynTlBrChange", Type.GetType("System.String"))
                    .Add("DisableAll", Type.GetType("System.String"))
                End With

                'TBLOMTASK
                dsFlds.Tables.Add("TBLOMTASK")
                objdr = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(objdr)
                objdc = dsFlds.Tables("TBLOMTASK").Columns
                With objdc
                    .Add("CTLID", Type.GetType("System.String"))
                    .Add("ENABLE", Type.GetType("System.String"))
                    .Add("VISIBLE", Type.GetType("System.String"))
                    .Add("READONLY", Type.GetType("System.String"))
                    .Add("ROWHIDE", Type.GetType("System.String"))
                    .Add("CLEARCTL", Type.GetType("System.String"))
                    .Add("FOCUSTOCTRL", Type.GetType("System.String"))
                End With

            Catch
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Copies every control into row 0 of its table, and re-adds the row if a table has none.
        ''' Each OM call goes through here first, so the OM always sees the screen as it is now.
        ''' </summary>
        Public Function FnAssignToDataset()
            Try
                Dim objdr As Data.DataRow
                Dim objInt_tMiscTxnDet, objInt_tMiscTxnHdr, objLclTable, objTBLDeptDtls, objTBLCONTROL As Data.DataRow
                'TBLCONTROL
                If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                    objdr = dsFlds.Tables("TBLCONTROL").NewRow
                    dsFlds.Tables("TBLCONTROL").Rows.Add(objdr)
                End If
                objTBLCONTROL = dsFlds.Tables("TBLCONTROL").Rows(0)
                With objTBLCONTROL

                    .Item("IBTNo") = HDNIBTNo.Value
                    ' The grid control's XML, totals, deleted rows and count travel in TBLCONTROL
                    ' and are restored into the grid by FnRetriveFromDs.
                    .Item("TranDet_GrdXml") = GRDTranDet.GetGridXml
                    .Item("TranDet_TotXml") = GRDTranDet.GetTotXml
                    .Item("TranDet_DelRows") = GRDTranDet.GetDelRows
                    .Item("TranDet_GridRecCnt") = GRDTranDet.GetRecCnt
                    .Item("DrAmt") = TTNDrAmt.NumericValue
                    .Item("CrAmt") = TTNCrAmt.NumericValue
                    .Item("OprBrID") = HDNOprBrID.Value
                    .Item("BOID") = HDNBOID.Value
                End With

                'INT_tMiscTxnHdr
                If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then
                    objdr = dsFlds.Tables("INT_tMiscTxnHdr").NewRow
                    dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(objdr)
                End If
                objInt_tMiscTxnHdr = dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)
                With objInt_tMiscTxnHdr
                    .Item("FASTxnID") = TXTFASTxnID.Text
                    .Item("IsRvrsl") = FnRtnBlnValue(CHKIsRvrsl)
                    .Item("BusnDt") = LBLBusnDt.Text
                    .Item("InsGrpID") = HDNInsGrpID.Value
                    .Item("Attach") = lblfilename.Text
                    .Item("TTNDAcctlsas") = TTNDAcctlsas.Text
                End With

                'INT_tMiscTxnDet
                If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                    objdr = dsFlds.Tables("INT_tMiscTxnDet").NewRow
                    dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(objdr)
                End If
                objInt_tMiscTxnDet = dsFlds.Tables("INT_tMiscTxnDet").Rows(0)
                With objInt_tMiscTxnDet
                    ' A DropDownList always has a selected item once it has items. With nothing
                    ' chosen, the "<Select>" entry added by FnFillcombo sends "".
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
                    ' The narration is stored encoded and is decoded again in FnRetriveFromDs, so
                    ' both sides must use objEncoder.
                    .Item("Narration") = objEncoder.Encode(MULNarration.Text)
                    .Item("TxnInsGrpSlNo") = HDNTxnInsGrpSlNo.Value
                    .Item("TxnIDHdr") = HDNTxnIDHdr.Value
                    .Item("OptnType") = HDNOptnType.Value
                    .Item("OptnTypeID") = HDNOptnTypeID.Value
                    .Item("OptnID") = HDNOptnID.Value
                    .Item("TTNDAcctlsas") = TTNDAcctlsas.Text
                End With


                'TBLCONTROLDEF
                If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                    objdr = dsFlds.Tables("TBLCONTROLDEF").NewRow
                    dsFlds.Tables("TBLCONTROLDEF").Rows.Add(objdr)
                End If
                objLclTable = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                With objLclTable
                    .Item("HDU_PK_ID") = HDN_HDU_PK_ID.Value
                    .Item("URL") = HDN_URL.Value
                    .Item("DynTlBrChange") = HdnDynTlBrChange.Value
                    .Item("DisableAll") = HDNDisableAll.Value
                End With

                'TBLOMTASK
                If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                    objdr = dsFlds.Tables("TBLOMTASK").NewRow
                    dsFlds.Tables("TBLOMTASK").Rows.Add(objdr)
                End If
                ' The OM's last instructions are blanked before sending, so only new ones come
                ' back.
                ProcClearOMTaskDS(dsFlds)
            Catch
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Reverse of FnAssignToDataset. The status bar comes from the entity values, the controls
        ''' from row 0 of each table (rows re-added if missing), and the OM's control instructions
        ''' are registered last.
        ''' </summary>
        Public Function FnRetriveFromDs()
            Try
                sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
                sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
                sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
                sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")

                Dim objdr As Data.DataRow
                Dim objInt_tMiscTxnDet, objInt_tMiscTxnHdr, objLclTable, objTBLDeptDtls, objTBLCONTROL As Data.DataRow

                'TBLCONTROL
                If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                    objdr = dsFlds.Tables("TBLCONTROL").NewRow
                    dsFlds.Tables("TBLCONTROL").Rows.Add(objdr)
                End If
                objTBLCONTROL = dsFlds.Tables("TBLCONTROL").Rows(0)
                With objTBLCONTROL
                    HDNIBTNo.Value = FnChkDBNull(.Item("IBTNo"), "String")
                    GRDTranDet.GetGridXml = FnChkDBNull(.Item("TranDet_GrdXml"), "String")
                    GRDTranDet.GetTotXml = FnChkDBNull(.Item("TranDet_TotXml"), "String")
                    GRDTranDet.GetDelRows = FnChkDBNull(.Item("TranDet_DelRows"), "String")
                    ' Numbers come back as text through FnChkDBNull, so an empty amount or row
                    ' count shows "0".
                    GRDTranDet.GetRecCnt = FnChkDBNull(.Item("TranDet_GridRecCnt"), "Int32")

                    TTNDrAmt.Text = FnChkDBNull(.Item("DrAmt"), "Double")
                    TTNCrAmt.Text = FnChkDBNull(.Item("CrAmt"), "Double")
                    HDNOprBrID.Value = FnChkDBNull(.Item("OprBrID"), "String")
                    HDNBOID.Value = FnChkDBNull(.Item("BOID"), "String")

                End With

                If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then
                    objdr = dsFlds.Tables("INT_tMiscTxnHdr").NewRow
                    dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(objdr)
                End If
                objInt_tMiscTxnHdr = dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)
                With objInt_tMiscTxnHdr
                    TXTFASTxnID.Text = FnChkDBNull(.Item("FASTxnID"), "String")
                    FnSetBlnValue(CHKIsRvrsl, FnChkDBNull(.Item("IsRvrsl"), "String"))
                    LBLBusnDt.Text = FnChkDBNull(.Item("BusnDt"), "String")
                    HDNInsGrpID.Value = FnChkDBNull(.Item("InsGrpID"), "String")
                    lblfilename.Text = FnChkDBNull(.Item("Attach"), "String")
                End With

                If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                    objdr = dsFlds.Tables("INT_tMiscTxnDet").NewRow
                    dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(objdr)
                End If
                objInt_tMiscTxnDet = dsFlds.Tables("INT_tMiscTxnDet").Rows(0)
                With objInt_tMiscTxnDet
                    ' Only one item of a DropDownList may be selected when it renders, so the
                    ' current selection is cleared before the stored value is selected by value.
                    CBOTxnType.ClearSelection()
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
                    MULNarration.Text = objEncoder.Decode(FnChkDBNull(.Item("Narration"), "String"))
                    HDNTxnInsGrpSlNo.Value = FnChkDBNull(.Item("TxnInsGrpSlNo"), "String")
                    HDNTxnIDHdr.Value = FnChkDBNull(.Item("TxnIDHdr"), "String")
                    HDNOptnType.Value = FnChkDBNull(.Item("OptnType"), "String")
                    HDNOptnTypeID.Value = FnChkDBNull(.Item("OptnTypeID"), "String")
                    HDNOptnID.Value = FnChkDBNull(.Item("OptnID"), "String")
                    TTNDAcctlsas.Text = FnChkDBNull(.Item("TTNDAcctlsas"), "String")
                End With

                If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                    objdr = dsFlds.Tables("TBLCONTROLDEF").NewRow
                    dsFlds.Tables("TBLCONTROLDEF").Rows.Add(objdr)
                End If

                objLclTable = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                With objLclTable
                    HDN_HDU_PK_ID.Value = FnChkDBNull(.Item("HDU_PK_ID"), "String")
                    HDN_URL.Value = FnChkDBNull(.Item("URL"), "String")
                    HdnDynTlBrChange.Value = FnChkDBNull(.Item("DynTlBrChange"), "String")
                    HDNDisableAll.Value = FnChkDBNull(.Item("DisableAll"), "String")
                End With

                ' TBLOMTASK needs a row before FnGetOMTaskGroup reads it.
                If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                    objdr = dsFlds.Tables("TBLOMTASK").NewRow
                    dsFlds.Tables("TBLOMTASK").Rows.Add(objdr)
                End If
                FnGetOMTaskGroup(dsFlds)
            Catch
                Throw
            End Try
        End Function

        Public Function FnClearParentFrmCtls()
            Try


            Catch
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Empties the non-key entry controls and the hidden OM values. The currency, value date,
        ''' branch and business date controls keep their values.
        ''' </summary>
        Public Function FnClearCtls()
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
                ' Decoding "" leaves the narration box empty, the same path FnRetriveFromDs uses
                ' for a stored value.
                MULNarration.Text = objEncoder.Decode("")

                HDNInsGrpID.Value = ""
                lblfilename.Text = ""
                HDNTxnInsGrpSlNo.Value = ""
                HDNTxnIDHdr.Value = ""
                HDNOptnType.Value = ""
                HDNOptnTypeID.Value = ""
                HDNOptnID.Value = ""
                HDNBOID.Value = ""
                HDN_HDU_PK_ID.Value = ""
                HDN_URL.Value = ""
                HdnDynTlBrChange.Value = ""
                HDNDisableAll.Value = ""


            Catch
                Throw
            End Try
        End Function

        Public Function FnClearParentFrmKeyCtls()
            Try

            Catch
                Throw
            End Try
        End Function

        ''' <summary>
        ''' The key controls are the hidden IBT number and the transaction id box.
        ''' </summary>
        Public Function FnClearKeyCtls()
            Try
                HDNIBTNo.Value = ""

                TXTFASTxnID.Text = ""

            Catch
                Throw
            End Try
        End Function

        ''' <summary>
        ''' The transaction type list gets the cursor on child and top-level pages alike, and only
        ''' when it is enabled, because SetFocus registers one script per request.
        ''' </summary>
        Public Function FnFocusToFirstCtl()
            Try

                If IsChildPage Then
                    If CBOTxnType.Enabled = True Then
                        SetFocus("CBOTxnType")
                    End If

                Else
                    If CBOTxnType.Enabled = True Then
                        SetFocus("CBOTxnType")
                    End If
                End If
            Catch
                Throw
            End Try
        End Function

        Public Function FnEnableParentFrmCtls(ByVal Enabled As Boolean)
            Try

            Catch
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Enables or disables every entry control. The add-to-grid button is an HTML control, so
        ''' its Disabled flag is the inverse.
        ''' </summary>
        Public Function FnEnableCtls(ByVal Enabled As Boolean)
            Try

                CHKIsRvrsl.Enabled = Enabled
                GRDTranDet.Enabled = Enabled
                btnAddToGRDTranDet.Disabled = Not Enabled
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

            Catch
                Throw
            End Try
        End Function


        Public Function FnEnableBtnCtls(ByVal Enabled As Boolean)
            Try

            Catch
                Throw
            End Try
        End Function

        Public Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean)
            Try

            Catch
                Throw
            End Try
        End Function

        ''' <summary>
        ''' The transaction id box and the business date label, as used by the unauthorised view.
        ''' </summary>
        Public Function FnEnableKeyCtls(ByVal Enabled As Boolean)
            Try

                TXTFASTxnID.Enabled = Enabled
                LBLBusnDt.Enabled = Enabled

            Catch
                Throw
            End Try
        End Function

        Public Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean)
            Try


            Catch
                Throw
            End Try
        End Function

        ''' <summary>
        ''' The finder's CSS class is removed before adding "find" or "finddisabled", so the element
        ''' carries a single class value that matches its state.
        ''' </summary>
        Public Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
            Try

                TTFTXTFASTxnID.Disabled = Not Enabled
                TTFTXTFASTxnID.Attributes.Remove("Class")

                If Enabled Then
                    TTFTXTFASTxnID.Attributes.Add("Class", "find")
                Else
                    TTFTXTFASTxnID.Attributes.Add("Class", "finddisabled")
                End If


            Catch
                Throw
            End Try
        End Function

        Public Function FnEnableParentFrmSubCtls(ByVal Enabled As Boolean)
            Try


            Catch
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Same switch for the branch, product, account and GL head finders, used together with
        ''' FnEnableCtls.
        ''' </summary>
        Public Function FnEnableSubCtls(ByVal Enabled As Boolean)
            Try
                TTFTXTBrID.Disabled = Not Enabled
                TTFTXTPrdID.Disabled = Not Enabled
                TTFTXTAcctID.Disabled = Not Enabled
                TTFTXTGlHeadID.Disabled = Not Enabled
                TTFTXTBrID.Attributes.Remove("Class")
                TTFTXTPrdID.Attributes.Remove("Class")
                TTFTXTAcctID.Attributes.Remove("Class")
                TTFTXTGlHeadID.Attributes.Remove("Class")

                If Enabled Then
                    TTFTXTBrID.Attributes.Add("Class", "find")
                    TTFTXTPrdID.Attributes.Add("Class", "find")
                    TTFTXTAcctID.Attributes.Add("Class", "find")
                    TTFTXTGlHeadID.Attributes.Add("Class", "find")
                Else
                    TTFTXTBrID.Attributes.Add("Class", "finddisabled")
                    TTFTXTPrdID.Attributes.Add("Class", "finddisabled")
                    TTFTXTAcctID.Attributes.Add("Class", "finddisabled")
                    TTFTXTGlHeadID.Attributes.Add("Class", "finddisabled")
                End If
            Catch
                Throw
            End Try
        End Function


End Class
End Namespace
