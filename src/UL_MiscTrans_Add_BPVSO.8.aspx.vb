' Keeps one record of a miscellaneous transaction form in the DataSet field dsFlds and moves it
' between the page's controls and that DataSet. FnInitDataset must run first: it creates five
' named tables, each holding a single row. The dataset methods then read or write row 0 of each
' table, looked up by name. FnAssignToDataset copies control values into those rows and
' FnRetriveFromDs copies them back out, so the two must stay column-for-column in step. The
' remaining methods clear, focus, enable or disable groups of controls, and they handle the key
' fields apart from the rest.
#Region "Namespaces"
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web
Imports TTSelector
#End Region

Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_BPVSO
    Inherits System.Web.UI.Page

#Region "Page Dataset Define"
    ''' <summary>
    ''' Replaces dsFlds with a fresh DataSet, discarding any earlier one. Each table gets its row
    ''' before its columns. ADO.NET extends existing rows when columns are added, so every field of
    ''' that row starts as DBNull. Columns are typed through Type.GetType: TranDet_GridRecCnt only
    ''' accepts values convertible to Int32, DrAmt and CrAmt only values convertible to Double, and
    ''' the rest hold strings.
    ''' </summary>
    Function FnInitDataset()
        Try
            Dim dr1, dr2, dr3, dr4, dr5, dr6, dr7 As DataRow
            Dim dc As DataColumnCollection

            ' The table and column names below are the keys the assign and retrieve methods use.
            ' If a table name is changed here but not there, Tables(...) returns Nothing and the
            ' next member access on it throws.
            dsFlds = New DataSet
            dsFlds.DataSetName = "DETAIL"

            '----- Control Table
            dsFlds.Tables.Add("TBLCONTROL")
            ' One row per table is the shape the rest of the class relies on, since every read and
            ' write goes through Rows(0).
            dr1 = dsFlds.Tables("TBLCONTROL").NewRow
            dsFlds.Tables("TBLCONTROL").Rows.Add(dr1)
            dc = dsFlds.Tables("TBLCONTROL").Columns
            With dc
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

            '----- Table Data: FAS MISC Hdr
            dsFlds.Tables.Add("INT_tMiscTxnHdr")
            dr2 = dsFlds.Tables("INT_tMiscTxnHdr").NewRow
            dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(dr2)
            dc = dsFlds.Tables("INT_tMiscTxnHdr").Columns
            With dc
                .Add("FASTxnID", Type.GetType("System.String"))
                .Add("IsRvrsl", Type.GetType("System.String"))
                .Add("BusnDt", Type.GetType("System.String"))
                .Add("InsGrpID", Type.GetType("System.String"))
                ' cashamt is a String column, even though FnAssignToDataset stores a NumericValue
                ' in it and FnRetriveFromDs reads it back with the "Double" option.
                .Add("cashamt", Type.GetType("System.String"))
                .Add("TXTtrBrID", Type.GetType("System.String"))
                .Add("TXTTrnACNo", Type.GetType("System.String"))
                .Add("TXTCHQSlNo", Type.GetType("System.String"))
                .Add("TXTCHQNo", Type.GetType("System.String"))
                .Add("TTDCHQDt", Type.GetType("System.String"))
                .Add("TXTInFavour", Type.GetType("System.String"))
                .Add("TTNDAcctlsas", Type.GetType("System.String"))
            End With

            '----- Table Data: FAS MISC Det
            dsFlds.Tables.Add("INT_tMiscTxnDet")
            dr3 = dsFlds.Tables("INT_tMiscTxnDet").NewRow
            dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(dr3)
            dc = dsFlds.Tables("INT_tMiscTxnDet").Columns
            With dc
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

            '----- Table ControlsDef
            dsFlds.Tables.Add("TBLCONTROLDEF")
            dr6 = dsFlds.Tables("TBLCONTROLDEF").NewRow
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dr6)
            dc = dsFlds.Tables("TBLCONTROLDEF").Columns
            With dc
                .Add("HDU_PK_ID", Type.GetType("System.String"))
                .Add("URL", Type.GetType("System.String"))
                .Add("DynTlBrChange", Type.GetType("System.String"))
                .Add("DisableAll", Type.GetType("System.String"))
            End With

            ' TBLOMTASK gets its row and columns here but receives no values from the page. It is
            ' handed, inside the whole DataSet, to ProcClearOMTaskDS on save and to
            ' FnGetOMTaskGroup on load.
            dsFlds.Tables.Add("TBLOMTASK")
            dr7 = dsFlds.Tables("TBLOMTASK").NewRow
            dsFlds.Tables("TBLOMTASK").Rows.Add(dr7)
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


        Catch Ex As Exception
            ' Throw without an operand rethrows the caught exception with its stack trace intact,
            ' so this Try only passes failures up unchanged. The same pattern closes each method
            ' below.
            Throw
        End Try
    End Function
#End Region

#Region "Page Assign Dataset"
    ''' <summary>
    ''' Writes the current control values into row 0 of each table. The Rows.Count guards recreate a
    ''' missing row, so this still works if a table was emptied after FnInitDataset. However, dsFlds
    ''' and each table must already exist, or the name lookup fails first.
    ''' </summary>
    Function FnAssignToDataset()
        Try
            Dim dr1, dr2, dr3, dr4, dr5, dr6, dr7 As DataRow
            Dim dc As DataColumnCollection

            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                dr1 = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(dr1)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("IBTNo") = HDNIBTNo.Value
                ' The grid's state travels as four values: grid XML, totals XML, deleted rows and
                ' record count. FnRetriveFromDs writes all four back to the same GRDTranDet
                ' properties to restore it.
                .Item("TranDet_GrdXml") = GRDTranDet.GetGridXml
                .Item("TranDet_TotXml") = GRDTranDet.GetTotXml
                .Item("TranDet_DelRows") = GRDTranDet.GetDelRows
                .Item("TranDet_GridRecCnt") = GRDTranDet.GetRecCnt
                ' Amounts are stored from NumericValue into the Double columns, but on retrieval
                ' they come back through the control's Text property.
                .Item("DrAmt") = TTNDrAmt.NumericValue
                .Item("CrAmt") = TTNCrAmt.NumericValue
                .Item("OprBrID") = HDNOprBrID.Value
                .Item("BOID") = HDNBOID.Value '' Unit Node Matuirity BPV- VSO
            End With

            If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then
                dr2 = dsFlds.Tables("INT_tMiscTxnHdr").NewRow
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(dr2)
            End If
            With dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)
                .Item("FASTxnID") = TXTFASTxnID.Text
                ' The checkbox state goes through FnRtnBlnValue into a String column and is
                ' restored with FnSetBlnValue, so changing how one helper represents the value
                ' means changing the other.
                .Item("IsRvrsl") = FnRtnBlnValue(CHKIsRvrsl)
                ' BusnDt is taken from a label's text, so it is kept as displayed text rather than
                ' as a parsed date.
                .Item("BusnDt") = LBLBusnDt.Text
                .Item("InsGrpID") = HDNInsGrpID.Value

                .Item("cashamt") = TTNChquehAmt.NumericValue '' Added  for 2540
                .Item("TXTtrBrID") = TXTtrBrID.Text '' Added  for 2540
                .Item("TXTTrnACNo") = TXTTrnACNo.Text '' Added  for 2540
                .Item("TXTCHQSlNo") = TXTCHQSlNo.Text '' Added  for 2540
                .Item("TXTCHQNo") = TXTCHQNo.Text '' Added  for 2540
                .Item("TTDCHQDt") = TTDCHQDt.Text '' Added  for 2540
                .Item("TXTInFavour") = TXTInFavour.Text '' Added  for 2540

            End With

            If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                dr3 = dsFlds.Tables("INT_tMiscTxnDet").NewRow
                dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(dr3)
            End If
            With dsFlds.Tables("INT_tMiscTxnDet").Rows(0)
                ' SelectedItem is Nothing when the list has no selected item; .Value then throws
                ' and the exception propagates through the rethrow.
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
                ' Narration is encoded before storage and decoded in FnRetriveFromDs. Changing one
                ' side without the other would alter the text on reload.
                .Item("Narration") = objEncoder.Encode(MULNarration.Text)
                .Item("TxnInsGrpSlNo") = HDNTxnInsGrpSlNo.Value
                .Item("TxnIDHdr") = HDNTxnIDHdr.Value
                .Item("OptnType") = HDNOptnType.Value
                .Item("OptnTypeID") = HDNOptnTypeID.Value
                .Item("OptnID") = HDNOptnID.Value
                .Item("TTNDAcctlsas") = TTNDAcctlsas.Text '' Added  for 2440 

            End With

            'Assign to table Controls

            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                dr6 = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dr6)
            End If
            ' TBLCONTROLDEF carries four hidden-field values through the same round trip, and
            ' FnClearCtls blanks those same four fields.
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = HDN_HDU_PK_ID.Value
                .Item("URL") = HDN_URL.Value
                .Item("DynTlBrChange") = HdnDynTlBrChange.Value
                .Item("DisableAll") = HDNDisableAll.Value
            End With

            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                dr7 = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(dr7)
            End If
            ' Runs only after TBLOMTASK is guaranteed a row 0, and receives the whole DataSet
            ' rather than that table.
            ProcClearOMTaskDS(dsFlds)
        Catch Ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "RetriveFromDS"

    ''' <summary>
    ''' Mirror of FnAssignToDataset: copies row 0 of each table back into the controls, passing each
    ''' stored value through FnChkDBNull with a type name. Missing rows are added blank first, so an
    ''' empty table reloads the controls from a row of DBNull values instead of failing on Rows(0).
    ''' </summary>
    Function FnRetriveFromDs()
        Try
            ' The status-bar labels are filled first, from FnRtnColValue by named keys,
            ' independently of the five tables.
            sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")

            '----- Control Table
            Dim dr1, dr2, dr3, dr4, dr5, dr6, dr7 As DataRow

            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                dr1 = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(dr1)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                HDNIBTNo.Value = FnChkDBNull(.Item("IBTNo"), "String")
                GRDTranDet.GetGridXml = FnChkDBNull(.Item("TranDet_GrdXml"), "String")
                GRDTranDet.GetTotXml = FnChkDBNull(.Item("TranDet_TotXml"), "String")
                GRDTranDet.GetDelRows = FnChkDBNull(.Item("TranDet_DelRows"), "String")
                ' The type argument follows the column types set in FnInitDataset: "Int32" for the
                ' record count, "Double" for the amounts, "String" everywhere else.
                GRDTranDet.GetRecCnt = FnChkDBNull(.Item("TranDet_GridRecCnt"), "Int32")
                TTNDrAmt.Text = FnChkDBNull(.Item("DrAmt"), "Double")
                TTNCrAmt.Text = FnChkDBNull(.Item("CrAmt"), "Double")
                HDNOprBrID.Value = FnChkDBNull(.Item("OprBrID"), "String")
                HDNBOID.Value = FnChkDBNull(.Item("BOID"), "String")
            End With

            If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then
                dr2 = dsFlds.Tables("INT_tMiscTxnHdr").NewRow
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(dr2)
            End If
            With dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)
                TXTFASTxnID.Text = FnChkDBNull(.Item("FASTxnID"), "String")
                FnSetBlnValue(CHKIsRvrsl, FnChkDBNull(.Item("IsRvrsl"), "String"))
                LBLBusnDt.Text = FnChkDBNull(.Item("BusnDt"), "String")
                HDNInsGrpID.Value = FnChkDBNull(.Item("InsGrpID"), "String")

                TTNChquehAmt.Text = FnChkDBNull(.Item("cashamt"), "Double")
                TXTtrBrID.Text = (FnChkDBNull(.Item("TXTtrBrID"), "String"))
                TXTTrnACNo.Text = (FnChkDBNull(.Item("TXTTrnACNo"), "String"))
                TXTCHQSlNo.Text = (FnChkDBNull(.Item("TXTCHQSlNo"), "String"))
                TXTCHQNo.Text = (FnChkDBNull(.Item("TXTCHQNo"), "String"))
                TTDCHQDt.Text = (FnChkDBNull(.Item("TTDCHQDt"), "String"))
                TXTInFavour.Text = (FnChkDBNull(.Item("TXTInFavour"), "String"))

            End With

            If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                dr3 = dsFlds.Tables("INT_tMiscTxnDet").NewRow
                dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(dr3)
            End If
            With dsFlds.Tables("INT_tMiscTxnDet").Rows(0)
                ' ClearSelection runs first so that only the stored value ends up selected.
                ' FindByValue returns Nothing when the stored value is not among the items, and
                ' setting .Selected on it then throws.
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
                TTNDAcctlsas.Text = FnChkDBNull(.Item("TTNDAcctlsas"), "String") '' Added  for 2440 
            End With

            ''Assign to Control Table Def
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                dr6 = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dr6)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                HDN_HDU_PK_ID.Value = FnChkDBNull(.Item("HDU_PK_ID"), "String")
                HDN_URL.Value = FnChkDBNull(.Item("URL"), "String")
                HdnDynTlBrChange.Value = FnChkDBNull(.Item("DynTlBrChange"), "String")
                HDNDisableAll.Value = FnChkDBNull(.Item("DisableAll"), "String")
            End With

            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                dr7 = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(dr7)
            End If
            ' Runs last, after every control has been refilled from the tables, with TBLOMTASK's
            ' row already in place.
            FnGetOMTaskGroup(dsFlds)

        Catch Ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Page Level Clear Functions"

#Region "Clear Parent Form Controls"
    ''' <summary>
    ''' Empty body: calling it has no effect, and with no As clause the function returns Nothing.
    ''' The other empty-bodied Parent and Btn functions below behave the same way.
    ''' </summary>
    Function FnClearParentFrmCtls()
        Try
        Catch Ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Clear Form Controls"
    ''' <summary>
    ''' Resets the non-key entry controls to blank. HDNIBTNo and TXTFASTxnID are left to
    ''' FnClearKeyCtls. CBOTxnCyID, TTDValueDt, LBLBusnDt, DTXTBrID, TXTBrID, HDNOprBrID and
    ''' TTNDAcctlsas keep their current values.
    ''' </summary>
    Function FnClearCtls()
        Try

            FnSetBlnValue(CHKIsRvrsl, False)
            ' The grid is cleared through its own ClearGrid call rather than by blanking the four
            ' grid values that TBLCONTROL stores.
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
            '----- Control Table
            HDN_HDU_PK_ID.Value = ""
            HDN_URL.Value = ""
            HdnDynTlBrChange.Value = ""
            HDNDisableAll.Value = ""
            TTNChquehAmt.Text = "" ''Added
            TXTtrBrID.Text = "" ''Added
            TXTTrnACNo.Text = "" ''Added
            TXTCHQSlNo.Text = "" ''Added
            TXTCHQNo.Text = "" ''Added
            TTDCHQDt.Text = "" ''Added
            TXTInFavour.Text = "" ''Added
        Catch Ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Clear Parent Form Key Controls"
    Function FnClearParentFrmKeyCtls()
        Try
        Catch Ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Clear Form Key Controls"
    ''' <summary>
    ''' Clears only the two key controls. FnClearCtls handles the rest, so a full reset needs both
    ''' calls.
    ''' </summary>
    Function FnClearKeyCtls()
        Try
            HDNIBTNo.Value = ""
            TXTFASTxnID.Text = ""
        Catch Ex As Exception
            Throw
        End Try
    End Function
