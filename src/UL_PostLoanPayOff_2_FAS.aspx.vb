' Moves one transaction record between the dataset dsFlds and the controls of this page: loading
' fields from it, clearing the fields, and switching groups of controls and finder buttons on or
' off. FnRetriveFromDs reads only the first row of each of five tables, and first appends a blank
' row to any table that is empty, so reading Rows(0) cannot fail. The routines share dsFlds,
' objEncoder and the page controls, and each is declared as a Function with no return type or
' Return, so each returns Nothing and is called for its side effects. Every routine wraps its body
' in Try with a bare Throw, which rethrows the original exception to the caller unchanged.
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TTSelector
Imports System.Web.Services
Imports System.Math
Imports TTDataAccess
Imports DAL_FAS
Imports System.Web.Script.Services

Namespace WELNONO
Partial Class UL_ServiceTaxTxn
    Inherits System.Web.UI.Page

#Region " FnClearCtls Functions "

#Region " CommonCtls Functions "

    '-----------------------------------------------------------------------------------------
    '   Module Name     :   FnRetriveFrmDs
    '   Descrption      :   To copy data from Dataset to aspx form fields
    '-----------------------------------------------------------------------------------------

    Public Function FnRetriveFromDs()
        '********************************************************************** 
        '--Step 1 To retrieve the frm PageLoad Event
        '**********************************************************************
        Try
            '********************************************************************** 
            '--Step 2 To declare both the variables
            '**********************************************************************
            sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            ' These audit labels, like the record status label above, take their values from
            ' FnRtnColValue by field key, not from the dsFlds rows below, so they are filled even
            ' when a table is empty.
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")
            ' The dr* variables only hold blank rows added to empty tables; the drow* variables
            ' hold the first row that is actually read from each table.
            Dim drtablecontrol, drhdr, drtable, drUIC, drOMTask As DataRow
            Dim drow1, drow2, drow7, drow8 As DataRow
            '**********************************************************************
            '--Step 3 Assign the dataset values to the variables which are declared
            '**********************************************************************
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                ' With no rows, a new row is appended to the table itself, so dsFlds keeps it
                ' after this call; its columns hold their defaults (DBNull unless a default is
                ' set), and those values go through FnChkDBNull like any stored value.
                drtablecontrol = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(drtablecontrol)
            End If
            ' Only row 0 of TBLCONTROL is used; it carries page-level state such as the IBT
            ' number, the grid data and the total debit and credit amounts.
            drow1 = dsFlds.Tables("TBLCONTROL").Rows(0)
            HDNIBTNo.Value = FnChkDBNull(drow1("IBTNo"), "String")
            ' The grid is restored from four columns of the same row: its data XML, totals XML,
            ' deleted-row list and record count, the count passed with the "Int32" label.
            GRDTranDet.GetGridXml = FnChkDBNull(drow1("TranDet_GrdXml"), "String")
            GRDTranDet.GetTotXml = FnChkDBNull(drow1("TranDet_TotXml"), "String")
            GRDTranDet.GetDelRows = FnChkDBNull(drow1("TranDet_DelRows"), "String")
            GRDTranDet.GetRecCnt = FnChkDBNull(drow1("TranDet_GridRecCnt"), "Int32")
            ' Amount fields use the "Double" label, while the header amounts below, such as STAmt
            ' and TDSAmt, use "String".
            TTNDrAmt.Text = FnChkDBNull(drow1("DrAmt"), "Double")
            TTNCrAmt.Text = FnChkDBNull(drow1("CrAmt"), "Double")
            HDNOprBrID.Value = FnChkDBNull(drow1("OprBrID"), "String")
            HDNBOID.Value = FnChkDBNull(drow1("BOID"), "String")
            drow1 = Nothing

            ' Same guard for the header table, so drow2 always refers to a real row.
            If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then
                drhdr = dsFlds.Tables("INT_tMiscTxnHdr").NewRow
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(drhdr)
            End If
            drow2 = dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)
            ' The header row fills the transaction ID, business date, cheque details, GST and
            ' service-tax fields, and the TDS fields; each D-prefixed control gets its own column
            ' (for example DBrID1 beside BrID1).
            TXTFASTxnID.Text = FnChkDBNull(drow2("FASTxnID"), "String")
            LBLBusnDt.Text = FnChkDBNull(drow2("BusnDt"), "String")
            HDNInsGrpID.Value = FnChkDBNull(drow2("InsGrpID"), "String")
            TTNChquehAmt.Text = FnChkDBNull(drow2("cashamt"), "Double")
            TXTCHQNo.Text = FnChkDBNull(drow2("TXTCHQNo"), "String")
            TTDCHQDt.Text = FnChkDBNull(drow2("TTDCHQDt"), "String")
            TXTInFavour.Text = FnChkDBNull(drow2("TXTInFavour"), "String")
            TXTBrID1.Text = FnChkDBNull(drow2("BrID1"), "String")
            TXTStCode.Text = FnChkDBNull(drow2("StCode"), "String")
            TXTGSTNo.Text = FnChkDBNull(drow2("GSTNo"), "String")
            TXTGST.Text = FnChkDBNull(drow2("GST"), "String")
            TXTPrdID1.Text = FnChkDBNull(drow2("PrdID1"), "String")
            TXTGLHeadID1.Text = FnChkDBNull(drow2("GLHeadID1"), "String")
            TXTAcctID1.Text = FnChkDBNull(drow2("AcctID1"), "String")
            TXTSTApp.Text = FnChkDBNull(drow2("STApp"), "String")
            TXTTDSApp.Text = FnChkDBNull(drow2("TDSApp"), "String")
            DTXTBrID1.Text = FnChkDBNull(drow2("DBrID1"), "String")
            DTXTStCode.Text = FnChkDBNull(drow2("DStCode"), "String")
            DTXTPrdID1.Text = FnChkDBNull(drow2("DPrdID1"), "String")
            DTXTGlHeadID1.Text = FnChkDBNull(drow2("DGlHeadID1"), "String")
            DTXTAcctID1.Text = FnChkDBNull(drow2("DAcctID1"), "String")
            TTNSTRegNo.Text = FnChkDBNull(drow2("STRegNo"), "String")
            TTNSTPercent.Text = FnChkDBNull(drow2("STPercent"), "String")
            TTNSTAmt.Text = FnChkDBNull(drow2("STAmt"), "String")
            TTNSTEligiblePercentage.Text = FnChkDBNull(drow2("STEligiblePercentage"), "String")
            TTNSTGrossAmt.Text = FnChkDBNull(drow2("STGrossAmt"), "String")
            TXTTDSPanNo.Text = FnChkDBNull(drow2("TDSPAnNo"), "String")
            TTNTDSPercent.Text = FnChkDBNull(drow2("TDSPercent"), "String")
            TTNTDSAmt.Text = FnChkDBNull(drow2("TDSAmt"), "String")
            ' Narration is stored encoded and is passed through objEncoder.Decode before display;
            ' MULNarration for the detail row is handled the same way further down.
            MULNarration1.Text = objEncoder.Decode(FnChkDBNull(drow2("Narration1"), "String"))
            TTNTLimit.Text = FnChkDBNull(drow2("TLimit"), "String")
            TTNTCumAmt.Text = FnChkDBNull(drow2("TCumAmt"), "String")
            TXTLtaxGL.Text = FnChkDBNull(drow2("TXTLtaxGL"), "String")
            TXTLtaxGLamt.Text = FnChkDBNull(drow2("TXTLtaxGLamt"), "String")
            drow2 = Nothing

            ' Only the first detail row fills the entry fields; any further rows in
            ' INT_tMiscTxnDet are not read here.
            If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                drtable = dsFlds.Tables("INT_tMiscTxnDet").NewRow
                dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(drtable)
            End If
            drow7 = dsFlds.Tables("INT_tMiscTxnDet").Rows(0)
            ' ClearSelection runs first so the dropdown ends with a single selected item. The
            ' stored value must match a list item: FindByValue returns Nothing otherwise, and
            ' setting Selected then throws, which the Catch rethrows.
            CBOTxnType.ClearSelection()
            CBOTxnType.Items.FindByValue(FnChkDBNull(drow7("TxnType"), "String")).Selected = True
            CBOTxnCyID.ClearSelection()
            CBOTxnCyID.Items.FindByValue(FnChkDBNull(drow7("TxnCyID"), "String")).Selected = True
            TTDValueDt.Text = FnChkDBNull(drow7("ValueDt"), "String")
            DTXTBrID.Text = FnChkDBNull(drow7("DBrID"), "String")
            TXTBrID.Text = FnChkDBNull(drow7("BrID"), "String")
            DTXTPrdID.Text = FnChkDBNull(drow7("DPrdID"), "String")
            TXTPrdID.Text = FnChkDBNull(drow7("PrdID"), "String")
            DTXTGlHeadID.Text = FnChkDBNull(drow7("DGlHeadID"), "String")
            TXTGlHeadID.Text = FnChkDBNull(drow7("GlHeadID"), "String")
            DTXTAcctID.Text = FnChkDBNull(drow7("DAcctID"), "String")
            TXTAcctID.Text = FnChkDBNull(drow7("AcctID"), "String")
            MULNarration.Text = objEncoder.Decode(FnChkDBNull(drow7("Narration"), "String"))
            ' These hidden fields carry the header and option identifiers through the page, so
            ' they are available on postback without being shown.
            HDNTxnInsGrpSlNo.Value = FnChkDBNull(drow7("TxnInsGrpSlNo"), "String")
            HDNTxnIDHdr.Value = FnChkDBNull(drow7("TxnIDHdr"), "String")
            HDNOptnType.Value = FnChkDBNull(drow7("OptnType"), "String")
            HDNOptnTypeID.Value = FnChkDBNull(drow7("OptnTypeID"), "String")
            HDNOptnID.Value = FnChkDBNull(drow7("OptnID"), "String")
            drow7 = Nothing

            ' TBLCONTROLDEF supplies UI settings such as the URL, the dynamic toolbar
            ' branch-change flag and the disable-all flag, kept in hidden fields.
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                drUIC = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drUIC)
            End If
            drow8 = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
            HDN_HDU_PK_ID.Value = FnChkDBNull(drow8("HDU_PK_ID"), "String")
            HDN_URL.Value = FnChkDBNull(drow8("URL"), "String")
            HdnDynTlBrChange.Value = FnChkDBNull(drow8("DynTlBrChange"), "String")
            HDNDisableAll.Value = FnChkDBNull(drow8("DisableAll"), "String")
            drow8 = Nothing

            ' TBLOMTASK gets the same one-row guard but no column is read here; the dataset, with
            ' that row ensured, is then handed to FnGetOMTaskGroup.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                drOMTask = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(drOMTask)
            End If

            FnGetOMTaskGroup(dsFlds)
        Catch
            Throw
        End Try
    End Function

    '-----------------------------------------------------------------------------------------
    '   Module Name     :   FnClearCtls()
    '   Decription      :   To Deletes all the elements in the page.
    '-----------------------------------------------------------------------------------------

    Public Function FnClearParentFrmCtls()
        '**********************************************************************
        '--Step 1 To Deletes all the elements
        '**********************************************************************
        Try
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Resets the entry, header and hidden fields to empty strings and empties the grid. Some
    ''' controls are not reset here, such as CBOTxnCyID, TTDValueDt, TXTBrID, DTXTBrID, LBLBusnDt
    ''' and HDNOprBrID, so they keep their values; HDNIBTNo and TXTFASTxnID are cleared by
    ''' FnClearKeyCtls instead.
    ''' </summary>
    Public Function FnClearCtls()
        '********************************************************************** 
        '--Step 1 To Delete all the values in the table for intruments CA
        '**********************************************************************
        Try
            ' The grid is emptied through its own ClearGrid call rather than by resetting its XML
            ' properties, which FnRetriveFromDs sets when loading.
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
            ' Both narration boxes are cleared through objEncoder.Decode, the same path
            ' FnRetriveFromDs uses when it fills them.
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
            ' From here the header fields loaded from INT_tMiscTxnHdr are emptied, matching the
            ' fields FnRetriveFromDs fills from drow2.
            TTNChquehAmt.Text = ""
            TXTCHQNo.Text = ""
            TTDCHQDt.Text = ""
            TXTBrID1.Text = ""
            TXTStCode.Text = ""
            TXTGSTNo.Text = ""
            TXTGST.Text = ""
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
            DTXTStCode.Text = ""
            DTXTPrdID1.Text = ""
            DTXTGlHeadID1.Text = ""
            DTXTAcctID1.Text = ""
            TXTLtaxGL.Text = ""
            TXTLtaxGLamt.Text = ""
        Catch
            Throw
        End Try
    End Function

    '-----------------------------------------------------------------------------------------
    '   Module Name     :   FnClearKeyCtls()
    '   Decription      :   To Deletes all the key elements in the page.
    '-----------------------------------------------------------------------------------------

    Public Function FnClearParentFrmKeyCtls()
        '**********************************************************************
        '--Step 1 To Deletes all the elements
        '**********************************************************************
        Try
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Clears only the two key identifiers, the hidden IBT number and the transaction ID box, so a
    ''' caller can drop the record key separately from the data fields.
    ''' </summary>
    Public Function FnClearKeyCtls()
        '********************************************************************** 
        '--Step 1 To Delete all the values in the table for intruments CA
        '**********************************************************************
        Try
            HDNIBTNo.Value = ""

            TXTFASTxnID.Text = ""
        Catch
            Throw
        End Try
    End Function

    '-----------------------------------------------------------------------------------------
    '   Module Name     :   FnFocusToFirstCtl()
    '   Decription      :   To Focus the cursor to the First textbox
    '-----------------------------------------------------------------------------------------

    Public Function FnFocusToFirstCtl()
        '**********************************************************************
        '--Step 1 To Focus the cursor to the First textbox
        '**********************************************************************
        Try
            ' Both branches run the same check, so whether or not this is a child page, focus
            ' moves to CBOTxnType only when that dropdown is enabled; if it is disabled, focus is
            ' left unchanged.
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

