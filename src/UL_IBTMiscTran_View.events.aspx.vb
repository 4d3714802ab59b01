Imports System.Xml
Imports System.Web.UI.WebControls
Imports WELNONOFRW.FRW.TTErrorHandler

'---------------------------------------------------------------------------
'   The members of UL_IBTMiscTran_View that its pieces call but none holds: the page's event
'   handlers and its dataset methods, written after the sibling voucher screens' same members
'   (UL_MiscTrans_Add_CRV, UL_IBTMiscTran_Add) for this screen's own controls and dataset. It
'   shows a voucher that UL_IBTMiscTran_Add saved, read only.
'---------------------------------------------------------------------------
Namespace WELNONO
Partial Public Class UL_IBTMiscTran_View
    Inherits System.Web.UI.Page

    ' The parts of HdnPageQryStrVal ("MID|SCR|MPT|ACR") as FnRetPageHdnVal numbers them.
    Private Class Enumerations
        ''' <summary>
        ''' ScreenId is the part used most in this file: it goes to the menu check, and it is the
        ''' prefix of every per-screen Session key used below (PrntTlBarAXN, Dsflds, EntColl,
        ''' CALLED). ModuleId is used only for the audit entry.
        ''' </summary>
        Public Enum PgQStrEntity
            ModuleId = 1
            ScreenId = 2
            MenuPosition = 3
            ACR = 4
        End Enum
    End Class

#Region "Page and control events"

    ''' <summary>
    ''' Each handler in this file ends the same way on failure: the exception is published, a
    ''' message built from it is put in Session("TTErrMsg"), and the response is redirected to the
    ''' shared error page.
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

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim strScript As String
        Dim arrMnuValid() As String
        Dim strLogin As String
        Dim xmlDoc As XmlDocument
        Dim strPrntAxn As String
        Dim objRtn As Object
        Try
            ' Session.Timeout is in minutes, and window.setTimeout wants milliseconds, hence the
            ' two factors. For example, 20 minutes becomes 20 * 60 * 1000 = 1200000 ms, after
            ' which the client calls FnSessionEnded.
            strScript = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & CStr(Session.Timeout * 60 * 1000) & ")</script>"
            RegisterStartupScript("SessionExp", strScript)

            ' With no user id, only the login script is registered and the sub returns. Nothing
            ' below runs, including the closing write-back of state into Session.
            If Session("evUsrId") = "" Then
                strLogin = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                RegisterStartupScript("Login", strLogin)
                Exit Sub
            End If

            ' The page object does not survive between requests, so on a postback IsChildPage has
            ' to be read back from ViewState rather than worked out again.
            If Not IsPostBack Then
                FnVerifyChildPage()
                FnInitScrSessions()
            Else
                IsChildPage = CBool(Me.ViewState("IsChildPage"))
            End If

            ' UNQID is refreshed from the session id on every request because the menu check and
            ' the audit call both pass it.
            Session("UNQID") = Session.SessionID

            ' The date goes in as the formatted date, two spaces, then the time of day. The first
            ' element of the result is "-1" when the menu is valid; any other value means the
            ' screen is refused, and element 1 holds the message to show.
            arrMnuValid = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ScreenId), Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), Session("evBrId"), Session("evJobRole"), StrErrMsg)
            ' On a refused screen, the first pass shows the message page and sets IsFromPostBack.
            ' A later request that finds the flag already set calls ProcBtnUp instead of showing
            ' the message again. btnHdnErrMsg_ServerClick checks the same flag.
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

            ' The screen type in Session is one-shot. It is copied to ViewState and to the hidden
            ' field, then blanked, so it cannot apply to a later page load.
            If Session("evScrType") <> Nothing And Trim(Session("evScrType")) <> "" Then
                Me.ViewState("ScrType") = Trim(Session("evScrType"))
                Session("evScrType") = ""
                HdnScrType.Value = Trim(Me.ViewState("ScrType"))
            End If

            ' The entity collection must be restored here, before any FnRtnColValue call further
            ' down reads evOprtnTag or the status values.
            GetEntColFrmStorage()
            ProcRefreshSessions()

            If Not IsPostBack Then
                ' Both buttons start hidden on the first load. Only the branch below for an
                ' operation tag that does not start with "V" shows one of them again: Parent on a
                ' child page, Close otherwise.
                If Not IsChildPage Then BtnParent.Visible = False
                BtnClose.Visible = False

                ' When the operation tag starts with "V", the dataset already held in Session is
                ' reused. Otherwise a blank dataset is built and the entity variables are
                ' initialised.
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                    FnInitDataset()
                    procInitEntVar()
                Else
                    GetDsfldsFrmSession()
                End If

                ProcAsgnEntValues()
                ' The caption XML is filled in through a parsed XmlDocument and then kept in both
                ' objOMan and ViewState. On postbacks, the Else branch below takes it back from
                ' ViewState instead of building it again.
                StrXmlCaption = FnXMLforCaption()
                xmlDoc = New XmlDocument
                xmlDoc.LoadXml(StrXmlCaption)
                ProcAsgnValToCaptn(xmlDoc)
                StrXmlCaption = xmlDoc.InnerXml
                objOMan.ScrXmlCaption = StrXmlCaption
                Me.ViewState("StrXmlCaption") = StrXmlCaption
                ' The schema is taken from dsFlds as it stands at this point, so it describes the
                ' five tables built by FnInitDataset, or the dataset restored from Session.
                StrDetXmlSchema = dsFlds.GetXmlSchema()
                objOMan.ScrXmlSchema = StrDetXmlSchema
                Me.ViewState("StrDetXmlSchema") = StrDetXmlSchema

                ' The audit entry is written only on the first load, not on postbacks.
                objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ModuleId), Format(Now.Date, Global_asax.DateFormat), "PageLoad")


                If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then ProcViewPgOpenAction()

                ' BtnTriggered is set on an earlier request (BtnParent_ServerClick sets
                ' "BtnParent"; btnHdnErrMsg_ServerClick sets "BtnUp"). It is removed before acting
                ' on it, so it is acted on only once.
                If Not Session("BtnTriggered") Is Nothing Then
                    If Session("BtnTriggered") = "btnGetIt" Then
                        Session.Remove("BtnTriggered")
                        FnGetItAction()
                    ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                        Session.Remove("BtnTriggered")
                        Session.Remove("PrntIDs")
                        ' The parent toolbar action is saved per screen. When it is empty there is
                        ' nothing to restore, and the sub returns at once; that return also skips
                        ' the write-back at the end.
                        strPrntAxn = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ScreenId) & "PrntTlBarAXN")
                        If strPrntAxn = "" Then
                            Exit Sub
                        End If
                        FnChangeColValues("evOprtnTag", strPrntAxn, False)
                        GetEntColFrmStorage()
                        GetDsfldsFrmSession()
                        ' Session("Dsflds") briefly holds this screen's saved dataset. After the
                        ' task and toolbar action run, whatever dsFlds they leave is replaced by
                        ' that copy, the key is removed, and the screen is filled again from it.
                        Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ScreenId) & "Dsflds")
                        FnExecuteTask(False)
                        FnRetriveFromDs()
                        ToolTxt.Value = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ScreenId) & "PrntTlBarAXN")
                        FnToolbarActions(ToolTxt.Value, True)
                        dsFlds = CType(Session("Dsflds"), DataSet)
                        Session.Remove("Dsflds")
                        FnRetriveFromDs()
                    End If
                End If

                ' For an operation tag that does not start with "V": a child page shows Parent,
                ' gets a fresh dataset and takes its session variables. A top-level page shows
                ' Close, and cancels when the toolbar value is "Z" or empty.
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                    If IsChildPage Then
                        BtnParent.Visible = True
                        FnInitDataset()
                        FnRetSessionVar()
                    Else
                        BtnClose.Visible = True
                        If ToolTxt.Value = "Z" Or ToolTxt.Value = "" Then ProcCancelAction()
                    End If
                    ' FnPageInitFuncs signals success with "-1". Any other result shows the
                    ' message page, keyed on the first letter of the operation tag, and sets
                    ' IsFromPostBack so the next request goes up.
                    objRtn = FnPageInitFuncs()
                    If objRtn <> "-1" Then
                        Me.ViewState("IsFromPostBack") = "True"
                        FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                        Exit Sub
                    End If
                    FnRetriveFromDs()
                    ' The current toolbar value is put in front of the previous content. For
                    ' example, ToolTxt "A" with an existing value "X" gives "A#P|Y:X".
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#P|Y:" & HdnDynTlBrChange.Value
                    ' The OM task group as it stands after the first load is kept as
                    ' DefaultOMTask.
                    Me.ViewState("DefaultOMTask") = Me.ViewState("OMTaskGroup")
                End If
            Else
                StrDetXmlSchema = Me.ViewState("StrDetXmlSchema")
                StrXmlCaption = Me.ViewState("StrXmlCaption")
                objOMan.ScrXmlCaption = StrXmlCaption
                objOMan.ScrXmlSchema = StrDetXmlSchema
                GetEntColFrmStorage()
                GetDsfldsFrmSession()
            End If

            ' Each request that gets this far writes the entity collection and the dataset back,
            ' so the next request's GetEntColFrmStorage and GetDsfldsFrmSession see this request's
            ' changes.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        Dim strScript, strPageId As String
        Try
            ' PreRender runs after Page_Load and the click handlers, so the keys removed below
            ' have already been read by then.
            strPageId = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ScreenId)
            If Not IsPostBack Then
                ' The per-screen PrntTlBarAXN and CALLED keys are removed only on a first load.
                ' Page_Load has read PrntTlBarAXN by this point, so it acts only once.
                If Not Session(strPageId & "PrntTlBarAXN") Is Nothing Then Session.Remove(strPageId & "PrntTlBarAXN")
                If Not Session(strPageId & "CALLED") Is Nothing Then Session.Remove(strPageId & "CALLED")
            End If
            ' FnExecuteTask(True) runs here only when no script under the key ExecuteTask has been
            ' registered earlier in the request.
            If Not IsStartupScriptRegistered("ExecuteTask") Then FnExecuteTask(True)
            ' While a task group is set in ViewState, it is registered again on every render.
            If Me.ViewState("OMTaskGroup") <> Nothing Then ProcRegStartOMTask(Me.ViewState("OMTaskGroup"), False)
            ' fnOnProcessEnd is registered after the task scripts above.
            strScript = "<script language=JavaScript>"
            strScript &= "fnOnProcessEnd();<"
            strScript &= "/script>"
            RegisterStartupScript("OnProcessEnd", strScript)
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Resets the page members at the end of each request. State that has to carry over has already
    ''' been put into Session or ViewState by Page_Load and the handlers.
    ''' </summary>
    Private Sub Page_Unload(ByVal Sender As Object, ByVal E As EventArgs) Handles Me.Unload
        Try
            objErr = Nothing
            objTdll = Nothing
            objUIFunctions = Nothing
            StrSeperator = Nothing
            strlang = Nothing
            dsXML = Nothing
            StrErrMsg = Nothing
            blnAllowOverride = False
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
            IsChildPage = False
            blnHasChildPage = False
            StrOpenPageName = Nothing
            StrAddPageName = Nothing
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnToolHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
        Try
            ' The toolbar code is read from ToolTxt and trimmed, so a value with spaces around it
            ' still matches.
            FnToolbarActions(ToolTxt.Value.Trim(), False)
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnGHUHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
        Try
            ' A value of "1" turns the action into "Z" in both toolbar fields and returns to the
            ' previous toolbar action. Any other value runs the GHU toolbar action for the current
            ' code.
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

    Private Sub BtnParent_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick
        Try
            ' When an ACRONYM is pending, it is moved into txtGetIt and cleared, and a client
            ' script clicks btnGetIt, so the lookup runs on the next postback in
            ' btnGetIt_ServerClick. Otherwise the page goes up and leaves BtnTriggered for the
            ' next Page_Load.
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

    Private Sub btnGetIt_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetIt.ServerClick
        Try
            FnGetIt()
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        Try
            Dim blnRetVal As Boolean = False
            Dim strErrVal As String = HdnErrMsgvalue.Value
            ' "Y" overrides only when the stored message holds a BRExceptions entry. The previous
            ' toolbar action then becomes the operation tag again and the current toolbar action
            ' is rerun with override on. CStr of an empty ViewState entry gives "".
            If strErrVal = "Y" And FnIsMsgTypeExist(ViewState.Item("StrRtnErrMsg"), UCase("BRExceptions")) Then
                blnAllowOverride = True
                FnChangeColValues("evOprtnTag", CStr(ViewState("PreTBAction")), False)
                FnToolbarActions(ToolTxt.Value.Trim, True)
                HdnErrMsgvalue.Value = ""
            Else
                ' IsFromPostBack is "True" only after Page_Load showed a refusal or init message.
                ' The screen then goes up, and its saved collection and dataset are dropped from
                ' Session so the next open starts fresh.
                If ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                    If IsChildPage = True Then
                        Session("BtnTriggered") = "BtnUp"
                    End If
                    ViewState("IsFromPostBack") = "False"
                    Dim ScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ScreenId)
                    Session(ScrId & "EntColl") = Nothing
                    Session(ScrId & "Dsflds") = Nothing
                    Exit Sub
                End If
                ' IsFromEvent holds a flag, optionally followed by "#" and a control id to focus.
                ' For example, "True#VLBTxnType" stores "True" and focuses VLBTxnType. With three
                ' or more parts no case matches, and the value is left as it was.
                If Not IsNothing(ViewState("IsFromEvent")) Then
                    Dim arrFromEvent() As String = ViewState("IsFromEvent").Split("#")
                    Select Case arrFromEvent.Length
                        Case 0
                            ViewState("IsFromEvent") = "False"
                        Case 1
                            ViewState("IsFromEvent") = arrFromEvent(0)
                        Case 2
                            ViewState("IsFromEvent") = arrFromEvent(0)
                            SetFocus(arrFromEvent(1))
                    End Select
                End If
                If ViewState("IsFromEvent") <> "True" Then
                    ' After a Process message on action "C": answering "N" cancels. Otherwise, on
                    ' a screen with a child page, the current operation tag is kept and the
                    ' previous toolbar action becomes "M".
                    If ToolTxt.Value = "C" Then
                        If FnIsMsgTypeExist(ViewState.Item("StrRtnErrMsg"), UCase("Process")) Then
                            If strErrVal = "N" Then
                                blnRetVal = True
                            Else
                                If blnHasChildPage Then
                                    ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                                    ViewState("PreTBAction") = "M"
                                End If
                            End If
                        End If
                    End If
                    ' The controls are filled from the dataset before the returning toolbar action
                    ' is chosen.
                    FnRetriveFromDs()
                    If blnRetVal Then
                        ViewState("PreTBAction") = "Z"
                        ProcCancelAction()
                    ElseIf StrScrType = "V" And ViewState("PreTBAction") = "V" Then
                        ViewState("PreTBAction") = "Z"
                        FnChangeColValues("evOprtnTag", CStr(ViewState("PreTBAction")), False)
                        FnToolbarActions(CStr(ViewState("PreTBAction")), True)
                    End If
                    FnChangeColValues("evOprtnTag", CStr(ViewState("PreTBAction")), False)
                    ToolTxt.Value = CStr(ViewState("PreTBAction"))
                    ' The operation tag and ToolTxt are both set to the previous action before the
                    ' record status is refreshed and that action is restored.
                    FnRecModifyStatus(True)
                    FnChangeToPreTBAction()
                Else
                    ' A message raised from a control event only resets the flag; the screen is
                    ' left as it is.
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

#Region "Dataset"

    ' The screen's dataset, that of UL_IBTMiscTran_Add: TBLCONTROL (IBT number, the grid of lines,
    ' the amounts), INT_tMiscTxnHdr (the voucher), INT_tMiscTxnDet (its first line), TBLCONTROLDEF
    ' and TBLOMTASK, one row each.
    Public Function FnInitDataset()
        Try
            Dim objdr As Data.DataRow
            Dim objdc As Data.DataColumnCollection
            ' "DETAIL" becomes the root name in the schema that Page_Load takes from this dataset
            ' and hands to objOMan.
            dsFlds = New Data.DataSet
            dsFlds.DataSetName = "DETAIL"

            ' Each table gets its single row before its columns. Columns added afterwards hold
            ' DBNull in that row, which is why every read in FnRetriveFromDs goes through
            ' FnChkDBNull.
            dsFlds.Tables.Add("TBLCONTROL")
            objdr = dsFlds.Tables("TBLCONTROL").NewRow
            dsFlds.Tables("TBLCONTROL").Rows.Add(objdr)
            objdc = dsFlds.Tables("TBLCONTROL").Columns
            With objdc
                .Add("IBTNo", Type.GetType("System.String"))
                .Add("TranDet_GrdXml", Type.GetType("System.String"))
                .Add("TranDet_TotXml", Type.GetType("System.String"))
                .Add("TranDet_DelRows", Type.GetType("System.String"))
                ' The record count and the two amounts are the only non-string columns, so
                ' FnClearDataset resets them to 0 rather than "".
                .Add("TranDet_GridRecCnt", Type.GetType("System.Int32"))
                .Add("DrAmt", Type.GetType("System.Double"))
                .Add("CrAmt", Type.GetType("System.Double"))
                .Add("OprBrID", Type.GetType("System.String"))
                .Add("BOID", Type.GetType("System.String"))
            End With

            dsFlds.Tables.Add("INT_tMiscTxnHdr")
            objdr = dsFlds.Tables("INT_tMiscTxnHdr").NewRow
            dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(objdr)
            objdc = dsFlds.Tables("INT_tMiscTxnHdr").Columns
            With objdc
                .Add("FASTxnID", Type.GetType("System.String"))
                .Add("VchType", Type.GetType("System.String"))
                .Add("IBTNo", Type.GetType("System.String"))
                .Add("BusnDt", Type.GetType("System.String"))
                .Add("InsGrpID", Type.GetType("System.String"))
            End With

            dsFlds.Tables.Add("INT_tMiscTxnDet")
            objdr = dsFlds.Tables("INT_tMiscTxnDet").NewRow
            dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(objdr)
            objdc = dsFlds.Tables("INT_tMiscTxnDet").Columns
            With objdc
                ' Each column from DBrID to DAcctID comes in a pair: the D-prefixed column takes
                ' the text of the DVLB control, and the other takes the VLB control.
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
            End With

            dsFlds.Tables.Add("TBLCONTROLDEF")
            objdr = dsFlds.Tables("TBLCONTROLDEF").NewRow
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(objdr)
            objdc = dsFlds.Tables("TBLCONTROLDEF").Columns
            With objdc
                .Add("HDU_PK_ID", Type.GetType("System.String"))
                .Add("URL", Type.GetType("System.String"))
                .Add("DynTlBrChange", Type.GetType("System.String"))
            End With

            dsFlds.Tables.Add("TBLOMTASK")
            objdr = dsFlds.Tables("TBLOMTASK").NewRow
            dsFlds.Tables("TBLOMTASK").Rows.Add(objdr)
            objdc = dsFlds.Tables("TBLOMTASK").Columns
            With objdc
                ' The TBLOMTASK columns are filled only through ProcClearOMTaskDS and read through
                ' FnGetOMTaskGroup; no control writes them directly.
                .Add("CTLID", Type.GetType("System.String"))
                .Add("ENABLE", Type.GetType("System.String"))
                .Add("VISIBLE", Type.GetType("System.String"))
                .Add("READONLY", Type.GetType("System.String"))
                .Add("ROWHIDE", Type.GetType("System.String"))
                .Add("CLEARCTL", Type.GetType("System.String"))
                .Add("FOCUSTOCTRL", Type.GetType("System.String"))
            End With
        Catch
            ' Errors are rethrown unchanged, so the calling handler's Catch publishes them and
            ' redirects.
            Throw
        End Try
    End Function

    Public Function FnAssignToDataset()
        Try
            Dim objdr As Data.DataRow
            ' Every table is read and written at row 0, so a missing row is added first.
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                objdr = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(objdr)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("IBTNo") = TXTIBTNo.Text
                .Item("TranDet_GrdXml") = GRDTranDet.GetGridXml
                .Item("TranDet_TotXml") = GRDTranDet.GetTotXml
                .Item("TranDet_DelRows") = GRDTranDet.GetDelRows
                .Item("TranDet_GridRecCnt") = GRDTranDet.GetRecCnt
                ' Val returns 0 for empty text, so an empty amount box still stores a number in
                ' the Double column.
                .Item("DrAmt") = Val(VLBDrAmt.Text)
                .Item("CrAmt") = Val(VLBCrAmt.Text)
                .Item("OprBrID") = HDNOprBrID.Value
                .Item("BOID") = HDNBOID.Value
            End With

            If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then
                objdr = dsFlds.Tables("INT_tMiscTxnHdr").NewRow
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(objdr)
            End If
            With dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)
                .Item("FASTxnID") = TXTFASTxnID.Text
                ' The voucher type is fixed at "IBT" whatever the controls hold. The IBT number is
                ' written to both TBLCONTROL and the header row.
                .Item("VchType") = "IBT"
                .Item("IBTNo") = TXTIBTNo.Text
                .Item("BusnDt") = TXTBusnDt.Text
                .Item("InsGrpID") = HDNInsGrpID.Value
            End With

            If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                objdr = dsFlds.Tables("INT_tMiscTxnDet").NewRow
                dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(objdr)
            End If
            With dsFlds.Tables("INT_tMiscTxnDet").Rows(0)
                .Item("TxnType") = VLBTxnType.Text
                .Item("TxnCyID") = VLBTxnCyID.Text
                .Item("ValueDt") = VLBValueDt.Text
                .Item("DBrID") = DVLBBrID.Text
                .Item("BrID") = VLBBrID.Text
                .Item("DPrdID") = DVLBPrdID.Text
                .Item("PrdID") = VLBPrdID.Text
                .Item("DGlHeadID") = DVLBGlHeadID.Text
                .Item("GlHeadID") = VLBGlHeadID.Text
                .Item("DAcctID") = DVLBAcctID.Text
                .Item("AcctID") = VLBAcctID.Text
                ' The narration is stored encoded and decoded again when it is read back, so the
                ' dataset always holds the encoded form.
                .Item("Narration") = objEncoder.Encode(MULNarration.Text)
                .Item("TxnInsGrpSlNo") = HDNTxnInsGrpSlNo.Value
                .Item("TxnIDHdr") = HDNTxnIDHdr.Value
                .Item("OptnType") = HDNOptnType.Value
                .Item("OptnTypeID") = HDNOptnTypeID.Value
                .Item("OptnID") = HDNOptnID.Value
            End With

            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                objdr = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(objdr)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = HDN_HDU_PK_ID.Value
                .Item("URL") = HDN_URL.Value
                .Item("DynTlBrChange") = HdnDynTlBrChange.Value
            End With

            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                objdr = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(objdr)
            End If
            ' TBLOMTASK is cleared here rather than taken from controls.
            ProcClearOMTaskDS(dsFlds)
        Catch
            Throw
        End Try
    End Function

    ' The IBT number shown is the voucher's (INT_tMiscTxnHdr) once one is opened, else the one typed.
    Public Function FnRetriveFromDs()
        Try
            ' The status bar values come from the entity collection, not from the dataset.
            sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")

            Dim objdr As Data.DataRow
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                objdr = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(objdr)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                TXTIBTNo.Text = FnChkDBNull(.Item("IBTNo"), "String")
                GRDTranDet.GetGridXml = FnChkDBNull(.Item("TranDet_GrdXml"), "String")
                GRDTranDet.GetTotXml = FnChkDBNull(.Item("TranDet_TotXml"), "String")
                GRDTranDet.GetDelRows = FnChkDBNull(.Item("TranDet_DelRows"), "String")
                ' The grid takes its XML, totals, deleted rows and record count from the dataset,
                ' mirroring what FnAssignToDataset read from it.
                GRDTranDet.GetRecCnt = FnChkDBNull(.Item("TranDet_GridRecCnt"), "Int32")
                VLBDrAmt.Text = FnChkDBNull(.Item("DrAmt"), "Double")
                VLBCrAmt.Text = FnChkDBNull(.Item("CrAmt"), "Double")
                HDNOprBrID.Value = FnChkDBNull(.Item("OprBrID"), "String")
                HDNBOID.Value = FnChkDBNull(.Item("BOID"), "String")
            End With

            If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then
                objdr = dsFlds.Tables("INT_tMiscTxnHdr").NewRow
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(objdr)
            End If
            With dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)
                TXTFASTxnID.Text = FnChkDBNull(.Item("FASTxnID"), "String")
                ' For example, TBLCONTROL "A1" with header "B2" shows B2; with an empty header it
                ' shows A1.
                If FnChkDBNull(.Item("IBTNo"), "String") <> "" Then TXTIBTNo.Text = FnChkDBNull(.Item("IBTNo"), "String")
                TXTBusnDt.Text = FnChkDBNull(.Item("BusnDt"), "String")
                HDNInsGrpID.Value = FnChkDBNull(.Item("InsGrpID"), "String")
            End With

            If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                objdr = dsFlds.Tables("INT_tMiscTxnDet").NewRow
                dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(objdr)
            End If
            With dsFlds.Tables("INT_tMiscTxnDet").Rows(0)
                VLBTxnType.Text = FnChkDBNull(.Item("TxnType"), "String")
                VLBTxnCyID.Text = FnChkDBNull(.Item("TxnCyID"), "String")
                VLBValueDt.Text = FnChkDBNull(.Item("ValueDt"), "String")
                DVLBBrID.Text = FnChkDBNull(.Item("DBrID"), "String")
                VLBBrID.Text = FnChkDBNull(.Item("BrID"), "String")
                DVLBPrdID.Text = FnChkDBNull(.Item("DPrdID"), "String")
                VLBPrdID.Text = FnChkDBNull(.Item("PrdID"), "String")
                DVLBGlHeadID.Text = FnChkDBNull(.Item("DGlHeadID"), "String")
                VLBGlHeadID.Text = FnChkDBNull(.Item("GlHeadID"), "String")
                DVLBAcctID.Text = FnChkDBNull(.Item("DAcctID"), "String")
                VLBAcctID.Text = FnChkDBNull(.Item("AcctID"), "String")
                ' Decoding here matches the encoding in FnAssignToDataset, so the box shows the
                ' text as typed.
                MULNarration.Text = objEncoder.Decode(FnChkDBNull(.Item("Narration"), "String"))
                HDNTxnInsGrpSlNo.Value = FnChkDBNull(.Item("TxnInsGrpSlNo"), "String")
                HDNTxnIDHdr.Value = FnChkDBNull(.Item("TxnIDHdr"), "String")
                HDNOptnType.Value = FnChkDBNull(.Item("OptnType"), "String")
                HDNOptnTypeID.Value = FnChkDBNull(.Item("OptnTypeID"), "String")
                HDNOptnID.Value = FnChkDBNull(.Item("OptnID"), "String")
            End With

            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                objdr = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(objdr)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                HDN_HDU_PK_ID.Value = FnChkDBNull(.Item("HDU_PK_ID"), "String")
                HDN_URL.Value = FnChkDBNull(.Item("URL"), "String")
                HdnDynTlBrChange.Value = FnChkDBNull(.Item("DynTlBrChange"), "String")
            End With

            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                objdr = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(objdr)
            End If
            ' The OM task group is read from TBLOMTASK last, after every control has its value.
            FnGetOMTaskGroup(dsFlds)
        Catch
            Throw
        End Try
    End Function

    Public Function FnClearDataset()
        Try
            Dim dRow As DataRow
            Dim dRowIBTMiscTxnHdr As DataRow
            Dim dRowIBTMiscTxnDet As DataRow
            Dim dRowDef As DataRow
            Dim dRowOMTaskList As DataRow
            ' Later code and FnExecuteValues read row 0, so the table must never be left empty.
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                dRow = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(dRow)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("IBTNo") = ""
                ' The transaction grid, its totals and its deleted rows are kept as XML text in
                ' single columns, not as child rows.
                .Item("TranDet_GrdXml") = "" 'Transaction GRID
                .Item("TranDet_TotXml") = "" 'Transaction Total ( Debit - Credit) Amount
                .Item("TranDet_DelRows") = "" 'Deleted Rows from Transaction GRID
                ' The numeric fields are reset to 0 rather than "".
                .Item("TranDet_GridRecCnt") = 0 ' for storing Transaction GRID record count
                .Item("DrAmt") = 0
                .Item("CrAmt") = 0
                .Item("BOID") = ""
                .Item("OprBrID") = ""
            End With
            If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then
                dRowIBTMiscTxnHdr = dsFlds.Tables("INT_tMiscTxnHdr").NewRow()
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(dRowIBTMiscTxnHdr)
            End If
            ' In the header row, VchType and IBTNo keep their values; only these three fields are
            ' blanked.
            With dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)
                .Item("FASTxnID") = ""
                .Item("BusnDt") = ""
                .Item("InsGrpID") = ""
            End With
            If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                dRowIBTMiscTxnDet = dsFlds.Tables("INT_tMiscTxnDet").NewRow()
                dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(dRowIBTMiscTxnDet)
            End If
            With dsFlds.Tables("INT_tMiscTxnDet").Rows(0)
                .Item("TxnType") = ""
                .Item("TxnCyID") = ""
                .Item("ValueDt") = ""
                .Item("DBrID") = ""
                .Item("BrID") = ""
                .Item("DPrdID") = ""
                .Item("PrdID") = ""
                .Item("DGlHeadID") = ""
                .Item("GlHeadID") = ""
                .Item("DAcctID") = ""
                .Item("AcctID") = ""
                .Item("Narration") = ""
                .Item("TxnInsGrpSlNo") = ""
                .Item("TxnIDHdr") = ""
                .Item("OptnType") = ""
                .Item("OptnTypeID") = ""
                .Item("OptnID") = ""
            End With
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                dRowDef = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dRowDef)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
                .Item("URL") = ""
                .Item("DynTlBrChange") = ""
            End With
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                dRowOMTaskList = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(dRowOMTaskList)
            End If
            ' TBLOMTASK only gets its row here; its fields are cleared by ProcClearOMTaskDS.
            ProcClearOMTaskDS(dsFlds)
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Control Manipulation Functions"

    Public Function FnClearParentFrmCtls()
        Try

        Catch
            Throw
        End Try
    End Function

    ' The voucher's fields.
    Public Function FnClearCtls()
        Try
            ' The key fields are cleared separately in FnClearKeyCtls. The branch fields, the
            ' business date and HDNOprBrID are not touched here.
            GRDTranDet.ClearGrid()
            VLBTxnType.Text = ""
            VLBTxnCyID.Text = ""
            VLBValueDt.Text = ""
            VLBDrAmt.Text = ""
            VLBCrAmt.Text = ""
            DVLBPrdID.Text = ""
            VLBPrdID.Text = ""
            DVLBGlHeadID.Text = ""
            VLBGlHeadID.Text = ""
            DVLBAcctID.Text = ""
            VLBAcctID.Text = ""
            MULNarration.Text = ""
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

    Public Function FnClearKeyCtls()
        Try
            TXTIBTNo.Text = ""
            TXTFASTxnID.Text = ""
        Catch
            Throw
        End Try
    End Function

    Public Function FnFocusToFirstCtl()
        Try
            ' Focus is set only when the first field is enabled, so focus never goes to a locked
            ' control.
            If VLBTxnType.Enabled = True Then
                SetFocus("VLBTxnType")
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

    Public Function FnEnableCtls(ByVal Enabled As Boolean)
        Try
            ' The add button is an HTML control with a Disabled property, so it takes the inverse.
            ' For example, Enabled False gives GRDTranDet.Enabled False and
            ' btnAddToGRDTranDet.Disabled True.
            GRDTranDet.Enabled = Enabled
            btnAddToGRDTranDet.Disabled = Not Enabled
            VLBTxnType.Enabled = Enabled
            VLBDrAmt.Enabled = Enabled
            VLBCrAmt.Enabled = Enabled
            VLBTxnCyID.Enabled = Enabled
            VLBValueDt.Enabled = Enabled
            VLBBrID.Enabled = Enabled
            VLBPrdID.Enabled = Enabled
            VLBGlHeadID.Enabled = Enabled
            VLBAcctID.Enabled = Enabled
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

    Public Function FnEnableKeyCtls(ByVal Enabled As Boolean)
        Try
            ' The business date is locked and unlocked with the key fields, not with the voucher
            ' fields.
            TXTIBTNo.Enabled = Enabled
            TXTFASTxnID.Enabled = Enabled
            TXTBusnDt.Enabled = Enabled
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

    Public Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
        Try
            ' The class is removed before one is added, so each finder button carries exactly one
            ' of "find" or "finddisabled", matching its Disabled state.
            TTFTXTIBTNo.Disabled = Not Enabled
            TTFTXTFASTxnID.Disabled = Not Enabled
            TTFTXTIBTNo.Attributes.Remove("Class")
            TTFTXTFASTxnID.Attributes.Remove("Class")
            If Enabled Then
                TTFTXTIBTNo.Attributes.Add("Class", "find")
                TTFTXTFASTxnID.Attributes.Add("Class", "find")
            Else
                TTFTXTIBTNo.Attributes.Add("Class", "finddisabled")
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

    Public Function FnEnableSubCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try
    End Function

    Public Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True)
        Try
            ' On a child page every parent control is locked, whatever ShwNonKeyflds says.
            If IsChildPage = True Then
                ' The four FnEnableParentFrm* members have empty bodies here, so only the screen's
                ' own calls below change any control.
                FnEnableParentFrmCtls(False)
                FnEnableParentFrmSubCtls(False)
                FnEnableParentFrmKeyCtls(False)
                FnEnableParentFrmSubKeyCtls(False)
            Else
                FnEnableParentFrmCtls(ShwNonKeyflds)
                FnEnableParentFrmSubCtls(ShwNonKeyflds)
                FnEnableParentFrmKeyCtls(Not (ShwNonKeyflds))
                FnEnableParentFrmSubKeyCtls(Not (ShwNonKeyflds))
            End If
            ' The screen's own controls follow ShwNonKeyflds even on a child page. For example,
            ' True enables the voucher fields and locks the IBT number, FAS transaction id,
            ' business date and their finder buttons; False does the reverse.
            FnEnableCtls(ShwNonKeyflds)
            FnEnableSubCtls(ShwNonKeyflds)
            FnEnableKeyCtls(Not (ShwNonKeyflds))
            FnEnableSubKeyCtls(Not (ShwNonKeyflds))
            ' Focus goes to the group that was just enabled.
            If IsSetFocus = True Then
                If ShwNonKeyflds = True Then
                    FnFocusToFirstCtl()
                Else
                    FnFocusToFirstKCtl()
                End If
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

End Class
End Namespace
