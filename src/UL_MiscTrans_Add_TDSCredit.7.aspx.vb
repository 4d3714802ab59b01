' Code-behind for a page that enters a miscellaneous transaction, keeping the form's state in the
' shared DataSet dsFlds, which holds five single-row tables: TBLCONTROL, INT_tMiscTxnHdr,
' INT_tMiscTxnDet, TBLCONTROLDEF and TBLOMTASK. FnInitDataset builds that schema,
' FnAssignToDataset copies control values into row 0 of each table, and FnRetriveFromDs copies
' them back onto the controls. The columns written by the one must match those read by the other,
' so a new field needs a column, an assignment and a retrieval. FnInitDataset must run before the
' other dataset functions, because they index dsFlds.Tables by name. The clear, focus and enable
' helpers act directly on the page controls and do not touch dsFlds.
Imports System.Data.SqlClient

Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_TDSCredit
    Inherits System.Web.UI.Page


#Region "Dataset Related Functions"

    ''' <summary>
    ''' Replaces dsFlds with a new DataSet named DETAIL and builds each table with exactly one row.
    ''' Every later read and write uses Rows(0), so that single row is the record the page edits.
    ''' </summary>
    Public Function FnInitDataset()
        Try
            Dim tblNewRow As DataRow
            Dim tblColumns As DataColumnCollection
            dsFlds = New DataSet
            dsFlds.DataSetName = "DETAIL"
            ' ************************ Details for the table TBLCONTROL ********************************
            dsFlds.Tables.Add("TBLCONTROL")
            ' The row is added before the columns are defined. DataTable allows this: each column
            ' added afterwards gets DBNull in the existing row, so every field of a fresh row
            ' starts as DBNull rather than a typed default.
            tblNewRow = dsFlds.Tables("TBLCONTROL").NewRow()
            dsFlds.Tables("TBLCONTROL").Rows.Add(tblNewRow)
            tblColumns = dsFlds.Tables("TBLCONTROL").Columns
            With tblColumns
                .Add("IBTNo", System.Type.GetType("System.String"))
                .Add("TranDet_GrdXml", System.Type.GetType("System.String"))
                .Add("TranDet_TotXml", System.Type.GetType("System.String"))
                .Add("TranDet_DelRows", System.Type.GetType("System.String"))
                ' The record count is the only Int32 column, and DrAmt and CrAmt are the only
                ' Double columns. Every other value in the dataset is kept as a string, dates
                ' included.
                .Add("TranDet_GridRecCnt", System.Type.GetType("System.Int32"))
                .Add("DrAmt", System.Type.GetType("System.Double"))
                .Add("CrAmt", System.Type.GetType("System.Double"))
                .Add("OprBrID", System.Type.GetType("System.String"))
                .Add("BOID", System.Type.GetType("System.String"))
            End With
            ' ***********************************************************************************

            ' ************************ Details for the table INT_tMiscTxnHdr ********************************
            dsFlds.Tables.Add("INT_tMiscTxnHdr")
            tblNewRow = dsFlds.Tables("INT_tMiscTxnHdr").NewRow()
            dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(tblNewRow)
            tblColumns = dsFlds.Tables("INT_tMiscTxnHdr").Columns
            With tblColumns
                .Add("FASTxnID", System.Type.GetType("System.String"))
                .Add("IsRvrsl", System.Type.GetType("System.String"))
                .Add("BusnDt", System.Type.GetType("System.String"))
                .Add("InsGrpID", System.Type.GetType("System.String"))
                .Add("TTNDAcctlsas", System.Type.GetType("System.String"))
                .Add("Attach", System.Type.GetType("System.String"))
            End With
            ' ***********************************************************************************

            ' ************************ Details for the table INT_tMiscTxnDet ********************************
            dsFlds.Tables.Add("INT_tMiscTxnDet")
            tblNewRow = dsFlds.Tables("INT_tMiscTxnDet").NewRow()
            dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(tblNewRow)
            tblColumns = dsFlds.Tables("INT_tMiscTxnDet").Columns
            With tblColumns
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
                .Add("TTNDAcctlsas", System.Type.GetType("System.String"))
            End With
            ' ***********************************************************************************

            ' ************************ Details for the table TBLCONTROLDEF ********************************
            dsFlds.Tables.Add("TBLCONTROLDEF")
            tblNewRow = dsFlds.Tables("TBLCONTROLDEF").NewRow()
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(tblNewRow)
            tblColumns = dsFlds.Tables("TBLCONTROLDEF").Columns
            With tblColumns
                .Add("HDU_PK_ID", System.Type.GetType("System.String"))
                .Add("URL", System.Type.GetType("System.String"))
                .Add("DynTlBrChange", System.Type.GetType("System.String"))
                .Add("DisableAll", System.Type.GetType("System.String"))
            End With
            '*****************************************************************************************
            dsFlds.Tables.Add("TBLOMTASK")
            ' Control-state table for the task buttons. It gets its columns and its one row here,
            ' but FnAssignToDataset and FnRetriveFromDs only hand the whole dataset to
            ' ProcClearOMTaskDS and FnGetOMTaskGroup.
            tblNewRow = dsFlds.Tables("TBLOMTASK").NewRow()
            dsFlds.Tables("TBLOMTASK").Rows.Add(tblNewRow)
            tblColumns = dsFlds.Tables("TBLOMTASK").Columns
            With tblColumns
                .Add("CTLID", System.Type.GetType("System.String"))
                .Add("ENABLE", System.Type.GetType("System.String"))
                .Add("VISIBLE", System.Type.GetType("System.String"))
                .Add("READONLY", System.Type.GetType("System.String"))
                .Add("ROWHIDE", System.Type.GetType("System.String"))
                .Add("CLEARCTL", System.Type.GetType("System.String"))
                .Add("FOCUSTOCTRL", System.Type.GetType("System.String"))
            End With

        Catch
            ' A bare Throw rethrows the same exception with its stack trace intact, so each
            ' Try/Catch in this file lets errors reach the caller unchanged.
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Copies the page controls into row 0 of each table, overwriting whatever that row held. Each
    ''' block first recreates the row if the table has been emptied, so that Rows(0) cannot go out
    ''' of range.
    ''' </summary>
    Public Function FnAssignToDataset()
        Try
            Dim tblNewRow As DataRow

            ' *********************************Assiging Hidden Controls related information
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                ' Needed when dsFlds was replaced by a dataset whose tables have no rows, which
                ' FnInitDataset alone never produces.
                tblNewRow = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(tblNewRow)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("IBTNo") = HDNIBTNo.Value
                ' The grid's state is kept as serialized XML strings plus a row count, and
                ' FnRetriveFromDs assigns these same four properties back to rebuild the grid.
                .Item("TranDet_GrdXml") = GRDTranDet.GetGridXml
                .Item("TranDet_TotXml") = GRDTranDet.GetTotXml
                .Item("TranDet_DelRows") = GRDTranDet.GetDelRows
                .Item("TranDet_GridRecCnt") = GRDTranDet.GetRecCnt
                ' NumericValue is stored in a Double column. The display text is not kept, so
                ' FnRetriveFromDs rebuilds the text from the number.
                .Item("DrAmt") = TTNDrAmt.NumericValue
                .Item("CrAmt") = TTNCrAmt.NumericValue
                .Item("OprBrID") = HDNOprBrID.Value
                .Item("BOID") = HDNBOID.Value
            End With

            ' ************************************Assigns Header Table Filed to DS Server
            If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then
                tblNewRow = dsFlds.Tables("INT_tMiscTxnHdr").NewRow()
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(tblNewRow)
            End If
            With dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)
                .Item("FASTxnID") = TXTFASTxnID.Text
                ' The checkbox passes through FnRtnBlnValue into a string column, and
                ' FnSetBlnValue reverses this when the row is read back.
                .Item("IsRvrsl") = FnRtnBlnValue(CHKIsRvrsl)
                .Item("BusnDt") = LBLBusnDt.Text
                .Item("InsGrpID") = HDNInsGrpID.Value
                ' The attachment's file name is taken from a label's text, so it keeps whatever
                ' lblfilename currently shows. FnClearCtls sets it to an empty string.
                .Item("Attach") = lblfilename.Text

            End With

            ' ************************Assigns Detail Table Filed to DS 
            If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                tblNewRow = dsFlds.Tables("INT_tMiscTxnDet").NewRow()
                dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(tblNewRow)
            End If
            With dsFlds.Tables("INT_tMiscTxnDet").Rows(0)
                ' The stored values are the list items' values, not their display texts. Reading
                ' SelectedItem.Value requires the list to have a selected item, otherwise
                ' SelectedItem is Nothing.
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
                ' Narration is stored in encoded form, and FnRetriveFromDs runs objEncoder.Decode
                ' on it. The two calls must stay paired, or the text shown after a round trip will
                ' differ from what was typed.
                .Item("Narration") = objEncoder.Encode(MULNarration.Text)
                .Item("TxnInsGrpSlNo") = HDNTxnInsGrpSlNo.Value
                .Item("TxnIDHdr") = HDNTxnIDHdr.Value
                .Item("OptnType") = HDNOptnType.Value
                .Item("OptnTypeID") = HDNOptnTypeID.Value
                .Item("OptnID") = HDNOptnID.Value
                ' Only the detail table's TTNDAcctlsas column is filled from the control. The
                ' header table's column of the same name is not assigned in this function.
                .Item("TTNDAcctlsas") = TTNDAcctlsas.Text
            End With


            ' *********************************Assiging Hidden Controls related information
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                tblNewRow = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(tblNewRow)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = HDN_HDU_PK_ID.Value
                .Item("URL") = HDN_URL.Value
                .Item("DynTlBrChange") = HdnDynTlBrChange.Value
                .Item("DisableAll") = HDNDisableAll.Value
            End With

            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                ' TBLOMTASK is only given a row here. Its contents are then set by
                ' ProcClearOMTaskDS, which receives the whole dataset.
                tblNewRow = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(tblNewRow)
            End If
            ' Update the dataset with updation in OMTASK buttons
            ProcClearOMTaskDS(dsFlds)

        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' The mirror of FnAssignToDataset. It pushes row 0 of each table back onto the controls,
    ''' recreating any missing row first, so an empty table leaves the related controls filled from
    ''' an all-DBNull row.
    ''' </summary>
    Public Function FnRetriveFromDs()
        Try
            ' The status strip is filled through FnRtnColValue by column name, not from the dsFlds
            ' tables built in FnInitDataset.
            sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")

            ' Retrieving Control Information from the TBLCONTROL Table
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                ' The row is declared inside the If in each block, so every table has its own
                ' short-lived variable here.
                Dim tblNewRow As DataRow = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(tblNewRow)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                ' A freshly built or recreated row holds DBNull in every column, so each value
                ' goes through FnChkDBNull together with the type name matching its column's type
                ' in FnInitDataset.
                HDNIBTNo.Value = FnChkDBNull(.Item("IBTNo"), "String")
                GRDTranDet.GetGridXml = FnChkDBNull(.Item("TranDet_GrdXml"), "String")
                GRDTranDet.GetTotXml = FnChkDBNull(.Item("TranDet_TotXml"), "String")
                GRDTranDet.GetDelRows = FnChkDBNull(.Item("TranDet_DelRows"), "String")
                ' The count and amounts use "Int32" and "Double" to match their columns. The
                ' amounts are then assigned to Text, so the number is converted to its string
                ' form.
                GRDTranDet.GetRecCnt = FnChkDBNull(.Item("TranDet_GridRecCnt"), "Int32")
                TTNDrAmt.Text = FnChkDBNull(.Item("DrAmt"), "Double")
                TTNCrAmt.Text = FnChkDBNull(.Item("CrAmt"), "Double")
                HDNOprBrID.Value = FnChkDBNull(.Item("OprBrID"), "String")
                HDNBOID.Value = FnChkDBNull(.Item("BOID"), "String")
            End With

            If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then
                Dim tblNewRow As DataRow = dsFlds.Tables("INT_tMiscTxnHdr").NewRow()
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(tblNewRow)
            End If
            'Start of Retrieving Header Table Filed from DS to Server


            With dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)
                TXTFASTxnID.Text = FnChkDBNull(.Item("FASTxnID"), "String")
                ' The stored string is handed to FnSetBlnValue, which sets the checkbox state, the
                ' reverse of FnRtnBlnValue in FnAssignToDataset.
                FnSetBlnValue(CHKIsRvrsl, FnChkDBNull(.Item("IsRvrsl"), "String"))
                LBLBusnDt.Text = FnChkDBNull(.Item("BusnDt"), "String")
                HDNInsGrpID.Value = FnChkDBNull(.Item("InsGrpID"), "String")
                lblfilename.Text = FnChkDBNull(.Item("Attach"), "String")

            End With

            'Start of Retrieving Datail table from DS to Server
            If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                Dim tblNewRow As DataRow = dsFlds.Tables("INT_tMiscTxnDet").NewRow()
                dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(tblNewRow)
            End If
            With dsFlds.Tables("INT_tMiscTxnDet").Rows(0)
                ' Clearing first is required because a DropDownList may have only one selected
                ' item. Marking a second item Selected without this raises an error when the page
                ' renders.
                CBOTxnType.ClearSelection()
                ' The stored value must match an item in the list, because FindByValue returns
                ' Nothing when no item has that value and setting Selected on it then raises an
                ' exception.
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
                ' Decodes the text that FnAssignToDataset encoded, so the user sees the narration
                ' as originally entered.
                MULNarration.Text = objEncoder.Decode(FnChkDBNull(.Item("Narration"), "String"))
                HDNTxnInsGrpSlNo.Value = FnChkDBNull(.Item("TxnInsGrpSlNo"), "String")
                HDNTxnIDHdr.Value = FnChkDBNull(.Item("TxnIDHdr"), "String")
                HDNOptnType.Value = FnChkDBNull(.Item("OptnType"), "String")
                HDNOptnTypeID.Value = FnChkDBNull(.Item("OptnTypeID"), "String")
                HDNOptnID.Value = FnChkDBNull(.Item("OptnID"), "String")
                TTNDAcctlsas.Text = FnChkDBNull(.Item("TTNDAcctlsas"), "String")
            End With

            ' Retrieving Control Information from the TBLCONTROLDEF Table
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                Dim tblNewRow As DataRow = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(tblNewRow)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                ' Each TBLCONTROLDEF column goes back to a hidden field, so these values travel
                ' with the page between requests.
                HDN_HDU_PK_ID.Value = FnChkDBNull(.Item("HDU_PK_ID"), "String")
                HDN_URL.Value = FnChkDBNull(.Item("URL"), "String")
                HdnDynTlBrChange.Value = FnChkDBNull(.Item("DynTlBrChange"), "String")
                HDNDisableAll.Value = FnChkDBNull(.Item("DisableAll"), "String")
            End With

            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                ' Guarantees a TBLOMTASK row before FnGetOMTaskGroup reads the dataset to set the
                ' task controls.
                Dim tblNewRow As DataRow = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(tblNewRow)
            End If
            ' Retrieve the Controls enable status
            FnGetOMTaskGroup(dsFlds)

        Catch
            Throw
        End Try
    End Function
