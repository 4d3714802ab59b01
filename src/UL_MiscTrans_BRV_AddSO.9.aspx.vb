' Moves the data of a miscellaneous transaction entry page between its web controls and an
' in-memory DataSet, dsFlds, which holds five tables of one row each. FnInitDataset must run first
' to build the tables and columns, since the other functions look tables up by name and would get
' Nothing otherwise. FnAssignToDataset copies control values into row 0 of each table, and
' FnRetriveFromDs copies them back out, so all three must use the same column names and matching
' types. The remaining functions clear, enable and focus controls, with the key controls
' (HDNIBTNo, TXTFASTxnID) kept apart from the other entry fields. Every function catches only to
' rethrow, so errors reach the caller unchanged.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TTSelector
Imports TTDataAccess
Imports System.Web.Security
Imports System.Web.HttpContext
Imports System.Web.Script.Serialization
Imports System.Web.Services

Namespace WELNONO
Partial Public Class UL_MiscTrans_BRV_AddSO
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Replaces dsFlds with a new DataSet, so values held from any earlier call are dropped. Each
    ''' table gets its single row before its columns are added. A DataTable allows this: the
    ''' existing row gains a DBNull cell for every column added later, so a freshly built table
    ''' reads back as all DBNull.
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
                ' TBLCONTROL carries the transaction grid as strings (grid XML, totals XML,
                ' deleted rows) plus an Int32 record count, alongside the debit and credit totals
                ' as Double.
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
            ' Header table for the instrument details. Its single row is filled from the header
            ' controls by FnAssignToDataset.
            tblRow = dsFlds.Tables("INT_tMiscTxnHdr").NewRow()
            dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(tblRow)
            tblColm = dsFlds.Tables("INT_tMiscTxnHdr").Columns
            With tblColm
                .Add("FASTxnID", Type.GetType("System.String"))
                .Add("IsRvrsl", Type.GetType("System.String"))
                .Add("BusnDt", Type.GetType("System.String"))
                .Add("InsGrpID", Type.GetType("System.String"))
                .Add("InstrTyp", Type.GetType("System.String"))
                ' InstrNo, InstrAmt and ChequeNo are Double columns because they take the
                ' NumericValue of their controls. FnRetriveFromDs reads them back with "Double" to
                ' match.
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
            ' Detail table for one transaction line. The D-prefixed columns (DBrID, DPrdID,
            ' DGlHeadID, DAcctID) pair with the plain ones and are filled from the DTXT controls.
            tblRow = dsFlds.Tables("INT_tMiscTxnDet").NewRow()
            dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(tblRow)
            tblColm = dsFlds.Tables("INT_tMiscTxnDet").Columns
            With tblColm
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
            ' Holds page-level settings that travel in hidden fields: the key id, URL,
            ' branch-change flag and disable-all flag.
            tblRow = dsFlds.Tables("TBLCONTROLDEF").NewRow()
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(tblRow)
            tblColm = dsFlds.Tables("TBLCONTROLDEF").Columns
            With tblColm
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
                ' TBLOMTASK describes a control by id with flags for enable, visibility,
                ' read-only, row hiding, clearing and focus. This file never writes these cells
                ' itself. It only makes sure a row exists before passing dsFlds to
                ' ProcClearOMTaskDS or FnGetOMTaskGroup.
                .Add("CTLID", Type.GetType("System.String"))
                .Add("ENABLE", Type.GetType("System.String"))
                .Add("VISIBLE", Type.GetType("System.String"))
                .Add("READONLY", Type.GetType("System.String"))
                .Add("ROWHIDE", Type.GetType("System.String"))
                .Add("CLEARCTL", Type.GetType("System.String"))
                .Add("FOCUSTOCTRL", Type.GetType("System.String"))
            End With
        Catch
            ' A bare Throw inside Catch rethrows the same exception with its original stack trace.
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Copies current control values into row 0 of each table, adding that row first when a table
    ''' has none. Only row 0 is ever written, so each table stands for one record. The grid's many
    ''' lines travel as the XML strings GRDTranDet returns, not as rows here.
    ''' </summary>
    Function FnAssignToDataset()
        Try
            Dim drowFas As DataRow
            Dim drowFgl As DataRow
            Dim drowDepIfsca As DataRow
            Dim drowInsIns As DataRow
            Dim drowOcSo As DataRow
            Dim drowValue As DataRow
            ' The guard adds a row only when the table is empty, so calling this twice overwrites
            ' row 0 and never adds a second row.
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                drowFas = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(drowFas)
            End If
            drowDepIfsca = dsFlds.Tables("TBLCONTROL").Rows(0)
            drowDepIfsca("IBTNo") = HDNIBTNo.Value
            drowDepIfsca("TranDet_GrdXml") = GRDTranDet.GetGridXml
            drowDepIfsca("TranDet_TotXml") = GRDTranDet.GetTotXml
            drowDepIfsca("TranDet_DelRows") = GRDTranDet.GetDelRows
            drowDepIfsca("TranDet_GridRecCnt") = GRDTranDet.GetRecCnt
            drowDepIfsca("DrAmt") = TTNDrAmt.NumericValue
            drowDepIfsca("CrAmt") = TTNCrAmt.NumericValue
            drowDepIfsca("OprBrID") = HDNOprBrID.Value
            drowDepIfsca("BOID") = HDNBOID.Value
            ' Clearing the local variable drops only the reference. The row stays in the table
            ' with its new values.
            drowDepIfsca = Nothing

            '****************************************************************

            If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then
                drowFgl = dsFlds.Tables("INT_tMiscTxnHdr").NewRow()
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(drowFgl)
            End If
            drowInsIns = dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)

            drowInsIns("FASTxnID") = TXTFASTxnID.Text
            ' FnRtnBlnValue turns the checkbox state into the value stored in this string column.
            ' FnSetBlnValue reverses it when the page is refilled.
            drowInsIns("IsRvrsl") = FnRtnBlnValue(CHKIsRvrsl)
            drowInsIns("BusnDt") = LBLBusnDt.Text
            drowInsIns("InsGrpID") = HDNInsGrpID.Value
            ' SelectedItem is Nothing when the list has no selection, and reading its Value then
            ' raises an exception. A selection in CBOInstrTypCd, CBOTxnType and CBOTxnCyID is
            ' therefore a precondition.
            drowInsIns("InstrTyp") = CBOInstrTypCd.SelectedItem.Value
            drowInsIns("InstrNo") = TTNInstrNo.NumericValue
            drowInsIns("InstrAmt") = TTCInstrAmt.NumericValue
            drowInsIns("InstrDt") = TTDInstrDt.Text
            drowInsIns("DrawnBnk") = TXTDrawnBnk.Text
            drowInsIns("DrawnBr") = TXTDrawnBr.Text
            drowInsIns("ChequeNo") = TTNChequeNo.NumericValue
            ' TTNDAcctlsas is written into both the header and the detail table. FnRetriveFromDs
            ' restores the control only from the detail table's copy.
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
            ' The narration is stored encoded through objEncoder, and FnRetriveFromDs decodes it
            ' with the same object, so the two calls must stay paired.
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
            ' The TBLOMTASK row is guaranteed before ProcClearOMTaskDS receives the whole DataSet.
            ProcClearOMTaskDS(dsFlds)
        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Refills the page from dsFlds, the mirror of FnAssignToDataset. Status labels come first from
    ''' FnRtnColValue. Then row 0 of each table is read, and every cell passes through FnChkDBNull
    ''' with the type name the column was built with in FnInitDataset.
    ''' </summary>
    Function FnRetriveFromDs()

        Try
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

            ' Adding an empty row when the table has none lets the reads below go ahead. Every
            ' cell is then DBNull, and each control gets whatever FnChkDBNull returns for that
            ' type.
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                drowFas = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(drowFas)
            End If
            drowDepIfsca = dsFlds.Tables("TBLCONTROL").Rows(0)
            HDNIBTNo.Value = FnChkDBNull(drowDepIfsca("IBTNo"), "String")
            GRDTranDet.GetGridXml = FnChkDBNull(drowDepIfsca("TranDet_GrdXml"), "String")
            GRDTranDet.GetTotXml = FnChkDBNull(drowDepIfsca("TranDet_TotXml"), "String")
            GRDTranDet.GetDelRows = FnChkDBNull(drowDepIfsca("TranDet_DelRows"), "String")
            ' The type names passed here must match the column types in FnInitDataset. For
            ' example, TranDet_GridRecCnt is Int32 there and "Int32" here, while DrAmt is Double
            ' in both.
            GRDTranDet.GetRecCnt = FnChkDBNull(drowDepIfsca("TranDet_GridRecCnt"), "Int32")
            ' The Double result is assigned to Text, so the amount controls receive its string
            ' form rather than NumericValue.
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
            ' ClearSelection runs first because a DropDownList with two selected items fails when
            ' rendered. The stored value must be one of the list's items: FindByValue returns
            ' Nothing otherwise, and setting Selected on it raises an exception that the Catch
            ' passes on.
            CBOInstrTypCd.ClearSelection()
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
            ' The two combo boxes below follow the same clear-then-select pattern, so TxnType and
            ' TxnCyID must also hold values present in their lists.
            drowValue = dsFlds.Tables("INT_tMiscTxnDet").Rows(0)
            CBOTxnType.ClearSelection()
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
            ' Decode reverses the Encode applied in FnAssignToDataset before the text reaches the
            ' multiline box.
            MULNarration.Text = objEncoder.Decode(FnChkDBNull(drowValue("Narration"), "String"))
            HDNTxnInsGrpSlNo.Value = FnChkDBNull(drowValue("TxnInsGrpSlNo"), "String")
            HDNTxnIDHdr.Value = FnChkDBNull(drowValue("TxnIDHdr"), "String")
            HDNOptnType.Value = FnChkDBNull(drowValue("OptnType"), "String")
            HDNOptnTypeID.Value = FnChkDBNull(drowValue("OptnTypeID"), "String")
            HDNOptnID.Value = FnChkDBNull(drowValue("OptnID"), "String")
            TTNDAcctlsas.Text = FnChkDBNull(drowValue("TTNDAcctlsas"), "String")
            drowValue = Nothing
            '***************************************************************
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                drowFas = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drowFas)
            End If
            ' The hidden fields restored here are the same four that FnAssignToDataset saved, in
            ' the same order.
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

            ' FnGetOMTaskGroup receives dsFlds only after the TBLOMTASK row is guaranteed to
            ' exist.
            FnGetOMTaskGroup(dsFlds)

        Catch
            Throw
        End Try

    End Function

    Function FnClearParentFrmCtls()
        Try

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Resets the entry controls but leaves the key controls HDNIBTNo and TXTFASTxnID to
    ''' FnClearKeyCtls, so entry fields can be emptied while the transaction key stays. CBOTxnCyID,
    ''' TTDValueDt, the branch boxes, TTNDAcctlsas, LBLBusnDt and HDNOprBrID are also not touched
    ''' here and keep their values.
    ''' </summary>
    Function FnClearCtls()

        Try
            FnSetBlnValue(CHKIsRvrsl, False)
            ' ClearGrid empties the transaction grid, while the debit and credit total boxes are
            ' blanked separately just below.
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

    Function FnClearParentFrmKeyCtls()
        Try

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Clears only the key controls. A full reset needs both this and FnClearCtls.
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
    ''' Both branches give the same result: focus goes to CBOTxnType only when it is enabled, and no
    ''' SetFocus call is made otherwise.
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

    Function FnEnableParentFrmCtls(ByVal Enabled As Boolean)

        Try

        Catch
            Throw
        End Try

    End Function
    ''' <summary>
    ''' One flag drives every listed control, so they are always enabled or disabled together. Key
    ''' controls and the instrument fields (CBOInstrTypCd, TTNInstrNo and the others) are not in
    ''' this list and keep their current state.
    ''' </summary>
    Function FnEnableCtls(ByVal Enabled As Boolean)

        Try
            CHKIsRvrsl.Enabled = Enabled
            GRDTranDet.Enabled = Enabled
            ' btnAddToGRDTranDet exposes Disabled rather than Enabled, so the flag is negated:
            ' passing True sets Disabled to False.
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

    Function FnEnableParentFrmBtnCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try
    End Function

    Function FnEnableBtnCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try
    End Function

    Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try

    End Function

End Class
End Namespace
