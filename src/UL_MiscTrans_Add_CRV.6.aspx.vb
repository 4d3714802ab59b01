' Keeps this page's form state in dsFlds, an in-memory DataSet of five named tables, and copies it
' to and from the page controls. FnInitDataset builds the tables, each with one row.
' FnAssignToDataset copies control values into row 0 of each table, and FnRetriveFromDs copies row
' 0 back into the controls. Those two must run after FnInitDataset, because they look tables up by
' name. The clear, enable and focus routines only reset or toggle controls and never touch dsFlds.
#Region "NameSpace"

Namespace WELNONO
#End Region

    Partial Public Class UL_MiscTrans_Add_CRV
        Inherits System.Web.UI.Page

#Region "Function to Initialize DataSet"
        ''' <summary>
        ''' Replaces dsFlds with a new DataSet named DETAIL, so any earlier contents are discarded.
        ''' A table name that FnAssignToDataset or FnRetriveFromDs looks up but this routine never
        ''' created returns Nothing, and their Rows access then throws.
        ''' </summary>
        Public Function FnInitDataset()
            Try
                Dim objdt As Data.DataTable
                Dim objdr As Data.DataRow
                Dim objdc As Data.DataColumnCollection
                dsFlds = New Data.DataSet
                dsFlds.DataSetName = "DETAIL"

                ' The row is added before its columns exist. Columns added later still apply to
                ' that row, and each cell starts as DBNull because no column is given a default
                ' value.
                dsFlds.Tables.Add("TBLCONTROL")
                objdr = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(objdr)
                objdc = dsFlds.Tables("TBLCONTROL").Columns
                With objdc
                    .Add("IBTNo", Type.GetType("System.String"))
                    .Add("TranDet_GrdXml", Type.GetType("System.String"))
                    .Add("TranDet_TotXml", Type.GetType("System.String"))
                    .Add("TranDet_DelRows", Type.GetType("System.String"))
                    ' TranDet_GridRecCnt, DrAmt and CrAmt are the only non-string columns in the
                    ' dataset. Values assigned to them are converted on assignment, so a value
                    ' that cannot convert fails in FnAssignToDataset itself.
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
                    ' TTNDAcctlsas is also a column of INT_tMiscTxnDet, and FnAssignToDataset
                    ' fills both columns from the same control.
                    .Add("TTNDAcctlsas", Type.GetType("System.String"))
                    ' cashamt is a String column, even though it is filled from
                    ' TTNCashAmt.NumericValue and read back with the "Double" type name.
                    .Add("cashamt", Type.GetType("System.String"))
                End With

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
                    .Add("TTNDAcctlsas", Type.GetType("System.String"))
                End With

                'TBLCONTROLDEF
                dsFlds.Tables.Add("TBLCONTROLDEF")
                objdr = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(objdr)
                objdc = dsFlds.Tables("TBLCONTROLDEF").Columns
                With objdc
                    ' TBLCONTROLDEF holds hidden-field values that are copied unchanged in both
                    ' directions.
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
                    ' TBLOMTASK holds per-control flags keyed by CTLID. This page only ensures
                    ' that its row exists, then hands the dataset to ProcClearOMTaskDS or
                    ' FnGetOMTaskGroup.
                    .Add("CTLID", Type.GetType("System.String"))
                    .Add("ENABLE", Type.GetType("System.String"))
                    .Add("VISIBLE", Type.GetType("System.String"))
                    .Add("READONLY", Type.GetType("System.String"))
                    .Add("ROWHIDE", Type.GetType("System.String"))
                    .Add("CLEARCTL", Type.GetType("System.String"))
                    .Add("FOCUSTOCTRL", Type.GetType("System.String"))
                End With

            Catch
                ' The bare Throw rethrows the original exception with its stack intact. Every
                ' method in this class ends with the same pattern.
                Throw
            End Try
        End Function

#End Region

#Region "Function to Assign Values from UI Componenets to DataSet"
        ''' <summary>
        ''' Writes only row 0 of each table, and any further rows are left untouched. Each block
        ''' first adds a row if its table is empty, so the routine also works after a table has been
        ''' emptied since FnInitDataset.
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
                    ' The grid is stored as four values: its rows as XML, its totals as XML, its
                    ' deleted rows and its record count. FnRetriveFromDs assigns all four back to
                    ' the same grid properties.
                    .Item("TranDet_GrdXml") = GRDTranDet.GetGridXml
                    .Item("TranDet_TotXml") = GRDTranDet.GetTotXml
                    .Item("TranDet_DelRows") = GRDTranDet.GetDelRows
                    .Item("TranDet_GridRecCnt") = GRDTranDet.GetRecCnt
                    ' NumericValue goes into the Double columns. On the way back these are read
                    ' with the "Double" type name and assigned to Text.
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
                    ' The checkbox state is stored in the String column IsRvrsl through
                    ' FnRtnBlnValue. FnRetriveFromDs hands that string to FnSetBlnValue.
                    .Item("IsRvrsl") = FnRtnBlnValue(CHKIsRvrsl)
                    .Item("BusnDt") = LBLBusnDt.Text
                    .Item("InsGrpID") = HDNInsGrpID.Value
                    .Item("TTNDAcctlsas") = TTNDAcctlsas.Text
                    .Item("cashamt") = TTNCashAmt.NumericValue
                End With

                'INT_tMiscTxnDet
                If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                    objdr = dsFlds.Tables("INT_tMiscTxnDet").NewRow
                    dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(objdr)
                End If
                objInt_tMiscTxnDet = dsFlds.Tables("INT_tMiscTxnDet").Rows(0)
                With objInt_tMiscTxnDet
                    ' Both combos need a selection. Without one, SelectedItem is Nothing and
                    ' reading .Value throws, which the Catch rethrows.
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
                    ' These hidden-field values round-trip unchanged through TBLCONTROLDEF.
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
                ' This page writes nothing into TBLOMTASK itself. It only guarantees the row, then
                ' passes the whole dataset to ProcClearOMTaskDS.
                ProcClearOMTaskDS(dsFlds)
            Catch
                Throw
            End Try
        End Function
#End Region

#Region "Function to Assign Values from DataBase to DataSet"
        ''' <summary>
        ''' Reverses FnAssignToDataset by reading row 0 of each table into the controls. Cells go
        ''' through FnChkDBNull with the type name the control expects, so the DBNull cells of a
        ''' freshly added row still yield a control value. The empty-table guards run here too, so a
        ''' missing row is created rather than causing a failed Rows(0) lookup.
        ''' </summary>
        Public Function FnRetriveFromDs()
            Try
                ' The four status-bar texts come from FnRtnColValue by key, before any table is
                ' read.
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
                    ' The record count is read with "Int32" to match the Int32 column created in
                    ' FnInitDataset.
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
                    ' IsRvrsl is read as a string and handed to FnSetBlnValue, mirroring the
                    ' FnRtnBlnValue call in FnAssignToDataset.
                    FnSetBlnValue(CHKIsRvrsl, FnChkDBNull(.Item("IsRvrsl"), "String"))
                    LBLBusnDt.Text = FnChkDBNull(.Item("BusnDt"), "String")
                    HDNInsGrpID.Value = FnChkDBNull(.Item("InsGrpID"), "String")
                    TTNCashAmt.Text = FnChkDBNull(.Item("cashamt"), "Double")
                End With

                If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                    objdr = dsFlds.Tables("INT_tMiscTxnDet").NewRow
                    dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(objdr)
                End If
                objInt_tMiscTxnDet = dsFlds.Tables("INT_tMiscTxnDet").Rows(0)
                With objInt_tMiscTxnDet
                    ' ClearSelection runs first, so the item found next is the only one selected.
                    ' FindByValue returns Nothing when the stored value is not an item value, and
                    ' setting Selected then throws. So TxnType and TxnCyID must match list values,
                    ' including whatever value FnChkDBNull gives for a DBNull cell.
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

                ' As on the assign side, TBLOMTASK only gets a guaranteed row before the whole
                ' dataset goes to FnGetOMTaskGroup.
                If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                    objdr = dsFlds.Tables("TBLOMTASK").NewRow
                    dsFlds.Tables("TBLOMTASK").Rows.Add(objdr)
                End If
                FnGetOMTaskGroup(dsFlds)
            Catch
                Throw
            End Try
        End Function
#End Region

#Region "Control Manipulation Functions "

    
#Region "Function to Clear Parent Form Controls "
        Public Function FnClearParentFrmCtls()
            Try


            Catch
                Throw
            End Try
        End Function
#End Region

#Region "Function to Clear  Controls "
        ''' <summary>
        ''' Resets the data-entry controls and most hidden fields, and clears the grid through
        ''' ClearGrid. CBOTxnCyID, TTDValueDt, DTXTBrID, TXTBrID, LBLBusnDt and HDNOprBrID are not
        ''' reset here or in FnClearKeyCtls. HDNIBTNo and TXTFASTxnID are reset only in
        ''' FnClearKeyCtls.
        ''' </summary>
        Public Function FnClearCtls()
            Try
                FnSetBlnValue(CHKIsRvrsl, False)
                GRDTranDet.ClearGrid()

                ' Only the selection is cleared and the list items stay. A later FindByValue in
                ' FnRetriveFromDs can therefore still find them.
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


            Catch
                Throw
            End Try
        End Function
#End Region

#Region "Function to Clear Parent Form Key Controls "
        Public Function FnClearParentFrmKeyCtls()
            Try

            Catch
                Throw
            End Try
        End Function
#End Region

#Region "Function to Clear Key Controls "
        ''' <summary>
        ''' Clears the two key values, HDNIBTNo and TXTFASTxnID, which FnClearCtls leaves alone.
        ''' </summary>
        Public Function FnClearKeyCtls()
            Try
                HDNIBTNo.Value = ""

                TXTFASTxnID.Text = ""

            Catch
                Throw
            End Try
        End Function