#End Region

#Region " Clear Fields"
    '*****************************  Function to Clear All the Parent Frme Fields  *********************************

    Public Function FnClearParentFrmCtls()
        ' The Try block is empty, so calling this function has no effect.
        Try

        Catch
            Throw
        End Try
    End Function

    '*****************************  Function to Clear All the Fields  *********************************************
    Public Function FnClearCtls()
        ' Resets the editable transaction fields to defaults. The key fields TXTFASTxnID and
        ' HDNIBTNo are left alone, as are currency, value date, branch, business date, HDNOprBrID,
        ' HDNTxnIDHdr and HDNBOID. FnClearKeyCtls clears the two key fields separately.
        Try
            'Set CheckBOx Defalut Vale
            FnSetBlnValue(CHKIsRvrsl, CStr(False))


            ' ClearGrid empties the grid on screen. The dataset still holds the previous grid XML
            ' until FnAssignToDataset runs again.
            GRDTranDet.ClearGrid()
            CBOTxnType.ClearSelection()

            ' The amount boxes are cleared through Text, whereas FnAssignToDataset reads them
            ' through NumericValue.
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


            ' Clearing these hidden fields means a following FnAssignToDataset writes empty
            ' strings into every TBLCONTROLDEF column.
            HDN_HDU_PK_ID.Value = ""
            HDN_URL.Value = ""
            HdnDynTlBrChange.Value = ""
            HDNDisableAll.Value = ""
            lblfilename.Text = ""

        Catch
            Throw
        End Try
    End Function

    '*****************************  Function to Clear All the Parent Frme Key Fields  ******************************

    Public Function FnClearParentFrmKeyCtls()
        Try

        Catch
            Throw
        End Try
    End Function
    '*****************************  Function to Clear All the Key Fields  ******************************************
    Public Function FnClearKeyCtls()
        ' Clears the two key values, so a record saved afterwards is not tied to the previous one.
        Try
            HDNIBTNo.Value = ""
            TXTFASTxnID.Text = ""
        Catch
            Throw
        End Try
    End Function

