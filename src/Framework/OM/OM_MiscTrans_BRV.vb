Namespace WELNONO.FAS.OM

    '---------------------------------------------------------------------------
    '	CLASS: 	OM_MiscTrans_BRV
    '   DESCRIPTION : OM of the bank receipt voucher screens (UL_MiscTrans_BRV_Add and its
    '                 siblings). A bank receipt voucher is a cash receipt voucher (OM_MiscTrans_CRV:
    '                 the same header and lines, the same checks of each line) of voucher type BRV
    '                 whose header also holds the instrument received: its type (list ISTYP), number,
    '                 amount, date, drawee bank and branch and cheque number. The instrument type is
    '                 required.
    '---------------------------------------------------------------------------
    Public Class OM_MiscTrans_BRV
        Inherits OM_MiscTrans_CRV

        Public Sub New()
            MyBase.New()
            FnFixValue("INT_tMiscTxnHdr", "VchType", "BRV")
            FnRequire("INT_tMiscTxnHdr", "InstrTyp", "OMBRV01")
            FnServeList("ISTYP")
        End Sub

    End Class

End Namespace
