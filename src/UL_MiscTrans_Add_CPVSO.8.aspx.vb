' Code-behind for an ASP.NET page that enters a miscellaneous transaction: the form's state moves
' between the page controls and an in-memory DataSet held in the shared field dsFlds.
' FnInitDataset must run first; it builds five tables with one blank row each. FnAssignToDataset
' then copies control values into row 0 of each table before a save, and FnRetriveFromDs copies
' the same columns back into the controls, so the column names in all three methods must stay in
' step. The remaining methods reset or enable groups of controls, and every Catch block rethrows
' unchanged.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TTDataAccess
Imports System.Web
Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_CPVSO
    Inherits System.Web.UI.Page

#Region "Function FnInitDataset()"

    ''' <summary>
    ''' Replaces dsFlds with a fresh DataSet named "DETAIL" holding TBLCONTROL, INT_tMiscTxnHdr,
    ''' INT_tMiscTxnDet, TBLCONTROLDEF and TBLOMTASK, each with exactly one row. The assign and
    ''' retrieve methods look up these table and column names by string, so renaming a column here
    ''' without renaming it there fails at run time.
    ''' </summary>
    Function FnInitDataset()
        Try
            '############START CODE TO CREATE EMPTY DATASET##############
            Dim nRow As DataRow
            Dim dCol As DataColumnCollection
            ' Assigning a new DataSet drops whatever dsFlds held before, so calling this after
            ' values were assigned loses them.
            dsFlds = New DataSet
            dsFlds.DataSetName = "DETAIL"
            dsFlds.Tables.Add("TBLCONTROL")
            ' The blank row is added before any columns exist. Columns added afterwards give that
            ' row DBNull in each new column, which is why the retrieve method passes every value
            ' through FnChkDBNull.
            nRow = dsFlds.Tables("TBLCONTROL").NewRow
            dsFlds.Tables("TBLCONTROL").Rows.Add(nRow)
            dCol = dsFlds.Tables("TBLCONTROL").Columns
            With dCol
                .Add("IBTNo", Type.GetType("System.String"))
                .Add("TranDet_GrdXml", Type.GetType("System.String"))
                .Add("TranDet_TotXml", Type.GetType("System.String"))
                .Add("TranDet_DelRows", Type.GetType("System.String"))
                ' Only these three columns are typed non-string. The grid record count is Int32
                ' and the debit and credit amounts are Double, so values stored into them must
                ' convert to those types or the assignment throws.
                .Add("TranDet_GridRecCnt", Type.GetType("System.Int32"))
                .Add("DrAmt", Type.GetType("System.Double"))
                .Add("CrAmt", Type.GetType("System.Double"))
                .Add("OprBrID", Type.GetType("System.String"))
                .Add("BOID", Type.GetType("System.String"))
            End With

            dsFlds.Tables.Add("INT_tMiscTxnHdr")
            nRow = dsFlds.Tables("INT_tMiscTxnHdr").NewRow
            dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(nRow)
            dCol = dsFlds.Tables("INT_tMiscTxnHdr").Columns
            With dCol
                .Add("FASTxnID", Type.GetType("System.String"))
                .Add("IsRvrsl", Type.GetType("System.String"))
                .Add("BusnDt", Type.GetType("System.String"))
                .Add("InsGrpID", Type.GetType("System.String"))
                ' cashamt is a String column, unlike DrAmt and CrAmt, so the numeric value stored
                ' into it is converted to text by the DataSet.
                .Add("cashamt", Type.GetType("System.String"))
            End With

            dsFlds.Tables.Add("INT_tMiscTxnDet")
            nRow = dsFlds.Tables("INT_tMiscTxnDet").NewRow
            dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(nRow)
            dCol = dsFlds.Tables("INT_tMiscTxnDet").Columns
            With dCol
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

            dsFlds.Tables.Add("TBLCONTROLDEF")
            nRow = dsFlds.Tables("TBLCONTROLDEF").NewRow
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(nRow)
            dCol = dsFlds.Tables("TBLCONTROLDEF").Columns

            With dCol
                .Add("HDU_PK_ID", Type.GetType("System.String"))
                .Add("URL", Type.GetType("System.String"))
                .Add("DynTlBrChange", Type.GetType("System.String"))
                .Add("DisableAll", Type.GetType("System.String"))
            End With
            ' TBLOMTASK has one column per control setting (id, enable, visible, read-only, row
            ' hide, clear, focus) but is created here with only a single blank row.
            dsFlds.Tables.Add("TBLOMTASK")
            nRow = dsFlds.Tables("TBLOMTASK").NewRow
            dsFlds.Tables("TBLOMTASK").Rows.Add(nRow)
            dCol = dsFlds.Tables("TBLOMTASK").Columns

            With dCol
                .Add("CTLID", Type.GetType("System.String"))
                .Add("ENABLE", Type.GetType("System.String"))
                .Add("VISIBLE", Type.GetType("System.String"))
                .Add("READONLY", Type.GetType("System.String"))
                .Add("ROWHIDE", Type.GetType("System.String"))
                .Add("CLEARCTL", Type.GetType("System.String"))
                .Add("FOCUSTOCTRL", Type.GetType("System.String"))
            End With
            '############END CODE TO CREATE EMPTY DATASET##############
        Catch ex As Exception
            ' A bare Throw rethrows the same exception with its original stack trace, so this Try
            ' block adds no handling of its own; the same holds for each method below.
            Throw
        End Try
    End Function

