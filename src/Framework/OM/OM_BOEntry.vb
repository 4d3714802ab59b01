Namespace WELNONO.FAS.OM

    '---------------------------------------------------------------------------
    '	CLASS: 	OM_BOEntry
    '   DESCRIPTION : OM of the business operation entry screen (UL_BOEntry_Add): an instrument
    '                 (demand draft, cheque) issued against an opposite branch/account. A record
    '                 is its entry (INT_tBOEntry, key InsGrpID "Transaction ID", a running number
    '                 made when it is first saved) and the rows collected in its grid
    '                 (TBLCONTROL.Transactions_GrdXml, INT_tBOEntryDet, SlNo 1, 2, ...). It needs
    '                 a head type, the opposite branch or account, and a transaction amount above
    '                 zero; the exchange amount and the service tax may not be below zero.
    '                 The narration is stored as plain text: the screen sends it encoded (Encoder).
    '---------------------------------------------------------------------------
    Public Class OM_BOEntry
        Inherits OM_Base

        Private Const MainTable As String = "INT_tBOEntry"
        Private Const DetTable As String = "INT_tBOEntryDet"
        Private Shared ReadOnly arrAmtCols() As String = {"DDAmount", "CommAmount", "ServiceTax"}
        Private objEncoder As New WELNONOFRW.FRW.TTDeveloper.Encoder

        Public Sub New()
            MyBase.New()
            FnSaveTable(MainTable, "InsGrpID", "InsGrpID")
            FnSaveDetail(DetTable)

            FnRequire(MainTable, "HeadType", "OMBOE01")
            FnRequire(MainTable, "OppBrId|OppAcctId", "OMBOE02")

            FnDefault(MainTable, "BusnDt", "evBusnsDt")
            FnDefault(MainTable, "OppBrId", "evBrId")
            FnDefault(MainTable, "DOppBrId", "evBrName")

            FnServeList("TXNTYP")
        End Sub

        ' The entry with its narration decoded; the grid's rows.
        Protected Overrides Function FnRowsToSave(ByVal objTbl As OMTable) As List(Of OMRow)
            Dim objList As List(Of OMRow) = MyBase.FnRowsToSave(objTbl)
            If objTbl.DsTable = MainTable Then
                For Each objRow As OMRow In objList
                    objRow("Narration") = objEncoder.Decode(objRow.FnText("Narration"))
                Next
                Return objList
            End If
            If objTbl.DsTable <> DetTable Then Return objList
            objList = New List(Of OMRow)
            For Each objGrid As OMRow In FnGridRows(FnDsRow("TBLCONTROL").FnText("Transactions_GrdXml"))
                Dim objLine As New OMRow
                For Each StrCol As String In FnDbColumns(objTbl.DbTable)
                    If Array.IndexOf(arrAmtCols, StrCol) >= 0 Then
                        objLine(StrCol) = objGrid.FnNum(If(objGrid.ContainsKey(StrCol), StrCol, "TTN" & StrCol))
                    ElseIf Not objGrid.FnLookup(StrCol) Is Nothing Then
                        objLine(StrCol) = objGrid.FnLookup(StrCol)
                    End If
                Next
                objList.Add(objLine)
            Next
            Return objList
        End Function

        Protected Overrides Function FnValidate(ByVal objRows As Dictionary(Of String, List(Of OMRow))) As String
            Dim objEntry As OMRow = objRows(MainTable)(0)
            If objEntry.FnNum("DDAmount") <= 0 Then Return FnMsg("OMBOE03", "VALIDATIONS", FnCaption("DDAmount"))
            If objEntry.FnNum("CommAmount") < 0 OrElse objEntry.FnNum("ServiceTax") < 0 Then Return FnMsg("OMBOE04", "VALIDATIONS")
            Return ""
        End Function

        ' An opened record: the entry (narration encoded again) and the grid's rows with their totals.
        Protected Overrides Sub FnPutFetched(ByVal objTbl As OMTable, ByVal dtRows As DataTable)
            If objTbl.DsTable = MainTable Then
                MyBase.FnPutFetched(objTbl, dtRows)
                If dtRows.Rows.Count > 0 Then FnSetCell(FnDsRow0(MainTable), "Narration", objEncoder.Encode(FnStr(dtRows.Rows(0)("Narration"))))
                Exit Sub
            End If
            FnPutGrid("Transactions", dtRows, FnDetCols(dtRows, "InsGrpID"), arrAmtCols)
        End Sub

    End Class

End Namespace
