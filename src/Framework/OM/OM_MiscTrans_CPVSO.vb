Namespace WELNONO.FAS.OM

    '---------------------------------------------------------------------------
    '	CLASS: 	OM_MiscTrans_CPVSO
    '   DESCRIPTION : OM of the cash payment voucher screen UL_MiscTrans_Add_CPVSO. Its dataset,
    '                 grid and checks are those of the cash receipt voucher (OM_MiscTrans_CRV): a
    '                 header in INT_tMiscTxnHdr (VchType CPVSO) and its lines in INT_tMiscTxnDet.
    '---------------------------------------------------------------------------
    Public Class OM_MiscTrans_CPVSO
        Inherits OM_MiscTrans_CRV

        Public Sub New()
            MyBase.New()
            FnFixValue("INT_tMiscTxnHdr", "VchType", "CPVSO")
        End Sub

    End Class

End Namespace
