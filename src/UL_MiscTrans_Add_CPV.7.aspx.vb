' Moves the values of a miscellaneous-transaction entry form between its page controls and a
' five-table DataSet held in dsFlds, and switches groups of those controls on, off or blank.
' FnInitDataset builds the DataSet schema with one row per table. FnAssignToDataset copies control
' values into row 0 of each table, and FnRetriveFromDs copies them back, so the two must agree on
' column names, value types and the narration encoding. The clear and enable methods split the
' form into key controls, detail controls and lookup buttons, so each group can be handled on its
' own. Every method rethrows any exception it catches to its caller.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports OM_FAS
Imports WELNONO
Imports TTDateWeb
Imports System.Data
Imports System.Data.SqlClient
Imports DAL_FAS
Imports WELNONOFRW
Imports System.Web.Script.Serialization

Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_CPV
    Inherits System.Web.UI.Page

#Region "User_Functions"
    ''' <summary>
    ''' Builds the schema that FnAssignToDataset, FnRetriveFromDs and FnGetOrSetAddDet index by
    ''' table and column name, so it has to run before any of them. Each of the five tables gets
    ''' exactly one row, and the other methods always read and write row 0.
    ''' </summary>
    Public Function FnInitDataset()
        Try
            Dim dr As DataRow
            Dim drColNames As DataColumnCollection
            Dim dt As Type
            ' Assigning a new DataSet discards whatever dsFlds held before, so calling this again
            ' wipes all captured form values.
            dsFlds = New DataSet
            dsFlds.DataSetName = "DETAIL"
            dsFlds.Tables.Add("TBLCONTROL")
            ' The row is added before the columns exist. Columns added afterwards give this
            ' existing row their default value, DBNull, which is why every read in FnRetriveFromDs
            ' passes through FnChkDBNull.
            dr = dsFlds.Tables("TBLCONTROL").NewRow()
            dsFlds.Tables("TBLCONTROL").Rows.Add(dr)
            drColNames = dsFlds.Tables("TBLCONTROL").Columns
            With drColNames
                .Add("IBTNo", System.Type.GetType("System.String"))
                .Add("TranDet_GrdXml", System.Type.GetType("System.String"))
                .Add("TranDet_TotXml", System.Type.GetType("System.String"))
                .Add("TranDet_DelRows", System.Type.GetType("System.String"))
                ' Typed Int32 and Double here, unlike the other columns; FnRetriveFromDs passes
                ' the matching type names "Int32" and "Double" to FnChkDBNull when it reads them
                ' back.
                .Add("TranDet_GridRecCnt", System.Type.GetType("System.Int32"))
                .Add("DrAmt", System.Type.GetType("System.Double"))
                .Add("CrAmt", System.Type.GetType("System.Double"))
                .Add("OprBrID", System.Type.GetType("System.String"))
                .Add("BOID", System.Type.GetType("System.String"))
            End With
            ' INT_tMiscTxnHdr has a TTNDAcctlsas column, but FnAssignToDataset only writes
            ' TTNDAcctlsas into INT_tMiscTxnDet.
            dsFlds.Tables.Add("INT_tMiscTxnHdr")
            dr = dsFlds.Tables("INT_tMiscTxnHdr").NewRow()
            dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(dr)
            drColNames = dsFlds.Tables("INT_tMiscTxnHdr").Columns
            With drColNames
                .Add("FASTxnID", System.Type.GetType("System.String"))
                .Add("IsRvrsl", System.Type.GetType("System.String"))
                .Add("BusnDt", System.Type.GetType("System.String"))
                .Add("InsGrpID", System.Type.GetType("System.String"))
                .Add("TTNDAcctlsas", System.Type.GetType("System.String"))
                .Add("cashamt", System.Type.GetType("System.String"))
            End With

            dsFlds.Tables.Add("INT_tMiscTxnDet")
            dr = dsFlds.Tables("INT_tMiscTxnDet").NewRow()
            dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(dr)
            drColNames = dsFlds.Tables("INT_tMiscTxnDet").Columns
            With drColNames
                .Add("TxnType", System.Type.GetType("System.String"))
                .Add("TxnCyID", System.Type.GetType("System.String"))
                .Add("ValueDt", System.Type.GetType("System.String"))
                .Add("DBrID", System.Type.GetType("System.String"))
                .Add("BrID", System.Type.GetType("System.String"))
                .Add("DPrdID", System.Type.GetType("System.String"))
                .Add("PrdID", System.Type.GetType("System.String"))
                .Add("DGlHeadID", System.Type.GetType("System.String"))
                .Add("GlHeadID", System.Type.GetType("System.String"))
                .Add("DAcctID", System.Type.GetType("System.String"))
                .Add("AcctID", System.Type.GetType("System.String"))
                .Add("Narration", System.Type.GetType("System.String"))
                .Add("TxnInsGrpSlNo", System.Type.GetType("System.String"))
                .Add("TxnIDHdr", System.Type.GetType("System.String"))
                .Add("OptnType", System.Type.GetType("System.String"))
                .Add("OptnTypeID", System.Type.GetType("System.String"))
                .Add("OptnID", System.Type.GetType("System.String"))
                .Add("TTNDAcctlsas", System.Type.GetType("System.String"))
            End With
            ' TBLCONTROLDEF carries page-level hidden values such as the record key and URL,
            ' rather than transaction fields.
            dsFlds.Tables.Add("TBLCONTROLDEF")
            dr = dsFlds.Tables("TBLCONTROLDEF").NewRow()
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dr)
            drColNames = dsFlds.Tables("TBLCONTROLDEF").Columns
            With drColNames
                .Add("HDU_PK_ID", System.Type.GetType("System.String"))
                .Add("URL", System.Type.GetType("System.String"))
                .Add("DynTlBrChange", System.Type.GetType("System.String"))
                .Add("DisableAll", System.Type.GetType("System.String"))
            End With
            ' TBLOMTASK columns describe per-control states (enable, visible, read-only, row hide,
            ' clear, focus). This file fills none of them; only ProcClearOMTaskDS and
            ' FnGetOMTaskGroup receive the table.
            dsFlds.Tables.Add("TBLOMTASK")
            dr = dsFlds.Tables("TBLOMTASK").NewRow()
            dsFlds.Tables("TBLOMTASK").Rows.Add(dr)
            drColNames = dsFlds.Tables("TBLOMTASK").Columns
            With drColNames
                .Add("CTLID", System.Type.GetType("System.String"))
                .Add("ENABLE", System.Type.GetType("System.String"))
                .Add("VISIBLE", System.Type.GetType("System.String"))
                .Add("READONLY", System.Type.GetType("System.String"))
                .Add("ROWHIDE", System.Type.GetType("System.String"))
                .Add("CLEARCTL", System.Type.GetType("System.String"))
                .Add("FOCUSTOCTRL", System.Type.GetType("System.String"))
            End With
        Catch ex As Exception
            ' A bare Throw rethrows the caught exception with its original stack trace, so each
            ' Try block here only passes failures up unchanged.
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Captures the current control values into row 0 of each table, ready to be stored or sent on.
    ''' Every table block first ensures a row exists, so the method also works on a dataset whose
    ''' rows were removed after FnInitDataset.
    ''' </summary>
    Public Function FnAssignToDataset()
        Try
            Dim dr As DataRow
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                dr = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(dr)
            End If
            dr = dsFlds.Tables("TBLCONTROL").Rows(0)
            dr("IBTNo") = HDNIBTNo.Value
            ' The grid's state is flattened into XML strings, a deleted-rows string and a record
            ' count, so the grid can be rebuilt later from four cells by FnRetriveFromDs.
            dr("TranDet_GrdXml") = GRDTranDet.GetGridXml
            dr("TranDet_TotXml") = GRDTranDet.GetTotXml
            dr("TranDet_DelRows") = GRDTranDet.GetDelRows
            dr("TranDet_GridRecCnt") = GRDTranDet.GetRecCnt
            ' NumericValue goes into a Double column. The reverse path in FnRetriveFromDs writes
            ' the stored number into the control's Text instead.
            dr("DrAmt") = TTNDrAmt.NumericValue
            dr("CrAmt") = TTNCrAmt.NumericValue
            dr("OprBrID") = HDNOprBrID.Value
            dr("BOID") = HDNBOID.Value
            dr = Nothing
            If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then
                dr = dsFlds.Tables("INT_tMiscTxnHdr").NewRow()
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(dr)
            End If
            dr = dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)
            dr("FASTxnID") = TXTFASTxnID.Text
            ' The checkbox is stored as a string through FnRtnBlnValue and restored with
            ' FnSetBlnValue, so those two helpers must agree on the text form.
            dr("IsRvrsl") = FnRtnBlnValue(CHKIsRvrsl)
            dr("BusnDt") = LBLBusnDt.Text
            dr("InsGrpID") = HDNInsGrpID.Value
            ' cashamt is declared as a String column, yet it receives NumericValue here and is
            ' read back with the "Double" type name in FnRetriveFromDs.
            dr("cashamt") = TTNCashAmt.NumericValue
            dr = Nothing
            If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                dr = dsFlds.Tables("INT_tMiscTxnDet").NewRow()
                dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(dr)
            End If
            dr = dsFlds.Tables("INT_tMiscTxnDet").Rows(0)
            ' SelectedItem must not be Nothing, so both drop-down lists need a selection before
            ' this method runs.
            dr("TxnType") = CBOTxnType.SelectedItem.Value
            dr("TxnCyID") = CBOTxnCyID.SelectedItem.Value
            dr("ValueDt") = TTDValueDt.Text
            dr("DBrID") = DTXTBrID.Text
            dr("BrID") = TXTBrID.Text
            dr("DPrdID") = DTXTPrdID.Text
            dr("PrdID") = TXTPrdID.Text
            dr("DGlHeadID") = DTXTGlHeadID.Text
            dr("GlHeadID") = TXTGlHeadID.Text
            dr("DAcctID") = DTXTAcctID.Text
            dr("AcctID") = TXTAcctID.Text
            ' The narration is stored encoded. FnRetriveFromDs and FnClearCtls pass through
            ' objEncoder.Decode, so text written here round-trips only if Encode and Decode are
            ' inverses.
            dr("Narration") = objEncoder.Encode(MULNarration.Text)
            dr("TxnInsGrpSlNo") = HDNTxnInsGrpSlNo.Value
            dr("TxnIDHdr") = HDNTxnIDHdr.Value
            dr("OptnType") = HDNOptnType.Value
            dr("OptnTypeID") = HDNOptnTypeID.Value
            dr("OptnID") = HDNOptnID.Value
            dr("TTNDAcctlsas") = TTNDAcctlsas.Text
            dr = Nothing
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                dr = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dr)
            End If
            dr = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
            dr("HDU_PK_ID") = HDN_HDU_PK_ID.Value
            dr("URL") = HDN_URL.Value
            dr("DynTlBrChange") = HdnDynTlBrChange.Value
            dr("DisableAll") = HDNDisableAll.Value
            dr = Nothing
            ' For TBLOMTASK only the row is guaranteed here. The table's contents are then handled
            ' by ProcClearOMTaskDS, which receives the whole dataset.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                dr = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(dr)
            End If
            ProcClearOMTaskDS(dsFlds)
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Restores the form from row 0 of each table, reversing FnAssignToDataset field by field.
    ''' Status labels come first, then each table's controls, and finally the task group is applied
    ''' through FnGetOMTaskGroup.
    ''' </summary>
    Public Function FnRetriveFromDs()
        Try
            ' These four status spans are filled through FnRtnColValue by name, separately from
            ' the table rows read below.
            sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")
            Dim drTBLCONTROL As DataRow
            Dim drTBLCONTROLDEF As DataRow
            Dim drTBLOMTASK As DataRow
            Dim drINT_tMiscTxnHdr As DataRow
            Dim drINT_tMiscTxnDet As DataRow

            ' If a table has no rows, a fresh all-DBNull row is added. The controls then receive
            ' whatever FnChkDBNull returns for DBNull, instead of Rows(0) failing.
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                drTBLCONTROL = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(drTBLCONTROL)
            End If
            drTBLCONTROL = dsFlds.Tables("TBLCONTROL").Rows(0)
            HDNIBTNo.Value = FnChkDBNull(drTBLCONTROL("IBTNo"), "String")
            ' Assigning the grid's four properties in this order mirrors how FnAssignToDataset
            ' read them, so the grid gets back its rows, totals, deleted rows and count.
            GRDTranDet.GetGridXml = FnChkDBNull(drTBLCONTROL("TranDet_GrdXml"), "String")
            GRDTranDet.GetTotXml = FnChkDBNull(drTBLCONTROL("TranDet_TotXml"), "String")
            GRDTranDet.GetDelRows = FnChkDBNull(drTBLCONTROL("TranDet_DelRows"), "String")
            GRDTranDet.GetRecCnt = FnChkDBNull(drTBLCONTROL("TranDet_GridRecCnt"), "Int32")
            TTNDrAmt.Text = FnChkDBNull(drTBLCONTROL("DrAmt"), "Double")
            TTNCrAmt.Text = FnChkDBNull(drTBLCONTROL("CrAmt"), "Double")
            HDNOprBrID.Value = FnChkDBNull(drTBLCONTROL("OprBrID"), "String")
            HDNBOID.Value = FnChkDBNull(drTBLCONTROL("BOID"), "String")
            drTBLCONTROL = Nothing
            If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then
                drINT_tMiscTxnHdr = dsFlds.Tables("INT_tMiscTxnHdr").NewRow()
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(drINT_tMiscTxnHdr)
            End If
            drINT_tMiscTxnHdr = dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)
            TXTFASTxnID.Text = FnChkDBNull(drINT_tMiscTxnHdr("FASTxnID"), "String")
            ' FnSetBlnValue is the inverse of FnRtnBlnValue used when saving, and turns the stored
            ' string back into the checkbox state.
            FnSetBlnValue(CHKIsRvrsl, FnChkDBNull(drINT_tMiscTxnHdr("IsRvrsl"), "String"))
            LBLBusnDt.Text = FnChkDBNull(drINT_tMiscTxnHdr("BusnDt"), "String")
            HDNInsGrpID.Value = FnChkDBNull(drINT_tMiscTxnHdr("InsGrpID"), "String")
            TTNCashAmt.Text = FnChkDBNull(drINT_tMiscTxnHdr("cashamt"), "Double")
            drINT_tMiscTxnHdr = Nothing
            If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                drINT_tMiscTxnDet = dsFlds.Tables("INT_tMiscTxnDet").NewRow()
                dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(drINT_tMiscTxnDet)
            End If
            drINT_tMiscTxnDet = dsFlds.Tables("INT_tMiscTxnDet").Rows(0)
            ' ClearSelection runs first so the drop-down ends with exactly one selected item. The
            ' stored value must match an item's Value; FindByValue otherwise returns Nothing, and
            ' setting Selected on it throws.
            CBOTxnType.ClearSelection()
            CBOTxnType.Items.FindByValue(FnChkDBNull(drINT_tMiscTxnDet("TxnType"), "String")).Selected = True
            ' The same rule applies to the currency list: the saved TxnCyID has to be one of its
            ' item values.
            CBOTxnCyID.ClearSelection()
            CBOTxnCyID.Items.FindByValue(FnChkDBNull(drINT_tMiscTxnDet("TxnCyID"), "String")).Selected = True
            TTDValueDt.Text = FnChkDBNull(drINT_tMiscTxnDet("ValueDt"), "String")
            DTXTBrID.Text = FnChkDBNull(drINT_tMiscTxnDet("DBrID"), "String")
            TXTBrID.Text = FnChkDBNull(drINT_tMiscTxnDet("BrID"), "String")
            DTXTPrdID.Text = FnChkDBNull(drINT_tMiscTxnDet("DPrdID"), "String")
            TXTPrdID.Text = FnChkDBNull(drINT_tMiscTxnDet("PrdID"), "String")
            DTXTGlHeadID.Text = FnChkDBNull(drINT_tMiscTxnDet("DGlHeadID"), "String")
            TXTGlHeadID.Text = FnChkDBNull(drINT_tMiscTxnDet("GlHeadID"), "String")
            DTXTAcctID.Text = FnChkDBNull(drINT_tMiscTxnDet("DAcctID"), "String")
            TXTAcctID.Text = FnChkDBNull(drINT_tMiscTxnDet("AcctID"), "String")
            ' Decoding reverses the Encode applied in FnAssignToDataset, so the box shows the
            ' original narration text.
            MULNarration.Text = objEncoder.Decode(FnChkDBNull(drINT_tMiscTxnDet("Narration"), "String"))
            HDNTxnInsGrpSlNo.Value = FnChkDBNull(drINT_tMiscTxnDet("TxnInsGrpSlNo"), "String")
            HDNTxnIDHdr.Value = FnChkDBNull(drINT_tMiscTxnDet("TxnIDHdr"), "String")
            HDNOptnType.Value = FnChkDBNull(drINT_tMiscTxnDet("OptnType"), "String")
            HDNOptnTypeID.Value = FnChkDBNull(drINT_tMiscTxnDet("OptnTypeID"), "String")
            HDNOptnID.Value = FnChkDBNull(drINT_tMiscTxnDet("OptnID"), "String")
            TTNDAcctlsas.Text = FnChkDBNull(drINT_tMiscTxnDet("TTNDAcctlsas"), "String")
            drINT_tMiscTxnDet = Nothing
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                drTBLCONTROLDEF = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drTBLCONTROLDEF)
            End If
            drTBLCONTROLDEF = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
            HDN_HDU_PK_ID.Value = FnChkDBNull(drTBLCONTROLDEF("HDU_PK_ID"), "String")
            HDN_URL.Value = FnChkDBNull(drTBLCONTROLDEF("URL"), "String")
            HdnDynTlBrChange.Value = FnChkDBNull(drTBLCONTROLDEF("DynTlBrChange"), "String")
            HDNDisableAll.Value = FnChkDBNull(drTBLCONTROLDEF("DisableAll"), "String")
            drTBLCONTROLDEF = Nothing
            ' As in FnAssignToDataset, a row is ensured before FnGetOMTaskGroup receives the
            ' dataset.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                drTBLOMTASK = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(drTBLOMTASK)
            End If
            FnGetOMTaskGroup(dsFlds)
        Catch ex As Exception
            Throw
        End Try
    End Function
    Public Function FnClearParentFrmCtls()
        Try
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Blanks the detail controls while keeping the key fields, which FnClearKeyCtls clears
    ''' separately. The currency list, value date, branch fields, operating-branch hidden field and
    ''' business-date label are left as they are.
    ''' </summary>
    Public Function FnClearCtls()
        Try
            FnSetBlnValue(CHKIsRvrsl, False)
            ' ClearGrid empties the transaction grid, so the next FnAssignToDataset captures empty
            ' grid XML and a fresh count from it.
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
            ' The narration box is set through the decoder rather than directly, matching how
            ' FnRetriveFromDs fills it.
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
        Catch ex As Exception
            Throw
        End Try
    End Function
    Public Function FnClearParentFrmKeyCtls()
        Try
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Clears only the two key fields, the hidden IBTNo and the FASTxnID text, so a caller can
    ''' reset the key without touching the detail values.
    ''' </summary>
    Public Function FnClearKeyCtls()
        Try
            HDNIBTNo.Value = ""
            TXTFASTxnID.Text = ""
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Both branches focus CBOTxnType and only when it is enabled, so IsChildPage does not change
    ''' the result. A disabled list is skipped, and focus stays where it was.
    ''' </summary>
    Public Function FnFocusToFirstCtl()
        Try
            If IsChildPage Then
                If CBOTxnType.Enabled Then SetFocus("CBOTxnType")
            Else
                If CBOTxnType.Enabled Then SetFocus("CBOTxnType")
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
    Public Function FnEnableParentFrmCtls(ByVal Enabled As Boolean)
        Try
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Switches the editable detail controls together. The display counterparts of the lookup
    ''' fields (the DTXT boxes) and the key controls are not changed here.
    ''' </summary>
    Public Function FnEnableCtls(ByVal Enabled As Boolean)
        Try
            CHKIsRvrsl.Enabled = Enabled
            GRDTranDet.Enabled = Enabled
            ' btnAddToGRDTranDet exposes Disabled rather than Enabled, so the flag is inverted.
            ' For example, Enabled = True gives Disabled = False.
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
        Catch ex As Exception
            Throw
        End Try
    End Function
    Public Function FnEnableParentFrmBtnCtls(ByVal Enabled As Boolean)
        Try
        Catch ex As Exception
            Throw
        End Try
    End Function
    Public Function FnEnableBtnCtls(ByVal Enabled As Boolean)
        Try
        Catch ex As Exception
            Throw
        End Try
    End Function
    Public Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean)
        Try
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Switches the key inputs only. Their lookup button is handled separately by
    ''' FnEnableSubKeyCtls.
    ''' </summary>
    Public Function FnEnableKeyCtls(ByVal Enabled As Boolean)
        Try
            TXTFASTxnID.Enabled = Enabled
            LBLBusnDt.Enabled = Enabled
        Catch ex As Exception
            Throw
        End Try
    End Function
    Public Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean)
        Try
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Turns the FASTxnID lookup button on or off and sets its CSS class to match: "find" when
    ''' enabled, "finddisabled" when not.
    ''' </summary>
    Public Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
        Try
            TTFTXTFASTxnID.Disabled = Not (Enabled)
            ' Removing the class first means only the single class value added just below remains
            ' on the element.
            TTFTXTFASTxnID.Attributes.Remove("Class")
            If Enabled Then
                TTFTXTFASTxnID.Attributes.Add("Class", "find")
            Else
                TTFTXTFASTxnID.Attributes.Add("Class", "finddisabled")
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
    Public Function FnEnableParentFrmSubCtls(ByVal Enabled As Boolean)
        Try
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Does the same for the branch, product, account and GL-head lookup buttons. Each gets the
    ''' Disabled flag and the matching CSS class, so the styling never disagrees with the state.
    ''' </summary>
    Public Function FnEnableSubCtls(ByVal Enabled As Boolean)
        Try
            TTFTXTBrID.Disabled = Not (Enabled)
            TTFTXTPrdID.Disabled = Not (Enabled)
            TTFTXTAcctID.Disabled = Not (Enabled)
            TTFTXTGlHeadID.Disabled = Not (Enabled)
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

        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Copies one cell from row 0 of the named table into the Hdnxml hidden field, using CtlName as
    ''' the column name. When SetXml is False nothing happens, and a missing table or column makes
    ''' the lookup throw.
    ''' </summary>
    Public Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
        Try
            If SetXml Then
                Hdnxml.Value = dsFlds.Tables(TableName).Rows(0)(CtlName)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

#End Region

End Class
End Namespace
