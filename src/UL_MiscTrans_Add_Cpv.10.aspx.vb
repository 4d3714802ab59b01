' Holds the data-exchange and control-state code for a page that records one miscellaneous
' transaction with its detail grid. FnInitDataset builds dsFlds as five single-row tables: a
' control table for grid state and totals, a header table, a detail table, a condition table and a
' task table. FnAssignToDataset copies control values into those rows, and FnRetriveFromDs copies
' them back and refreshes the status bar. Both index the tables by name, so FnInitDataset must
' have built dsFlds first. The clear and enable routines reset or toggle the editable, key and
' lookup controls in separate groups, so callers can lock keys while leaving the body editable.
Imports System.Collections.Generic
Imports TTSelector
Imports OM_FAS
Imports TTDateWeb

Imports DAL_FAS
Imports System.Array
Imports System.Web.Script.Serialization
Imports System.Web.Services



Namespace WELNONO

Partial Public Class UL_MiscTrans_Add_CPVST
    Inherits System.Web.UI.Page

#Region "Page Property Declarations"

#End Region


#Region " Page Methods "

    ''' <summary>
    ''' Replaces dsFlds with a new set and builds its schema. Each table gets exactly one row, and
    ''' the other methods read and write only Rows(0) of each table.
    ''' </summary>
    Function FnInitDataset()
        Try

            dsFlds = New DataSet
            Dim dtFlds As DataTable
            Dim drFlds As DataRow
            Dim dcFlds As DataColumnCollection
            ' Formation of Control Table
            dsFlds.DataSetName = "DETAIL"
            ' Tables are added by name and later fetched by that same string, so renaming one here
            ' means changing every Tables("...") lookup below.
            dsFlds.Tables.Add("TBLCONTROL")
            ' The row is added before the columns are defined, so each column added afterwards
            ' starts as DBNull in that row. This is why FnRetriveFromDs reads every cell through
            ' FnChkDBNull.
            drFlds = dsFlds.Tables("TBLCONTROL").NewRow
            dsFlds.Tables("TBLCONTROL").Rows.Add(drFlds)

            dcFlds = dsFlds.Tables("TBLCONTROL").Columns

            With dcFlds
                .Add("IBTNo", Type.GetType("System.String"))
                .Add("TranDet_GrdXml", Type.GetType("System.String"))
                .Add("TranDet_TotXml", Type.GetType("System.String"))
                .Add("TranDet_DelRows", Type.GetType("System.String"))
                ' The count, DrAmt and CrAmt columns are typed. Values assigned to them in
                ' FnAssignToDataset are converted to Int32 or Double, and a value that cannot be
                ' converted raises an error at that point.
                .Add("TranDet_GridRecCnt", Type.GetType("System.Int32"))
                .Add("DrAmt", Type.GetType("System.Double"))
                .Add("CrAmt", Type.GetType("System.Double"))
                .Add("OprBrID", Type.GetType("System.String"))
                .Add("BOID", Type.GetType("System.String"))
            End With

            ' Formation of Header Table
            dsFlds.Tables.Add("INT_tMiscTxnHdr")
            drFlds = dsFlds.Tables("INT_tMiscTxnHdr").NewRow
            dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(drFlds)
            dcFlds = dsFlds.Tables("INT_tMiscTxnHdr").Columns

            With dcFlds
                .Add("FASTxnID", Type.GetType("System.String"))
                .Add("IsRvrsl", Type.GetType("System.String"))
                .Add("BusnDt", Type.GetType("System.String"))
                .Add("InsGrpID", Type.GetType("System.String"))
                ' cashamt is a String column, unlike DrAmt and CrAmt. The numeric value assigned
                ' in FnAssignToDataset is therefore stored as text, and FnRetriveFromDs reads it
                ' back with the "Double" conversion.
                .Add("cashamt", Type.GetType("System.String"))
            End With

            ' Formation of Detail Table 
            dsFlds.Tables.Add("INT_tMiscTxnDet")
            drFlds = dsFlds.Tables("INT_tMiscTxnDet").NewRow
            dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(drFlds)
            dcFlds = dsFlds.Tables("INT_tMiscTxnDet").Columns

            With dcFlds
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

            'Formation of Condition Table
            dsFlds.Tables.Add("TBLCONTROLDEF")
            drFlds = dsFlds.Tables("TBLCONTROLDEF").NewRow
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drFlds)
            dcFlds = dsFlds.Tables("TBLCONTROLDEF").Columns

            With dcFlds
                .Add("HDU_PK_ID", Type.GetType("System.String"))
                .Add("URL", Type.GetType("System.String"))
                .Add("DynTlBrChange", Type.GetType("System.String"))
                .Add("DisableAll", Type.GetType("System.String"))
            End With

            'Formation of OMTask Table
            dsFlds.Tables.Add("TBLOMTASK")
            drFlds = dsFlds.Tables("TBLOMTASK").NewRow
            dsFlds.Tables("TBLOMTASK").Rows.Add(drFlds)
            dcFlds = dsFlds.Tables("TBLOMTASK").Columns

            With dcFlds
                .Add("CTLID", Type.GetType("System.String"))
                .Add("ENABLE", Type.GetType("System.String"))
                .Add("VISIBLE", Type.GetType("System.String"))
                .Add("READONLY", Type.GetType("System.String"))
                .Add("ROWHIDE", Type.GetType("System.String"))
                .Add("CLEARCTL", Type.GetType("System.String"))
                .Add("FOCUSTOCTRL", Type.GetType("System.String"))
            End With

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Copies the current control values into Rows(0) of each table, table by table, so dsFlds
    ''' mirrors the form. Column names here must match FnInitDataset and FnRetriveFromDs exactly.
    ''' </summary>
    Function FnAssignToDataset()
        Try
            Dim drFlds As DataRow
            Dim drFldsHdr As DataRow
            Dim drFldsDtl As DataRow
            Dim drFldsDef As DataRow
            Dim drFldsOMTask As DataRow

            ' Re-creates the single row if the table has been emptied since FnInitDataset, so
            ' Rows(0) below always exists. The same guard is repeated for every table.
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                drFlds = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(drFlds)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("IBTNo") = HDNIBTNo.Value
                ' Grid state is kept as the grid's own XML, totals XML, deleted-row list and
                ' record count. FnRetriveFromDs assigns the same four properties to restore the
                ' grid.
                .Item("TranDet_GrdXml") = GRDTranDet.GetGridXml
                .Item("TranDet_TotXml") = GRDTranDet.GetTotXml
                .Item("TranDet_DelRows") = GRDTranDet.GetDelRows
                .Item("TranDet_GridRecCnt") = GRDTranDet.GetRecCnt()
                .Item("DrAmt") = TTNDrAmt.NumericValue
                .Item("CrAmt") = TTNCrAmt.NumericValue
                .Item("OprBrID") = HDNOprBrID.Value
                .Item("BOID") = HDNBOID.Value
            End With


            If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then
                drFldsHdr = dsFlds.Tables("INT_tMiscTxnHdr").NewRow
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(drFldsHdr)
            End If
            With dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)
                .Item("FASTxnID") = TXTFASTxnID.Text
                ' The checkbox goes through FnRtnBlnValue into a String column. FnRetriveFromDs
                ' reverses this with FnSetBlnValue on the stored string.
                .Item("IsRvrsl") = FnRtnBlnValue(CHKIsRvrsl)
                .Item("BusnDt") = LBLBusnDt.Text
                .Item("InsGrpID") = HDNInsGrpID.Value
                .Item("cashamt") = TTNCashAmt.NumericValue

            End With

            If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                drFldsDtl = dsFlds.Tables("INT_tMiscTxnDet").NewRow
                dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(drFldsDtl)
            End If
            With dsFlds.Tables("INT_tMiscTxnDet").Rows(0)
                ' Needs an item selected in both CBOTxnType and CBOTxnCyID. With no selection,
                ' SelectedItem is Nothing and reading .Value throws, and the Catch rethrows that
                ' error.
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
                ' The narration is stored encoded by objEncoder. FnRetriveFromDs decodes it with
                ' the same object, so the two calls must stay paired.
                .Item("Narration") = objEncoder.Encode(MULNarration.Text)
                .Item("TxnInsGrpSlNo") = HDNTxnInsGrpSlNo.Value
                .Item("TxnIDHdr") = HDNTxnIDHdr.Value
                .Item("OptnType") = HDNOptnType.Value
                .Item("OptnTypeID") = HDNOptnTypeID.Value
                .Item("OptnID") = HDNOptnID.Value
            End With

            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                drFldsDef = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drFldsDef)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = HDN_HDU_PK_ID.Value
                .Item("URL") = HDN_URL.Value
                .Item("DynTlBrChange") = HdnDynTlBrChange.Value
                .Item("DisableAll") = HDNDisableAll.Value
            End With

            ' Only the row is ensured for the task table. Its columns are filled by
            ' ProcClearOMTaskDS, which receives the whole set.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                drFldsOMTask = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(drFldsOMTask)
            End If

            ProcClearOMTaskDS(dsFlds)

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Copies dsFlds back into the controls, the reverse of FnAssignToDataset. Each missing row is
    ''' first re-created, so an empty table leaves the controls holding DBNull-converted values
    ''' instead of failing on Rows(0).
    ''' </summary>
    Function FnRetriveFromDs()
        Try
            ' The four status-bar labels come from FnRtnColValue by key, not from the tables
            ' below.
            sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")

            Dim drFlds As DataRow
            Dim drFldsHdr As DataRow
            Dim drFldsDtl As DataRow
            Dim drFldsDef As DataRow
            Dim drFldsOMTask As DataRow
            '------Populating the control table
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                drFlds = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(drFlds)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                ' The second argument names the target type for the DBNull check and matches the
                ' column's type in FnInitDataset. For example, "Int32" is used for the record
                ' count and "Double" for the amounts.
                HDNIBTNo.Value = FnChkDBNull(.Item("IBTNo"), "String")
                GRDTranDet.GetGridXml = FnChkDBNull(.Item("TranDet_GrdXml"), "String")
                GRDTranDet.GetTotXml = FnChkDBNull(.Item("TranDet_TotXml"), "String")
                GRDTranDet.GetDelRows = FnChkDBNull(.Item("TranDet_DelRows"), "String")
                ' Restoring the record count with the grid XML keeps the grid's count consistent
                ' with the rows it reloads.
                GRDTranDet.GetRecCnt = FnChkDBNull(.Item("TranDet_GridRecCnt"), "Int32")
                TTNDrAmt.Text = FnChkDBNull(.Item("DrAmt"), "Double")
                TTNCrAmt.Text = FnChkDBNull(.Item("CrAmt"), "Double")
                HDNOprBrID.Value = FnChkDBNull(.Item("OprBrID"), "String")
                HDNBOID.Value = FnChkDBNull(.Item("BOID"), "String")
            End With

            If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then
                drFldsHdr = dsFlds.Tables("INT_tMiscTxnHdr").NewRow
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(drFldsHdr)
            End If
            With dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)
                TXTFASTxnID.Text = FnChkDBNull(.Item("FASTxnID"), "String")
                FnSetBlnValue(CHKIsRvrsl, FnChkDBNull(.Item("IsRvrsl"), "String"))
                LBLBusnDt.Text = FnChkDBNull(.Item("BusnDt"), "String")
                HDNInsGrpID.Value = FnChkDBNull(.Item("InsGrpID"), "String")
                TTNCashAmt.Text = FnChkDBNull(.Item("cashamt"), "Double")

            End With


            If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                drFldsDtl = dsFlds.Tables("INT_tMiscTxnDet").NewRow
                dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(drFldsDtl)
            End If
            With dsFlds.Tables("INT_tMiscTxnDet").Rows(0)
                CBOTxnType.ClearSelection()
                ' ClearSelection runs first so the stored value becomes the only selected item.
                ' FindByValue returns Nothing when the stored TxnType is not among the items, and
                ' setting Selected on it then throws. The list must therefore be loaded before
                ' this runs.
                CBOTxnType.Items.FindByValue(FnChkDBNull(.Item("TxnType"), "String")).Selected = True
                CBOTxnCyID.ClearSelection()
                ' Same rule as CBOTxnType: the stored currency value must exist in CBOTxnCyID's
                ' items.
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
                ' Decodes with objEncoder, matching the Encode call in FnAssignToDataset.
                MULNarration.Text = objEncoder.Decode(FnChkDBNull(.Item("Narration"), "String"))
                HDNTxnInsGrpSlNo.Value = FnChkDBNull(.Item("TxnInsGrpSlNo"), "String")
                HDNTxnIDHdr.Value = FnChkDBNull(.Item("TxnIDHdr"), "String")
                HDNOptnType.Value = FnChkDBNull(.Item("OptnType"), "String")
                HDNOptnTypeID.Value = FnChkDBNull(.Item("OptnTypeID"), "String")
                HDNOptnID.Value = FnChkDBNull(.Item("OptnID"), "String")

            End With

            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                drFldsDef = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drFldsDef)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                HDN_HDU_PK_ID.Value = FnChkDBNull(.Item("HDU_PK_ID"), "String")
                HDN_URL.Value = FnChkDBNull(.Item("URL"), "String")
                HdnDynTlBrChange.Value = FnChkDBNull(.Item("DynTlBrChange"), "String")
                HDNDisableAll.Value = FnChkDBNull(.Item("DisableAll"), "String")
            End With

            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                drFldsOMTask = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(drFldsOMTask)
            End If

            ' The task table is handed to FnGetOMTaskGroup only after its row is guaranteed to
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
    ''' Resets the editable body of the form. The currency, value date, branch fields, business
    ''' date, operating branch and the key fields are left as they are. Key fields are cleared
    ''' separately by FnClearKeyCtls.
    ''' </summary>
    Function FnClearCtls()
        Try
            FnSetBlnValue(CHKIsRvrsl, False)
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
            TTNCashAmt.Text = ""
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
    ''' Clears only the two key values, HDNIBTNo and TXTFASTxnID, so a caller can reset keys
    ''' independently of the body.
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
    ''' Both branches focus CBOTxnType and only when it is enabled, so a form locked by
    ''' FnEnableCtls(False) gets no focus call.
    ''' </summary>
    Function FnFocusToFirstCtl()
        Try
            If IsChildPage Then
                If CBOTxnType.Enabled Then SetFocus("CBOTxnType")
            Else
                If CBOTxnType.Enabled Then SetFocus("CBOTxnType")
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
    ''' Toggles the editable body controls together. Only the TXT lookup inputs are switched; the
    ''' DTXT fields alongside them are not touched.
    ''' </summary>
    Function FnEnableCtls(ByVal Enabled As Boolean)
        Try

            CHKIsRvrsl.Enabled = Enabled
            GRDTranDet.Enabled = Enabled
            ' The add button exposes Disabled rather than Enabled, so the flag is inverted to keep
            ' it in step with the grid.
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

    ''' <summary>
    ''' Locks or unlocks the key inputs, the transaction ID box and the business-date label, apart
    ''' from the body controls.
    ''' </summary>
    Function FnEnableKeyCtls(ByVal Enabled As Boolean)
        Try
            TXTFASTxnID.Enabled = Enabled
            LBLBusnDt.Enabled = Enabled
  
        Catch
            Throw
        End Try
    End Function

    Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean)

        Try
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Switches the lookup trigger for the transaction ID. Disabled takes the inverted flag, and
    ''' the CSS class is swapped so its appearance matches its state.
    ''' </summary>
    Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
        Try
            TTFTXTFASTxnID.Disabled = Not Enabled
            ' The existing class is removed before adding the new one, so the element ends up with
            ' exactly one class value: "find" when usable, "finddisabled" otherwise.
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

    Function FnEnableParentFrmSubCtls(ByVal Enabled As Boolean)

        Try
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Does the same as FnEnableSubKeyCtls for the four body lookups: branch, product, account and
    ''' GL head. Each gets the inverted Disabled flag and the matching CSS class.
    ''' </summary>
    Function FnEnableSubCtls(ByVal Enabled As Boolean)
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

    ''' <summary>
    ''' Acts only when SetXml is True. It then copies one cell from Rows(0) of the named table into
    ''' Hdnxml; when SetXml is False nothing happens. The table, its row and the column CtlName must
    ''' all exist in dsFlds, or the lookup throws.
    ''' </summary>
    Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
        Try
            If SetXml Then
                ' The cell is assigned as stored, without the FnChkDBNull step used in
                ' FnRetriveFromDs.
                Hdnxml.Value = dsFlds.Tables(TableName).Rows(0).Item(CtlName)
            End If
        Catch
            Throw
        End Try
    End Function

#End Region
End Class
End Namespace
