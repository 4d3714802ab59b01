Namespace WELNONO.FAS.OM

    '---------------------------------------------------------------------------
    '	CLASS: 	OM_MiscTrans_BRV_bulk
    '   DESCRIPTION : OM of UL_MiscTrans_BRV_Add_bulk, the bank receipt voucher whose grid collects
    '                 many lines before one save: a bank receipt voucher (OM_MiscTrans_BRV) whose
    '                 header also says whether the receipt is a prepayment or an advance payment
    '                 (preadvpay, list PREADV) and whose lines carry the EMI change asked for (EMICHG,
    '                 list EMICHANGE).
    '---------------------------------------------------------------------------
    Public Class OM_MiscTrans_BRV_bulk
        Inherits OM_MiscTrans_BRV

        Public Sub New()
            MyBase.New()
            FnServeList("PREADV")
            FnServeList("EMICHANGE")
        End Sub

    End Class

End Namespace
