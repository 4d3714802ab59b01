' Keeps the page's controls in step with the DataSet dsFlds. FnRetriveFromDs copies row 0 of the
' TBLCONTROL, INT_tMiscTxnHdr, INT_tMiscTxnDet and TBLCONTROLDEF tables into labels, text boxes,
' hidden fields, drop-downs and the GRDTranDet grid, then passes dsFlds to FnGetOMTaskGroup. The
' clear routines blank the same controls in two groups: ordinary detail fields and the two key
' identifiers. The enable routines lock or unlock those same groups and restyle the finder
' buttons. FnGetOrSetAddDet copies a single DataSet value into the Hdnxml hidden field. Each
' Function wraps its work in Try/Catch and rethrows; none of them returns a value.
Imports System.Data.OleDb
Imports System.Web
Imports System.Web.HttpContext
Imports FASBS
Imports FASLibrary
Imports System.Data.SqlClient
Imports System.Math
Imports TTProcDAL
Imports TTProcCtrl
Imports TTUtils

Namespace WELNONO
Partial Class UL_ServiceTaxTxn_AddCPV
    Inherits System.Web.UI.Page

#Region "Private Function FnRetriveFromDs() As Object"

    ''' <summary>
    ''' Fills the form from dsFlds, reading only row 0 of each table. Every table named here must
    ''' already exist in dsFlds, and every column read must exist in its table. Rows are only read,
    ''' apart from the blank rows added for empty tables.
    ''' </summary>
    Function FnRetriveFromDs() As Object
        Try
            ' The four status spans are filled through FnRtnColValue by key name, not from a
            ' DataRow. They are filled before any table is touched.
            sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")


            Dim objRowCTRL As System.Data.DataRow
            Dim objRowTxnHdr As System.Data.DataRow
            Dim objRowTxnDet As System.Data.DataRow
            Dim objRowCTRLDEF As System.Data.DataRow
            Dim objRowOMTASK As System.Data.DataRow
            ' An empty table gets a new blank row so that Rows(0) below cannot fail. The row stays
            ' in dsFlds, so loading an empty set leaves one blank row in each of the tables
            ' handled this way. For example, with 0 rows in TBLCONTROL, NewRow is added and IBTNo
            ' is read as DBNull through FnChkDBNull.
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                objRowCTRL = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(objRowCTRL)
            End If
            objRowCTRL = dsFlds.Tables("TBLCONTROL").Rows(0)
            ' Each column goes through FnChkDBNull with a type name before CType converts it for
            ' the control.
            HDNIBTNo.Value = CType(FnChkDBNull(objRowCTRL("IBTNo"), "String"), String)
            ' The grid's state comes back as four values stored on the control row: grid XML,
            ' totals XML, deleted rows and a record count. All four must be read together for the
            ' grid to be consistent.
            GRDTranDet.GetGridXml = CType(FnChkDBNull(objRowCTRL("TranDet_GrdXml"), "String"), String)
            GRDTranDet.GetTotXml = CType(FnChkDBNull(objRowCTRL("TranDet_TotXml"), "String"), String)
            GRDTranDet.GetDelRows = CType(FnChkDBNull(objRowCTRL("TranDet_DelRows"), "String"), String)
            GRDTranDet.GetRecCnt = CType(FnChkDBNull(objRowCTRL("TranDet_GridRecCnt"), "Int32"), Integer)
            TTNDrAmt.Text = CType(FnChkDBNull(objRowCTRL("DrAmt"), "Double"), String)
            TTNCrAmt.Text = CType(FnChkDBNull(objRowCTRL("CrAmt"), "Double"), String)
            HDNOprBrID.Value = CType(FnChkDBNull(objRowCTRL("OprBrID"), "String"), String)
            HDNBOID.Value = CType(FnChkDBNull(objRowCTRL("BOID"), "String"), String)


            ' Setting the variable to Nothing only drops the local reference; the row itself stays
            ' in the table.
            objRowCTRL = Nothing

            ' The transaction header goes through the same guard: a blank row is added if none
            ' exists, then row 0 is read.
            If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then
                objRowTxnHdr = dsFlds.Tables("INT_tMiscTxnHdr").NewRow

                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(objRowTxnHdr)
            End If
            objRowTxnHdr = dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)
            TXTFASTxnID.Text = CType(FnChkDBNull(objRowTxnHdr("FASTxnID"), "String"), String)
            LBLBusnDt.Text = CType(FnChkDBNull(objRowTxnHdr("BusnDt"), "String"), String)
            HDNInsGrpID.Value = CType(FnChkDBNull(objRowTxnHdr("InsGrpID"), "String"), String)
            ' The cashamt column is read as Double and then shown as text in TTNChquehAmt.
            TTNChquehAmt.Text = CType(FnChkDBNull(objRowTxnHdr("cashamt"), "Double"), String)
            TXTCHQNo.Text = CType(FnChkDBNull(objRowTxnHdr("TXTCHQNo"), "String"), String)
            TTDCHQDt.Text = CType(FnChkDBNull(objRowTxnHdr("TTDCHQDt"), "String"), String)
            TXTInFavour.Text = CType(FnChkDBNull(objRowTxnHdr("TXTInFavour"), "String"), String)
            TXTBrID1.Text = CType(FnChkDBNull(objRowTxnHdr("BrID1"), "String"), String)
            TXTStCode.Text = CType(FnChkDBNull(objRowTxnHdr("StCode"), "String"), String)
            TXTGSTNo.Text = CType(FnChkDBNull(objRowTxnHdr("GSTNo"), "String"), String)
            TXTGST.Text = CType(FnChkDBNull(objRowTxnHdr("GST"), "String"), String)
            TXTPrdID1.Text = CType(FnChkDBNull(objRowTxnHdr("PrdID1"), "String"), String)
            TXTGLHeadID1.Text = CType(FnChkDBNull(objRowTxnHdr("GLHeadID1"), "String"), String)
            TXTAcctID1.Text = CType(FnChkDBNull(objRowTxnHdr("AcctID1"), "String"), String)
            TXTSTApp.Text = CType(FnChkDBNull(objRowTxnHdr("STApp"), "String"), String)
            TXTTDSApp.Text = CType(FnChkDBNull(objRowTxnHdr("TDSApp"), "String"), String)
            DTXTBrID1.Text = CType(FnChkDBNull(objRowTxnHdr("DBrID1"), "String"), String)
            DTXTPrdID1.Text = CType(FnChkDBNull(objRowTxnHdr("DPrdID1"), "String"), String)
            DTXTGlHeadID1.Text = CType(FnChkDBNull(objRowTxnHdr("DGlHeadID1"), "String"), String)
            DTXTAcctID1.Text = CType(FnChkDBNull(objRowTxnHdr("DAcctID1"), "String"), String)
            TTNSTRegNo.Text = CType(FnChkDBNull(objRowTxnHdr("STRegNo"), "String"), String)
            TTNSTPercent.Text = CType(FnChkDBNull(objRowTxnHdr("STPercent"), "String"), String)
            TTNSTAmt.Text = CType(FnChkDBNull(objRowTxnHdr("STAmt"), "String"), String)
            TTNSTEligiblePercentage.Text = CType(FnChkDBNull(objRowTxnHdr("STEligiblePercentage"), "String"), String)
            TTNSTGrossAmt.Text = CType(FnChkDBNull(objRowTxnHdr("STGrossAmt"), "String"), String)
            TXTTDSPanNo.Text = CType(FnChkDBNull(objRowTxnHdr("TDSPAnNo"), "String"), String)
            TTNTDSPercent.Text = CType(FnChkDBNull(objRowTxnHdr("TDSPercent"), "String"), String)
            TTNTDSAmt.Text = CType(FnChkDBNull(objRowTxnHdr("TDSAmt"), "String"), String)
            ' The narration is passed through objEncoder.Decode before it is shown. The clear
            ' routine sends an empty string through the same decoder.
            MULNarration1.Text = objEncoder.Decode(CType(FnChkDBNull(objRowTxnHdr("Narration1"), "String"), String))
            TTNTLimit.Text = CType(FnChkDBNull(objRowTxnHdr("TLimit"), "String"), String)
            TTNTCumAmt.Text = CType(FnChkDBNull(objRowTxnHdr("TCumAmt"), "String"), String)
            objRowTxnHdr = Nothing

            ' The detail table is also read only at row 0, so only one detail row reaches these
            ' controls. Other rows reach the page only through the grid XML restored above.
            If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                objRowTxnDet = dsFlds.Tables("INT_tMiscTxnDet").NewRow
                dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(objRowTxnDet)
            End If
            objRowTxnDet = dsFlds.Tables("INT_tMiscTxnDet").Rows(0)
            ' Clearing the selection first leaves exactly one selected item after the next line.
            CBOTxnType.ClearSelection()
            ' The stored TxnType must match an item value. If FindByValue finds no match it
            ' returns Nothing, and setting Selected on Nothing raises an exception that the Catch
            ' block rethrows.
            CBOTxnType.Items.FindByValue(CType(FnChkDBNull(objRowTxnDet("TxnType"), "String"), String)).Selected = True

            ' The currency list follows the same rule: clear the selection, then select the item
            ' matching TxnCyID, which must exist in the list.
            CBOTxnCyID.ClearSelection()
            CBOTxnCyID.Items.FindByValue(CType(FnChkDBNull(objRowTxnDet("TxnCyID"), "String"), String)).Selected = True


            TTDValueDt.Text = CType(FnChkDBNull(objRowTxnDet("ValueDt"), "String"), String)
            DTXTBrID.Text = CType(FnChkDBNull(objRowTxnDet("DBrID"), "String"), String)
            TXTBrID.Text = CType(FnChkDBNull(objRowTxnDet("BrID"), "String"), String)

            DTXTPrdID.Text = CType(FnChkDBNull(objRowTxnDet("DPrdID"), "String"), String)
            TXTPrdID.Text = CType(FnChkDBNull(objRowTxnDet("PrdID"), "String"), String)

            DTXTGlHeadID.Text = CType(FnChkDBNull(objRowTxnDet("DGlHeadID"), "String"), String)
            TXTGlHeadID.Text = CType(FnChkDBNull(objRowTxnDet("GlHeadID"), "String"), String)

            DTXTAcctID.Text = CType(FnChkDBNull(objRowTxnDet("DAcctID"), "String"), String)
            TXTAcctID.Text = CType(FnChkDBNull(objRowTxnDet("AcctID"), "String"), String)

            MULNarration.Text = objEncoder.Decode(CType(FnChkDBNull(objRowTxnDet("Narration"), "String"), String))

            ' These hidden fields carry row identity from the detail table: instruction group
            ' serial, header transaction ID and the three option values.
            HDNTxnInsGrpSlNo.Value = CType(FnChkDBNull(objRowTxnDet("TxnInsGrpSlNo"), "String"), String)

            HDNTxnIDHdr.Value = CType(FnChkDBNull(objRowTxnDet("TxnIDHdr"), "String"), String)

            HDNOptnType.Value = CType(FnChkDBNull(objRowTxnDet("OptnType"), "String"), String)
            HDNOptnTypeID.Value = CType(FnChkDBNull(objRowTxnDet("OptnTypeID"), "String"), String)
            HDNOptnID.Value = CType(FnChkDBNull(objRowTxnDet("OptnID"), "String"), String)

            objRowTxnDet = Nothing

            ' The control-definition row fills four hidden fields and has the same blank-row guard
            ' as the other tables.
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                objRowCTRLDEF = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(objRowCTRLDEF)
            End If
            objRowCTRLDEF = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
            HDN_HDU_PK_ID.Value = CType(FnChkDBNull(objRowCTRLDEF("HDU_PK_ID"), "String"), String)
            HDN_URL.Value = CType(FnChkDBNull(objRowCTRLDEF("URL"), "String"), String)
            HdnDynTlBrChange.Value = CType(FnChkDBNull(objRowCTRLDEF("DynTlBrChange"), "String"), String)
            HDNDisableAll.Value = CType(FnChkDBNull(objRowCTRLDEF("DisableAll"), "String"), String)

            objRowCTRLDEF = Nothing

            ' TBLOMTASK is only guaranteed a row here; none of its values are read. The whole
            ' dsFlds, with every table now holding at least one row, goes to FnGetOMTaskGroup as
            ' the last step.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                objRowOMTASK = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(objRowOMTASK)
            End If

            FnGetOMTaskGroup(dsFlds)


        Catch
            ' A bare Throw rethrows the original exception with its stack trace, so the caller
            ' sees where the failure happened. Controls filled before the failure keep their new
            ' values.
            Throw
        End Try
    End Function

#End Region

#Region "Private Function FnClearParentFrmCtls() As Object"

    Function FnClearParentFrmCtls() As Object

        Try

        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Private Function FnClearCtls() As Object"

    ''' <summary>
    ''' Blanks the editable and hidden fields. It does not touch HDNIBTNo, TXTFASTxnID, LBLBusnDt,
    ''' CBOTxnCyID, TTDValueDt, DTXTBrID, TXTBrID, HDNOprBrID or the status spans, so those survive
    ''' a clear. The two identifiers are cleared separately by FnClearKeyCtls.
    ''' </summary>
    Function FnClearCtls() As Object

        Try
            ' The grid is emptied through its own ClearGrid method rather than by resetting the
            ' XML properties set in FnRetriveFromDs.
            GRDTranDet.ClearGrid()
            ' Only the selection is removed; the list items stay in place for the next entry.
            CBOTxnType.ClearSelection()
            TTNDrAmt.Text = ""
            TTNCrAmt.Text = ""
            DTXTPrdID.Text = ""
            TXTPrdID.Text = ""
            DTXTGlHeadID.Text = ""
            TXTGlHeadID.Text = ""
            DTXTAcctID.Text = ""
            TXTAcctID.Text = ""
            ' The Decode call is kept even for an empty string, so clearing follows the same path
            ' as loading.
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
            DTXTPrdID1.Text = ""
            DTXTGlHeadID1.Text = ""
            DTXTAcctID1.Text = ""

        Catch
            Throw
        End Try

    End Function

