Namespace WELNONO.FAS.OM

    '---------------------------------------------------------------------------
    '	CLASS: 	OM_MiscTrans_BRVSO
    '   DESCRIPTION : OM of the bank receipt voucher of a standing order (UL_MiscTrans_BRV_AddSO).
    '                 Its voucher is saved as the cash receipt voucher's (header INT_tMiscTxnHdr
    '                 with the instrument fields, lines INT_tMiscTxnDet from the grid or the entry
    '                 fields, the same checks), with VchType BRVSO; it also serves the instrument
    '                 types (ISTYP).
    '---------------------------------------------------------------------------
    Public Class OM_MiscTrans_BRVSO
        Inherits OM_MiscTrans_CRV

        Public Sub New()
            MyBase.New()
            FnFixValue("INT_tMiscTxnHdr", "VchType", "BRVSO")
            FnServeList("ISTYP")
        End Sub

    End Class

End Namespace
