' The page code keeps the form's state in a DataSet named DETAIL with five tables, each holding
' one row: a control table, a header table, a detail table, a control-definition table and a
' task-flag table. FnInitDataset builds that schema into the shared dsFlds field.
' FnAssignToDataset copies control values into row 0 of each table, and FnRetriveFromDs copies
' them back, so all three must agree on table and column names. The clear, enable and focus
' functions work on groups of controls (key, sub-key, lookup and main inputs) without touching
' dsFlds.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data
Imports System.Math
Imports System.Net.Mail
Imports System.Web.Mail
Imports System.Xml.Xsl
Imports System.ComponentModel
Imports System.Data.SqlClient


Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_CRVSO
    Inherits System.Web.UI.Page

#Region "Standard Function for Dataset Creation and Handling"
    ''' <summary>
    ''' Replaces dsFlds with a new DataSet, so anything it held before is lost. Call it before
    ''' FnAssignToDataset or FnRetriveFromDs, which look tables up by name and fail if a table is
    ''' missing. The function has no return type and returns Nothing, like every other function
    ''' here.
    ''' </summary>
    Function FnInitDataset()
        Try
            Dim dcColl As DataColumnCollection
            Dim drNew As DataRow

            dsFlds = New DataSet
            dsFlds.DataSetName = "DETAIL"

            'CONTROL TABLE SCHEMA
            dsFlds.Tables.Add("TBLCONTROL")
            ' The row is added before any columns exist. Columns added later still extend this
            ' row, so every field starts as DBNull until something assigns it.
            drNew = dsFlds.Tables("TBLCONTROL").NewRow()
            dsFlds.Tables("TBLCONTROL").Rows.Add(drNew)

            dcColl = dsFlds.Tables("TBLCONTROL").Columns
            With dcColl
                .Add("IBTNo", Type.GetType("System.String"))
                .Add("TranDet_GrdXml", Type.GetType("System.String"))
                .Add("TranDet_TotXml", Type.GetType("System.String"))
                .Add("TranDet_DelRows", Type.GetType("System.String"))
                ' The record count and the two amounts use typed columns. A value that cannot be
                ' converted to Int32 or Double raises an exception when FnAssignToDataset assigns
                ' it.
                .Add("TranDet_GridRecCnt", Type.GetType("System.Int32"))
                .Add("DrAmt", Type.GetType("System.Double"))
                .Add("CrAmt", Type.GetType("System.Double"))
                .Add("OprBrID", Type.GetType("System.String"))
                .Add("BOID", Type.GetType("System.String"))
            End With

            'INT_tMiscTxnHdr
            dsFlds.Tables.Add("INT_tMiscTxnHdr")
            drNew = dsFlds.Tables("INT_tMiscTxnHdr").NewRow()
            dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(drNew)

            dcColl = dsFlds.Tables("INT_tMiscTxnHdr").Columns
            With dcColl
                .Add("FASTxnID", Type.GetType("System.String"))
                .Add("IsRvrsl", Type.GetType("System.String"))
                .Add("BusnDt", Type.GetType("System.String"))
                .Add("InsGrpID", Type.GetType("System.String"))
                .Add("TTNDAcctlsas", Type.GetType("System.String"))
                ' cashamt is a String column even though it holds a numeric amount.
                ' FnAssignToDataset stores the string form of TTNCashAmt.NumericValue, and
                ' FnRetriveFromDs reads it back with the "Double" conversion.
                .Add("cashamt", Type.GetType("System.String"))
            End With


            'INT_tMiscTxnDet
            dsFlds.Tables.Add("INT_tMiscTxnDet")
            drNew = dsFlds.Tables("INT_tMiscTxnDet").NewRow()
            dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(drNew)

            dcColl = dsFlds.Tables("INT_tMiscTxnDet").Columns
            With dcColl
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

            'CONTROL DEFINITION TABLE SCHEMA
            dsFlds.Tables.Add("TBLCONTROLDEF")
            drNew = dsFlds.Tables("TBLCONTROLDEF").NewRow()
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drNew)

            dcColl = dsFlds.Tables("TBLCONTROLDEF").Columns
            With dcColl
                .Add("HDU_PK_ID", Type.GetType("System.String"))
                .Add("URL", Type.GetType("System.String"))
                .Add("DynTlBrChange", Type.GetType("System.String"))
                .Add("DisableAll", Type.GetType("System.String"))
            End With

            'OM Control definition Dataset
            dsFlds.Tables.Add("TBLOMTASK")
            drNew = dsFlds.Tables("TBLOMTASK").NewRow()
            dsFlds.Tables("TBLOMTASK").Rows.Add(drNew)

            dcColl = dsFlds.Tables("TBLOMTASK").Columns
            With dcColl
                .Add("CTLID", Type.GetType("System.String"))
                .Add("ENABLE", Type.GetType("System.String"))
                .Add("VISIBLE", Type.GetType("System.String"))
                .Add("READONLY", Type.GetType("System.String"))
                .Add("ROWHIDE", Type.GetType("System.String"))
                .Add("CLEARCTL", Type.GetType("System.String"))
                .Add("FOCUSTOCTRL", Type.GetType("System.String"))
            End With

        Catch
            ' The bare Catch/Throw rethrows the original exception unchanged with its stack trace.
            ' Every function in this class follows the same pattern, so errors reach the caller as
            ' they were raised.
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Writes the current control values into row 0 of each table. If a table has been emptied, a
    ''' blank row is added first so that Rows(0) exists. If dsFlds lacks a table, Tables(name)
    ''' returns Nothing and the next line throws NullReferenceException.
    ''' </summary>
    Function FnAssignToDataset()
        Try
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                Dim newRowTBLCONTROL As DataRow = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(newRowTBLCONTROL)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("IBTNo") = HDNIBTNo.Value
                ' The grid's XML, totals XML, deleted-row list and record count are saved here.
                ' FnRetriveFromDs assigns them back to the same grid properties, so the grid's
                ' contents survive the round trip through the DataSet.
                .Item("TranDet_GrdXml") = GRDTranDet.GetGridXml
                .Item("TranDet_TotXml") = GRDTranDet.GetTotXml
                .Item("TranDet_DelRows") = GRDTranDet.GetDelRows
                .Item("TranDet_GridRecCnt") = GRDTranDet.GetRecCnt
                .Item("DrAmt") = TTNDrAmt.NumericValue
                .Item("CrAmt") = TTNCrAmt.NumericValue
                .Item("OprBrID") = HDNOprBrID.Value
                .Item("BOID") = HDNBOID.Value
            End With
            'Header table
            If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then
                Dim newRowTBLSAMPLE As DataRow = dsFlds.Tables("INT_tMiscTxnHdr").NewRow()
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(newRowTBLSAMPLE)
            End If
            With dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)
                .Item("FASTxnID") = TXTFASTxnID.Text
                ' The checkbox state is stored in a String column in the form FnRtnBlnValue
                ' returns. FnRetriveFromDs passes that string back to FnSetBlnValue to restore the
                ' check.
                .Item("IsRvrsl") = FnRtnBlnValue(CHKIsRvrsl)
                .Item("BusnDt") = LBLBusnDt.Text
                .Item("InsGrpID") = HDNInsGrpID.Value
                .Item("cashamt") = TTNCashAmt.NumericValue
            End With
            'Details table
            If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                Dim newRowTBLSAMPLEDET As DataRow = dsFlds.Tables("INT_tMiscTxnDet").NewRow()
                dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(newRowTBLSAMPLEDET)
            End If
            With dsFlds.Tables("INT_tMiscTxnDet").Rows(0)
                ' If the list has no items, SelectedItem is Nothing and this line raises
                ' NullReferenceException. The currency line below has the same rule.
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
                ' Narration is stored in encoded form. FnRetriveFromDs decodes it with the same
                ' objEncoder, so the two calls must stay a matching pair.
                .Item("Narration") = objEncoder.Encode(MULNarration.Text)
                .Item("TxnInsGrpSlNo") = HDNTxnInsGrpSlNo.Value
                .Item("TxnIDHdr") = HDNTxnIDHdr.Value
                .Item("OptnType") = HDNOptnType.Value
                .Item("OptnTypeID") = HDNOptnTypeID.Value
                .Item("OptnID") = HDNOptnID.Value
                ' Unlike the amount fields, this value is taken from Text rather than
                ' NumericValue, so it is stored exactly as typed.
                .Item("TTNDAcctlsas") = TTNDAcctlsas.Text
            End With

            'Control Definiton Table
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                Dim newRowTBLCONTROLDEF As DataRow = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(newRowTBLCONTROLDEF)
            End If

            ' The hidden control-definition fields are copied as they stand. FnRetriveFromDs
            ' restores them into the same hidden fields, which carries them across postbacks.
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = HDN_HDU_PK_ID.Value
                .Item("URL") = HDN_URL.Value
                .Item("DynTlBrChange") = HdnDynTlBrChange.Value
                .Item("DisableAll") = HDNDisableAll.Value
            End With

            'OM Task Flag Table
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                Dim newRowTBLOMTASK As DataRow = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(newRowTBLOMTASK)
            End If
            ' Only guarantees that TBLOMTASK has a row; none of its columns are filled here. The
            ' whole dataset is then handed to ProcClearOMTaskDS.
            Call ProcClearOMTaskDS(dsFlds)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Reverse of FnAssignToDataset: it fills the controls from row 0 of each table, adding a blank
    ''' row first where a table is empty. A blank row leaves every field DBNull, so each value
    ''' passes through FnChkDBNull with the type name the control expects.
    ''' </summary>
    Function FnRetriveFromDs()
        Try
            ' The status-bar labels are filled from FnRtnColValue using the "ev" keys, not from
            ' the dsFlds tables.
            sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")


            'To Retrive From Schema Table
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                Dim newRowTBLCONTROL As DataRow = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(newRowTBLCONTROL)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                HDNIBTNo.Value = FnChkDBNull(.Item("IBTNo"), "String")
                GRDTranDet.GetGridXml = FnChkDBNull(.Item("TranDet_GrdXml"), "String")
                GRDTranDet.GetTotXml = FnChkDBNull(.Item("TranDet_TotXml"), "String")
                GRDTranDet.GetDelRows = FnChkDBNull(.Item("TranDet_DelRows"), "String")
                GRDTranDet.GetRecCnt = FnChkDBNull(.Item("TranDet_GridRecCnt"), "Int32")
                ' The amounts are written to Text, the display side of the NumericValue read in
                ' FnAssignToDataset.
                TTNDrAmt.Text = FnChkDBNull(.Item("DrAmt"), "Double")
                TTNCrAmt.Text = FnChkDBNull(.Item("CrAmt"), "Double")
                HDNOprBrID.Value = FnChkDBNull(.Item("OprBrID"), "String")
                HDNBOID.Value = FnChkDBNull(.Item("BOID"), "String")
            End With

            'Header table
            If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then
                Dim newRowINT_tMiscTxnHdr As DataRow = dsFlds.Tables("INT_tMiscTxnHdr").NewRow()
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(newRowINT_tMiscTxnHdr)
            End If
            With dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)
                TXTFASTxnID.Text = FnChkDBNull(.Item("FASTxnID"), "String")
                Call FnSetBlnValue(CHKIsRvrsl, FnChkDBNull(.Item("IsRvrsl"), "String"))
                LBLBusnDt.Text = FnChkDBNull(.Item("BusnDt"), "String")
                HDNInsGrpID.Value = FnChkDBNull(.Item("InsGrpID"), "String")
                TTNCashAmt.Text = FnChkDBNull(.Item("cashamt"), "Double")
            End With
            'Details table
            If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                Dim newRowINT_tMiscTxnDet As DataRow = dsFlds.Tables("INT_tMiscTxnDet").NewRow()
                dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(newRowINT_tMiscTxnDet)
            End If
            With dsFlds.Tables("INT_tMiscTxnDet").Rows(0)

                ' ClearSelection runs first so that only the restored item ends up selected.
                ' FindByValue returns Nothing when no item has the stored value, for example a
                ' TxnType that is still DBNull in a fresh dataset. Setting Selected on that
                ' Nothing raises NullReferenceException, which the Catch rethrows.
                CBOTxnType.ClearSelection()
                CBOTxnType.Items.FindByValue(FnChkDBNull(.Item("TxnType"), "String")).Selected = True

                ' Same rule as the transaction type: a currency value missing from CBOTxnCyID
                ' makes this line throw.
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
                ' Decodes the narration that FnAssignToDataset encoded, so the text box shows the
                ' plain text.
                MULNarration.Text = objEncoder.Decode(FnChkDBNull(.Item("Narration"), "String"))
                HDNTxnInsGrpSlNo.Value = FnChkDBNull(.Item("TxnInsGrpSlNo"), "String")
                HDNTxnIDHdr.Value = FnChkDBNull(.Item("TxnIDHdr"), "String")
                HDNOptnType.Value = FnChkDBNull(.Item("OptnType"), "String")
                HDNOptnTypeID.Value = FnChkDBNull(.Item("OptnTypeID"), "String")
                HDNOptnID.Value = FnChkDBNull(.Item("OptnID"), "String")
                TTNDAcctlsas.Text = FnChkDBNull(.Item("TTNDAcctlsas"), "String")
            End With

            'Control Definiton Table
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                Dim newRowTBLCONTROLDEF As DataRow = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(newRowTBLCONTROLDEF)
            End If

            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                HDN_HDU_PK_ID.Value = FnChkDBNull(.Item("HDU_PK_ID"), "String")
                HDN_URL.Value = FnChkDBNull(.Item("URL"), "String")
                HdnDynTlBrChange.Value = FnChkDBNull(.Item("DynTlBrChange"), "String")
                HDNDisableAll.Value = FnChkDBNull(.Item("DisableAll"), "String")
            End With

            'OM Control definition Dataset
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                Dim newRowTBLOMTASK As DataRow = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(newRowTBLOMTASK)
            End If
            ' As in FnAssignToDataset, TBLOMTASK is only given a row here. FnGetOMTaskGroup then
            ' receives the whole dataset.
            Call FnGetOMTaskGroup(dsFlds)

        Catch
            Throw
        End Try
    End Function


