' Builds and fills a five-table DataSet named DETAIL that holds the state of a transaction entry
' page: a control table for the grid and totals, a header row with cheque, service tax, TDS and
' GST fields, a detail row, a page-definition row and a per-control flag row. FnInitDataset
' creates the schema with one empty row per table, and FnAssignToDataset later copies the current
' control values into row 0 of each table. The second method looks every table up by name, so
' FnInitDataset must already have run on the same dsFlds; it recreates a missing row but never a
' missing table. Each table carries a single row, so every read and write targets Rows(0). After
' filling, the whole dataset is handed to ProcClearOMTaskDS.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports WELNONOFRW.FRW
Imports System.Web.Services

Namespace WELNONO
Partial Public Class UL_ServiceTaxTxn_AddCPV
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Replaces dsFlds with a fresh DataSet, so values from any earlier fill are discarded. It
    ''' declares no return type and returns nothing; callers use it only for its effect on dsFlds.
    ''' </summary>
    Public Function FnInitDataset()
        Try

            dsFlds = New DataSet
            dsFlds.DataSetName = "DETAIL"
            dsFlds.Tables.Add("TBLCONTROL")
            Dim R As DataRow
            ' The row is added before any column exists, and each column added afterwards gives
            ' this row DBNull, so every field reads as DBNull until FnAssignToDataset writes it.
            R = dsFlds.Tables("TBLCONTROL").NewRow
            dsFlds.Tables("TBLCONTROL").Rows.Add(R)
            With dsFlds.Tables("TBLCONTROL").Columns
                .Add("IBTNo", System.Type.GetType("System.String"))
                .Add("TranDet_GrdXml", System.Type.GetType("System.String"))
                .Add("TranDet_TotXml", System.Type.GetType("System.String"))
                .Add("TranDet_DelRows", System.Type.GetType("System.String"))
                ' This column is Int32 and the two amount columns are Double, so values assigned
                ' to them are converted on assignment, and a value that cannot convert throws
                ' inside FnAssignToDataset.
                .Add("TranDet_GridRecCnt", System.Type.GetType("System.Int32"))
                .Add("DrAmt", System.Type.GetType("System.Double"))
                .Add("CrAmt", System.Type.GetType("System.Double"))
                .Add("OprBrID", System.Type.GetType("System.String"))
                .Add("BOID", System.Type.GetType("System.String"))
            End With
            ' Every header column is String, including amounts and percentages, so numeric control
            ' values are stored here as text.
            dsFlds.Tables.Add("INT_tMiscTxnHdr")
            R = dsFlds.Tables("INT_tMiscTxnHdr").NewRow
            dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(R)
            With dsFlds.Tables("INT_tMiscTxnHdr").Columns
                .Add("FASTxnID", System.Type.GetType("System.String"))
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
                .Add("StCode", System.Type.GetType("System.String"))
                .Add("GSTNo", System.Type.GetType("System.String"))
                .Add("GST", System.Type.GetType("System.String"))
            End With
            ' Only one detail row is kept; grid content travels separately as the strings in the
            ' TranDet_ columns of TBLCONTROL.
            dsFlds.Tables.Add("INT_tMiscTxnDet")
            R = dsFlds.Tables("INT_tMiscTxnDet").NewRow
            dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(R)
            With dsFlds.Tables("INT_tMiscTxnDet").Columns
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
            dsFlds.Tables.Add("TBLCONTROLDEF")
            R = dsFlds.Tables("TBLCONTROLDEF").NewRow
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(R)
            With dsFlds.Tables("TBLCONTROLDEF").Columns
                .Add("HDU_PK_ID", System.Type.GetType("System.String"))
                .Add("URL", System.Type.GetType("System.String"))
                .Add("DynTlBrChange", System.Type.GetType("System.String"))
                .Add("DisableAll", System.Type.GetType("System.String"))
            End With
            ' These columns are never written by FnAssignToDataset; that method only makes sure
            ' the row exists before passing the dataset on.
            dsFlds.Tables.Add("TBLOMTASK")
            R = dsFlds.Tables("TBLOMTASK").NewRow
            dsFlds.Tables("TBLOMTASK").Rows.Add(R)
            With dsFlds.Tables("TBLOMTASK").Columns
                ''FOR OTM DATATABLE 
                .Add("CTLID", System.Type.GetType("System.String"))
                .Add("ENABLE", System.Type.GetType("System.String"))
                .Add("VISIBLE", System.Type.GetType("System.String"))
                .Add("READONLY", System.Type.GetType("System.String"))
                .Add("ROWHIDE", System.Type.GetType("System.String"))
                .Add("CLEARCTL", System.Type.GetType("System.String"))
                .Add("FOCUSTOCTRL", System.Type.GetType("System.String"))
            End With
        Catch
            ' Rethrows the same exception with its stack trace kept; a failure partway leaves
            ' dsFlds holding only the tables added so far.
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Copies the page's current control values into row 0 of each table. Because tables are found
    ''' by name, a table missing from dsFlds makes Tables(name) return Nothing and the following
    ''' .Rows access fails.
    ''' </summary>
    Public Function FnAssignToDataset()
        Try
            ' Recreates the single row if it has been removed; only Rows(0) is ever written, so
            ' any extra rows are left untouched.
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                Dim R As DataRow
                R = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(R)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("IBTNo") = HDNIBTNo.Value
                'Key Detail Table
                .Item("TranDet_GrdXml") = GRDTranDet.GetGridXml
                .Item("TranDet_TotXml") = GRDTranDet.GetTotXml
                .Item("TranDet_DelRows") = GRDTranDet.GetDelRows
                .Item("TranDet_GridRecCnt") = GRDTranDet.GetRecCnt
                ' NumericValue goes into a Double column, so the debit and credit totals keep
                ' their numeric type, unlike the String amounts in the header.
                .Item("DrAmt") = TTNDrAmt.NumericValue
                .Item("CrAmt") = TTNCrAmt.NumericValue
                .Item("OprBrID") = HDNOprBrID.Value
                .Item("BOID") = HDNBOID.Value
            End With
            If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then
                Dim R As DataRow
                R = dsFlds.Tables("INT_tMiscTxnHdr").NewRow
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(R)
            End If
            With dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)
                .Item("FASTxnID") = TXTFASTxnID.Text
                .Item("BusnDt") = LBLBusnDt.Text
                .Item("InsGrpID") = HDNInsGrpID.Value
                ' A numeric value assigned to a String column is stored as its string form.
                .Item("cashamt") = TTNChquehAmt.NumericValue
                .Item("TXTCHQNo") = TXTCHQNo.Text
                .Item("TTDCHQDt") = TTDCHQDt.Text
                .Item("TXTInFavour") = TXTInFavour.Text
                .Item("DBrID1") = DTXTBrID1.Text
                .Item("BrID1") = TXTBrID1.Text
                .Item("StCode") = TXTStCode.Text
                .Item("GSTNo") = TXTGSTNo.Text
                .Item("GST") = TXTGST.Text

                .Item("DPrdID1") = DTXTPrdID1.Text
                .Item("PrdID1") = TXTPrdID1.Text
                ' The column was declared as DGLHeadID1; a name lookup on the column collection
                ' falls back to a case-insensitive match when no exact match exists, so DGlHeadID1
                ' reaches it.
                .Item("DGlHeadID1") = DTXTGlHeadID1.Text
                .Item("GlHeadID1") = TXTGlHeadID1.Text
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

                ' The narration is passed through objEncoder.Encode before it is stored, so
                ' anything that reads Narration1 back gets the encoded form rather than the raw
                ' text.
                .Item("Narration1") = objEncoder.Encode(MULNarration1.Text)
                .Item("TLimit") = TTNTLimit.Text
                .Item("TCumAmt") = TTNTCumAmt.Text
                .Item("StCode") = TXTStCode.Text
                .Item("GSTNo") = TXTGSTNo.Text
                .Item("GST") = TXTGST.Text

            End With

            If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                Dim R As DataRow
                R = dsFlds.Tables("INT_tMiscTxnDet").NewRow
                dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(R)
            End If
            With dsFlds.Tables("INT_tMiscTxnDet").Rows(0)
                ' SelectedItem.Value stores the option's value, not its displayed text.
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
                ' The detail narration is encoded in the same way as Narration1 in the header.
                .Item("Narration") = objEncoder.Encode(MULNarration.Text)
                .Item("TxnInsGrpSlNo") = HDNTxnInsGrpSlNo.Value
                .Item("TxnIDHdr") = HDNTxnIDHdr.Value
                .Item("OptnType") = HDNOptnType.Value
                .Item("OptnTypeID") = HDNOptnTypeID.Value
                .Item("OptnID") = HDNOptnID.Value
            End With
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                Dim R As DataRow
                R = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(R)
            End If
            ' These page-level settings come from hidden fields, so they round-trip whatever the
            ' page last held.
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = HDN_HDU_PK_ID.Value
                .Item("URL") = HDN_URL.Value
                .Item("DynTlBrChange") = HdnDynTlBrChange.Value
                .Item("DisableAll") = HDNDisableAll.Value
            End With

            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                Dim R As DataRow
                R = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(R)
            End If
            ' The row is guaranteed to exist before ProcClearOMTaskDS receives the whole dataset.
            Call Me.ProcClearOMTaskDS(dsFlds)
        Catch
            ' Nothing is rolled back, so if an assignment fails, the tables written before it keep
            ' their new values while the later tables keep their old ones.
            Throw
        End Try
    End Function
End Class
End Namespace