#End Region

#End Region

#Region "Page Level Set Control Attribute Functions"
    ''' <summary>
    ''' Both branches are identical. Whether or not this is a child page, focus goes to CBOTxnType
    ''' only when it is enabled; otherwise this method focuses nothing. SetFocus takes the control
    ''' ID as a string, so renaming the control also means changing this literal.
    ''' </summary>
    Function FnFocusToFirstCtl()
        Try
            If IsChildPage Then
                If CBOTxnType.Enabled Then
                    SetFocus("CBOTxnType")
                End If
            Else
                If CBOTxnType.Enabled Then
                    SetFocus("CBOTxnType")

                End If
            End If

        Catch Ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Page Level Enable Controls"

#Region "Enable Disable Form Controls"
    Function FnEnableParentFrmCtls(ByVal Enabled As Boolean)
        Try
        Catch Ex As Exception
            Throw
        End Try

    End Function
#End Region

#Region "Enable Disable Form Controls"
    ''' <summary>
    ''' Toggles the editable body controls together. btnAddToGRDTranDet exposes Disabled rather than
    ''' Enabled, hence the Not. The DTXT fields and TTNDAcctlsas are not touched here, and the
    ''' cheque fields follow FnEnableKeyCtls instead.
    ''' </summary>
    Function FnEnableCtls(ByVal Enabled As Boolean)
        Try
            CHKIsRvrsl.Enabled = Enabled
            GRDTranDet.Enabled = Enabled
            btnAddToGRDTranDet.Disabled = Not (Enabled)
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
        Catch Ex As Exception
            Throw
        End Try
    End Function
