' Moves the miscellaneous-transaction entry form's state between its web controls and an in-memory
' DataSet, dsFlds, and switches those controls between editable and locked. FnInitDataset builds
' five single-row tables. FnAssignToDataset copies control values into row 0 of each table, and
' FnRetriveFromDs copies them back, so both depend on the column names and types defined first.
' The clearing, enabling and focus methods work directly on the controls, grouped as ordinary
' controls, key controls and finder buttons. Every method catches an exception only to rethrow it
' to its caller.
#Region " Imports "

Imports System.Math
Imports TTSelector
Imports OTran = OM_FAS.FAS.Transaction
Imports OMaster = OM_FAS.FAS.Masters
Imports Transaction.Common
Imports Masters.Common

#End Region

Namespace WELNONO
Partial Public Class UL_MiscTrans_SO_Add
    Inherits System.Web.UI.Page

#Region "Menu Functions"

#Region "Define Dataset"
    ''' <summary>
    ''' Replaces dsFlds with a new DataSet named DETAIL holding five tables. Each table gets one row
    ''' before its columns are defined, and columns added to a table that already has rows leave
    ''' those cells as DBNull. That is why the retrieve path reads every cell through FnChkDBNull.
    ''' This method must run before FnAssignToDataset, FnRetriveFromDs or FnGetOrSetAddDet, because
    ''' they index these tables by name and without it they would find no table.
    ''' </summary>
    Public Function FnInitDataset()
        Try
            dsFlds = New DataSet
            dsFlds.DataSetName = "DETAIL"
            Dim dwCol As DataColumnCollection
            Dim dwRow As DataRow
            ' TBLCONTROL holds page-level values: hidden keys, the four strings and count that
            ' describe the GRDTranDet grid, and the debit and credit totals.
            dsFlds.Tables.Add("TBLCONTROL")
            dwRow = dsFlds.Tables("TBLCONTROL").NewRow
            dsFlds.Tables("TBLCONTROL").Rows.Add(dwRow)
            dwCol = dsFlds.Tables("TBLCONTROL").Columns
            With dwCol
                .Add("IBTNo", Type.GetType("System.String"))
                .Add("TranDet_GrdXml", Type.GetType("System.String"))
                .Add("TranDet_TotXml", Type.GetType("System.String"))
                .Add("TranDet_DelRows", Type.GetType("System.String"))
                ' Only the record count and the two amounts are typed as numbers. FnRetriveFromDs
                ' passes the matching type name ("Int32" or "Double") to FnChkDBNull when reading
                ' them back.
                .Add("TranDet_GridRecCnt", Type.GetType("System.Int32"))
                .Add("DrAmt", Type.GetType("System.Double"))
                .Add("CrAmt", Type.GetType("System.Double"))
                .Add("OprBrID", Type.GetType("System.String"))
                .Add("BOID", Type.GetType("System.String"))
            End With

            ' Header columns are all strings, so BusnDt is stored as the label's text rather than
            ' as a date.
            dsFlds.Tables.Add("INT_tMiscTxnHdr")
            dwRow = dsFlds.Tables("INT_tMiscTxnHdr").NewRow
            dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(dwRow)
            dwCol = dsFlds.Tables("INT_tMiscTxnHdr").Columns
            With dwCol
                .Add("FASTxnID", Type.GetType("System.String"))
                .Add("IsRvrsl", Type.GetType("System.String"))
                .Add("BusnDt", Type.GetType("System.String"))
                .Add("InsGrpID", Type.GetType("System.String"))
                .Add("Attach", Type.GetType("System.String"))
            End With

            ' BrID, PrdID, GlHeadID and AcctID each have a D-prefixed twin column filled from the
            ' DTXT control with the same suffix, so both values of each pair are saved and
            ' restored together.
            dsFlds.Tables.Add("INT_tMiscTxnDet")
            dwRow = dsFlds.Tables("INT_tMiscTxnDet").NewRow
            dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(dwRow)
            dwCol = dsFlds.Tables("INT_tMiscTxnDet").Columns
            With dwCol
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
            ' Holds the values of four hidden fields, kept so they survive the round trip along
            ' with the form data.
            dsFlds.Tables.Add("TBLCONTROLDEF")
            dwRow = dsFlds.Tables("TBLCONTROLDEF").NewRow
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dwRow)
            dwCol = dsFlds.Tables("TBLCONTROLDEF").Columns
            With dwCol
                .Add("HDU_PK_ID", Type.GetType("System.String"))
                .Add("URL", Type.GetType("System.String"))
                .Add("DynTlBrChange", Type.GetType("System.String"))
                .Add("DisableAll", Type.GetType("System.String"))

            End With
            ' Per-control flag columns whose single row is handed to ProcClearOMTaskDS on assign
            ' and to FnGetOMTaskGroup on retrieve.
            dsFlds.Tables.Add("TBLOMTASK")
            dwRow = dsFlds.Tables("TBLOMTASK").NewRow
            dsFlds.Tables("TBLOMTASK").Rows.Add(dwRow)
            dwCol = dsFlds.Tables("TBLOMTASK").Columns
            With dwCol
                .Add("CTLID", Type.GetType("System.String"))
                .Add("ENABLE", Type.GetType("System.String"))
                .Add("VISIBLE", Type.GetType("System.String"))
                .Add("READONLY", Type.GetType("System.String"))
                .Add("ROWHIDE", Type.GetType("System.String"))
                .Add("CLEARCTL", Type.GetType("System.String"))
                .Add("FOCUSTOCTRL", Type.GetType("System.String"))
            End With
        Catch Exp As Exception
            ' Throw with no operand rethrows the caught exception with its original stack trace,
            ' so callers see the failure unchanged.
            Throw
        End Try
    End Function
#End Region

#Region "Assign to Dataset"
    ''' <summary>
    ''' Writes the current control values into row 0 of each table. Repeated calls overwrite the
    ''' same row instead of adding rows, so each table keeps exactly one record of form state.
    ''' </summary>
    Public Function FnAssignToDataset()
        Try
            Dim dwRowHead, dwRowIns, dwRowDet, dwRowDef, dwRowOMControl As DataRow
            ' Recreates the row if the table was emptied, so the Rows(0) access below cannot fail
            ' with an index error.
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                dwRowHead = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(dwRowHead)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)

                .Item("IBTNo") = HDNIBTNo.Value
                ' The grid is captured as grid XML, totals XML, deleted rows and record count.
                ' FnRetriveFromDs sets the same four properties to rebuild the grid.
                .Item("TranDet_GrdXml") = GRDTranDet.GetGridXml
                .Item("TranDet_TotXml") = GRDTranDet.GetTotXml
                .Item("TranDet_DelRows") = GRDTranDet.GetDelRows
                .Item("TranDet_GridRecCnt") = GRDTranDet.GetRecCnt
                ' Stores the numeric value instead of the displayed text. For example, an entry
                ' showing 1500.50 is saved as the Double 1500.5 and comes back through Text as its
                ' converted string.
                .Item("DrAmt") = TTNDrAmt.NumericValue
                .Item("CrAmt") = TTNCrAmt.NumericValue
                .Item("OprBrID") = HDNOprBrID.Value
                .Item("BOID") = HDNBOID.Value
            End With

            If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then
                dwRowIns = dsFlds.Tables("INT_tMiscTxnHdr").NewRow
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(dwRowIns)
            End If
            With dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)
                .Item("FASTxnID") = TXTFASTxnID.Text
                ' The checkbox is stored as a string by FnRtnBlnValue, and FnRetriveFromDs turns
                ' it back with FnSetBlnValue.
                .Item("IsRvrsl") = FnRtnBlnValue(CHKIsRvrsl)
                .Item("BusnDt") = LBLBusnDt.Text
                .Item("InsGrpID") = HDNInsGrpID.Value
                .Item("Attach") = lblfilename.Text
            End With

            If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                dwRowDet = dsFlds.Tables("INT_tMiscTxnDet").NewRow
                dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(dwRowDet)
            End If

            With dsFlds.Tables("INT_tMiscTxnDet").Rows(0)
                ' SelectedItem is dereferenced directly, so both lists need a selected item when
                ' this runs.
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
                ' The narration is stored encoded and decoded again in FnRetriveFromDs, so the two
                ' calls must stay paired.
                .Item("Narration") = objEncoder.Encode(MULNarration.Text)
                .Item("TxnInsGrpSlNo") = HDNTxnInsGrpSlNo.Value
                .Item("TxnIDHdr") = HDNTxnIDHdr.Value
                .Item("OptnType") = HDNOptnType.Value
                .Item("OptnTypeID") = HDNOptnTypeID.Value
                .Item("OptnID") = HDNOptnID.Value
                .Item("TTNDAcctlsas") = TTNDAcctlsas.Text
            End With

            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                dwRowDef = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dwRowDef)
            End If

            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = HDN_HDU_PK_ID.Value
                .Item("URL") = HDN_URL.Value
                .Item("DynTlBrChange") = HdnDynTlBrChange.Value
                .Item("DisableAll") = HDNDisableAll.Value
            End With
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                dwRowOMControl = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(dwRowOMControl)
            End If
            ' Runs last, after the TBLOMTASK row is guaranteed to exist, and receives the whole
            ' dataset.
            ProcClearOMTaskDS(dsFlds)
        Catch Exp As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Retrieve from Dataset"
    ''' <summary>
    ''' Mirror of FnAssignToDataset: fills the controls from row 0 of each table, first guaranteeing
    ''' each table has a row. On a freshly initialised dataset, every cell is DBNull and is passed
    ''' through FnChkDBNull before it reaches a control.
    ''' </summary>
    Public Function FnRetriveFromDs()
        Try
            ' The four status labels come from FnRtnColValue rather than from dsFlds, so they are
            ' set before any table is touched.
            sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")
            Dim dwRowHead, dwRowDet, dwRowDef As DataRow
            Dim dwRowIns As DataRow
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                dwRowHead = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(dwRowHead)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)

                ' Each read names the column's declared type, matching the types set in
                ' FnInitDataset.
                HDNIBTNo.Value = FnChkDBNull(.Item("IBTNo"), "String")
                GRDTranDet.GetGridXml = FnChkDBNull(.Item("TranDet_GrdXml"), "String")
                GRDTranDet.GetTotXml = FnChkDBNull(.Item("TranDet_TotXml"), "String")
                GRDTranDet.GetDelRows = FnChkDBNull(.Item("TranDet_DelRows"), "String")
                GRDTranDet.GetRecCnt = FnChkDBNull(.Item("TranDet_GridRecCnt"), "Int32")
                ' The stored Double is assigned to Text, so the textbox gets the number's string
                ' form rather than its NumericValue.
                TTNDrAmt.Text = FnChkDBNull(.Item("DrAmt"), "Double")
                TTNCrAmt.Text = FnChkDBNull(.Item("CrAmt"), "Double")
                HDNOprBrID.Value = FnChkDBNull(.Item("OprBrID"), "String")
                HDNBOID.Value = FnChkDBNull(.Item("BOID"), "String")
            End With
            If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then
                dwRowIns = dsFlds.Tables("INT_tMiscTxnHdr").NewRow
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(dwRowIns)
            End If
            With dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)
                TXTFASTxnID.Text = FnChkDBNull(.Item("FASTxnID"), "String")
                ' Reverses the FnRtnBlnValue conversion used on assign.
                FnSetBlnValue(CHKIsRvrsl, FnChkDBNull(.Item("IsRvrsl"), "String"))
                LBLBusnDt.Text = FnChkDBNull(.Item("BusnDt"), "String")
                HDNInsGrpID.Value = FnChkDBNull(.Item("InsGrpID"), "String")
                lblfilename.Text = FnChkDBNull(.Item("Attach"), "String")

            End With
            If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                dwRowDet = dsFlds.Tables("INT_tMiscTxnDet").NewRow
                dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(dwRowDet)
            End If
            With dsFlds.Tables("INT_tMiscTxnDet").Rows(0)
                ' ClearSelection comes first so the restored value ends up as the only selected
                ' item. FindByValue's result is used directly, so the stored value must match one
                ' of the list's item values.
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
                ' Decodes what FnAssignToDataset encoded, giving back the text as typed.
                MULNarration.Text = objEncoder.Decode(FnChkDBNull(.Item("Narration"), "String"))
                HDNTxnInsGrpSlNo.Value = FnChkDBNull(.Item("TxnInsGrpSlNo"), "String")
                HDNTxnIDHdr.Value = FnChkDBNull(.Item("TxnIDHdr"), "String")
                HDNOptnType.Value = FnChkDBNull(.Item("OptnType"), "String")
                HDNOptnTypeID.Value = FnChkDBNull(.Item("OptnTypeID"), "String")
                HDNOptnID.Value = FnChkDBNull(.Item("OptnID"), "String")
                TTNDAcctlsas.Text = FnChkDBNull(.Item("TTNDAcctlsas"), "String")
            End With

            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                dwRowDef = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dwRowDef)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                HDN_HDU_PK_ID.Value = FnChkDBNull(.Item("HDU_PK_ID"), "String")
                HDN_URL.Value = FnChkDBNull(.Item("URL"), "String")
                HdnDynTlBrChange.Value = FnChkDBNull(.Item("DynTlBrChange"), "String")
                HDNDisableAll.Value = FnChkDBNull(.Item("DisableAll"), "String")
            End With
            Dim dwRowOMControl As DataRow
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                dwRowOMControl = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(dwRowOMControl)
            End If
            ' Called after the TBLOMTASK row is guaranteed, with the whole dataset.
            FnGetOMTaskGroup(dsFlds)


        Catch Exp As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Clear Parent Form Controls"
    Public Function FnClearParentFrmCtls()
        Try

        Catch Exp As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Clear Controls"
    ''' <summary>
    ''' Resets the non-key entry controls and the hidden option, grid and definition values. The
    ''' currency list, value date, branch fields, business date, operating branch and key controls
    ''' are left as they are; FnClearKeyCtls handles HDNIBTNo and TXTFASTxnID.
    ''' </summary>
    Public Function FnClearCtls()
        Try
            ' CStr(False) gives the string "False", the same string form FnSetBlnValue receives in
            ' FnRetriveFromDs.
            FnSetBlnValue(CHKIsRvrsl, CStr(False))
            ' Clearing the grid here changes only the control; dsFlds keeps its stored grid XML
            ' until FnAssignToDataset runs again.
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
            lblfilename.Text = ""
        Catch Exp As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Clear Parent Form Key Controls"
    Public Function FnClearParentFrmKeyCtls()
        Try

        Catch Exp As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Clear Key Controls"
    ''' <summary>
    ''' Clears only the two values that identify the record: the hidden number and the transaction
    ''' ID box.
    ''' </summary>
    Public Function FnClearKeyCtls()
        Try
            HDNIBTNo.Value = ""
            TXTFASTxnID.Text = ""
        Catch Exp As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Focus to First Control"
    ''' <summary>
    ''' Moves focus to the transaction-type list, whether or not the page is a child page, but only
    ''' while that list is enabled.
    ''' </summary>
    Public Function FnFocusToFirstCtl()
        Try
            If IsChildPage = True Then
                If CBOTxnType.Enabled Then
                    SetFocus("CBOTxnType")
                End If
            Else
                If CBOTxnType.Enabled Then
                    SetFocus("CBOTxnType")
                End If
            End If
        Catch Exp As Exception
            Throw
        End Try
    End Function

#End Region

#Region "Enable Parent Form Controls"
    Public Function FnEnableParentFrmCtls(ByVal Enabled As Boolean)
        Try

        Catch Exp As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Enable Controls"
    ''' <summary>
    ''' Toggles every editable entry control with one flag. The DTXT counterparts of the branch,
    ''' product, GL head and account boxes are not toggled here.
    ''' </summary>
    Public Function FnEnableCtls(ByVal Enabled As Boolean)
        Try
            CHKIsRvrsl.Enabled = Enabled
            GRDTranDet.Enabled = Enabled
            ' This button exposes Disabled rather than Enabled, so the flag is inverted. Enabled =
            ' True gives Disabled = False.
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
        Catch Exp As Exception
            Throw
        End Try
    End Function

#End Region

#Region "Enable Parent Form Button Controls"
    Public Function FnEnableParentFrmBtnCtls(ByVal Enabled As Boolean)
        Try

        Catch Exp As Exception
            Throw
        End Try
    End Function

#End Region

#Region "Enable Button Controls"
    Public Function FnEnableBtnCtls(ByVal Enabled As Boolean)
        Try

        Catch Exp As Exception
            Throw
        End Try
    End Function

#End Region

#Region "Enable Parent Form Key Controls"
    Public Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean)
        Try

        Catch Exp As Exception
            Throw
        End Try
    End Function

#End Region

#Region "Enable Key Controls"
    ''' <summary>
    ''' Toggles the transaction ID box and the business-date label, which identify the record,
    ''' separately from FnEnableCtls.
    ''' </summary>
    Public Function FnEnableKeyCtls(ByVal Enabled As Boolean)
        Try
            TXTFASTxnID.Enabled = Enabled
            LBLBusnDt.Enabled = Enabled
        Catch Exp As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Enable Parent Form Sub Key Controls"
    Public Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean)
        Try

        Catch Exp As Exception
            Throw
        End Try
    End Function

#End Region

#Region "Enable Sub Key Controls"
    ''' <summary>
    ''' The class attribute is removed and then set to exactly one value. For example, Enabled =
    ''' False gives Disabled = True and class "finddisabled", while True gives Disabled = False and
    ''' class "find".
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

        Catch Exp As Exception
            Throw
        End Try
    End Function

#End Region

#Region "Enable Parent Form Sub Controls"
    Public Function FnEnableParentFrmSubCtls(ByVal Enabled As Boolean)
        Try

        Catch Exp As Exception
            Throw
        End Try
    End Function

#End Region

#Region "Enable Sub Controls"
    ''' <summary>
    ''' Applies the same disable-and-class rule as FnEnableSubKeyCtls to the four finder buttons
    ''' beside the branch, product, account and GL head boxes.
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
        Catch Exp As Exception
            Throw
        End Try
    End Function

#End Region

#Region "Get n Set Grid or Group data"
    ''' <summary>
    ''' Copies one stored cell into the Hdnxml hidden field, and does nothing when SetXml is False.
    ''' For example, ("TranDet_GrdXml", "TBLCONTROL", True) puts the grid XML saved by
    ''' FnAssignToDataset into Hdnxml. The named cell should hold a value, because DBNull does not
    ''' convert to a String.
    ''' </summary>
    Public Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
        Try
            If SetXml Then
                Hdnxml.Value = dsFlds.Tables(TableName).Rows(0).Item(CtlName)
            End If
        Catch Exp As Exception
            Throw
        End Try
    End Function

#End Region

#End Region 'Menu Functions

End Class
End Namespace
