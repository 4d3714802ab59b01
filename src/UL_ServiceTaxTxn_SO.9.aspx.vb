' Moves data between the dataset dsFlds and the controls of a transaction entry page that carries
' service tax, TDS and cheque details. FnRetriveFromDs reads the first row of four tables, adding
' a blank row to any empty table first, and writes each column into its control. FnClearCtls and
' FnClearKeyCtls blank those controls in two groups. The enable methods switch the body fields,
' the header (key) fields and the lookup buttons separately; the lookups also swap their CSS class
' between "find" and "finddisabled". No function sets a return value, and every one rethrows any
' exception unchanged for its caller to handle.
Namespace WELNONO
Partial Public Class UL_ServiceTaxTxn_SO
    Inherits System.Web.UI.Page

    'Event Procedure
    Public Function FnRetriveFromDs()
        ' Fills the page from dsFlds in a fixed order: TBLCONTROL, INT_tMiscTxnHdr,
        ' INT_tMiscTxnDet, TBLCONTROLDEF, then TBLOMTASK via FnGetOMTaskGroup. Each scalar value
        ' goes through FnChkDBNull with a type name before it reaches a control.
        Try
            ' The four status labels come from FnRtnColValue, not from the dataset rows read
            ' below.
            sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")
            Dim dRowTL As DataRow, dRowLT As DataRow, dRowGD As DataRow, dRowAD As DataRow
            Dim dRowIF As DataRow, dRowHQ As DataRow, dRowTS As DataRow, dRowMAT As DataRow
            ' Reading Rows(0) of an empty DataTable throws, so a blank row is added first. The
            ' added row stays in dsFlds, so later code sees one row with Added state.
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                dRowTL = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(dRowTL)
            End If
            dRowTL = dsFlds.Tables("TBLCONTROL").Rows(0)
            'Assign Values from Dataset to Controls Start

            HDNIBTNo.Value = FnChkDBNull(dRowTL("IBTNo"), "String")
            '       XmlPath 	
            GRDTranDet.GetGridXml = FnChkDBNull(dRowTL("TranDet_GrdXml"), "String")
            GRDTranDet.GetTotXml = FnChkDBNull(dRowTL("TranDet_TotXml"), "String")
            GRDTranDet.GetDelRows = FnChkDBNull(dRowTL("TranDet_DelRows"), "String")
            GRDTranDet.GetRecCnt = FnChkDBNull(dRowTL("TranDet_GridRecCnt"), "Int32")
            TTNDrAmt.Text = FnChkDBNull(dRowTL("DrAmt"), "Double")
            TTNCrAmt.Text = FnChkDBNull(dRowTL("CrAmt"), "Double")
            HDNOprBrID.Value = FnChkDBNull(dRowTL("OprBrID"), "String")
            HDNBOID.Value = FnChkDBNull(dRowTL("BOID"), "String")

            dRowTL = Nothing

            ' Same guard as for TBLCONTROL; the header row feeds the key, cheque, tax and second
            ' account fields.
            If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then
                dRowHQ = dsFlds.Tables("INT_tMiscTxnHdr").NewRow()
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(dRowHQ)
            End If
            dRowHQ = dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)

            TXTFASTxnID.Text = FnChkDBNull(dRowHQ("FASTxnID"), "String")
            LBLBusnDt.Text = FnChkDBNull(dRowHQ("BusnDt"), "String")
            HDNInsGrpID.Value = FnChkDBNull(dRowHQ("InsGrpID"), "String")
            ' The cheque amount control is filled from the cashamt column, and FnClearCtls clears
            ' it with the other header fields.
            TTNChquehAmt.Text = FnChkDBNull(dRowHQ("cashamt"), "Double")
            TXTCHQNo.Text = FnChkDBNull(dRowHQ("TXTCHQNo"), "String")
            TTDCHQDt.Text = FnChkDBNull(dRowHQ("TTDCHQDt"), "String")
            TXTInFavour.Text = FnChkDBNull(dRowHQ("TXTInFavour"), "String")

            ' Columns ending in 1 fill the second set of branch, product, GL head and account
            ' controls. The D-prefixed columns below fill the DTXT controls paired with them.
            TXTBrID1.Text = FnChkDBNull(dRowHQ("BrID1"), "String")
            TXTPrdID1.Text = FnChkDBNull(dRowHQ("PrdID1"), "String")
            TXTGLHeadID1.Text = FnChkDBNull(dRowHQ("GLHeadID1"), "String")
            TXTAcctID1.Text = FnChkDBNull(dRowHQ("AcctID1"), "String")

            TXTSTApp.Text = FnChkDBNull(dRowHQ("STApp"), "String")
            TXTTDSApp.Text = FnChkDBNull(dRowHQ("TDSApp"), "String")

            DTXTBrID1.Text = FnChkDBNull(dRowHQ("DBrID1"), "String")
            DTXTPrdID1.Text = FnChkDBNull(dRowHQ("DPrdID1"), "String")
            DTXTGlHeadID1.Text = FnChkDBNull(dRowHQ("DGlHeadID1"), "String")
            DTXTAcctID1.Text = FnChkDBNull(dRowHQ("DAcctID1"), "String")

            TTNSTRegNo.Text = FnChkDBNull(dRowHQ("STRegNo"), "String")
            TTNSTPercent.Text = FnChkDBNull(dRowHQ("STPercent"), "String")
            TTNSTAmt.Text = FnChkDBNull(dRowHQ("STAmt"), "String")
            TTNSTEligiblePercentage.Text = FnChkDBNull(dRowHQ("STEligiblePercentage"), "String")
            TTNSTGrossAmt.Text = FnChkDBNull(dRowHQ("STGrossAmt"), "String")
            TXTTDSPanNo.Text = FnChkDBNull(dRowHQ("TDSPAnNo"), "String")
            TTNTDSPercent.Text = FnChkDBNull(dRowHQ("TDSPercent"), "String")
            TTNTDSAmt.Text = FnChkDBNull(dRowHQ("TDSAmt"), "String")
            ' The narration is kept encoded in the dataset and decoded through objEncoder before
            ' display. MULNarration below is handled the same way.
            MULNarration1.Text = objEncoder.Decode(FnChkDBNull(dRowHQ("Narration1"), "String"))
            TTNTLimit.Text = FnChkDBNull(dRowHQ("TLimit"), "String")
            TTNTCumAmt.Text = FnChkDBNull(dRowHQ("TCumAmt"), "String")
            TXTLtaxGL.Text = FnChkDBNull(dRowHQ("TXTLtaxGL"), "String")
            TXTLtaxGLamt.Text = FnChkDBNull(dRowHQ("TXTLtaxGLamt"), "String")

            dRowHQ = Nothing


            ' Same guard again; the detail row supplies the entry-line fields and the hidden
            ' option and group identifiers.
            If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                dRowIF = dsFlds.Tables("INT_tMiscTxnDet").NewRow()
                dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(dRowIF)
            End If
            dRowIF = dsFlds.Tables("INT_tMiscTxnDet").Rows(0)

            CBOTxnType.ClearSelection()
            ' FindByValue returns Nothing when no item has the stored value, and setting Selected
            ' on it then throws, which the Catch rethrows. After a blank row was added above, the
            ' lists must contain the value FnChkDBNull gives for a null string. ClearSelection
            ' first makes the matched item the only selected one.
            CBOTxnType.Items.FindByValue(FnChkDBNull(dRowIF("TxnType"), "String")).Selected = True
            CBOTxnCyID.ClearSelection()
            CBOTxnCyID.Items.FindByValue(FnChkDBNull(dRowIF("TxnCyID"), "String")).Selected = True
            TTDValueDt.Text = FnChkDBNull(dRowIF("ValueDt"), "String")
            DTXTBrID.Text = FnChkDBNull(dRowIF("DBrID"), "String")
            TXTBrID.Text = FnChkDBNull(dRowIF("BrID"), "String")
            DTXTPrdID.Text = FnChkDBNull(dRowIF("DPrdID"), "String")
            TXTPrdID.Text = FnChkDBNull(dRowIF("PrdID"), "String")
            DTXTGlHeadID.Text = FnChkDBNull(dRowIF("DGlHeadID"), "String")
            TXTGlHeadID.Text = FnChkDBNull(dRowIF("GlHeadID"), "String")
            DTXTAcctID.Text = FnChkDBNull(dRowIF("DAcctID"), "String")
            TXTAcctID.Text = FnChkDBNull(dRowIF("AcctID"), "String")
            MULNarration.Text = objEncoder.Decode(FnChkDBNull(dRowIF("Narration"), "String"))
            HDNTxnInsGrpSlNo.Value = FnChkDBNull(dRowIF("TxnInsGrpSlNo"), "String")
            HDNTxnIDHdr.Value = FnChkDBNull(dRowIF("TxnIDHdr"), "String")
            HDNOptnType.Value = FnChkDBNull(dRowIF("OptnType"), "String")
            HDNOptnTypeID.Value = FnChkDBNull(dRowIF("OptnTypeID"), "String")
            HDNOptnID.Value = FnChkDBNull(dRowIF("OptnID"), "String")

            dRowIF = Nothing

            ' TBLCONTROLDEF supplies only hidden-field values: the primary key, URL and the
            ' branch-change and disable-all flags.
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                dRowLT = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dRowLT)
            End If
            dRowLT = dsFlds.Tables("TBLCONTROLDEF").Rows(0)

            HDN_HDU_PK_ID.Value = FnChkDBNull(dRowLT("HDU_PK_ID"), "String")
            HDN_URL.Value = FnChkDBNull(dRowLT("URL"), "String")
            HdnDynTlBrChange.Value = FnChkDBNull(dRowLT("DynTlBrChange"), "String")
            HDNDisableAll.Value = FnChkDBNull(dRowLT("DisableAll"), "String")

            dRowLT = Nothing


            ' No TBLOMTASK values are read here. The blank row only guarantees FnGetOMTaskGroup at
            ' least one row, and that method receives the whole dataset.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                dRowMAT = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(dRowMAT)
            End If
            Call FnGetOMTaskGroup(dsFlds)

            'Assign Values from Dataset to Controls End

        Catch ex As Exception
            ' A bare Throw keeps the original stack trace. The same pattern ends every method
            ' here.
            Throw
        End Try
    End Function

    Public Function FnClearParentFrmCtls()
        Try

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Blanks the grid and the body and header fields. CBOTxnCyID, TTDValueDt, TXTBrID, DTXTBrID,
    ''' LBLBusnDt, HDNOprBrID and the status labels keep their values. HDNIBTNo and TXTFASTxnID are
    ''' cleared separately by FnClearKeyCtls.
    ''' </summary>
    Public Function FnClearCtls()
        Try
            GRDTranDet.ClearGrid()
            ' Only the selection is cleared; the list items stay for the next FnRetriveFromDs
            ' lookup.
            CBOTxnType.ClearSelection()
            TTNDrAmt.Text = ""
            TTNCrAmt.Text = ""
            DTXTPrdID.Text = ""
            TXTPrdID.Text = ""
            DTXTGlHeadID.Text = ""
            TXTGlHeadID.Text = ""
            DTXTAcctID.Text = ""
            TXTAcctID.Text = ""
            ' The narrations get whatever objEncoder.Decode returns for an empty input rather than
            ' a literal empty string.
            MULNarration.Text = objEncoder.Decode("")
            MULNarration1.Text = objEncoder.Decode("")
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
            TTNChquehAmt.Text = ""
            TXTCHQNo.Text = ""
            TTDCHQDt.Text = ""
            TXTBrID1.Text = ""
            TXTPrdID1.Text = ""
            TXTGLHeadID1.Text = ""
            TXTAcctID1.Text = ""
            TXTSTApp.Text = ""
            TXTTDSApp.Text = ""
            TTNSTRegNo.Text = ""
            TTNSTPercent.Text = ""
            TTNSTAmt.Text = ""
            TTNSTEligiblePercentage.Text = ""
            TTNSTGrossAmt.Text = ""
            TXTTDSPanNo.Text = ""
            TTNTDSPercent.Text = ""
            TTNTDSAmt.Text = ""
            TTNTLimit.Text = ""
            TTNTCumAmt.Text = ""
            TXTInFavour.Text = ""
            DTXTBrID1.Text = ""
            DTXTPrdID1.Text = ""
            DTXTGlHeadID1.Text = ""
            DTXTAcctID1.Text = ""
            TXTLtaxGL.Text = ""
            TXTLtaxGLamt.Text = ""

        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function FnClearParentFrmKeyCtls()
        Try

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Clears just the two key values; pair it with FnClearCtls for a fully blank form.
    ''' </summary>
    Public Function FnClearKeyCtls()
        Try
            HDNIBTNo.Value = ""
            TXTFASTxnID.Text = ""


        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Focus goes to CBOTxnType whether or not the page is a child page, but only while that
    ''' control is enabled; otherwise no focus is set.
    ''' </summary>
    Public Function FnFocusToFirstCtl()
        Try
            If Me.IsChildPage = True Then
                If CBOTxnType.Enabled = True Then
                    SetFocus("CBOTxnType")
                End If
            Else
                If CBOTxnType.Enabled = True Then
                    SetFocus("CBOTxnType")
                End If

            End If

        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function FnEnableParentFrmCtls(ByVal Enabled As Boolean)
        Try

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Switches the grid, its add button and the entry-line fields together. The button uses
    ''' Disabled, so it takes the inverse of Enabled. The header, tax and second-narration fields
    ''' are left to FnEnableKeyCtls.
    ''' </summary>
    Public Function FnEnableCtls(ByVal Enabled As Boolean)
        Try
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

        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function FnEnableParentFrmBtnCtls(ByVal Enabled As Boolean)
        Try

        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function FnEnableBtnCtls(ByVal Enabled As Boolean)
        Try


        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean)
        Try

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Switches the transaction ID, business date, second account set, tax, TDS, cheque and second
    ''' narration controls. The DTXT controls and TXTLtaxGL fields are not touched here.
    ''' </summary>
    Public Function FnEnableKeyCtls(ByVal Enabled As Boolean)
        Try
            TXTFASTxnID.Enabled = Enabled
            LBLBusnDt.Enabled = Enabled

            TXTBrID1.Enabled = Enabled
            TXTPrdID1.Enabled = Enabled
            TXTGLHeadID1.Enabled = Enabled
            TXTAcctID1.Enabled = Enabled

            TXTSTApp.Enabled = Enabled
            TXTTDSApp.Enabled = Enabled

            TTNSTRegNo.Enabled = Enabled
            TTNSTPercent.Enabled = Enabled
            TTNSTAmt.Enabled = Enabled
            TTNSTEligiblePercentage.Enabled = Enabled
            TTNSTGrossAmt.Enabled = Enabled
            TXTTDSPanNo.Enabled = Enabled
            TTNTDSPercent.Enabled = Enabled
            TTNTDSAmt.Enabled = Enabled
            TTNTLimit.Enabled = Enabled
            TTNTCumAmt.Enabled = Enabled
            TXTCHQNo.Enabled = Enabled
            TTDCHQDt.Enabled = Enabled
            TXTInFavour.Enabled = Enabled
            MULNarration1.Enabled = Enabled
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean)
        Try

        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
        Try
            ' The lookup button's Disabled flag and its class always change together, so its look
            ' matches whether it can be clicked.
            TTFTXTFASTxnID.Disabled = Not Enabled
            ' The old class is removed before one of the two class values is added, so the button
            ' ends with exactly one of them.
            TTFTXTFASTxnID.Attributes.Remove("Class")
            If Enabled = True Then
                TTFTXTFASTxnID.Attributes.Add("Class", "find")
            Else
                TTFTXTFASTxnID.Attributes.Add("Class", "finddisabled")
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function FnEnableParentFrmSubCtls(ByVal Enabled As Boolean)
        Try

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Does the same for the four body lookups (branch, product, account, GL head): each gets
    ''' Disabled set to the inverse of Enabled and the class "find" or "finddisabled".
    ''' </summary>
    Public Function FnEnableSubCtls(ByVal Enabled As Boolean)
        Try
            TTFTXTBrID.Disabled = Not Enabled
            TTFTXTPrdID.Disabled = Not Enabled
            TTFTXTAcctID.Disabled = Not Enabled
            TTFTXTGlHeadID.Disabled = Not Enabled

            'Add & Remove Class for Enable and Disable
            TTFTXTBrID.Attributes.Remove("Class")
            TTFTXTPrdID.Attributes.Remove("Class")
            TTFTXTAcctID.Attributes.Remove("Class")
            TTFTXTGlHeadID.Attributes.Remove("Class")

            If Enabled = True Then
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

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Only when SetXml is True does it copy column CtlName of the first row of TableName into
    ''' Hdnxml; with False it does nothing. The table must already hold a row, and the value is
    ''' assigned directly without FnChkDBNull.
    ''' </summary>
    Public Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
        Try

            If SetXml = True Then
                Hdnxml.Value = dsFlds.Tables(TableName).Rows(0).Item(CtlName)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

End Class
End Namespace