#End Region

#Region " FnDisableCtrls Functions "

#Region " CommonCtls Functions "

    '-----------------------------------------------------------------------------------------
    '   Module Name     :   FnEnableParentFrmCtls(true/false)
    '   Decription      :   To Disable or Enable all the page elements
    '-----------------------------------------------------------------------------------------

    Public Function FnEnableParentFrmCtls(ByVal Enabled As Boolean)
        '********************************************************************** 
        '--Step 1 To Disable or Enable the all elements from the page
        '**********************************************************************
        Try
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Switches the detail-entry controls and the grid as one group. The D-prefixed fields are not
    ''' included here, so their enabled state is not changed by this call.
    ''' </summary>
    Public Function FnEnableCtls(ByVal Enabled As Boolean)
        '********************************************************************** 
        '--Step 1 To Disable or Enable the all the element in Table of CA role
        '**********************************************************************
        Try
            GRDTranDet.Enabled = Enabled
            ' The add-to-grid button exposes Disabled rather than Enabled, so the flag is
            ' inverted: passing True sets Disabled to False.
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

    '-----------------------------------------------------------------------------------------
    '   Module Name     :   FnEnableButtonCtls(true/false)
    '   Decription      :   To Disable or Enable the Button elements
    '-----------------------------------------------------------------------------------------

    Public Function FnEnableParentFrmBtnCtls(ByVal Enabled As Boolean)
        '********************************************************************** 
        '--Step 1 To Disable or Enable the button element from the page
        '**********************************************************************
        Try
        Catch
            Throw
        End Try
    End Function

    Public Function FnEnableBtnCtls(ByVal Enabled As Boolean)
        '********************************************************************** 
        '--Step 1 To Disable or Enable the button element from the intruments 
        '--CA
        '**********************************************************************
        Try

        Catch
            Throw
        End Try
    End Function
    '-----------------------------------------------------------------------------------------
    '   Module Name     :   FnEnableKeyCtls(true/false)
    '   Decription      :   To Disable or Enable the Key elements
    '-----------------------------------------------------------------------------------------

    Public Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean)
        '********************************************************************** 
        '--Step 1 To Disable or Enable the key elements from the page
        '**********************************************************************
        Try
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Switches the header controls as one group, from the transaction ID and business date through
    ''' the GST, service-tax and TDS fields to the cheque fields and MULNarration1.
    ''' </summary>
    Public Function FnEnableKeyCtls(ByVal Enabled As Boolean)
        '********************************************************************** 
        '--Step 1 To Disable or Enable the key element from the intruments CA
        '**********************************************************************
        Try

            TXTFASTxnID.Enabled = Enabled
            LBLBusnDt.Enabled = Enabled
            TXTBrID1.Enabled = Enabled
            TXTStCode.Enabled = Enabled
            TXTGSTNo.Enabled = Enabled
            TXTGST.Enabled = Enabled
            TXTPrdID1.Enabled = Enabled
            TXTGLHeadID1.Enabled = Enabled
            TXTAcctID1.Enabled = Enabled
            ' DTXTAcctID1 is the only D-prefixed control switched here; DTXTBrID1, DTXTStCode,
            ' DTXTPrdID1 and DTXTGlHeadID1 keep their current state.
            DTXTAcctID1.Enabled = Enabled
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
        Catch
            Throw
        End Try
    End Function
    '-----------------------------------------------------------------------------------------
    '   Module Name     :   FnEnableSubKeyCtls(true/false)
    '   Decription      :   To Disable or Enable the Sub Key elements
    '-----------------------------------------------------------------------------------------

    Public Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean)
        '********************************************************************** 
        '--Step 1 To Disable or Enable the Sub Key elements from the page
        '**********************************************************************
        Try
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Switches the finder button for the transaction ID, changing both its disabled state and its
    ''' CSS class so the two stay in step.
    ''' </summary>
    Public Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
        '********************************************************************** 
        '--Step 1 To Disable or Enable the Sub key element from the intruments 
        '--CA
        '**********************************************************************
        Try
            ' This is an HTML element, so Not Enabled is written to Disabled; for example, passing
            ' False gives Disabled = True.
            TTFTXTFASTxnID.Disabled = Not Enabled
            ' The class attribute is removed and then added again with "find" when enabled or
            ' "finddisabled" when disabled, so the style always follows the Enabled argument.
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
    '-----------------------------------------------------------------------------------------
    '   Module Name     :   FnEnableSubCtls(true/false)
    '   Decription      :   To Disable or Enable the Sub Elements
    '-----------------------------------------------------------------------------------------

    Public Function FnEnableParentFrmSubCtls(ByVal Enabled As Boolean)
        '********************************************************************** 
        '--Step 1 To Disable or Enable the Sub elements from the page
        '**********************************************************************
        Try

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Applies the same Disabled and CSS class switch to the four finder buttons for branch,
    ''' product, account and GL head, all together, so the four always end in the same state.
    ''' </summary>
    Public Function FnEnableSubCtls(ByVal Enabled As Boolean)
        '********************************************************************** 
        '--Step 1 To Disable or Enable the all the elments from the intruments CA
        '**********************************************************************
        Try
            TTFTXTBrID.Disabled = Not Enabled
            TTFTXTPrdID.Disabled = Not Enabled
            TTFTXTAcctID.Disabled = Not Enabled
            TTFTXTGlHeadID.Disabled = Not Enabled
            ' All four class attributes are removed before any is added again, so each button
            ' carries the class for the new state once the If below has run.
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

#End Region
    '-----------------------------------------------------------------------------------------
    '   Module Name     :   FnGetOrSetAddDet
    '   Decription      :   To Set the Dataset values to the values to the page elements
    '-----------------------------------------------------------------------------------------

    Public Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
        ' Does nothing when SetXml is False; the other two arguments are then not used.
        Try
            If SetXml Then
                ' Copies one cell, column CtlName in row 0 of table TableName, into the hidden
                ' field Hdnxml; for example, passing "TranDet_GrdXml", "TBLCONTROL" and True
                ' copies the stored grid XML. If the table has no rows, reading Rows(0) throws and
                ' the Catch rethrows it.
                Hdnxml.Value = dsFlds.Tables(TableName).Rows(0).Item(CtlName)
            End If
        Catch
            Throw
        End Try
    End Function
End Class
End Namespace
