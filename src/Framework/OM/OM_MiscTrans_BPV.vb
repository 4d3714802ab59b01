Namespace WELNONO.FAS.OM

    '---------------------------------------------------------------------------
    '	CLASS: 	OM_MiscTrans_BPV
    '   DESCRIPTION : OM of the bank payment voucher screen (UL_MiscTrans_Add_BPV): the vouchers,
    '                 lines and checks of the cash receipt voucher (OM_MiscTrans_CRV), of type BPV;
    '                 the header also keeps the cheque (TXTtrBrID, TXTTrnACNo, TXTCHQSlNo, TXTCHQNo,
    '                 TTDCHQDt, TXTInFavour; its amount in cashamt), saved as the screen sends them.
    '---------------------------------------------------------------------------
    Public Class OM_MiscTrans_BPV
        Inherits OM_MiscTrans_CRV

        Public Sub New()
            MyBase.New()
            FnFixValue("INT_tMiscTxnHdr", "VchType", "BPV")
        End Sub

    End Class

End Namespace
