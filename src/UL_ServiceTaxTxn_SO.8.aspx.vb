' Collects this page's form values into one DataSet, the shared dsFlds field, named DETAIL. The
' DataSet holds five one-row tables: grid and totals state, a transaction header, one transaction
' detail line, page control settings, and control-task flags. FnInitDataset rebuilds the tables
' and their columns. FnAssignToDataset then copies the current control values into row 0 of each
' table and hands the DataSet to ProcClearOMTaskDS. FnInitDataset must run first because the
' second method looks tables up by name, and a missing table returns Nothing, so its first .Rows
' access would throw. Both methods rethrow any exception unchanged.
Imports WELNONOFRW.FRW.TTDeveloper

Namespace WELNONO
Partial Public Class UL_ServiceTaxTxn_SO
    Inherits System.Web.UI.Page

     #Region "DsGeneration"
    ''' <summary>
    ''' Replaces dsFlds with a new DataSet on every call, so any values assigned earlier are
    ''' discarded. The function has no As clause and no Return, so it yields Nothing as Object.
    ''' Callers use it only for its effect on dsFlds.
    ''' </summary>
    Public Function FnInitDataset()
        Try
            dsFlds = New DataSet
            dsFlds.DataSetName = "DETAIL"

            'DS for TemplateHdr
            dsFlds.Tables.Add("TBLCONTROL")
            Dim drHdr As DataRow
            Dim dcHdr As DataColumnCollection
            ' The row is added before any columns exist. DataTable allows this: each column added
            ' later gives the existing row its DBNull default, so row 0 starts with every field
            ' null.
            drHdr = dsFlds.Tables("TBLCONTROL").NewRow()
            dsFlds.Tables("TBLCONTROL").Rows.Add(drHdr)
            dcHdr = dsFlds.Tables("TBLCONTROL").Columns
            With dcHdr
                .Add("IBTNo", Type.GetType("System.String"))
                .Add("TranDet_GrdXml", Type.GetType("System.String"))
                .Add("TranDet_TotXml", Type.GetType("System.String"))
                .Add("TranDet_DelRows", Type.GetType("System.String"))
                ' Only these three columns are typed as numbers (Int32 and Double). Every other
                ' column in the DataSet is String, so numeric values assigned to those columns are
                ' stored as text.
                .Add("TranDet_GridRecCnt", Type.GetType("System.Int32"))
                .Add("DrAmt", Type.GetType("System.Double"))
                .Add("CrAmt", Type.GetType("System.Double"))
                .Add("OprBrID", Type.GetType("System.String"))
                .Add("BOID", Type.GetType("System.String"))
            End With

            ' The header table keeps amounts and percentages as strings. Many of its names end in
            ' "1" and run parallel to names in the detail table, so code reading both tables must
            ' use the exact column name.
            dsFlds.Tables.Add("INT_tMiscTxnHdr")
            Dim drDet As DataRow
            Dim dcDet As DataColumnCollection
            drDet = dsFlds.Tables("INT_tMiscTxnHdr").NewRow()
            dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(drDet)
            dcDet = dsFlds.Tables("INT_tMiscTxnHdr").Columns
            With dcDet
                .Add("FASTxnID", Type.GetType("System.String"))
                .Add("BusnDt", Type.GetType("System.String"))
                .Add("InsGrpID", Type.GetType("System.String"))
                .Add("cashamt", Type.GetType("System.String"))
                .Add("TXTCHQNo", Type.GetType("System.String"))
                .Add("TTDCHQDt", Type.GetType("System.String"))
                .Add("TXTInFavour", Type.GetType("System.String"))
                .Add("BrID1", Type.GetType("System.String"))
                .Add("PrdID1", Type.GetType("System.String"))
                .Add("AcctID1", Type.GetType("System.String"))
                .Add("GLHeadID1", Type.GetType("System.String"))
                .Add("DBrID1", Type.GetType("System.String"))
                .Add("DPrdID1", Type.GetType("System.String"))
                .Add("DAcctID1", Type.GetType("System.String"))
                .Add("DGLHeadID1", Type.GetType("System.String"))
                .Add("STApp", Type.GetType("System.String"))
                .Add("STRegNo", Type.GetType("System.String"))
                .Add("STPercent", Type.GetType("System.String"))
                .Add("STAmt", Type.GetType("System.String"))
                .Add("STEligiblePercentage", Type.GetType("System.String"))
                .Add("STGrossAmt", Type.GetType("System.String"))
                .Add("TDSApp", Type.GetType("System.String"))
                .Add("TDSPanNo", Type.GetType("System.String"))
                .Add("TDSPercent", Type.GetType("System.String"))
                .Add("TDSAmt", Type.GetType("System.String"))
                .Add("Narration1", Type.GetType("System.String"))
                .Add("TLimit", Type.GetType("System.String"))
                .Add("TCumAmt", Type.GetType("System.String"))
                .Add("TXTLtaxGLamt", Type.GetType("System.String"))
                .Add("TXTLtaxGL", Type.GetType("System.String"))
            End With
            ' The detail table carries one line. Each branch, product, GL head and account column
            ' comes as a pair, with and without a leading D, and both columns of each pair are
            ' filled from separate controls.
            dsFlds.Tables.Add("INT_tMiscTxnDet")
            Dim drHdr1 As DataRow
            Dim dcHdr1 As DataColumnCollection
            drHdr1 = dsFlds.Tables("INT_tMiscTxnDet").NewRow()
            dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(drHdr1)
            dcHdr1 = dsFlds.Tables("INT_tMiscTxnDet").Columns
            With dcHdr1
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
            ' Holds page-level settings read from hidden fields, one row only.
            dsFlds.Tables.Add("TBLCONTROLDEF")
            Dim drControlDef As DataRow
            Dim dcControlDef As DataColumnCollection
            drControlDef = dsFlds.Tables("TBLCONTROLDEF").NewRow()
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drControlDef)
            dcControlDef = dsFlds.Tables("TBLCONTROLDEF").Columns
            With dcControlDef
                .Add("HDU_PK_ID", Type.GetType("System.String"))
                .Add("URL", Type.GetType("System.String"))
                .Add("DynTlBrChange", Type.GetType("System.String"))
                .Add("DisableAll", Type.GetType("System.String"))
            End With
            ' Columns hold per-control flags keyed by CTLID. FnAssignToDataset never writes them
            ' directly.
            dsFlds.Tables.Add("TBLOMTASK")
            Dim dr As DataRow
            Dim dc As DataColumnCollection
            dr = dsFlds.Tables("TBLOMTASK").NewRow()
            dsFlds.Tables("TBLOMTASK").Rows.Add(dr)
            dc = dsFlds.Tables("TBLOMTASK").Columns
            With dc
                .Add("CTLID", Type.GetType("System.String"))
                .Add("ENABLE", Type.GetType("System.String"))
                .Add("VISIBLE", Type.GetType("System.String"))
                .Add("READONLY", Type.GetType("System.String"))
                .Add("ROWHIDE", Type.GetType("System.String"))
                .Add("CLEARCTL", Type.GetType("System.String"))
                .Add("FOCUSTOCTRL", Type.GetType("System.String"))
            End With
        Catch
            ' The bare Throw rethrows the same exception with its stack trace, so this Try adds no
            ' handling of its own.
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Writes only row 0 of each table, so at most one header, one detail line and one control row
    ''' reach the DataSet per call. Like FnInitDataset, it returns Nothing.
    ''' </summary>
    Public Function FnAssignToDataset()
        Try
            Dim drHdr As DataRow
            Dim drDet As DataRow
            Dim drHdr1 As DataRow
            Dim drControlDef As DataRow
            Dim drOMTaskAE As DataRow
            ' Re-adds a row only when the table is empty, for example after its rows were cleared.
            ' A table that already has a row is overwritten in place, never extended, so repeated
            ' calls stay at one row.
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                drHdr = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(drHdr)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("IBTNo") = HDNIBTNo.Value
                ' The grid's state goes in as three serialized strings (rows, totals, deleted
                ' rows) plus a record count for the Int32 column. No grid rows are copied into a
                ' table of their own.
                .Item("TranDet_GrdXml") = GRDTranDet.GetGridXml
                .Item("TranDet_TotXml") = GRDTranDet.GetTotXml
                .Item("TranDet_DelRows") = GRDTranDet.GetDelRows
                .Item("TranDet_GridRecCnt") = GRDTranDet.GetRecCnt
                ' NumericValue feeds the Double columns directly. Elsewhere, similar controls are
                ' read through .Text into String columns.
                .Item("DrAmt") = TTNDrAmt.NumericValue
                .Item("CrAmt") = TTNCrAmt.NumericValue
                .Item("OprBrID") = HDNOprBrID.Value
                .Item("BOID") = HDNBOID.Value
            End With
            If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then
                drHdr1 = dsFlds.Tables("INT_tMiscTxnHdr").NewRow()
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(drHdr1)
            End If
            With dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)
                .Item("FASTxnID") = TXTFASTxnID.Text
                .Item("BusnDt") = LBLBusnDt.Text
                .Item("InsGrpID") = HDNInsGrpID.Value
                ' This String column takes the NumericValue of TTNChquehAmt, so the number is
                ' converted to its text form when stored.
                .Item("cashamt") = TTNChquehAmt.NumericValue
                .Item("TXTCHQNo") = TXTCHQNo.Text
                .Item("TTDCHQDt") = TTDCHQDt.Text
                .Item("TXTInFavour") = TXTInFavour.Text
                .Item("DBrID1") = DTXTBrID1.Text
                .Item("BrID1") = TXTBrID1.Text
                .Item("DPrdID1") = DTXTPrdID1.Text
                .Item("PrdID1") = TXTPrdID1.Text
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
                ' The stored value is objEncoder's output rather than the raw typed narration, and
                ' MULNarration on the detail line is handled the same way. Anything reading
                ' Narration1 gets the encoded form.
                .Item("Narration1") = objEncoder.Encode(MULNarration1.Text)
                .Item("TLimit") = TTNTLimit.Text
                .Item("TCumAmt") = TTNTCumAmt.Text
                .Item("TXTLtaxGL") = TXTLtaxGL.Text
                .Item("TXTLtaxGLamt") = TXTLtaxGLamt.Text
            End With
            If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                drDet = dsFlds.Tables("INT_tMiscTxnDet").NewRow()
                dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(drDet)
            End If
            With dsFlds.Tables("INT_tMiscTxnDet").Rows(0)
                ' SelectedItem returns Nothing when no item is selected, so an empty selection in
                ' CBOTxnType or CBOTxnCyID raises a NullReferenceException, which the Catch
                ' rethrows.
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
                .Item("Narration") = objEncoder.Encode(MULNarration.Text)
                ' These hidden fields carry identifiers for the current transaction and option
                ' through the round trip unchanged.
                .Item("TxnInsGrpSlNo") = HDNTxnInsGrpSlNo.Value
                .Item("TxnIDHdr") = HDNTxnIDHdr.Value
                .Item("OptnType") = HDNOptnType.Value
                .Item("OptnTypeID") = HDNOptnTypeID.Value
                .Item("OptnID") = HDNOptnID.Value
            End With
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                drControlDef = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drControlDef)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                ' All four settings are copied from hidden fields as strings, with no checking.
                .Item("HDU_PK_ID") = HDN_HDU_PK_ID.Value
                .Item("URL") = HDN_URL.Value
                .Item("DynTlBrChange") = HdnDynTlBrChange.Value
                .Item("DisableAll") = HDNDisableAll.Value
            End With
            ' Only makes sure TBLOMTASK has a row. None of its columns are set here, so its row
            ' keeps whatever values it already had.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                drOMTaskAE = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(drOMTaskAE)
            End If
            ' Called last, after all the other tables are filled, with the whole DataSet rather
            ' than just TBLOMTASK.
            ProcClearOMTaskDS(dsFlds)
        Catch
            ' Rethrows unchanged, so the caller sees the original failure, such as a missing table
            ' or an empty combo selection.
            Throw
        End Try
    End Function
#End Region
End Class
End Namespace