#End Region

#Region " Focus Functions"

    '*****************************  Function to Decide Focus for the First Control    *****************************
    Public Function FnFocusToFirstCtl()
        ' Focus goes to CBOTxnType in both branches, so IsChildPage has no effect on the result.
        ' SetFocus is skipped when the list is disabled.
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

        Catch
            Throw
        End Try
    End Function

#End Region

#Region " Enable Controls"

    '******************************  Function to Enable/ Disable Parent Form Fields  *******************************

    Public Function FnEnableParentFrmCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try
    End Function

    '******************************  Function to Enable/ Disable Fields  *******************************************
    Public Function FnEnableCtls(ByVal Enabled As Boolean)
        ' Switches the editable transaction controls together. The DTXT display boxes and the key
        ' fields are not changed here; FnEnableKeyCtls handles the keys.
        Try
            CHKIsRvrsl.Enabled = Enabled
            GRDTranDet.Enabled = Enabled
            ' The add button is an HTML control with a Disabled property instead of Enabled, so
            ' the flag is inverted. Enabled = True gives Disabled = False.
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

    '******************************  Function to Enable/ Disable Parent Form Buttons  ******************************

    Public Function FnEnableParentFrmBtnCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try
    End Function

    '******************************  Function to Enable/ Disable Form Buttons  *************************************
    Public Function FnEnableBtnCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try
    End Function

    '******************************  Function to Enable/ Disable Parent Form Key Fields ****************************

    Public Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try
    End Function

    '******************************  Function to Enable/ Disable Key Fields  ***************************************
    Public Function FnEnableKeyCtls(ByVal Enabled As Boolean)
        ' Switches the two key controls, TXTFASTxnID and the business-date label, independently of
        ' FnEnableCtls.
        Try
            TXTFASTxnID.Enabled = Enabled

            LBLBusnDt.Enabled = Enabled

        Catch
            Throw
        End Try
    End Function