#End Region

#Region "Function to Set Focus to First Control "
        ''' <summary>
        ''' Both IsChildPage branches do the same thing. Focus moves to CBOTxnType only while it is
        ''' enabled, so after FnEnableCtls(False) the focus is left where it is.
        ''' </summary>
        Public Function FnFocusToFirstCtl()
            Try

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
#End Region

#Region "Function to Enable Controls"
        Public Function FnEnableParentFrmCtls(ByVal Enabled As Boolean)
            Try

            Catch
                Throw
            End Try
        End Function
#End Region

#Region "Function to Enable Controls"
        ''' <summary>
        ''' Switches the editable entry controls together. btnAddToGRDTranDet is set through a
        ''' Disabled flag, so it takes the inverse of Enabled. The DTXT boxes, TTNCashAmt and the
        ''' key controls are not switched here; FnEnableKeyCtls handles the key controls.
        ''' </summary>
        Public Function FnEnableCtls(ByVal Enabled As Boolean)
            Try

                CHKIsRvrsl.Enabled = Enabled
                GRDTranDet.Enabled = Enabled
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
#End Region

#Region "Function to Enable Parent Form Buttons"
        Public Function FnEnableParentFrmBtnCtls(ByVal Enabled As Boolean)
            Try

            Catch
                Throw
            End Try
        End Function
#End Region

#Region "Function to Enable Buttons"
        Public Function FnEnableBtnCtls(ByVal Enabled As Boolean)
            Try

            Catch
                Throw
            End Try
        End Function
#End Region

#Region "Function to Enable Parent Form Key Controls"
        Public Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean)
            Try

            Catch
                Throw
            End Try
        End Function
#End Region

#Region "Function to Enable Key Controls"
        ''' <summary>
        ''' Switches only TXTFASTxnID and LBLBusnDt, the controls that FnEnableCtls leaves out.
        ''' </summary>
        Public Function FnEnableKeyCtls(ByVal Enabled As Boolean)
            Try

                TXTFASTxnID.Enabled = Enabled
                LBLBusnDt.Enabled = Enabled

            Catch
                Throw
            End Try
        End Function
