' Runs the page lifecycle and hidden-button postbacks of a transaction entry screen, and moves
' values between its controls and a DataSet (dsFlds) that holds one row per table. Page_Load first
' checks the session user and the menu security result. On the first request it builds or restores
' the dataset, fills the combos and handles a return from a child screen. On postbacks it restores
' the caption XML and schema from ViewState and reloads state from session storage. Each load that
' reaches its end writes the entity collection and dataset back to session. FnInitDataset,
' FnAssignToDataset and FnRetriveFromDs must therefore agree column by column. Each event handler
' publishes any exception and sends the user to a shared error page.
Imports System.Xml
Imports WELNONO.FAS.OM
Imports WELNONOFRW.FRW

' The page events and control-binding functions that no piece of UL_MiscTrans_BRV_Add holds, written as
' the sibling bank receipt voucher screen (UL_MiscTrans_BRV_AddSO) has them, on this screen's own
' controls and dataset (the same as that screen's: see FnClearDataset in UL_MiscTrans_BRV_Add.7.aspx.vb).
Namespace WELNONO
Partial Public Class UL_MiscTrans_BRV_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs the designer initialisation before any other page event. A failure here follows the
    ''' same publish, store-message and redirect path as the other handlers.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        Try
            InitializeComponent()
        Catch ex As Exception
            ' Shared error path: the exception is published, a display message is built from the
            ' VB Err object and strlang and stored under Session("TTErrMsg"), and the browser is
            ' redirected to the common error page.
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim strSesExpiry As String
        Dim arrResults() As String
        Dim strScript As String
        Try
            ' Session.Timeout is in minutes, so it is converted to milliseconds for
            ' window.setTimeout. For example, 20 minutes becomes 20 * 60 * 1000 = 1,200,000 ms,
            ' after which the client calls FnSessionEnded.
            strSesExpiry = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & Session.Timeout * 60 * 1000 & ")</script>"
            RegisterStartupScript("SessionExp", strSesExpiry)
            'Check if UserId is Blank - Session Expired
            If Session("evUsrId") = "" Then
                ' An empty user id means the session no longer holds the login. The page registers
                ' a client redirect to the login page and stops, so none of the session-dependent
                ' code below runs and nothing is written back to session.
                strScript = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                RegisterStartupScript("Login", strScript)
                Exit Sub
            End If
            If Not IsPostBack Then
                ' Child-page status is worked out only on the first request. Postbacks read it
                ' back from ViewState("IsChildPage"), so the first request's value carries
                ' through.
                FnVerifyChildPage() 'This function is added to check if current page is child page or Not
                FnInitScrSessions()
            Else
                IsChildPage = CBool(ViewState("IsChildPage"))
            End If

            'ELITE Code security added
            Session("UNQID") = Session.SessionID 'ELITE Code security added
            ' Menu security check for this page. The page key is the second part of
            ' HdnPageQryStrVal, and the timestamp is the formatted date, two spaces, then the time
            ' of day. A first element of "-1" lets the page continue.
            arrResults = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, Session("evBrId"), Session("evJobRole"), StrErrMsg)

            ' Any other first element means the check failed. On the first failure, the message in
            ' arrResults(1) is shown and IsFromPostBack is set. A later failed request goes
            ' straight up via ProcBtnUp. Both paths exit before state is saved at the end.
            If arrResults(0) <> "-1" Then
                If ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                Else
                    ViewState("IsFromPostBack") = "True"
                    StrRtnErrMsg = arrResults(1)
                    FnShowMsgPage("PB", False)
                End If
                Exit Sub
            End If
            ' evScrType is used once: it is copied into ViewState and the hidden field, then
            ' cleared in session so a later request does not pick it up again.
            If Session("evScrType") <> Nothing And Trim(Session("evScrType")) <> "" Then
                ViewState("ScrType") = Trim(Session("evScrType"))
                Session("evScrType") = ""
                HdnScrType.Value = Trim(ViewState("ScrType"))
            End If
            ' The entity collection must be loaded before ProcRefreshSessions and every
            ' FnRtnColValue call below, because those read evOprtnTag and the record status from
            ' it.
            GetEntColFrmStorage()
            ProcRefreshSessions()
            If Not IsPostBack Then
                If Not IsChildPage Then
                    BtnParent.Visible = False
                End If

                BtnClose.Visible = False
                'Code to be written after session variable
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                    ' An operation tag not starting with "V" gets a fresh dataset and fresh entity
                    ' variables. View mode ("V") restores the dataset already kept in session.
                    FnInitDataset()
                    procInitEntVar()
                Else
                    GetDsfldsFrmSession()
                End If

                ProcAsgnEntValues()

                'ELITE Code security added
                StrXmlCaption = FnXMLforCaption()
                ' The caption XML is parsed, has values assigned by ProcAsgnValToCaptn, and is
                ' serialised back. It is then kept both on objOMan and in ViewState so that
                ' postbacks (the Else branch below) can restore it without rebuilding it.
                Dim xmlSecDoc As New XmlDocument
                xmlSecDoc.LoadXml(StrXmlCaption)
                ProcAsgnValToCaptn(xmlSecDoc)
                StrXmlCaption = xmlSecDoc.InnerXml
                objOMan.ScrXmlCaption = StrXmlCaption
                ViewState("StrXmlCaption") = StrXmlCaption

                ' The schema is taken from whichever dsFlds was set up just above. It is saved to
                ' ViewState for later postbacks, so any change to FnInitDataset's tables changes
                ' what postbacks restore.
                StrDetXmlSchema = dsFlds.GetXmlSchema()
                objOMan.ScrXmlSchema = StrDetXmlSchema
                ViewState("StrDetXmlSchema") = StrDetXmlSchema

                'Elite Code Security added
                objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "PageLoad")
                '-------------------------------------------------------------------------------------------------------------------

                FnFillcombo(CBOTxnType, "TXNTYP")
                ' The combos are filled before any binding. FnRetriveFromDs selects items with
                ' Items.FindByValue, which returns Nothing when the value is not in the list, so
                ' each stored value must exist among the loaded items.
                FnFillcombo(CBOTxnCyID, "CY")
                FnFillcombo(CBOInstrTypCd, "ISTYP")

                Dim dtTTDValueDt As String = Format(TTDValueDt.Text, Global_asax.DateFormat)

                'Code to get the Datasets to load the combos -- Viewmode for Tran data Begin

                If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then

                    ' View mode runs its open action before any child-return handling and binding
                    ' below.
                    ProcViewPgOpenAction()

                End If

                'Code added to get the Datasets to load the combos -- Viewmode for Tran data End

                If Session("BtnTriggered") IsNot Nothing Then
                    ' BtnTriggered is set on an earlier request by BtnParent_ServerClick or
                    ' btnHdnErrMsg_ServerClick. It is removed as soon as it is read, so the return
                    ' handling runs once.
                    If Session("BtnTriggered") = "btnGetIt" Then
                        Session.Remove("BtnTriggered")
                        FnGetItAction()
                    ElseIf (Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp") Then
                        Session.Remove("BtnTriggered")
                        Session.Remove("PrntIDs")
                        ' The parent's toolbar action is stored under a session key prefixed by
                        ' the page key. If it is empty, the method exits here, so nothing is saved
                        ' back to session at the end of this request.
                        Dim strPrntTBar As String = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN")
                        If strPrntTBar = "" Then
                            Exit Sub
                        End If
                        ' Order matters here. The operation tag is set from the parent action
                        ' first, and then the entity collection and dataset are reloaded under
                        ' that tag. The keyed dataset is also placed in Session("Dsflds") for
                        ' FnExecuteTask and the toolbar action to use.
                        FnChangeColValues("evOprtnTag", strPrntTBar, False)
                        GetEntColFrmStorage()

                        GetDsfldsFrmSession()
                        Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "Dsflds")

                        FnExecuteTask(False)

                        'To bind the data when the childscreen is closed
                        FnRetriveFromDs()

                        ' The toolbar action is replayed as a reload (second argument True).
                        ' Afterwards dsFlds is taken back from Session("Dsflds") and that key is
                        ' removed. The second FnRetriveFromDs binds the controls to the dataset as
                        ' it stands after the action.
                        ToolTxt.Value = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN")
                        FnToolbarActions(ToolTxt.Value, True)
                        dsFlds = Session("Dsflds")
                        Session.Remove("Dsflds")
                        'To bind the data when the childscreen is closed
                        FnRetriveFromDs()
                    End If
                End If
                ' Outside view mode, a child page shows the parent button and starts with a fresh
                ' dataset plus values from FnRetSessionVar. A top-level page shows Close and runs
                ' the cancel action when the toolbar value is "Z" or empty.
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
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

                    ' FnPageInitFuncs returns "-1" on success. Any other value shows the message
                    ' page for the first letter of the operation tag, and IsFromPostBack is set so
                    ' btnHdnErrMsg_ServerClick takes its go-up branch.
                    Dim rtnScrpt As Object = FnPageInitFuncs()
                    'Show Msg Page if Sessions Data is not retrieved by XML
                    If rtnScrpt <> "-1" Then
                        ViewState("IsFromPostBack") = "True"
                        FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                        Exit Sub
                    Else
                        FnRetriveFromDs()
                        ' The current toolbar value is put in front of the existing dynamic
                        ' toolbar string. For example, ToolTxt "A" and a hidden value "X" give
                        ' "A#P|Y:X".
                        HdnDynTlBrChange.Value = ToolTxt.Value & "#P|Y:" + HdnDynTlBrChange.Value
                        ViewState("DefaultOMTask") = ViewState("OMTaskGroup")
                    End If
                End If
            Else
                ' Postback path: the caption and schema come back from ViewState into objOMan, and
                ' the entity collection and dataset are reloaded from session.
                StrDetXmlSchema = ViewState("StrDetXmlSchema")
                StrXmlCaption = ViewState("StrXmlCaption")
                objOMan.ScrXmlCaption = StrXmlCaption
                objOMan.ScrXmlSchema = StrDetXmlSchema
                GetEntColFrmStorage()
                GetDsfldsFrmSession()
            End If
            ' Every request that reaches this point saves both back. The early Exit Sub paths
            ' above skip this save.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        Dim StrPgQrStr As String
        Try
            ' The page key used to prefix this screen's session entries.
            StrPgQrStr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not IsPostBack Then
                ' On the first request, the parent toolbar action and the CALLED marker are
                ' removed after Page_Load has used them, so they apply to just the one load that
                ' follows a child screen closing.
                If Session(StrPgQrStr & "PrntTlBarAXN") IsNot Nothing Then
                    Session.Remove(StrPgQrStr & "PrntTlBarAXN")
                End If
                ' Code added for added for Form Open event on 27-11-2007, to remove CALLED Session Var
                If Session(StrPgQrStr & "CALLED") IsNot Nothing Then
                    Session.Remove(StrPgQrStr & "CALLED")
                End If

            End If

            'Added to Execute the OM task for the function callFrm DB
            If Not IsStartupScriptRegistered("ExecuteTask") Then
                ' FnExecuteTask(True) runs only if no "ExecuteTask" startup script has been
                ' registered earlier in this request, which keeps it from being emitted twice.
                FnExecuteTask(True)
            End If

            If ViewState("OMTaskGroup") <> Nothing Then
                ' The OM task group saved in ViewState is registered again on every render,
                ' postbacks included.
                ProcRegStartOMTask(ViewState("OMTaskGroup"), False)
            End If

            Dim strScriptFnProcEnd As String
            ' Builds "<script language=JavaScript>fnOnProcessEnd();</script>" in pieces and
            ' registers it on every render.
            strScriptFnProcEnd = "<script language=JavaScript>"
            strScriptFnProcEnd = strScriptFnProcEnd + "fnOnProcessEnd();<"
            strScriptFnProcEnd = strScriptFnProcEnd + "/script>"
            RegisterStartupScript("OnProcessEnd", strScriptFnProcEnd)
            ' A get-it lookup runs only when txtGetIt is non-empty and equals HDNQryVUAcronym.
            ' Session("ACRONYM") is cleared first, so BtnParent_ServerClick will not reuse it.
            If txtGetIt.Value <> "" And txtGetIt.Value = HDNQryVUAcronym.Value Then
                Session("ACRONYM") = Nothing
                FnGetIt()
            End If

        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnToolHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
        Try
            ' Every toolbar click arrives here with its action code in ToolTxt, trimmed of spaces.
            FnToolbarActions(ToolTxt.Value.Trim, False)
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnGHUHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
        Try

            ' A value of "1" resets both the current and previous toolbar values to "Z" and
            ' restores the toolbar, instead of running the GHU action.
            If HdnErrMsgvalue.Value = "1" Then
                ToolTxt.Value = "Z"
                PrevToolTxt.Value = "Z"
                FnChangeToPreTBAction()

            Else
                FnGHUToolBarAction(ToolTxt.Value.Trim, False)

            End If
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub BtnParent_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick

        Try
            ' When an acronym is waiting in session, it is moved into txtGetIt and a startup
            ' script clicks btnGetIt on the client, so the lookup runs on the next request.
            ' Otherwise the page goes up, and BtnTriggered tells the next Page_Load to run the
            ' return handling.
            If Session("ACRONYM") <> Nothing Then

                txtGetIt.Value = Session("ACRONYM")
                Session("ACRONYM") = Nothing
                Dim scrpt As String
                scrpt = "<script language=javascript>document.getElementById('btnGetIt').click();</script>"
                RegisterStartupScript("getAcronym", scrpt)


            Else
                ProcBtnUp()
                Session("BtnTriggered") = "BtnParent"
            End If
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub

    Private Sub BtnClose_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick
        Try
            ' Close handling is delegated to ProcBtnClose; only the error path is added here.
            ProcBtnClose()
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnGetIt_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetIt.ServerClick
        Try
            ' Same lookup that Page_PreRender runs when txtGetIt matches the acronym.
            FnGetIt()
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")

        End Try
    End Sub

    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        Try
            Dim blnIsRaiseException As Boolean = False
            Dim StrPgQrStr As String
            Dim ErrBtnName() As String
            Dim btnValue As String
            btnValue = HdnErrMsgvalue.Value
            ' "Y" on a business-rule exception message means the user accepted the override. The
            ' previous toolbar action becomes the operation tag again and is rerun as a reload
            ' with blnAllowOverride set, then the hidden value is cleared.
            If btnValue = "Y" And FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("BRExceptions")) Then
                blnAllowOverride = True
                FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                FnToolbarActions(ToolTxt.Value.Trim, True)
                HdnErrMsgvalue.Value = ""
            Else
                ' IsFromPostBack "True" marks a message raised during page start-up (security or
                ' FnPageInitFuncs). The page goes up, flags a child page's parent, and wipes this
                ' page's stored entity collection and dataset so the next open starts fresh.
                If ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                    If IsChildPage Then
                        Session("BtnTriggered") = "BtnUp"
                    End If
                    ViewState("IsFromPostBack") = "False"
                    StrPgQrStr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

                    Session(StrPgQrStr & "EntColl") = Nothing
                    Session(StrPgQrStr & "Dsflds") = Nothing
                Else
                    ' IsFromEvent may carry a focus target after "#". For example,
                    ' "True#TXTAcctID" stores "True" and sets focus on TXTAcctID. With three or
                    ' more parts, the value is left unchanged.
                    If Not IsNothing(ViewState("IsFromEvent")) Then

                        ErrBtnName = ViewState("IsFromEvent").Split("#")
                        Select Case ErrBtnName.Length
                            Case 0
                                ViewState("IsFromEvent") = "False"
                            Case 1
                                ViewState("IsFromEvent") = ErrBtnName(0)
                            Case 2
                                ViewState("IsFromEvent") = ErrBtnName(0)
                                SetFocus(ErrBtnName(1))
                        End Select
                    End If
                    If ViewState("IsFromEvent") <> "True" Then
                        ' For toolbar action "C" with a Process message, "N" marks the process to
                        ' be stopped. Any other answer on a page with a child keeps the current
                        ' operation tag and sets the previous action to "M".
                        If ToolTxt.Value = "C" Then
                            If FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("Process")) Then
                                If btnValue = "N" Then 'to stop process if message is accepted
                                    blnIsRaiseException = True
                                Else
                                    ' Code to track child screen
                                    If blnHasChildPage Then
                                        ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                                        ViewState("PreTBAction") = "M"
                                    End If
                                End If
                            End If
                        End If

                        ' Controls are rebound from the dataset before the previous action is
                        ' restored, so values the user entered come back after the message.
                        FnRetriveFromDs()

                        'To stop process if message is accepted
                        If blnIsRaiseException Then
                            ViewState("PreTBAction") = "Z"
                            ProcCancelAction()
                        ElseIf StrScrType = "V" And ViewState("PreTBAction") = "V" Then
                            ViewState("PreTBAction") = "Z"
                            FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                            FnToolbarActions(ViewState("PreTBAction"), True)
                        End If

                        ' Whichever branch ran, the operation tag and ToolTxt end on PreTBAction,
                        ' the record is marked modified, and the toolbar returns to that action.
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                        ToolTxt.Value = ViewState("PreTBAction")
                        FnRecModifyStatus(True)
                        FnChangeToPreTBAction()
                    Else
                        ' When the message came from a control event, only the flag is reset;
                        ' nothing is rebound.
                        ViewState("IsFromEvent") = "False"
                    End If
                End If

            End If
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        Try
            ' Clears the page's instance fields at the end of each request. A new page instance is
            ' created for the next request, which loads fresh values in Page_Load.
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
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the screen's dataset named "DETAIL" with five tables, each holding exactly one row.
    ''' Rows are added before columns, so every new column starts as DBNull in that row.
    ''' FnAssignToDataset and FnRetriveFromDs always use Rows(0), and the schema saved in Page_Load
    ''' comes from this layout.
    ''' </summary>
    Function FnInitDataset()
        Try
            Dim tblRow As DataRow
            Dim tblRowUserSecurity As DataRow
            Dim tblColm As DataColumnCollection
            dsFlds = New DataSet
            dsFlds.DataSetName = "DETAIL"
            dsFlds.Tables.Add("TBLCONTROL")
            tblRow = dsFlds.Tables("TBLCONTROL").NewRow()
            dsFlds.Tables("TBLCONTROL").Rows.Add(tblRow)
            tblColm = dsFlds.Tables("TBLCONTROL").Columns
            With tblColm
                ' Control table: the grid's XML, totals XML, deleted rows and record count, the
                ' debit and credit amounts, and two hidden identifiers.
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

            '****************************************************************

            dsFlds.Tables.Add("INT_tMiscTxnHdr")
            tblRow = dsFlds.Tables("INT_tMiscTxnHdr").NewRow()
            dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(tblRow)
            tblColm = dsFlds.Tables("INT_tMiscTxnHdr").Columns
            With tblColm
                ' Header table for the instrument fields. InstrNo and ChequeNo are Double, so they
                ' take the numeric value of their controls rather than the text.
                .Add("FASTxnID", Type.GetType("System.String"))
                .Add("IsRvrsl", Type.GetType("System.String"))
                .Add("BusnDt", Type.GetType("System.String"))
                .Add("InsGrpID", Type.GetType("System.String"))
                .Add("InstrTyp", Type.GetType("System.String"))
                .Add("InstrNo", Type.GetType("System.Double"))
                .Add("InstrAmt", Type.GetType("System.Double"))
                .Add("InstrDt", Type.GetType("System.String"))
                .Add("DrawnBnk", Type.GetType("System.String"))
                .Add("DrawnBr", Type.GetType("System.String"))
                .Add("ChequeNo", Type.GetType("System.Double"))
                .Add("TTNDAcctlsas", Type.GetType("System.String"))
            End With

            '****************************************************************

            dsFlds.Tables.Add("INT_tMiscTxnDet")
            tblRow = dsFlds.Tables("INT_tMiscTxnDet").NewRow()
            dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(tblRow)
            tblColm = dsFlds.Tables("INT_tMiscTxnDet").Columns
            With tblColm
                ' Detail table. Each D-prefixed column pairs with the plain column of the same
                ' name (DBrID with BrID, and so on), matching the DTXT and TXT controls.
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
            '***************************************************************
            dsFlds.Tables.Add("TBLCONTROLDEF")
            tblRow = dsFlds.Tables("TBLCONTROLDEF").NewRow()
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(tblRow)
            tblColm = dsFlds.Tables("TBLCONTROLDEF").Columns
            With tblColm
                ' Hidden page-definition values, including the dynamic toolbar string built in
                ' Page_Load.
                .Add("HDU_PK_ID", Type.GetType("System.String"))
                .Add("URL", Type.GetType("System.String"))
                .Add("DynTlBrChange", Type.GetType("System.String"))
                .Add("DisableAll", Type.GetType("System.String"))
            End With
            '****************************************************************
            dsFlds.Tables.Add("TBLOMTASK")
            tblRow = dsFlds.Tables("TBLOMTASK").NewRow()
            dsFlds.Tables("TBLOMTASK").Rows.Add(tblRow)
            tblColm = dsFlds.Tables("TBLOMTASK").Columns
            With tblColm
                ' One column per control property (enable, visible, read-only, row hide, clear,
                ' focus), used by the OM task handling through ProcClearOMTaskDS and
                ' FnGetOMTaskGroup.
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
    ''' Copies control values into row 0 of each table, first adding a row to any table that has
    ''' lost its rows. It is the reverse of FnRetriveFromDs, so each column written here must be
    ''' read back there.
    ''' </summary>
    Function FnAssignToDataset()
        Try
            Dim drowFas As DataRow
            Dim drowFgl As DataRow
            Dim drowDepIfsca As DataRow
            Dim drowInsIns As DataRow
            Dim drowOcSo As DataRow
            Dim drowValue As DataRow
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                drowFas = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(drowFas)
            End If
            drowDepIfsca = dsFlds.Tables("TBLCONTROL").Rows(0)
            drowDepIfsca("IBTNo") = HDNIBTNo.Value
            ' The grid's state is stored as XML strings and a count, so the grid can be rebuilt
            ' through the same properties in FnRetriveFromDs.
            drowDepIfsca("TranDet_GrdXml") = GRDTranDet.GetGridXml
            drowDepIfsca("TranDet_TotXml") = GRDTranDet.GetTotXml
            drowDepIfsca("TranDet_DelRows") = GRDTranDet.GetDelRows
            drowDepIfsca("TranDet_GridRecCnt") = GRDTranDet.GetRecCnt
            drowDepIfsca("DrAmt") = TTNDrAmt.NumericValue
            drowDepIfsca("CrAmt") = TTNCrAmt.NumericValue
            drowDepIfsca("OprBrID") = HDNOprBrID.Value
            drowDepIfsca("BOID") = HDNBOID.Value
            drowDepIfsca = Nothing

            '****************************************************************

            If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then
                drowFgl = dsFlds.Tables("INT_tMiscTxnHdr").NewRow()
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(drowFgl)
            End If
            drowInsIns = dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)

            drowInsIns("FASTxnID") = TXTFASTxnID.Text
            ' The checkbox is stored through FnRtnBlnValue and read back with FnSetBlnValue, so
            ' the stored form is whatever those two agree on.
            drowInsIns("IsRvrsl") = FnRtnBlnValue(CHKIsRvrsl)
            drowInsIns("BusnDt") = LBLBusnDt.Text
            drowInsIns("InsGrpID") = HDNInsGrpID.Value
            ' SelectedItem.Value needs a selected item in the combo.
            drowInsIns("InstrTyp") = CBOInstrTypCd.SelectedItem.Value
            drowInsIns("InstrNo") = TTNInstrNo.NumericValue
            drowInsIns("InstrAmt") = TTCInstrAmt.NumericValue
            drowInsIns("InstrDt") = TTDInstrDt.Text
            drowInsIns("DrawnBnk") = TXTDrawnBnk.Text
            drowInsIns("DrawnBr") = TXTDrawnBr.Text
            drowInsIns("ChequeNo") = TTNChequeNo.NumericValue
            ' TTNDAcctlsas is written to both the header and detail tables, but FnRetriveFromDs
            ' reads it back only from the detail table.
            drowInsIns("TTNDAcctlsas") = TTNDAcctlsas.Text
            drowInsIns = Nothing

            '****************************************************************

            If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                drowOcSo = dsFlds.Tables("INT_tMiscTxnDet").NewRow()
                dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(drowOcSo)
            End If
            drowValue = dsFlds.Tables("INT_tMiscTxnDet").Rows(0)

            drowValue("TxnType") = CBOTxnType.SelectedItem.Value
            drowValue("TxnCyID") = CBOTxnCyID.SelectedItem.Value
            drowValue("ValueDt") = TTDValueDt.Text
            drowValue("DBrID") = DTXTBrID.Text
            drowValue("BrID") = TXTBrID.Text
            drowValue("DPrdID") = DTXTPrdID.Text
            drowValue("PrdID") = TXTPrdID.Text
            drowValue("DGlHeadID") = DTXTGlHeadID.Text
            drowValue("GlHeadID") = TXTGlHeadID.Text
            drowValue("DAcctID") = DTXTAcctID.Text
            drowValue("AcctID") = TXTAcctID.Text
            ' Narration is stored in its objEncoder-encoded form and decoded when bound back, so
            ' anything reading this column sees the encoded text.
            drowValue("Narration") = objEncoder.Encode(MULNarration.Text)
            drowValue("TxnInsGrpSlNo") = HDNTxnInsGrpSlNo.Value
            drowValue("TxnIDHdr") = HDNTxnIDHdr.Value
            drowValue("OptnType") = HDNOptnType.Value
            drowValue("OptnTypeID") = HDNOptnTypeID.Value
            drowValue("OptnID") = HDNOptnID.Value
            drowValue("TTNDAcctlsas") = TTNDAcctlsas.Text
            drowValue = Nothing
            '***************************************************************
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                drowFas = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drowFas)
            End If
            drowDepIfsca = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
            drowDepIfsca("HDU_PK_ID") = HDN_HDU_PK_ID.Value
            drowDepIfsca("URL") = HDN_URL.Value
            drowDepIfsca("DynTlBrChange") = HdnDynTlBrChange.Value
            drowDepIfsca("DisableAll") = HDNDisableAll.Value
            drowDepIfsca = Nothing
            '****************************************************************
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                drowFas = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(drowFas)
            End If
            ' TBLOMTASK is not filled from controls here; after making sure its row exists,
            ' ProcClearOMTaskDS is given the whole dataset.
            ProcClearOMTaskDS(dsFlds)
        Catch
            Throw
        End Try

    End Function

    Function FnRetriveFromDs()

        Try
            ' The status bar is filled from the entity collection, not the dataset, so it reflects
            ' the record state even before the tables are bound.
            sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")

            Dim drowFas As DataRow
            Dim drowFgl As DataRow
            Dim drowDepIfsca As DataRow
            Dim drowInsIns As DataRow
            Dim drowOcSo As DataRow
            Dim drowValue As DataRow

            ' Each table is given a row if it has none, so binding from an empty dataset shows
            ' DBNull-converted values instead of failing on Rows(0).
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                drowFas = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(drowFas)
            End If
            drowDepIfsca = dsFlds.Tables("TBLCONTROL").Rows(0)
            HDNIBTNo.Value = FnChkDBNull(drowDepIfsca("IBTNo"), "String")
            GRDTranDet.GetGridXml = FnChkDBNull(drowDepIfsca("TranDet_GrdXml"), "String")
            GRDTranDet.GetTotXml = FnChkDBNull(drowDepIfsca("TranDet_TotXml"), "String")
            GRDTranDet.GetDelRows = FnChkDBNull(drowDepIfsca("TranDet_DelRows"), "String")
            ' FnChkDBNull converts each stored value by the named type. The grid count is read as
            ' Int32, matching its column type.
            GRDTranDet.GetRecCnt = FnChkDBNull(drowDepIfsca("TranDet_GridRecCnt"), "Int32")
            TTNDrAmt.Text = FnChkDBNull(drowDepIfsca("DrAmt"), "Double")
            TTNCrAmt.Text = FnChkDBNull(drowDepIfsca("CrAmt"), "Double")
            HDNOprBrID.Value = FnChkDBNull(drowDepIfsca("OprBrID"), "String")
            HDNBOID.Value = FnChkDBNull(drowDepIfsca("BOID"), "String")
            drowDepIfsca = Nothing


            '****************************************************************
            If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then
                drowFgl = dsFlds.Tables("INT_tMiscTxnHdr").NewRow()
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(drowFgl)
            End If
            drowInsIns = dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)

            TXTFASTxnID.Text = FnChkDBNull(drowInsIns("FASTxnID"), "String")
            FnSetBlnValue(CHKIsRvrsl, FnChkDBNull(drowInsIns("IsRvrsl"), "String"))
            LBLBusnDt.Text = FnChkDBNull(drowInsIns("BusnDt"), "String")
            HDNInsGrpID.Value = FnChkDBNull(drowInsIns("InsGrpID"), "String")
            CBOInstrTypCd.ClearSelection()
            ' The stored instrument type is selected with FindByValue, so it must be one of the
            ' values that FnFillcombo loaded for "ISTYP".
            CBOInstrTypCd.Items.FindByValue(FnChkDBNull(drowInsIns("InstrTyp"), "String")).Selected = True
            TTNInstrNo.Text = FnChkDBNull(drowInsIns("InstrNo"), "Double")
            TTCInstrAmt.Text = FnChkDBNull(drowInsIns("InstrAmt"), "Double")
            TTDInstrDt.Text = FnChkDBNull(drowInsIns("InstrDt"), "String")
            TXTDrawnBnk.Text = FnChkDBNull(drowInsIns("DrawnBnk"), "String")
            TXTDrawnBr.Text = FnChkDBNull(drowInsIns("DrawnBr"), "String")
            TTNChequeNo.Text = FnChkDBNull(drowInsIns("ChequeNo"), "Double")
            drowInsIns = Nothing
            '****************************************************************
            If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                drowOcSo = dsFlds.Tables("INT_tMiscTxnDet").NewRow()
                dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(drowOcSo)
            End If
            drowValue = dsFlds.Tables("INT_tMiscTxnDet").Rows(0)
            CBOTxnType.ClearSelection()
            ' Transaction type and currency are reselected the same way and need their values
            ' present in the lists filled for "TXNTYP" and "CY".
            CBOTxnType.Items.FindByValue(FnChkDBNull(drowValue("TxnType"), "String")).Selected = True
            CBOTxnCyID.ClearSelection()
            CBOTxnCyID.Items.FindByValue(FnChkDBNull(drowValue("TxnCyID"), "String")).Selected = True
            TTDValueDt.Text = FnChkDBNull(drowValue("ValueDt"), "String")
            DTXTBrID.Text = FnChkDBNull(drowValue("DBrID"), "String")
            TXTBrID.Text = FnChkDBNull(drowValue("BrID"), "String")
            DTXTPrdID.Text = FnChkDBNull(drowValue("DPrdID"), "String")
            TXTPrdID.Text = FnChkDBNull(drowValue("PrdID"), "String")
            DTXTGlHeadID.Text = FnChkDBNull(drowValue("DGlHeadID"), "String")
            TXTGlHeadID.Text = FnChkDBNull(drowValue("GlHeadID"), "String")
            DTXTAcctID.Text = FnChkDBNull(drowValue("DAcctID"), "String")
            TXTAcctID.Text = FnChkDBNull(drowValue("AcctID"), "String")
            ' Decodes the narration that FnAssignToDataset encoded.
            MULNarration.Text = objEncoder.Decode(FnChkDBNull(drowValue("Narration"), "String"))
            HDNTxnInsGrpSlNo.Value = FnChkDBNull(drowValue("TxnInsGrpSlNo"), "String")
            HDNTxnIDHdr.Value = FnChkDBNull(drowValue("TxnIDHdr"), "String")
            HDNOptnType.Value = FnChkDBNull(drowValue("OptnType"), "String")
            HDNOptnTypeID.Value = FnChkDBNull(drowValue("OptnTypeID"), "String")
            HDNOptnID.Value = FnChkDBNull(drowValue("OptnID"), "String")
            ' The account text comes back from the detail row only.
            TTNDAcctlsas.Text = FnChkDBNull(drowValue("TTNDAcctlsas"), "String")
            drowValue = Nothing
            '***************************************************************
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                drowFas = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drowFas)
            End If
            drowDepIfsca = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
            HDN_HDU_PK_ID.Value = FnChkDBNull(drowDepIfsca("HDU_PK_ID"), "String")
            HDN_URL.Value = FnChkDBNull(drowDepIfsca("URL"), "String")
            HdnDynTlBrChange.Value = FnChkDBNull(drowDepIfsca("DynTlBrChange"), "String")
            HDNDisableAll.Value = FnChkDBNull(drowDepIfsca("DisableAll"), "String")
            drowDepIfsca = Nothing
            '****************************************************************
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                drowFas = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(drowFas)
            End If

            ' Reads the OM task group from the dataset once all tables are ensured to have their
            ' row.
            FnGetOMTaskGroup(dsFlds)

        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Has no body, so calling it leaves every control unchanged.
    ''' </summary>
    Function FnClearParentFrmCtls()
        Try

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Resets the editable and hidden non-key controls and empties the grid. Key fields are left to
    ''' FnClearKeyCtls. Currency, value date, branch, business date and the operating-branch field
    ''' are not touched here, so they keep their values after a clear.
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
            CBOInstrTypCd.ClearSelection()
            TTNInstrNo.Text = ""
            TTCInstrAmt.Text = ""
            TTDInstrDt.Text = ""
            DTXTDrawnBnk.Text = ""
            TXTDrawnBnk.Text = ""
            TXTDrawnBr.Text = ""
            TTNChequeNo.Text = ""
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Has no body, so calling it leaves every control unchanged.
    ''' </summary>
    Function FnClearParentFrmKeyCtls()
        Try

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Clears only the two key values; combined with FnClearCtls this empties the record.
    ''' </summary>
    Function FnClearKeyCtls()

        Try
            HDNIBTNo.Value = ""
            TXTFASTxnID.Text = ""

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Both branches behave the same: focus goes to the transaction type combo only when it is
    ''' enabled, so a disabled screen gets no focus call.
    ''' </summary>
    Function FnFocusToFirstCtl()
        Try
            If IsChildPage = True Then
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

    ''' <summary>
    ''' Has no body, so calling it leaves every control unchanged.
    ''' </summary>
    Function FnEnableParentFrmCtls(ByVal Enabled As Boolean)

        Try

        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Switches the detail-entry controls together. The add-to-grid button is an HTML control with
    ''' a Disabled property, so it takes the negated flag. Key and header fields are switched
    ''' separately by FnEnableKeyCtls.
    ''' </summary>
    Function FnEnableCtls(ByVal Enabled As Boolean)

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

    ''' <summary>
    ''' Has no body, so calling it leaves every control unchanged.
    ''' </summary>
    Function FnEnableParentFrmBtnCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Has no body, so calling it leaves every control unchanged.
    ''' </summary>
    Function FnEnableBtnCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Has no body, so calling it leaves every control unchanged.
    ''' </summary>
    Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try

    End Function

    Function FnEnableKeyCtls(ByVal Enabled As Boolean)  '+++ Enables  Primary Key Field Information Controls
        Try
            ' Switches the transaction id and every instrument header field with one flag,
            ' separately from the detail controls in FnEnableCtls.
            TXTFASTxnID.Enabled = Enabled
            LBLBusnDt.Enabled = Enabled
            CBOInstrTypCd.Enabled = Enabled
            TTNInstrNo.Enabled = Enabled
            TTCInstrAmt.Enabled = Enabled
            TTDInstrDt.Enabled = Enabled
            TXTDrawnBnk.Enabled = Enabled
            TXTDrawnBr.Enabled = Enabled
            TTNChequeNo.Enabled = Enabled


        Catch
            Throw
        End Try
    End Function
End Class
End Namespace