#End Region

#End Region

#Region "Page Level Enable/Disable Buttons"


#Region "Enable Disable Form Controls"
    Function FnEnableParentFrmBtnCtls(ByVal Enabled As Boolean)
        Try

        Catch Ex As Exception
            Throw
        End Try

    End Function
#End Region

#Region "Enable Disable Form Controls"
    Function FnEnableBtnCtls(ByVal Enabled As Boolean)
        Try
        Catch Ex As Exception
            Throw
        End Try

    End Function
#End Region

#End Region

#Region "Form Level Enable Disable Key Controls"
#Region "Enable Disable Form Controls"
    Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean)
        Try
        Catch Ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Enable Disable Form Controls"

    ''' <summary>
    ''' Besides TXTFASTxnID and LBLBusnDt, this also toggles the six fields from TXTtrBrID to
    ''' TXTInFavour. Those fields therefore become editable or locked together with the key, not
    ''' with the body controls.
    ''' </summary>
    Function FnEnableKeyCtls(ByVal Enabled As Boolean)
        Try
            TXTFASTxnID.Enabled = Enabled
            LBLBusnDt.Enabled = Enabled
            TXTtrBrID.Enabled = Enabled
            TXTTrnACNo.Enabled = Enabled
            TXTCHQSlNo.Enabled = Enabled
            TXTCHQNo.Enabled = Enabled
            TTDCHQDt.Enabled = Enabled
            TXTInFavour.Enabled = Enabled
        Catch Ex As Exception
            Throw
        End Try

    End Function
#End Region
#End Region


#Region "Page Level Enable Disable SubForm Keys"
    Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean)
        Try
        Catch Ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Page Level Sub Form Enable Disable Controls"
    ''' <summary>
    ''' Toggles the find button beside TXTFASTxnID. Disabled is set from Not Enabled. The Class
    ''' attribute is removed before the new one is added, so the element carries exactly one of the
    ''' two style classes, find or finddisabled, matching its state.
    ''' </summary>
    Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
        Try
            '' Find
            TTFTXTFASTxnID.Disabled = Not (Enabled)
            TTFTXTFASTxnID.Attributes.Remove("Class")
            If Enabled Then
                TTFTXTFASTxnID.Attributes.Add("Class", "find")
            Else
                TTFTXTFASTxnID.Attributes.Add("Class", "finddisabled")
            End If

        Catch Ex As Exception
            Throw
        End Try
    End Function
#End Region

End Class
End Namespace