#End Region

#Region "Function to Enable Parent Form SubKey Controls"
        Public Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean)
            Try


            Catch
                Throw
            End Try
        End Function
#End Region

#Region "Function to Enable SubKey Controls"
        ''' <summary>
        ''' The lookup control beside TXTFASTxnID is disabled or enabled, and its Class is switched
        ''' between "find" and "finddisabled" so that its style follows its state. Removing Class
        ''' first leaves exactly one Class value whichever branch runs.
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
#End Region

#Region "Function to Enable Parent form SubControls"
        Public Function FnEnableParentFrmSubCtls(ByVal Enabled As Boolean)
            Try


            Catch
                Throw
            End Try
        End Function
#End Region

#Region "Function for Sub Controls"
        ''' <summary>
        ''' Applies the same disable-and-restyle step to the four lookup controls for branch,
        ''' product, account and GL head. The Class value for each is set by the same Enabled test.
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
#End Region

#Region "Function to Get Set AddDet of Lookups"
        ''' <summary>
        ''' When SetXml is True, copies the CtlName cell of row 0 of table TableName into Hdnxml;
        ''' when it is False, nothing happens. Example: ("URL", "TBLCONTROLDEF", True) puts row 0's
        ''' URL value into Hdnxml. Unlike FnRetriveFromDs, the cell is not passed through
        ''' FnChkDBNull, and an unknown TableName returns Nothing, so the Rows access throws.
        ''' </summary>
        Public Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)

            Try

                If SetXml = True Then
                    Hdnxml.Value = dsFlds.Tables(TableName).Rows(0)(CtlName)
                End If

            Catch
                Throw
            End Try
        End Function
#End Region
#End Region

       
    End Class
End Namespace
