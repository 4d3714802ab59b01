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
    ''' Builds dsFlds with five tables of one row each. It returns Nothing; the result is left in
    ''' dsFlds for FnAssignToDataset to fill.
    ''' </summary>
    Public Function FnInitDataset() 'Initializing the dataset and tables
        Dim dr As System.Data.DataRow
        Dim dc As System.Data.DataColumnCollection
        Dim dt As System.Type
        Try
            ' Replacing dsFlds discards every value already gathered, so this must run before
            ' FnAssignToDataset and not after it.
            dsFlds = New DataSet
            ' DataSetName becomes the root element name when the dataset is written out as XML.
            dsFlds.DataSetName = "DETAIL"
            'TBLCONTROL (Columns related to the actual Transaction Form)
            '=========================================================
            dsFlds.Tables.Add("TBLCONTROL")
            ' The row is added before any column exists. Columns added afterwards appear in that
            ' row as DBNull until FnAssignToDataset sets them.
            dr = dsFlds.Tables("TBLCONTROL").NewRow()
            dsFlds.Tables("TBLCONTROL").Rows.Add(dr)
            dc = dsFlds.Tables("TBLCONTROL").Columns
            With dc
                ' These column names must match the Item names used in FnAssignToDataset exactly.
                ' A mismatch only shows up at assignment time, as an ArgumentException.
                .Add("IBTNo", System.Type.GetType("System.String"))
                .Add("TranDet_GrdXml", System.Type.GetType("System.String"))
                .Add("TranDet_TotXml", System.Type.GetType("System.String"))
                .Add("TranDet_DelRows", System.Type.GetType("System.String"))
                ' GridRecCnt, DrAmt and CrAmt are the only non-string columns in the dataset.
                ' Every header and detail figure, including the tax amounts and percentages, is
                ' kept as text.
                .Add("TranDet_GridRecCnt", System.Type.GetType("System.Int32"))
                .Add("DrAmt", System.Type.GetType("System.Double"))
                .Add("CrAmt", System.Type.GetType("System.Double"))
                .Add("OprBrID", System.Type.GetType("System.String"))
                .Add("BOID", System.Type.GetType("System.String"))
            End With
            'INT_tMiscTxnHdr
            '================
            dsFlds.Tables.Add("INT_tMiscTxnHdr")
            dr = dsFlds.Tables("INT_tMiscTxnHdr").NewRow()
            dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(dr)
            dc = dsFlds.Tables("INT_tMiscTxnHdr").Columns

            With dc
                .Add("FASTxnID", Type.GetType("System.String"))
                .Add("BusnDt", System.Type.GetType("System.String"))
                .Add("InsGrpID", System.Type.GetType("System.String"))
                ' cashamt is typed String although it receives TTNChquehAmt.NumericValue, so the
                ' amount is stored in its text form.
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
            dr = dsFlds.Tables("TBLOMTASK").NewRow()
            dsFlds.Tables("TBLOMTASK").Rows.Add(dr)
            dc = dsFlds.Tables("TBLOMTASK").Columns
            With dc
                ' These columns are defined here, but FnAssignToDataset copies none of them from
                ' the form.
                .Add("CTLID", System.Type.GetType("System.String"))
                .Add("ENABLE", System.Type.GetType("System.String"))
                .Add("VISIBLE", System.Type.GetType("System.String"))
                .Add("READONLY", System.Type.GetType("System.String"))
                .Add("ROWHIDE", System.Type.GetType("System.String"))
                .Add("CLEARCTL", System.Type.GetType("System.String"))
                .Add("FOCUSTOCTRL", System.Type.GetType("System.String"))
            End With
        Catch ex As Exception
            ' Throw with no argument rethrows the same exception with its original stack trace, so
            ' callers see where the failure began.
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Copies the current form values into row 0 of each table. FnInitDataset must have run and
    ''' objEncoder must be set before this is called. A table that is missing, as opposed to empty,
    ''' fails with NullReferenceException.
    ''' </summary>
    Public Function FnAssignToDataset()
        Try

            ' A table whose rows were cleared gets a fresh row here. Only row 0 is ever written,
            ' and any later rows are left as they are.
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                Dim drctrl As DataRow
                drctrl = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(drctrl)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("IBTNo") = HDNIBTNo.Value.ToString
                .Item("TranDet_GrdXml") = GRDTranDet.GetGridXml
                .Item("TranDet_TotXml") = GRDTranDet.GetTotXml
                .Item("TranDet_DelRows") = GRDTranDet.GetDelRows
                .Item("TranDet_GridRecCnt") = Me.GRDTranDet.GetRecCnt
                .Item("DrAmt") = TTNDrAmt.NumericValue
                .Item("CrAmt") = TTNCrAmt.NumericValue
                .Item("OprBrID") = HDNOprBrID.Value.ToString
                .Item("BOID") = HDNBOID.Value.ToString
            End With
            If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then
                Dim drheader As DataRow
                drheader = dsFlds.Tables("INT_tMiscTxnHdr").NewRow()
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(drheader)
            End If
            With dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)
                ' The TTtext controls are read through a TextBox cast. The cast throws
                ' InvalidCastException unless the control is a TextBox at run time.
                .Item("FASTxnID") = CType(TXTFASTxnID, System.Web.UI.WebControls.TextBox).Text.ToString()
                .Item("BusnDt") = LBLBusnDt.Text.ToString
                .Item("InsGrpID") = HDNInsGrpID.Value.ToString
                .Item("cashamt") = TTNChquehAmt.NumericValue
                .Item("TXTCHQNo") = TXTCHQNo.Text.ToString
                .Item("TTDCHQDt") = TTDCHQDt.Text.ToString
                .Item("TXTInFavour") = TXTInFavour.Text.ToString
                .Item("DBrID1") = DTXTBrID1.Text.ToString
                .Item("DStCode") = DTXTStCode.Text.ToString
                .Item("BrID1") = CType(TXTBrID1, System.Web.UI.WebControls.TextBox).Text.ToString()
                .Item("StCode") = CType(TXTStCode, System.Web.UI.WebControls.TextBox).Text.ToString()
                .Item("GSTNo") = CType(TXTGSTNo, System.Web.UI.WebControls.TextBox).Text.ToString()
                .Item("GST") = CType(TXTGST, System.Web.UI.WebControls.TextBox).Text.ToString()
                .Item("DPrdID1") = DTXTPrdID1.Text.ToString
                .Item("PrdID1") = CType(TXTPrdID1, System.Web.UI.WebControls.TextBox).Text.ToString()
                .Item("DGlHeadID1") = DTXTGlHeadID1.Text.ToString
                .Item("GlHeadID1") = CType(TXTGLHeadID1, System.Web.UI.WebControls.TextBox).Text.ToString()
                .Item("DAcctID1") = DTXTAcctID1.Text.ToString
                .Item("AcctID1") = CType(TXTAcctID1, System.Web.UI.WebControls.TextBox).Text.ToString()
                .Item("STApp") = CType(TXTSTApp, System.Web.UI.WebControls.TextBox).Text.ToString()
                .Item("TDSApp") = CType(TXTTDSApp, System.Web.UI.WebControls.TextBox).Text.ToString()
                .Item("STRegNo") = CType(TTNSTRegNo, System.Web.UI.WebControls.TextBox).Text.ToString()
                .Item("STPercent") = CType(TTNSTPercent, System.Web.UI.WebControls.TextBox).Text.ToString()
                .Item("STAmt") = CType(TTNSTAmt, System.Web.UI.WebControls.TextBox).Text.ToString()
                .Item("STEligiblePercentage") = CType(TTNSTEligiblePercentage, System.Web.UI.WebControls.TextBox).Text.ToString()
                .Item("STGrossAmt") = CType(TTNSTGrossAmt, System.Web.UI.WebControls.TextBox).Text.ToString()
                .Item("TDSPanNo") = CType(TXTTDSPanNo, System.Web.UI.WebControls.TextBox).Text.ToString()
                .Item("TDSPercent") = CType(TTNTDSPercent, System.Web.UI.WebControls.TextBox).Text.ToString()
                .Item("TDSAmt") = CType(TTNTDSAmt, System.Web.UI.WebControls.TextBox).Text.ToString()
                ' Only the two narrations pass through objEncoder. Every other field is stored
                ' exactly as the form holds it.
                .Item("Narration1") = objEncoder.Encode(Me.MULNarration1.Text.ToString)
                .Item("TLimit") = CType(TTNTLimit, System.Web.UI.WebControls.TextBox).Text.ToString()
                .Item("TCumAmt") = CType(TTNTCumAmt, System.Web.UI.WebControls.TextBox).Text.ToString()
                .Item("TXTLtaxGL") = TXTLtaxGL.Text.ToString
                .Item("TXTLtaxGLamt") = TXTLtaxGLamt.Text.ToString
                .Item("StCode") = CType(TXTStCode, System.Web.UI.WebControls.TextBox).Text.ToString()
                .Item("GSTNo") = CType(TXTGSTNo, System.Web.UI.WebControls.TextBox).Text.ToString()
                .Item("GST") = CType(TXTGST, System.Web.UI.WebControls.TextBox).Text.ToString()

            End With
            If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                Dim drdetail As DataRow
                drdetail = dsFlds.Tables("INT_tMiscTxnDet").NewRow()
                dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(drdetail)
            End If
            With dsFlds.Tables("INT_tMiscTxnDet").Rows(0)
                ' SelectedItem is Nothing when the list is empty, and that fails here with
                ' NullReferenceException before any detail value is stored.
                .Item("TxnType") = CBOTxnType.SelectedItem.Value.ToString
                .Item("TxnCyID") = CBOTxnCyID.SelectedItem.Value.ToString
                .Item("ValueDt") = TTDValueDt.Text.ToString
                .Item("DBrID") = DTXTBrID.Text.ToString
                .Item("BrID") = CType(TXTBrID, System.Web.UI.WebControls.TextBox).Text.ToString()
                .Item("DPrdID") = DTXTPrdID.Text.ToString
                .Item("PrdID") = CType(TXTPrdID, System.Web.UI.WebControls.TextBox).Text.ToString()
                .Item("DGlHeadID") = DTXTGlHeadID.Text.ToString
                .Item("GlHeadID") = CType(TXTGlHeadID, System.Web.UI.WebControls.TextBox).Text.ToString()
                .Item("DAcctID") = DTXTAcctID.Text.ToString
                .Item("AcctID") = CType(TXTAcctID, System.Web.UI.WebControls.TextBox).Text.ToString()
                .Item("Narration") = objEncoder.Encode(Me.MULNarration.Text.ToString)
                .Item("TxnInsGrpSlNo") = HDNTxnInsGrpSlNo.Value.ToString
                .Item("TxnIDHdr") = HDNTxnIDHdr.Value.ToString
                .Item("OptnType") = HDNOptnType.Value.ToString
                .Item("OptnTypeID") = HDNOptnTypeID.Value.ToString
                .Item("OptnID") = HDNOptnID.Value.ToString
            End With
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                Dim drctrldef As DataRow
                drctrldef = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drctrldef)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = HDN_HDU_PK_ID.Value.ToString
                .Item("URL") = HDN_URL.Value.ToString
                .Item("DynTlBrChange") = HdnDynTlBrChange.Value.ToString
                .Item("DisableAll") = HDNDisableAll.Value.ToString
            End With
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                Dim drctrlOM As DataRow
                drctrlOM = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(drctrlOM)
            End If

            ' The TBLOMTASK row is made to exist before the whole dataset is handed to
            ' ProcClearOMTaskDS.
            ProcClearOMTaskDS(dsFlds)

        Catch ex As Exception
            Throw
        End Try
    End Function
End Class
End Namespace