#End Region

#Region "Standard Function for Handling of Controls, Referenced by Control Driver  Function :FnRecordAction() ,WHICH RESIDES IN INCLUDE FOLDER"

    ''' <summary>
    ''' Has an empty body, so calling it does nothing and returns Nothing. The other empty ParentFrm
    ''' functions below behave the same way.
    ''' </summary>
    Function FnClearParentFrmCtls()
        Try
        Catch
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Resets the main inputs and the hidden detail fields. The key fields are left to
    ''' FnClearKeyCtls. CBOTxnCyID, TTDValueDt, DTXTBrID, TXTBrID, HDNOprBrID and LBLBusnDt are not
    ''' touched here, so they keep their values across a clear.
    ''' </summary>
    Function FnClearCtls()
        Try
            Call FnSetBlnValue(CHKIsRvrsl, False)
            'Reset All Input controls to blank Mode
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
    ''' Clears only the two key values, the hidden record number and the transaction id. A
    ''' new-record flow can therefore call it together with FnClearCtls or on its own.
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
    ''' Both branches do the same thing. Focus goes to CBOTxnType whenever it is enabled, on a child
    ''' page or not. If it is disabled, no focus is set at all.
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
    ''' Every main input follows the Enabled flag. btnAddToGRDTranDet is an HTML control, so its
    ''' Disabled property is set to the opposite value. Key controls and lookup buttons are handled
    ''' by FnEnableKeyCtls and FnEnableSubCtls.
    ''' </summary>
    Function FnEnableCtls(ByVal Enabled As Boolean)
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
    ''' Enables or disables the two key controls, the transaction id box and the business-date
    ''' label, as a unit.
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
    ''' The lookup button next to the transaction id is disabled with the inverted flag. Its class
    ''' attribute is then set to "find" or "finddisabled", so its style follows its state.
    ''' </summary>
    Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
        Try
            ' Disabled is the inverse of Enabled. For example, FnEnableSubKeyCtls(False) sets
            ' Disabled to True and the class to "finddisabled".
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

    Function FnEnableParentFrmSubCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Applies the same disable-and-restyle rule to the branch, product, account and GL-head lookup
    ''' buttons together, so all four always share one state.
    ''' </summary>
    Function FnEnableSubCtls(ByVal Enabled As Boolean)
        Try
            TTFTXTBrID.Disabled = Not Enabled
            TTFTXTPrdID.Disabled = Not Enabled
            TTFTXTAcctID.Disabled = Not Enabled
            TTFTXTGlHeadID.Disabled = Not Enabled
            ' The class is removed first and then set to exactly one of the two styles, so the
            ' button never carries a leftover style.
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
    ''' When SetXml is True, copies one column of row 0 of the named table into Hdnxml. When it is
    ''' False, it does nothing. An empty table throws on Rows(0), an unknown table name gives
    ''' Nothing and a NullReferenceException, and an unknown column name throws when the column is
    ''' looked up.
    ''' </summary>
    Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
        Try
            ' A column that is still DBNull cannot be converted to the String that Value expects,
            ' so the assignment throws InvalidCastException. The column must have been filled
            ' first, for example by FnAssignToDataset.
            If SetXml Then Hdnxml.Value = dsFlds.Tables(TableName).Rows(0).Item(CtlName)
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Standard Function for Triggering Java Script for Executing Business Rules,Generating Audit for ,Custom Function,On Change Control Events All Controls(Main Tran,Header Table)"

#End Region

#Region "Standard Functions for Datagrid Handling(Header Table)"

#End Region


#Region "OM Validate and onchange function"

#End Region

End Class
End Namespace
