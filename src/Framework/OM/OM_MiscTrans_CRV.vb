Namespace WELNONO.FAS.OM

    '---------------------------------------------------------------------------
    '	CLASS: 	OM_MiscTrans_CRV
    '   DESCRIPTION : OM of the cash receipt voucher screen (UL_MiscTrans_Add_CRV). A voucher is
    '                 its header (INT_tMiscTxnHdr, key FASTxnID, a running number made when it is
    '                 first saved; VchType CRV) and its lines (INT_tMiscTxnDet, SlNo 1, 2, ...).
    '                 The lines are the rows of the grid (TBLCONTROL.TranDet_GrdXml); a column a
    '                 grid row lacks is taken from the entry fields (INT_tMiscTxnDet row 0), except
    '                 the amounts. With no grid rows the entry fields (amounts TBLCONTROL.DrAmt and
    '                 CrAmt) are the voucher's one line. Each line needs a transaction type (C
    '                 credit, D debit), a currency, a GL head or an account, and an amount above
    '                 zero on its side (CrAmt for C, DrAmt for D). Narrations are stored as plain
    '                 text: the screen sends the entry narration encoded (Encoder), the grid's as typed.
    '---------------------------------------------------------------------------
    Public Class OM_MiscTrans_CRV
        Inherits OM_Base

        Private Const DetTable As String = "INT_tMiscTxnDet"
        Private Shared ReadOnly arrAmtCols() As String = {"DrAmt", "CrAmt"}
        Private objEncoder As New WELNONOFRW.FRW.TTDeveloper.Encoder

        Public Sub New()
            MyBase.New()
            FnSaveTable("INT_tMiscTxnHdr", "FASTxnID", "FASTxnID")
            FnFixValue("INT_tMiscTxnHdr", "VchType", "CRV")
            FnSaveDetail(DetTable)

            FnRequire(DetTable, "TxnType", "OMCRV01")
            FnRequire(DetTable, "TxnCyID", "OMCRV02")
            FnRequire(DetTable, "GlHeadID|AcctID", "OMCRV03")

            ' The fields the screen keeps from one entry to the next (see its FnClearCtls).
            FnDefault("INT_tMiscTxnHdr", "BusnDt", "evBusnsDt")
            FnDefault(DetTable, "TxnCyID", "evBrCyId")
            FnDefault(DetTable, "ValueDt", "evBusnsDt")
            FnDefault(DetTable, "BrID", "evBrId")
            FnDefault(DetTable, "DBrID", "evBrName")
            FnDefault("TBLCONTROL", "OprBrID", "evBrId")

            FnServeList("TXNTYP")
            FnServeList("CY")
        End Sub

        ' The voucher's lines: the grid rows, or the entry fields when the grid has none.
        Protected Overrides Function FnRowsToSave(ByVal objTbl As OMTable) As List(Of OMRow)
            If objTbl.DsTable <> DetTable Then Return MyBase.FnRowsToSave(objTbl)
            Dim objCtl As OMRow = FnDsRow("TBLCONTROL")
            Dim objEntry As OMRow = FnDsRow(DetTable)
            objEntry("DrAmt") = objCtl.FnNum("DrAmt")
            objEntry("CrAmt") = objCtl.FnNum("CrAmt")
            objEntry("Narration") = objEncoder.Decode(objEntry.FnText("Narration"))
            Dim objLines As New List(Of OMRow)
            For Each objGrid As OMRow In FnGridRows(objCtl.FnText("TranDet_GrdXml"))
                Dim objLine As New OMRow
                For Each StrCol As String In FnDbColumns(objTbl.DbTable)
                    Dim objVal As Object = objGrid.FnLookup(StrCol)
                    If Array.IndexOf(arrAmtCols, StrCol) >= 0 Then
                        objLine(StrCol) = objGrid.FnNum(If(objGrid.ContainsKey(StrCol), StrCol, "TTN" & StrCol))
                    ElseIf Not objVal Is Nothing Then
                        objLine(StrCol) = objVal
                    ElseIf objEntry.ContainsKey(StrCol) Then
                        objLine(StrCol) = objEntry(StrCol)
                    End If
                Next
                objLines.Add(objLine)
            Next
            If objLines.Count = 0 Then objLines.Add(objEntry)
            Return objLines
        End Function

        ' Each line's amount, on the side of its transaction type, must be above zero.
        Protected Overrides Function FnValidate(ByVal objRows As Dictionary(Of String, List(Of OMRow))) As String
            Dim objLines As List(Of OMRow) = objRows(DetTable)
            For i As Integer = 0 To objLines.Count - 1
                Dim dblAmt As Double
                Select Case UCase(objLines(i).FnText("TxnType"))
                    Case "C" : dblAmt = objLines(i).FnNum("CrAmt")
                    Case "D" : dblAmt = objLines(i).FnNum("DrAmt")
                    Case Else : dblAmt = objLines(i).FnNum("DrAmt") + objLines(i).FnNum("CrAmt")
                End Select
                If dblAmt <= 0 Then Return FnMsg("OMCRV04", "VALIDATIONS", "", CStr(i + 1))
            Next
            Return ""
        End Function

        ' An opened voucher: its lines go into the grid (ID = SlNo) with their totals; the entry
        ' fields show the first line.
        Protected Overrides Sub FnPutFetched(ByVal objTbl As OMTable, ByVal dtRows As DataTable)
            If objTbl.DsTable <> DetTable Then
                MyBase.FnPutFetched(objTbl, dtRows)
                Exit Sub
            End If
            FnPutGrid("TranDet", dtRows, FnDetCols(dtRows, "FASTxnID"), arrAmtCols)
            If dtRows.Rows.Count > 0 Then
                Dim drEntry As DataRow = FnDsRow0(DetTable)
                FnCopyRow(dtRows.Rows(0), drEntry)
                FnSetCell(drEntry, "Narration", objEncoder.Encode(FnStr(dtRows.Rows(0)("Narration"))))
                FnSetCell(FnDsRow0("TBLCONTROL"), "DrAmt", dtRows.Rows(0)("DrAmt"))
                FnSetCell(FnDsRow0("TBLCONTROL"), "CrAmt", dtRows.Rows(0)("CrAmt"))
            End If
        End Sub

        ' The screen's client tasks CreditTxn / DebitTxn follow the entry's transaction type.
        Protected Overrides Function FnUIEvent(ByVal CtlName As String, ByVal EventName As String) As String
            Select Case UCase(FnDsRow(DetTable).FnText("TxnType"))
                Case "C" : FnSetEntVar("evTaskName", "CreditTxn")
                Case "D" : FnSetEntVar("evTaskName", "DebitTxn")
            End Select
            Return "-1"
        End Function

    End Class

End Namespace
