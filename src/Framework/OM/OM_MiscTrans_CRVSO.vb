Namespace WELNONO.FAS.OM

    '---------------------------------------------------------------------------
    '	CLASS: 	OM_MiscTrans_CRVSO
    '   DESCRIPTION : OM of the cash receipt voucher screen UL_MiscTrans_Add_CRVSO. Its dataset,
    '                 grid and checks are those of the cash receipt voucher (OM_MiscTrans_CRV): a
    '                 header in INT_tMiscTxnHdr (VchType CRVSO) and its lines in INT_tMiscTxnDet.
    '---------------------------------------------------------------------------
    Public Class OM_MiscTrans_CRVSO
        Inherits OM_MiscTrans_CRV

        Public Sub New()
            MyBase.New()
            FnFixValue("INT_tMiscTxnHdr", "VchType", "CRVSO")
        End Sub

    End Class

End Namespace
