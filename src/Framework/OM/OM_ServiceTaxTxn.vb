Namespace WELNONO.FAS.OM

    '---------------------------------------------------------------------------
    '	CLASS: 	OM_ServiceTaxTxn
    '   DESCRIPTION : OM of the service tax voucher (UL_ServiceTaxTxn). Its voucher is saved as the
    '                 cash receipt voucher's (lines INT_tMiscTxnDet from the grid or the entry
    '                 fields, the same checks), with VchType ST; its header INT_tMiscTxnHdr also
    '                 holds the cheque, service tax, TDS and GST fields and a second narration
    '                 (Narration1), stored as plain text like the lines' narrations.
    '---------------------------------------------------------------------------
    Public Class OM_ServiceTaxTxn
        Inherits OM_MiscTrans_CRV

        Private Const HdrTable As String = "INT_tMiscTxnHdr"
        Private objEncoder As New WELNONOFRW.FRW.TTDeveloper.Encoder

        Public Sub New()
            MyBase.New()
            FnFixValue(HdrTable, "VchType", "ST")
        End Sub

        Protected Overrides Function FnRowsToSave(ByVal objTbl As OMTable) As List(Of OMRow)
            Dim objRows As List(Of OMRow) = MyBase.FnRowsToSave(objTbl)
            If objTbl.DsTable = HdrTable Then
                For Each objRow As OMRow In objRows
                    objRow("Narration1") = objEncoder.Decode(objRow.FnText("Narration1"))
                Next
            End If
            Return objRows
        End Function

        Protected Overrides Sub FnPutFetched(ByVal objTbl As OMTable, ByVal dtRows As DataTable)
            MyBase.FnPutFetched(objTbl, dtRows)
            If objTbl.DsTable = HdrTable AndAlso dtRows.Rows.Count > 0 Then
                FnSetCell(FnDsRow0(HdrTable), "Narration1", objEncoder.Encode(FnStr(dtRows.Rows(0)("Narration1"))))
            End If
        End Sub

    End Class

End Namespace