#End Region

#Region "Function FnAssignToDataSet(byVal GridValue as string,Byval objXMLdom,CreateNode)"
    'This function will be called before saving to database,
    'This function will be used to make the dataset for saving onto database.
    'This function will assign the current values of user controls to create dataset
    Function FnAssignToDataset()
        ' Each table gets the same pattern: make sure a row exists, take Rows(0), then overwrite
        ' its columns from the controls. Only the first row of each table is ever written. This
        ' requires dsFlds to already contain all five tables, as FnInitDataset builds them; a
        ' missing table makes Tables(name) return Nothing and the next line throws.
        Try

            Dim nrow As DataRow
            Dim drTBLCONTROL As DataRow
            Dim drINT_tMiscTxnHdr As DataRow
            Dim drINT_tMiscTxnDet As DataRow
            Dim drTBLCONTROLDEF As DataRow
            Dim drEnableDisable As DataRow

            'TBLCONTROL
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                ' This guard makes Rows(0) valid even if the table was emptied after
                ' FnInitDataset, avoiding an index error on the next access.
                nrow = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(nrow)
            End If
            'Handle when dr has to be retried from dataset
            drTBLCONTROL = dsFlds.Tables("TBLCONTROL").Rows(0)
            drTBLCONTROL("IBTNo") = HDNIBTNo.Value
            ' The grid's state is saved as four separate pieces: row XML, totals XML, deleted rows
            ' and record count. FnRetriveFromDs writes these same four properties back, so the
            ' grid can be rebuilt from the DataSet alone.
            drTBLCONTROL("TranDet_GrdXml") = GRDTranDet.GetGridXml
            drTBLCONTROL("TranDet_TotXml") = GRDTranDet.GetTotXml
            drTBLCONTROL("TranDet_DelRows") = GRDTranDet.GetDelRows
            drTBLCONTROL("TranDet_GridRecCnt") = GRDTranDet.GetRecCnt
            drTBLCONTROL("DrAmt") = TTNDrAmt.NumericValue
            drTBLCONTROL("CrAmt") = TTNCrAmt.NumericValue
            drTBLCONTROL("OprBrID") = HDNOprBrID.Value
            drTBLCONTROL("BOID") = HDNBOID.Value
            ' Setting the local to Nothing only drops this variable's reference; the row and the
            ' values just written stay in the table.
            drTBLCONTROL = Nothing
            'INT_tMiscTxnHdr
            If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then
                nrow = dsFlds.Tables("INT_tMiscTxnHdr").NewRow
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(nrow)
            End If
            'Handle when dr has to be retried from dataset
            drINT_tMiscTxnHdr = dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)
            drINT_tMiscTxnHdr("FASTxnID") = TXTFASTxnID.Text
            ' The checkbox goes through FnRtnBlnValue here and comes back through FnSetBlnValue in
            ' FnRetriveFromDs, so the stored IsRvrsl form is whatever those two helpers agree on.
            drINT_tMiscTxnHdr("IsRvrsl") = FnRtnBlnValue(CHKIsRvrsl)
            drINT_tMiscTxnHdr("BusnDt") = LBLBusnDt.Text
            drINT_tMiscTxnHdr("InsGrpID") = HDNInsGrpID.Value
            drINT_tMiscTxnHdr("cashamt") = TTNCashAmt.NumericValue
            drINT_tMiscTxnHdr = Nothing
            'INT_tMiscTxnDet
            If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                nrow = dsFlds.Tables("INT_tMiscTxnDet").NewRow
                dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(nrow)
            End If
            'Handle when dr has to be retried from dataset
            drINT_tMiscTxnDet = dsFlds.Tables("INT_tMiscTxnDet").Rows(0)
            ' If either dropdown has no selected item, SelectedItem is Nothing and this line
            ' throws a NullReferenceException, which the Catch rethrows.
            drINT_tMiscTxnDet("TxnType") = CBOTxnType.SelectedItem.Value
            drINT_tMiscTxnDet("TxnCyID") = CBOTxnCyID.SelectedItem.Value
            drINT_tMiscTxnDet("ValueDt") = TTDValueDt.Text
            ' Each lookup field is stored as a pair, the DTXT control in the D-prefixed column and
            ' the TXT control in the plain column, for branch, product, GL head and account.
            ' FnRetriveFromDs restores both halves of each pair.
            drINT_tMiscTxnDet("DBrID") = DTXTBrID.Text
            drINT_tMiscTxnDet("BrID") = TXTBrID.Text
            drINT_tMiscTxnDet("DPrdID") = DTXTPrdID.Text
            drINT_tMiscTxnDet("PrdID") = TXTPrdID.Text
            drINT_tMiscTxnDet("DGlHeadID") = DTXTGlHeadID.Text
            drINT_tMiscTxnDet("GlHeadID") = TXTGlHeadID.Text
            drINT_tMiscTxnDet("DAcctID") = DTXTAcctID.Text
            drINT_tMiscTxnDet("AcctID") = TXTAcctID.Text
            ' The narration is stored encoded through objEncoder and decoded with the same object
            ' on retrieval; changing one side without the other corrupts the text on a round trip.
            drINT_tMiscTxnDet("Narration") = objEncoder.Encode(MULNarration.Text)
            drINT_tMiscTxnDet("TxnInsGrpSlNo") = HDNTxnInsGrpSlNo.Value
            drINT_tMiscTxnDet("TxnIDHdr") = HDNTxnIDHdr.Value
            drINT_tMiscTxnDet("OptnType") = HDNOptnType.Value
            drINT_tMiscTxnDet("OptnTypeID") = HDNOptnTypeID.Value
            drINT_tMiscTxnDet("OptnID") = HDNOptnID.Value
            drINT_tMiscTxnDet("TTNDAcctlsas") = TTNDAcctlsas.Text
            drINT_tMiscTxnDet = Nothing
            'TBLCONTROLDEF
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                nrow = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(nrow)
            End If
            'Handle when dr has to be retried from dataset
            drTBLCONTROLDEF = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
            drTBLCONTROLDEF("HDU_PK_ID") = HDN_HDU_PK_ID.Value
            drTBLCONTROLDEF("URL") = HDN_URL.Value
            drTBLCONTROLDEF("DynTlBrChange") = HdnDynTlBrChange.Value
            drTBLCONTROLDEF("DisableAll") = HDNDisableAll.Value
            drTBLCONTROLDEF = Nothing
            'TBLOMTASK
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                nrow = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(nrow)
            End If
            ' TBLOMTASK gets no values from controls here. The row is only ensured to exist before
            ' the whole DataSet is handed to ProcClearOMTaskDS.
            ProcClearOMTaskDS(dsFlds)
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region


    ''' <summary>
    ''' Reverse of FnAssignToDataset: it reads row 0 of each table and writes the values into the
    ''' same controls, after adding a blank row to any empty table so Rows(0) exists. The status-bar
    ''' texts are filled first from FnRtnColValue, separately from the tables.
    ''' </summary>
    Function FnRetriveFromDs()
        Try
            sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")
            Dim NRow As DataRow
            Dim drTBLCONTROL As DataRow
            Dim drINT_tMiscTxnHdr As DataRow
            Dim drINT_tMiscTxnDet As DataRow
            Dim drTBLCONTROLDEF As DataRow
            Dim drEnableDisable As DataRow

            'TBLCONTROL
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                NRow = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(NRow)
            End If
            'Handle when dr has to be retried from dataset
            drTBLCONTROL = dsFlds.Tables("TBLCONTROL").Rows(0)
            ' Every column is read through FnChkDBNull with the column's type name. Columns never
            ' assigned still hold the DBNull values they got when FnInitDataset added them after
            ' the row.
            HDNIBTNo.Value = FnChkDBNull(drTBLCONTROL("IBTNo"), "String")
            GRDTranDet.GetGridXml = FnChkDBNull(drTBLCONTROL("TranDet_GrdXml"), "String")
            GRDTranDet.GetTotXml = FnChkDBNull(drTBLCONTROL("TranDet_TotXml"), "String")
            GRDTranDet.GetDelRows = FnChkDBNull(drTBLCONTROL("TranDet_DelRows"), "String")
            ' The grid's four properties are written back in the same order they were saved. They
            ' work as setters here and as getters in FnAssignToDataset.
            GRDTranDet.GetRecCnt = FnChkDBNull(drTBLCONTROL("TranDet_GridRecCnt"), "Int32")
            ' The amounts are saved from NumericValue but restored through Text, so the numeric
            ' controls parse their own text again on the next save.
            TTNDrAmt.Text = FnChkDBNull(drTBLCONTROL("DrAmt"), "Double")
            TTNCrAmt.Text = FnChkDBNull(drTBLCONTROL("CrAmt"), "Double")
            HDNOprBrID.Value = FnChkDBNull(drTBLCONTROL("OprBrID"), "String")
            HDNBOID.Value = FnChkDBNull(drTBLCONTROL("BOID"), "String")
            drTBLCONTROL = Nothing

            'INT_tMiscTxnHdr
            If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then
                NRow = dsFlds.Tables("INT_tMiscTxnHdr").NewRow
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(NRow)
            End If
            'Handle when dr has to be retried from dataset
            drINT_tMiscTxnHdr = dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)
            TXTFASTxnID.Text = FnChkDBNull(drINT_tMiscTxnHdr("FASTxnID"), "String")

            FnSetBlnValue(CHKIsRvrsl, FnChkDBNull(drINT_tMiscTxnHdr("IsRvrsl"), "String"))
            LBLBusnDt.Text = FnChkDBNull(drINT_tMiscTxnHdr("BusnDt"), "String")
            HDNInsGrpID.Value = FnChkDBNull(drINT_tMiscTxnHdr("InsGrpID"), "String")
            TTNCashAmt.Text = FnChkDBNull(drINT_tMiscTxnHdr("cashamt"), "Double")
            drINT_tMiscTxnHdr = Nothing

            'INT_tMiscTxnDet
            If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                NRow = dsFlds.Tables("INT_tMiscTxnDet").NewRow
                dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(NRow)
            End If
            'Handle when dr has to be retried from dataset
            drINT_tMiscTxnDet = dsFlds.Tables("INT_tMiscTxnDet").Rows(0)
            ' ClearSelection runs first so only one item ends up selected. If the stored value is
            ' not among the list's items, FindByValue returns Nothing and setting Selected throws.
            CBOTxnType.ClearSelection()
            CBOTxnType.Items.FindByValue(FnChkDBNull(drINT_tMiscTxnDet("TxnType"), "String")).Selected = True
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
            ' Decodes the narration that FnAssignToDataset stored through objEncoder.Encode, so
            ' the user sees plain text again.
            MULNarration.Text = objEncoder.Decode(FnChkDBNull(drINT_tMiscTxnDet("Narration"), "String"))
            HDNTxnInsGrpSlNo.Value = FnChkDBNull(drINT_tMiscTxnDet("TxnInsGrpSlNo"), "String")
            HDNTxnIDHdr.Value = FnChkDBNull(drINT_tMiscTxnDet("TxnIDHdr"), "String")
            HDNOptnType.Value = FnChkDBNull(drINT_tMiscTxnDet("OptnType"), "String")
            HDNOptnTypeID.Value = FnChkDBNull(drINT_tMiscTxnDet("OptnTypeID"), "String")
            HDNOptnID.Value = FnChkDBNull(drINT_tMiscTxnDet("OptnID"), "String")
            TTNDAcctlsas.Text = FnChkDBNull(drINT_tMiscTxnDet("TTNDAcctlsas"), "String")
            drINT_tMiscTxnDet = Nothing

            'TBLCONTROLDEF
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                NRow = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(NRow)
            End If
            'Handle when dr has to be retried from dataset
            drTBLCONTROLDEF = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
            HDN_HDU_PK_ID.Value = FnChkDBNull(drTBLCONTROLDEF("HDU_PK_ID"), "String")
            HDN_URL.Value = FnChkDBNull(drTBLCONTROLDEF("URL"), "String")
            HdnDynTlBrChange.Value = FnChkDBNull(drTBLCONTROLDEF("DynTlBrChange"), "String")
            HDNDisableAll.Value = FnChkDBNull(drTBLCONTROLDEF("DisableAll"), "String")
            drTBLCONTROLDEF = Nothing
            'TBLOMTASK
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                NRow = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(NRow)
            End If
            ' The TBLOMTASK row is ensured to exist, and then the whole DataSet is passed to
            ' FnGetOMTaskGroup.
            FnGetOMTaskGroup(dsFlds)
        Catch ex As Exception
            Throw
        End Try
    End Function
#Region "Function FnClearParentFrmCtls()"
    Function FnClearParentFrmCtls()
        Try
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Function FnClearCtls()"
    'This function clears following controls after saving perticular record
    '1. CheckBox, 2. Grid, 3. Labels, 4. DropDownLists, 5. Radio Buttons, 6. TextBox
    '7. NumericTextBox 8. CurrencyTextBox 9. DateTextBox 10. Multi Line Textbox 11. Find 12. Hidden Controls
    Function FnClearCtls()
        Try
            ' Resets the entry fields for the next record. The currency dropdown, value date,
            ' branch fields, business date, operating branch and the key fields are left as they
            ' are; the key fields are reset only by FnClearKeyCtls.
            FnSetBlnValue(CHKIsRvrsl, False)
            ' The grid is emptied through its own ClearGrid rather than by blanking its XML
            ' properties.
            GRDTranDet.ClearGrid()
            ' Only the selection is cleared, so the dropdown keeps its items and FnRetriveFromDs
            ' can still find values in it later.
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

        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Function FnClearParentFrmKeyCtls()"


    Function FnClearParentFrmKeyCtls()
        Try

        Catch Ex As Exception
            Throw
        End Try
    End Function

#End Region

#Region "Function FnClearKeyCtls()"
    ''' <summary>
    ''' Clears just the two key values, the hidden IBTNo and the FASTxnID text box, so it can be
    ''' called independently of FnClearCtls.
    ''' </summary>
    Function FnClearKeyCtls()
        Try
            HDNIBTNo.Value = ""
            TXTFASTxnID.Text = ""
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Set Focus To First Control"
    Function FnFocusToFirstCtl()
        Try
            ' Both branches do the same thing: focus goes to CBOTxnType only when it is enabled,
            ' whether or not this is a child page, so a disabled form gets no focus call.
            If IsChildPage Then
                If CBOTxnType.Enabled Then
                    SetFocus("CBOTxnType")
                End If
            Else
                If CBOTxnType.Enabled Then
                    SetFocus("CBOTxnType")
                End If
            End If

        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Function FnEnableDisableCtl(varEnable as String,DBValue as String,Byval objXMLdom)"
    'This function enable/disable all the controls depending on the value of id Name
    'in case of yes post back even in case of true database values
    'This function is called at the time of Vs yes and if qrystr's action id is view
    Function FnEnableParentFrmCtls(ByVal Enabled As Boolean)
        Try

        Catch ex As Exception
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Toggles the editable detail controls together with one flag. The DTXT fields, TTNCashAmt and
    ''' the hidden fields are not part of this group and keep their current state.
    ''' </summary>
    Function FnEnableCtls(ByVal Enabled As Boolean)
        Try
            CHKIsRvrsl.Enabled = Enabled
            GRDTranDet.Enabled = Enabled
            ' The add-to-grid button is an HTML control that exposes Disabled instead of Enabled,
            ' hence the inverted flag.
            btnAddToGRDTranDet.Disabled = Not Enabled
            CBOTxnType.Enabled = Enabled
            TTNDrAmt.Enabled = Enabled
            TTNCrAmt.Enabled = Enabled
            CBOTxnCyID.Enabled = Enabled
            TTDValueDt.Enabled = Enabled
            ' Only the TXT half of each lookup pair is toggled here; the matching find buttons are
            ' toggled separately by FnEnableSubCtls.
            TXTBrID.Enabled = Enabled
            TXTPrdID.Enabled = Enabled
            TXTGlHeadID.Enabled = Enabled
            TXTAcctID.Enabled = Enabled
            MULNarration.Enabled = Enabled
        Catch Ex As Exception
            Throw
        End Try
    End Function

#End Region

#Region "Function FnEnableDisableBtnCtls(varEnable as String,ActionID as String,Byval purposeID as String,Byval objXMLdom)"
    'This function enable/disable the control depending on the ButtonID
    Function FnEnableParentFrmBtnCtls(ByVal Enabled As Boolean)
        Try

        Catch ex As Exception
            Throw
        End Try
    End Function

    Function FnEnableBtnCtls(ByVal Enabled As Boolean)
        Try

        Catch ex As Exception
            Throw
        End Try
    End Function

#End Region

#Region "Function FnEnableParentFrmKeyCtls(varEnable as Boolean)"
    'IT WILL ENABLE/DISABLE THE KEY FIELDS ON PAGE, IN NO POSTBACK SITUATION. ALSO ENABLE DISABLE FIND CONTROL
    Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean)
        Try

        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Function FnEnableKeyCtls(varEnable as Boolean)"
    'IT WILL ENABLE/DISABLE THE KEY FIELDS ON PAGE, IN NO POSTBACK SITUATION.
    Function FnEnableKeyCtls(ByVal Enabled As Boolean)
        Try
            ' The key group is the transaction id box and the business date label. Their find
            ' button is handled by FnEnableSubKeyCtls, so both calls are needed to lock or unlock
            ' the key fully.
            TXTFASTxnID.Enabled = Enabled
            LBLBusnDt.Enabled = Enabled
        Catch ex As Exception
            Throw
        End Try
    End Function

#End Region

#Region "Function FnEnableSubKeyCtls(varMode as String)"

    'Enable/Disabecontrols when Called from child page
    Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean)
        Try

        Catch ex As Exception
            Throw
        End Try
    End Function
    Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
        Try

            ' The find control is an HTML control, so Disabled takes the inverse of the flag,
            ' matching the add button above.
            TTFTXTFASTxnID.Disabled = Not Enabled
            ' The class attribute is removed and then set again so it holds exactly one of "find"
            ' or "finddisabled", keeping the control's look in step with its disabled state.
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

#End Region

#Region "Function FnEnableSubCtls(varMode as String)"

    'Enable/Disabecontrols when Called from child page
    Function FnEnableParentFrmSubCtls(ByVal Enabled As Boolean)
        Try

        Catch ex As Exception
            Throw
        End Try
    End Function
    Function FnEnableSubCtls(ByVal Enabled As Boolean)
        Try

            ' Same pattern as FnEnableSubKeyCtls for the four lookup find controls: each gets
            ' Disabled set and its class swapped between "find" and "finddisabled" according to
            ' one flag.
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

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' When SetXml is True, copies one column of row 0 of the named table into the hidden Hdnxml
    ''' field. When SetXml is False, nothing happens.
    ''' </summary>
    Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
        Try
            If SetXml Then
                ' The table must exist and hold at least one row, and CtlName must be one of its
                ' columns, or this line throws before Hdnxml changes.
                Hdnxml.Value = dsFlds.Tables(TableName).Rows(0)(CtlName)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region
End Class
End Namespace
