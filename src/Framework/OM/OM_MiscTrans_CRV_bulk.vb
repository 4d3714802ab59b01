Namespace WELNONO.FAS.OM

    '---------------------------------------------------------------------------
    '	CLASS: 	OM_MiscTrans_CRV_bulk
    '   DESCRIPTION : OM of UL_MiscTrans_Add_CRV_bulk, the cash receipt voucher whose grid collects
    '                 many lines before one save: a cash receipt voucher (OM_MiscTrans_CRV, VchType
    '                 CRV, so that UL_MiscTrans_Add_CRV opens it too) whose header also says whether
    '                 it is a prepayment or an advance payment (preadvpay, list PREADV) and the EMI
    '                 change asked for (EMICHG, list EMICHANGE).
    '---------------------------------------------------------------------------
    Public Class OM_MiscTrans_CRV_bulk
        Inherits OM_MiscTrans_CRV

        Public Sub New()
            MyBase.New()
            FnServeList("PREADV")
            FnServeList("EMICHANGE")
        End Sub

    End Class

End Namespace
