Namespace WELNONO.FAS.OM

    '---------------------------------------------------------------------------
    '	CLASS: 	OM_MiscTrans_CPV
    '   DESCRIPTION : OM of the cash payment voucher screen (UL_MiscTrans_Add_CPV). Its dataset,
    '                 grid and checks are those of the cash receipt voucher (OM_MiscTrans_CRV): a
    '                 header in INT_tMiscTxnHdr (VchType CPV) and its lines in INT_tMiscTxnDet.
    '---------------------------------------------------------------------------
    Public Class OM_MiscTrans_CPV
        Inherits OM_MiscTrans_CRV

        Public Sub New()
            MyBase.New()
            FnFixValue("INT_tMiscTxnHdr", "VchType", "CPV")
        End Sub

    End Class

End Namespace