#End Region


#Region "Enable Disable of Sub Key Ctls and Sub Ctls"

    '******************************  Function to Enable/ Disable Parent Form Sub Key Fields ************************************

    Public Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try
    End Function

    '******************************  Function to Enable/ Disable Sub Key Fields  *******************************************
    Public Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
        ' Switches the lookup control beside TXTFASTxnID, setting both its Disabled flag and its
        ' CSS class, so its look matches whether it can be used.
        Try
            TTFTXTFASTxnID.Disabled = Not (Enabled)
            ' The old class is removed before one is added, so the element ends up with exactly
            ' one class value, "find" when enabled and "finddisabled" when disabled.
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

    '******************************  Function to Enable/ Disable Parent Form Sub Fields  ************************************

    Public Function FnEnableParentFrmSubCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try
    End Function

    '******************************  Function to Enable/ Disable Sub Fields  *******************************************
    Public Function FnEnableSubCtls(ByVal Enabled As Boolean)
        ' Does the same as FnEnableSubKeyCtls for the four lookups beside the branch, product,
        ' account and GL head boxes, all switched to the same state.
        Try
            TTFTXTBrID.Disabled = Not (Enabled)
            TTFTXTPrdID.Disabled = Not (Enabled)
            TTFTXTAcctID.Disabled = Not (Enabled)
            TTFTXTGlHeadID.Disabled = Not (Enabled)

            ' All four classes are removed before the branch below adds one, so each lookup keeps
            ' a single class matching its Disabled flag.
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
#Region "Get AddDet from Dataset"
    ''' <summary>
    ''' Copies one stored value into the hidden field Hdnxml, picked by table and column name. With
    ''' SetXml False nothing happens. For example, FnGetOrSetAddDet("Attach", "INT_tMiscTxnHdr",
    ''' True) puts the saved file name into Hdnxml.
    ''' </summary>
    Public Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
        Try
            If SetXml Then
                ' Reads row 0 of the named table, so that table must exist in dsFlds and have a
                ' row. The column must hold a value: CStr cannot convert DBNull and raises an
                ' exception, which the Catch rethrows.
                Hdnxml.Value = CStr(dsFlds.Tables(TableName).Rows(0)(CtlName))
            End If
        Catch
            Throw
        End Try
    End Function

#End Region


End Class
End Namespace
