' Runs the bulk cash-receipt entry page through its ASP.NET lifecycle and moves values between its
' controls and the in-memory dataset dsFlds. Page_Load checks the login and menu rights. On first
' load it either builds an empty dataset or restores one from session, fills the combos and
' replays a pending parent or up navigation; on postback it restores the caption XML and schema
' from ViewState. FnInitDataset defines five one-row tables, FnAssignToDataset copies controls
' into row 0 of each, and FnRetriveFromDs copies row 0 back into the controls, so these three must
' agree on column names and types. The clear and enable routines reset or lock groups of controls,
' and every event handler reports failures the same way.
Imports System.Xml
Imports WELNONO.FAS.OM
Imports WELNONOFRW.FRW.TTErrorHandler

' The page events and control-binding functions that no piece of UL_MiscTrans_Add_CRV_bulk holds, written
' as the cash receipt voucher screen (UL_MiscTrans_Add_CRV) has them, on this screen's own controls and
' dataset (see FnClearDataset in UL_MiscTrans_Add_CRV_bulk.7.aspx.vb: the header also holds preadvpay,
' CBOPreAdvpay, list PREADV as UL_MiscTrans_Add_bulk fills it, and EMICHG, CBOEMI;
' FnClearDataset names an EMICHG of the entry line too, which no control shows).
Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_CRV_bulk
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Wraps InitializeComponent so that a failure during control setup goes to the shared error
    ''' page instead of surfacing as an unhandled exception.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        Try
            InitializeComponent()
        Catch ex As Exception
            ' Every page event handler in this class uses this pattern: it publishes the
            ' exception, stores a message built for the current language in Session("TTErrMsg")
            ' and redirects to the shared error page.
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
            ' Session.Timeout is in minutes, so it is turned into milliseconds for setTimeout; a
            ' 20 minute timeout gives 20 * 60 * 1000 = 1,200,000 ms before FnSessionEnded runs in
            ' the browser.
            strScript = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & CStr(Session.Timeout * 60 * 1000) & ")</script>"
            RegisterStartupScript("SessionExp", strScript)

            ' Without a user id in session, the page only registers a script that sends the
            ' browser to the login page and then returns, so no dataset, audit or storage work is
            ' done.
            If Session("evUsrId") = "" Then
                strLogin = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                RegisterStartupScript("Login", strLogin)
                Exit Sub
            End If

            ' The child-page check and the screen session setup run only on the first request; on
            ' postbacks the IsChildPage flag is read back from ViewState and not worked out again.
            If Not IsPostBack Then
                FnVerifyChildPage()
                FnInitScrSessions()
            Else
                IsChildPage = CBool(Me.ViewState("IsChildPage"))
            End If

            ' The session ID becomes UNQID, the unique id passed to the menu check and to the
            ' audit insert below.
            Session("UNQID") = Session.SessionID

            ' Position 2 of the hidden query-string value is used as this page's key, here and as
            ' the prefix of session keys such as PrntTlBarAXN and Dsflds; position 1 is passed to
            ' the audit call.
            arrMnuValid = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), Session("evBrId"), Session("evJobRole"), StrErrMsg)
            ' Any first element other than "-1" means the menu check failed. The first time, the
            ' message in element 1 is shown and IsFromPostBack is set, so the next request goes
            ' straight to ProcBtnUp instead.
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

            ' The screen type is handed over once: it is copied into ViewState and the hidden
            ' field, then cleared in session so that a later page does not pick it up.
            If Session("evScrType") <> Nothing And Trim(Session("evScrType")) <> "" Then
                Me.ViewState("ScrType") = Trim(Session("evScrType"))
                Session("evScrType") = ""
                HdnScrType.Value = Trim(Me.ViewState("ScrType"))
            End If

            ' The entity column collection must be loaded before FnRtnColValue is used below to
            ' read evOprtnTag.
            GetEntColFrmStorage()
            ProcRefreshSessions()

            If Not IsPostBack Then
                If Not IsChildPage Then BtnParent.Visible = False
                BtnClose.Visible = False

                ' When the operation tag starts with "V", the existing dataset is taken from
                ' session and ProcViewPgOpenAction runs further down. Otherwise a new empty
                ' dataset is built and the entity variables are initialised.
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                    FnInitDataset()
                    procInitEntVar()
                Else
                    GetDsfldsFrmSession()
                End If

                ProcAsgnEntValues()
                ' The caption XML is parsed, given the screen's values, and then kept both in
                ' objOMan and in ViewState, because postbacks restore it from ViewState instead of
                ' rebuilding it.
                StrXmlCaption = FnXMLforCaption()
                xmlDoc = New XmlDocument
                xmlDoc.LoadXml(StrXmlCaption)
                ProcAsgnValToCaptn(xmlDoc)
                StrXmlCaption = xmlDoc.InnerXml
                objOMan.ScrXmlCaption = StrXmlCaption
                Me.ViewState("StrXmlCaption") = StrXmlCaption
                ' The schema of the freshly prepared dsFlds is kept the same way. On postbacks the
                ' dataset comes from session, and only the saved schema and caption are handed
                ' back to objOMan.
                StrDetXmlSchema = dsFlds.GetXmlSchema()
                objOMan.ScrXmlSchema = StrDetXmlSchema
                Me.ViewState("StrDetXmlSchema") = StrDetXmlSchema

                objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "PageLoad")

                ' The combos must be filled before any FnRetriveFromDs call, because that method
                ' selects items by value within these lists.
                FnFillcombo(CBOTxnType, "TXNTYP")
                FnFillcombo(CBOTxnCyID, "CY")
                FnFillcombo(CBOPreAdvpay, "PREADV")
                FnFillcombo(CBOEMI, "EMICHANGE")
                Format(TTDValueDt.Text, Global_asax.DateFormat)

                If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then ProcViewPgOpenAction()

                ' BtnTriggered is a one-shot marker left in session by an earlier request, such as
                ' BtnParent_ServerClick. It is removed before it is acted on, so the action is
                ' replayed on only one load.
                If Not Session("BtnTriggered") Is Nothing Then
                    If Session("BtnTriggered") = "btnGetIt" Then
                        Session.Remove("BtnTriggered")
                        FnGetItAction()
                    ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                        Session.Remove("BtnTriggered")
                        Session.Remove("PrntIDs")
                        ' The parent toolbar action is stored under a key prefixed with this
                        ' page's key. When it is empty, Page_Load returns here and skips the
                        ' storage calls at the end of the method.
                        strPrntAxn = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN")
                        If strPrntAxn = "" Then
                            Exit Sub
                        End If
                        ' The parent's action becomes the current operation tag, and the
                        ' page-keyed copy of the dataset is moved into the shared Dsflds session
                        ' slot before the task and toolbar action run.
                        FnChangeColValues("evOprtnTag", strPrntAxn, False)
                        GetEntColFrmStorage()
                        GetDsfldsFrmSession()
                        Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "Dsflds")
                        FnExecuteTask(False)
                        FnRetriveFromDs()
                        ToolTxt.Value = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN")
                        FnToolbarActions(ToolTxt.Value, True)
                        ' The toolbar action can change Session("Dsflds"), so dsFlds is read from
                        ' it again. The slot is then removed and the controls are refreshed a
                        ' second time to match.
                        dsFlds = CType(Session("Dsflds"), DataSet)
                        Session.Remove("Dsflds")
                        FnRetriveFromDs()
                    End If
                End If

                ' For any tag not starting with "V": a child page shows BtnParent and
                ' re-initialises its dataset from session variables, while a standalone page shows
                ' BtnClose and runs the cancel action when the toolbar value is "Z" or empty.
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                    If IsChildPage Then
                        BtnParent.Visible = True
                        FnInitDataset()
                        FnRetSessionVar()
                    Else
                        BtnClose.Visible = True
                        If ToolTxt.Value = "Z" Or ToolTxt.Value = "" Then ProcCancelAction()
                    End If
                    objRtn = FnPageInitFuncs()
                    ' As with the menu check, a result other than "-1" stops the load and shows a
                    ' message page keyed by the first letter of the operation tag.
                    If objRtn <> "-1" Then
                        Me.ViewState("IsFromPostBack") = "True"
                        FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                        Exit Sub
                    End If
                    FnRetriveFromDs()
                    ' Prefixes the current toolbar value and a fixed marker to the existing change
                    ' string; for example, ToolTxt "Z" with an old value "abc" gives "Z#P|Y:abc".
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#P|Y:" & HdnDynTlBrChange.Value
                    ' The task group set up during page init is remembered as the default, so it
                    ' can be returned to later.
                    Me.ViewState("DefaultOMTask") = Me.ViewState("OMTaskGroup")
                End If
            Else
                ' On postback the controls keep their own state, so only the saved caption and
                ' schema, the entity collection and the session dataset are restored.
                StrDetXmlSchema = Me.ViewState("StrDetXmlSchema")
                StrXmlCaption = Me.ViewState("StrXmlCaption")
                objOMan.ScrXmlCaption = StrXmlCaption
                objOMan.ScrXmlSchema = StrDetXmlSchema
                GetEntColFrmStorage()
                GetDsfldsFrmSession()
            End If

            ' Each path that reaches this point writes the entity collection and the dataset back
            ' out, so the next request starts from the state of this one.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Runs after every event handler, so the task script, the OM task group and the end-of-process
    ''' script reflect whatever the handlers changed.
    ''' </summary>
    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        Dim strScript, strPageId As String
        Try
            strPageId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not IsPostBack Then
                ' On a first load, the parent toolbar action and the CALLED marker for this page
                ' are removed here, after Page_Load has had its chance to use them, so they act
                ' only once.
                If Not Session(strPageId & "PrntTlBarAXN") Is Nothing Then Session.Remove(strPageId & "PrntTlBarAXN")
                If Not Session(strPageId & "CALLED") Is Nothing Then Session.Remove(strPageId & "CALLED")
            End If
            ' FnExecuteTask(True) runs only when no ExecuteTask script has been registered yet in
            ' this request, which avoids registering it twice.
            If Not IsStartupScriptRegistered("ExecuteTask") Then FnExecuteTask(True)
            If Me.ViewState("OMTaskGroup") <> Nothing Then ProcRegStartOMTask(Me.ViewState("OMTaskGroup"), False)
            strScript = "<script language=JavaScript>"
            ' The closing tag is built in two pieces, but the resulting script always calls
            ' fnOnProcessEnd in the browser once the page has loaded.
            strScript &= "fnOnProcessEnd();<"
            strScript &= "/script>"
            RegisterStartupScript("OnProcessEnd", strScript)
            ' A non-empty GetIt value that equals HDNQryVUAcronym triggers a lookup through
            ' FnGetIt, and the ACRONYM session value is cleared first.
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
    ''' A hidden button that the client-side toolbar clicks after it writes the chosen action code
    ''' into ToolTxt; the code is trimmed before it is dispatched.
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

    Private Sub btnGHUHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
        Try
            ' An error flag of "1" resets both the current and the previous toolbar values to "Z"
            ' and returns to the earlier toolbar state instead of performing the GHU action.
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
            ' When an acronym is waiting in session, it is put into txtGetIt and a script clicks
            ' btnGetIt in the browser, which causes another postback handled by
            ' btnGetIt_ServerClick.
            If Session("ACRONYM") <> Nothing Then
                txtGetIt.Value = Session("ACRONYM")
                Session("ACRONYM") = Nothing
                Dim strScript As String = "<script language=javascript>document.getElementById('btnGetIt').click();</script>"
                RegisterStartupScript("getAcronym", strScript)
            Else
                ' Otherwise the page moves up and records BtnParent, so the Page_Load of the page
                ' that comes next replays the parent toolbar action.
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

        ''' <summary>
        ''' Builds a new DETAIL dataset of five tables. Each table gets one empty row before its
        ''' columns are added; the existing row still gains every column, and its values start as
        ''' DBNull.
        ''' </summary>
        Public Function FnInitDataset()
            Try
                Dim objdt As Data.DataTable
                Dim objdr As Data.DataRow
                Dim objdc As Data.DataColumnCollection
                dsFlds = New Data.DataSet
                dsFlds.DataSetName = "DETAIL"

                ' The control table holds the grid state (XML, totals, deleted rows and Int32
                ' record count) and the Double debit and credit amounts, next to a few hidden ids.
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

                dsFlds.Tables.Add("INT_tMiscTxnHdr")
                objdr = dsFlds.Tables("INT_tMiscTxnHdr").NewRow
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(objdr)
                objdc = dsFlds.Tables("INT_tMiscTxnHdr").Columns
                With objdc
                    .Add("FASTxnID", Type.GetType("System.String"))
                    .Add("IsRvrsl", Type.GetType("System.String"))
                    .Add("BusnDt", Type.GetType("System.String"))
                    .Add("InsGrpID", Type.GetType("System.String"))
                    .Add("TTNDAcctlsas", Type.GetType("System.String"))
                    .Add("cashamt", Type.GetType("System.String"))
                    .Add("preadvpay", Type.GetType("System.String"))
                    .Add("EMICHG", Type.GetType("System.String"))
                End With

                ' Holds the single entry line. Each D-prefixed id column is filled from the DTXT
                ' control with the matching name, and the other id column from its TXT control.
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
                    .Add("EMICHG", Type.GetType("System.String"))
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
                ' The bare Throw passes the exception up unchanged and keeps its original stack
                ' trace; every Fn routine in this class follows this pattern.
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Copies every bound control into row 0 of each table, first adding a row to any table
        ''' that has none, so that FnRetriveFromDs can later restore the same values.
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
                    ' The grid's XML, totals, deleted rows and record count are stored as they
                    ' are, and FnRetriveFromDs gives them back to the grid unchanged.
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
                    ' The checkbox state is turned into a value through FnRtnBlnValue, and
                    ' FnSetBlnValue performs the reverse step when reading back.
                    .Item("IsRvrsl") = FnRtnBlnValue(CHKIsRvrsl)
                    .Item("BusnDt") = LBLBusnDt.Text
                    .Item("InsGrpID") = HDNInsGrpID.Value
                    ' The header and the detail row both receive the same TTNDAcctlsas text; when
                    ' reading back, the control is set from the detail row.
                    .Item("TTNDAcctlsas") = TTNDAcctlsas.Text
                    ' The numeric cash amount is stored in a String column, and FnRetriveFromDs
                    ' reads it back through FnChkDBNull with the "Double" type.
                    .Item("cashamt") = TTNCashAmt.NumericValue
                    .Item("preadvpay") = CBOPreAdvpay.SelectedItem.Value
                    .Item("EMICHG") = CBOEMI.SelectedItem.Value
                End With

                'INT_tMiscTxnDet
                If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                    objdr = dsFlds.Tables("INT_tMiscTxnDet").NewRow
                    dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(objdr)
                End If
                objInt_tMiscTxnDet = dsFlds.Tables("INT_tMiscTxnDet").Rows(0)
                With objInt_tMiscTxnDet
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
                    ' The narration is encoded before it is stored, and FnRetriveFromDs decodes it
                    ' when it fills MULNarration again.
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
                ' No control feeds TBLOMTASK. Once a row is sure to exist, the table is handed to
                ' ProcClearOMTaskDS.
                ProcClearOMTaskDS(dsFlds)
            Catch
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Fills the status bar from the entity columns, then sets every bound control from row 0
        ''' of each table, adding an empty row first where a table has none.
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
                    ' The record count is read with the "Int32" type to match its column, and the
                    ' two amounts are read as "Double".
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
                    TTNCashAmt.Text = FnChkDBNull(.Item("cashamt"), "Double")
                    ' ClearSelection is needed before marking the stored item, because an ASP.NET
                    ' drop-down list raises an error when more than one item is selected.
                    CBOPreAdvpay.ClearSelection()
                    ' FindByValue looks only within the list items, so the stored value must be
                    ' one of the entries loaded when the combos were filled.
                    CBOPreAdvpay.Items.FindByValue(FnChkDBNull(.Item("preadvpay"), "String")).Selected = True
                    CBOEMI.ClearSelection()
                    CBOEMI.Items.FindByValue(FnChkDBNull(.Item("EMICHG"), "String")).Selected = True
                End With

                If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                    objdr = dsFlds.Tables("INT_tMiscTxnDet").NewRow
                    dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(objdr)
                End If
                objInt_tMiscTxnDet = dsFlds.Tables("INT_tMiscTxnDet").Rows(0)
                With objInt_tMiscTxnDet
                    CBOTxnType.ClearSelection()
                    ' The same clear-then-select order applies to the transaction type and
                    ' currency combos.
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

                If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                    objdr = dsFlds.Tables("TBLOMTASK").NewRow
                    dsFlds.Tables("TBLOMTASK").Rows.Add(objdr)
                End If
                ' After making sure TBLOMTASK has a row, the dataset is passed to FnGetOMTaskGroup
                ' to read the OM task group.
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
        ''' Resets the non-key entry controls and hidden values. It leaves alone the key fields
        ''' (TXTFASTxnID, HDNIBTNo), the currency, value date, branch, business date and HDNOprBrID.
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
                TTNCashAmt.Text = ""
                CBOPreAdvpay.ClearSelection()
                CBOEMI.ClearSelection()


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
        ''' Clears only the two key values, the IBT number and the transaction id, which FnClearCtls
        ''' does not touch.
        ''' </summary>
        Public Function FnClearKeyCtls()
            Try
                HDNIBTNo.Value = ""

                TXTFASTxnID.Text = ""

            Catch
                Throw
            End Try
        End Function

        Public Function FnFocusToFirstCtl()
            Try

                ' The child and standalone branches do the same thing: they focus CBOTxnType, and
                ' only when it is enabled.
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
        ''' Enables or disables the editable entry controls together. The add-to-grid button is an
        ''' HTML control, so its Disabled property takes the inverted flag.
        ''' </summary>
        Public Function FnEnableCtls(ByVal Enabled As Boolean)
            Try

                CHKIsRvrsl.Enabled = Enabled
                GRDTranDet.Enabled = Enabled
                btnAddToGRDTranDet.Disabled = Not Enabled
                CBOTxnType.Enabled = Enabled
                CBOEMI.Enabled = Enabled
                CBOPreAdvpay.Enabled = Enabled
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

        Public Function FnEnableParentFrmBtnCtls(ByVal Enabled As Boolean)
            Try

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
        ''' Covers only the key fields, the transaction id and the business date label, which
        ''' FnEnableCtls leaves as they are.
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
        ''' Switches the lookup icon of the transaction id: it sets Disabled, then replaces the
        ''' class attribute with "find" or "finddisabled" to match.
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
        ''' Does the same for the branch, product, account and GL head lookup icons, so that the
        ''' icons always follow the state of their text boxes.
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
