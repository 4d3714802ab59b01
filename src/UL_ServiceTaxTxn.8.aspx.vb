' Builds and fills an in-memory DataSet named "DETAIL" that carries the state of a transaction
' page in five one-row tables: control values, a header record, a detail record, page-definition
' values and a per-control task table. FnInitDataset must run first, because it creates dsFlds and
' every table and column; FnAssignToDataset then reads the page's controls and writes them into
' row 0 of each table. Both methods share dsFlds. Both rethrow any exception unchanged, so the
' caller handles failures.
Imports System.Data
Imports System.Data.SqlClient
Imports TTSelector.FRW
Imports WELNONOFRW.FRW.TTDeveloper

Namespace WELNONO
Partial Public Class UL_ServiceTaxTxn
    Inherits System.Web.UI.Page
#Region "DataSet, Global Variables"
#End Region

#Region "Controls"
#End Region

    ''' <summary>
    ''' Replaces dsFlds with a new DataSet, so anything stored there before is dropped. Each table
    ''' gets exactly one row before its columns are added. When a column is added to a table that
    ''' already has rows, those rows get DBNull for it, so the single row starts out fully null.
    ''' </summary>
    Public Function FnInitDataset() 'Initializing the dataset and tables
        Dim dr As System.Data.DataRow
        Dim dc As System.Data.DataColumnCollection
        Dim dt As System.Type
        Try
            ' A fresh DataSet on each call means calling this again after FnAssignToDataset
            ' discards the values already written.
            dsFlds = New DataSet
            dsFlds.DataSetName = "DETAIL"
            'TBLCONTROL (Columns related to the actual Transaction Form)
            '=========================================================
            dsFlds.Tables.Add("TBLCONTROL")
            ' The row is added before the columns exist. That is valid, and it guarantees that
            ' Rows(0) exists for FnAssignToDataset.
            dr = dsFlds.Tables("TBLCONTROL").NewRow()
            dsFlds.Tables("TBLCONTROL").Rows.Add(dr)
            dc = dsFlds.Tables("TBLCONTROL").Columns
            With dc
                ' Most columns are typed as String. Only TranDet_GridRecCnt (Int32) and
                ' DrAmt/CrAmt (Double) are typed, so only those three reject values that cannot be
                ' converted.
                .Add("IBTNo", System.Type.GetType("System.String"))
                .Add("TranDet_GrdXml", System.Type.GetType("System.String"))
                .Add("TranDet_TotXml", System.Type.GetType("System.String"))
                .Add("TranDet_DelRows", System.Type.GetType("System.String"))
                ' Receives the grid's record count. The Int32 type means a non-numeric value would
                ' fail on assignment.
                .Add("TranDet_GridRecCnt", System.Type.GetType("System.Int32"))
                .Add("DrAmt", System.Type.GetType("System.Double"))
                .Add("CrAmt", System.Type.GetType("System.Double"))
                .Add("OprBrID", System.Type.GetType("System.String"))
                .Add("BOID", System.Type.GetType("System.String"))
            End With
            'INT_tMiscTxnHdr
            '================
            dsFlds.Tables.Add("INT_tMiscTxnHdr")
            ' Header table: a single row holding the header-level fields of the transaction.
            dr = dsFlds.Tables("INT_tMiscTxnHdr").NewRow()
            dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(dr)
            dc = dsFlds.Tables("INT_tMiscTxnHdr").Columns

            With dc
                ' Even amount and percentage fields here (cashamt, STAmt, TDSAmt and others) are
                ' String columns. Numeric control values are stored as their string form.
                .Add("FASTxnID", Type.GetType("System.String"))
                .Add("BusnDt", System.Type.GetType("System.String"))
                .Add("InsGrpID", System.Type.GetType("System.String"))
                .Add("cashamt", System.Type.GetType("System.String"))
                .Add("TXTCHQNo", System.Type.GetType("System.String"))
                .Add("TTDCHQDt", System.Type.GetType("System.String"))
                .Add("TXTInFavour", System.Type.GetType("System.String"))
                .Add("BrID1", System.Type.GetType("System.String"))
                .Add("PrdID1", System.Type.GetType("System.String"))
                .Add("AcctID1", System.Type.GetType("System.String"))
                .Add("GLHeadID1", System.Type.GetType("System.String"))
                .Add("DBrID1", System.Type.GetType("System.String"))
                .Add("DStCode", System.Type.GetType("System.String"))
                .Add("DPrdID1", System.Type.GetType("System.String"))
                .Add("DAcctID1", System.Type.GetType("System.String"))
                .Add("DGLHeadID1", System.Type.GetType("System.String"))
                .Add("STApp", System.Type.GetType("System.String"))
                .Add("STRegNo", System.Type.GetType("System.String"))
                .Add("STPercent", System.Type.GetType("System.String"))
                .Add("STAmt", System.Type.GetType("System.String"))
                .Add("STEligiblePercentage", System.Type.GetType("System.String"))
                .Add("STGrossAmt", System.Type.GetType("System.String"))
                .Add("TDSApp", System.Type.GetType("System.String"))
                .Add("TDSPanNo", System.Type.GetType("System.String"))
                .Add("TDSPercent", System.Type.GetType("System.String"))
                .Add("TDSAmt", System.Type.GetType("System.String"))
                .Add("Narration1", System.Type.GetType("System.String"))
                .Add("TLimit", System.Type.GetType("System.String"))
                .Add("TCumAmt", System.Type.GetType("System.String"))
                .Add("TXTLtaxGLamt", System.Type.GetType("System.String"))
                .Add("TXTLtaxGL", System.Type.GetType("System.String"))
                .Add("StCode", System.Type.GetType("System.String"))
                .Add("GSTNo", System.Type.GetType("System.String"))
                .Add("GST", System.Type.GetType("System.String"))
            End With
            'INT_tMiscTxnDet
            '================
            dsFlds.Tables.Add("INT_tMiscTxnDet")
            ' Detail table: a single row for the one detail record the form edits.
            dr = dsFlds.Tables("INT_tMiscTxnDet").NewRow()
            dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(dr)
            dc = dsFlds.Tables("INT_tMiscTxnDet").Columns
            With dc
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
            End With
            'TBLCONTROLDEF 
            '=============
            dsFlds.Tables.Add("TBLCONTROLDEF")
            ' Holds page-definition values that are read back from hidden fields in
            ' FnAssignToDataset.
            dr = dsFlds.Tables("TBLCONTROLDEF").NewRow()
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dr)
            dc = dsFlds.Tables("TBLCONTROLDEF").Columns
            With dc
                .Add("HDU_PK_ID", System.Type.GetType("System.String"))
                .Add("URL", System.Type.GetType("System.String"))
                .Add("DynTlBrChange", System.Type.GetType("System.String"))
                .Add("DisableAll", System.Type.GetType("System.String"))
            End With
            'TBLOMTASK 
            '=============
            dsFlds.Tables.Add("TBLOMTASK")
            ' Columns for per-control settings keyed by CTLID. FnAssignToDataset does not fill
            ' this table itself; it only ensures a row exists.
            dr = dsFlds.Tables("TBLOMTASK").NewRow()
            dsFlds.Tables("TBLOMTASK").Rows.Add(dr)
            dc = dsFlds.Tables("TBLOMTASK").Columns
            With dc
                .Add("CTLID", System.Type.GetType("System.String"))
                .Add("ENABLE", System.Type.GetType("System.String"))
                .Add("VISIBLE", System.Type.GetType("System.String"))
                .Add("READONLY", System.Type.GetType("System.String"))
                .Add("ROWHIDE", System.Type.GetType("System.String"))
                .Add("CLEARCTL", System.Type.GetType("System.String"))
                .Add("FOCUSTOCTRL", System.Type.GetType("System.String"))
            End With
        Catch ex As Exception
            ' A bare Throw rethrows the original exception with its stack trace intact, so the Try
            ' block adds no handling of its own.
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Copies the current control values into row 0 of each table. This requires FnInitDataset to
    ''' have run: looking up a missing table by name returns Nothing, and the next member access
    ''' throws. Every table is handled the same way: recreate a row if the table is empty, then
    ''' overwrite row 0.
    ''' </summary>
    Public Function FnAssignToDataset()
        Try

            ' Row counts are never negative, so this test only fires when the table has been
            ' emptied since initialisation. For example, if the rows were cleared, a new row is
            ' added here and becomes Rows(0).
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                Dim drctrl As DataRow
                drctrl = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(drctrl)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("IBTNo") = HDNIBTNo.Value
                ' The grid supplies its rows, totals and deleted rows as three separate strings,
                ' plus a record count, so that all of the grid's state travels in this row.
                .Item("TranDet_GrdXml") = GRDTranDet.GetGridXml
                .Item("TranDet_TotXml") = GRDTranDet.GetTotXml
                .Item("TranDet_DelRows") = GRDTranDet.GetDelRows
                .Item("TranDet_GridRecCnt") = Me.GRDTranDet.GetRecCnt
                ' NumericValue is assigned to a Double column. The DataRow converts it, and a
                ' value that cannot be converted raises an exception that is rethrown below.
                .Item("DrAmt") = TTNDrAmt.NumericValue
                .Item("CrAmt") = TTNCrAmt.NumericValue
                .Item("OprBrID") = HDNOprBrID.Value
                .Item("BOID") = HDNBOID.Value
            End With
            If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then
                Dim drheader As DataRow
                drheader = dsFlds.Tables("INT_tMiscTxnHdr").NewRow()
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(drheader)
            End If
            ' Header row: identifiers come from text boxes, and the group ID comes from a hidden
            ' field.
            With dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)
                .Item("FASTxnID") = TXTFASTxnID.Text
                .Item("BusnDt") = LBLBusnDt.Text
                .Item("InsGrpID") = HDNInsGrpID.Value
                ' The cashamt column is filled from the cheque amount control's numeric value and
                ' stored as a string.
                .Item("cashamt") = TTNChquehAmt.NumericValue
                .Item("TXTCHQNo") = TXTCHQNo.Text
                .Item("TTDCHQDt") = TTDCHQDt.Text
                .Item("TXTInFavour") = TXTInFavour.Text
                ' Fields prefixed with D (DBrID1, DStCode, DPrdID1 and so on) are taken from DTXT
                ' controls, while their plain counterparts come from TXT controls. The two sets
                ' are kept side by side in the same row.
                .Item("DBrID1") = DTXTBrID1.Text
                .Item("DStCode") = DTXTStCode.Text
                .Item("BrID1") = TXTBrID1.Text
                .Item("StCode") = TXTStCode.Text
                .Item("GSTNo") = TXTGSTNo.Text
                .Item("GST") = TXTGST.Text
                .Item("DPrdID1") = DTXTPrdID1.Text
                .Item("PrdID1") = TXTPrdID1.Text
                ' The column was defined as DGLHeadID1. A DataColumnCollection name lookup falls
                ' back to a case-insensitive match, so "DGlHeadID1" still resolves to that column.
                .Item("DGlHeadID1") = DTXTGlHeadID1.Text
                .Item("GlHeadID1") = TXTGLHeadID1.Text
                .Item("DAcctID1") = DTXTAcctID1.Text
                .Item("AcctID1") = TXTAcctID1.Text
                .Item("STApp") = TXTSTApp.Text
                .Item("TDSApp") = TXTTDSApp.Text
                .Item("STRegNo") = TTNSTRegNo.Text
                .Item("STPercent") = TTNSTPercent.Text
                .Item("STAmt") = TTNSTAmt.Text
                .Item("STEligiblePercentage") = TTNSTEligiblePercentage.Text
                .Item("STGrossAmt") = TTNSTGrossAmt.Text
                .Item("TDSPanNo") = TXTTDSPanNo.Text
                .Item("TDSPercent") = TTNTDSPercent.Text
                .Item("TDSAmt") = TTNTDSAmt.Text
                ' The narration is passed through objEncoder.Encode before it is stored, so the
                ' column holds the encoded text rather than the raw input.
                .Item("Narration1") = objEncoder.Encode(Me.MULNarration1.Text)
                .Item("TLimit") = TTNTLimit.Text
                .Item("TCumAmt") = TTNTCumAmt.Text
                .Item("TXTLtaxGL") = TXTLtaxGL.Text
                .Item("TXTLtaxGLamt") = TXTLtaxGLamt.Text
                ' StCode, GSTNo and GST are written a second time from the same controls, so the
                ' row ends with the same values.
                .Item("StCode") = TXTStCode.Text
                .Item("GSTNo") = TXTGSTNo.Text
                .Item("GST") = TXTGST.Text

            End With
            If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                Dim drdetail As DataRow
                drdetail = dsFlds.Tables("INT_tMiscTxnDet").NewRow()
                dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(drdetail)
            End If
            With dsFlds.Tables("INT_tMiscTxnDet").Rows(0)
                ' SelectedItem is Nothing when a list control has no selection. Both combos
                ' therefore need a selected item, or this access throws.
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
                ' The detail narration is encoded the same way as Narration1 in the header.
                .Item("Narration") = objEncoder.Encode(Me.MULNarration.Text)
                .Item("TxnInsGrpSlNo") = HDNTxnInsGrpSlNo.Value
                .Item("TxnIDHdr") = HDNTxnIDHdr.Value
                .Item("OptnType") = HDNOptnType.Value
                .Item("OptnTypeID") = HDNOptnTypeID.Value
                .Item("OptnID") = HDNOptnID.Value
            End With
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                Dim drctrldef As DataRow
                drctrldef = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drctrldef)
            End If
            ' These values come only from hidden fields and are written back unchanged on each
            ' call.
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = HDN_HDU_PK_ID.Value
                .Item("URL") = HDN_URL.Value
                .Item("DynTlBrChange") = HdnDynTlBrChange.Value
                .Item("DisableAll") = HDNDisableAll.Value
            End With
            ' TBLOMTASK gets no values here. A row is ensured only so that Rows(0) exists for the
            ' call below.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                Dim drctrlOM As DataRow
                drctrlOM = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(drctrlOM)
            End If

            ' This runs last, after every table has a row. It receives the whole DataSet, not just
            ' TBLOMTASK.
            ProcClearOMTaskDS(dsFlds)

        Catch ex As Exception
            Throw
        End Try
    End Function
End Class
End Namespace
