Namespace WELNONO.FAS.OM

    '---------------------------------------------------------------------------
    '	CLASS: 	OM_MiscTrans_BPVSO
    '   DESCRIPTION : OM of the bank payment voucher of a standing order (UL_MiscTrans_Add_BPVSO).
    '                 Its voucher is saved as the cash receipt voucher's (header INT_tMiscTxnHdr
    '                 with the cheque fields, lines INT_tMiscTxnDet from the grid or the entry
    '                 fields, the same checks), with VchType BPVSO.
    '---------------------------------------------------------------------------
    Public Class OM_MiscTrans_BPVSO
        Inherits OM_MiscTrans_CRV

        Public Sub New()
            MyBase.New()
            FnFixValue("INT_tMiscTxnHdr", "VchType", "BPVSO")
        End Sub

    End Class

End Namespace
