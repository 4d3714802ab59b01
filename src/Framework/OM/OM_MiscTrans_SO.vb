Namespace WELNONO.FAS.OM

    '---------------------------------------------------------------------------
    '	CLASS: 	OM_MiscTrans_SO
    '   DESCRIPTION : OM of the standing order voucher (UL_MiscTrans_SO_Add). Its voucher is saved
    '                 as the cash receipt voucher's (header INT_tMiscTxnHdr with the name of its
    '                 attached office note, Attach; lines INT_tMiscTxnDet from the grid or the entry
    '                 fields, the same checks), with VchType SO.
    '---------------------------------------------------------------------------
    Public Class OM_MiscTrans_SO
        Inherits OM_MiscTrans_CRV

        Public Sub New()
            MyBase.New()
            FnFixValue("INT_tMiscTxnHdr", "VchType", "SO")
        End Sub

    End Class

End Namespace