#End Region

#Region " Private Function FnClearParentFrmKeyCtls() As Object "

    Function FnClearParentFrmKeyCtls() As Object

        Try


        Catch
            Throw
        End Try
    End Function

#End Region

#Region " Private Function FnClearKeyCtls() As Object "

    ''' <summary>
    ''' Clears only the two record identifiers, the hidden IBTNo and the FASTxnID text box. Call it
    ''' together with FnClearCtls to fully reset the form for a new record.
    ''' </summary>
    Function FnClearKeyCtls() As Object

        Try
            HDNIBTNo.Value = ""
            TXTFASTxnID.Text = ""

        Catch
            Throw
        End Try

    End Function

#End Region

#Region "Private Sub FnFocusToFirstCtl()"
    ''' <summary>
    ''' Focus goes to CBOTxnType whether or not the page is a child page, and only while that
    ''' drop-down is enabled.
    ''' </summary>
    Function FnFocusToFirstCtl() As Object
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

#Region "Private Function FnEnableParentFrmCtls(Enabled As Boolean) As Object"

    Function FnEnableParentFrmCtls(ByVal Enabled As Boolean) As Object
        Try

        Catch
            Throw

        End Try

    End Function

#End Region

#Region "Private Function FnEnableCtls(Enabled As Boolean) As Object"

    ''' <summary>
    ''' Locks or unlocks the detail-entry controls. btnAddToGRDTranDet uses a Disabled property, so
    ''' it gets the inverse: Enabled True gives Disabled False. The currency, value date and branch
    ''' fields are covered here, not by FnEnableKeyCtls.
    ''' </summary>
    Function FnEnableCtls(ByVal Enabled As Boolean) As Object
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


        Catch
            Throw

        End Try

    End Function

#End Region

#Region "Private Function FnEnableParentFrmBtnCtls(Enabled As Boolean) As Object"

    Function FnEnableParentFrmBtnCtls(ByVal Enabled As Boolean) As Object
        Try


        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Private Function FnEnableBtnCtls(Enabled As Boolean) As Object"

    Function FnEnableBtnCtls(ByVal Enabled As Boolean) As Object
        Try


        Catch
            Throw
        End Try
    End Function

#End Region

#Region " Private Function FnEnableParentFrmKeyCtls(Enabled As Boolean) As Object "

    Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean) As Object
        Try


        Catch
            Throw

        End Try
    End Function

#End Region

#Region " Private Function FnEnableKeyCtls(Enabled As Boolean) As Object "

    ''' <summary>
    ''' Beyond FASTxnID, this locks the whole header group: cheque, tax, TDS and limit fields, the
    ''' "1" account fields and MULNarration1. Disabling the key controls therefore freezes every
    ''' header value that FnRetriveFromDs fills from INT_tMiscTxnHdr, apart from the InsGrpID hidden
    ''' field.
    ''' </summary>
    Function FnEnableKeyCtls(ByVal Enabled As Boolean) As Object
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

#End Region

#Region "Private Function FnEnableParentFrmSubKeyCtls(Enabled As Boolean) As Object"

    Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean) As Object
        Try


        Catch
            Throw
        End Try


    End Function

#End Region

#Region "Private Function FnEnableSubKeyCtls(Enabled As Boolean) As Object"

    ''' <summary>
    ''' Toggles the finder button next to FASTxnID. Its Class attribute is removed and then added
    ''' again so it ends with exactly one of the two style names.
    ''' </summary>
    Function FnEnableSubKeyCtls(ByVal Enabled As Boolean) As Object
        Try

            TTFTXTFASTxnID.Disabled = Not Enabled
            TTFTXTFASTxnID.Attributes.Remove("Class")

            ' For example, Enabled False gives Disabled True and the class "finddisabled"; Enabled
            ' True gives "find".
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

#Region "Private Function FnEnableParentFrmSubCtls(Enabled As Boolean) As Object"

    Function FnEnableParentFrmSubCtls(ByVal Enabled As Boolean) As Object
        Try


        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Private Function FnEnableSubCtls(Enabled As Boolean) As Object"

    ''' <summary>
    ''' Applies the same disable-and-restyle pattern to the four finder buttons for branch, product,
    ''' account and GL head, so they always change state together.
    ''' </summary>
    Function FnEnableSubCtls(ByVal Enabled As Boolean) As Object
        Try

            TTFTXTBrID.Disabled = Not Enabled
            TTFTXTPrdID.Disabled = Not Enabled
            TTFTXTAcctID.Disabled = Not Enabled
            TTFTXTGlHeadID.Disabled = Not Enabled

            ' All four classes are removed before any is added, so every button ends up with one
            ' class value that matches its Disabled state.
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

#Region "Private Function FnGetOrSetAddDet(CtlName As String, TableName As String, SetXml As Boolean) As Object"

    ''' <summary>
    ''' Copies a single DataSet value into Hdnxml only when SetXml is True; with False nothing
    ''' happens. For example, ("TranDet_GrdXml", "TBLCONTROL", True) puts the stored grid XML into
    ''' Hdnxml.
    ''' </summary>
    Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean) As Object
        Try

            If SetXml Then
                ' Unlike FnRetriveFromDs, no blank row is added here, so TableName must already
                ' hold a row. CStr on a DBNull value raises an exception, which the Catch block
                ' rethrows.
                Hdnxml.Value = CStr(dsFlds.Tables(TableName).Rows(0)(CtlName))
            End If

        Catch
            Throw
        End Try
    End Function

#End Region

End Class
End Namespace
