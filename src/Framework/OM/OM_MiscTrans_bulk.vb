Namespace WELNONO.FAS.OM

    '---------------------------------------------------------------------------
    '	CLASS: 	OM_MiscTrans_bulk
    '   DESCRIPTION : OM of UL_MiscTrans_Add_bulk, the miscellaneous transaction voucher whose grid
    '                 collects many lines before one save: the header and lines of the cash receipt
    '                 voucher (OM_MiscTrans_CRV, the same checks of each line) of voucher type MISC,
    '                 whose header also keeps the attached office note's file name (Attach, see
    '                 OM_AttachNote) and whether it is a prepayment or an advance payment (preadvpay,
    '                 list PREADV), and whose lines carry the EMI change asked for (EMICHG, list
    '                 EMICHANGE).
    '---------------------------------------------------------------------------
    Public Class OM_MiscTrans_bulk
        Inherits OM_MiscTrans_CRV

        Public Sub New()
            MyBase.New()
            FnFixValue("INT_tMiscTxnHdr", "VchType", "MISC")
            FnServeList("PREADV")
            FnServeList("EMICHANGE")
        End Sub

        Public Shadows Function FnSetToDB(ByVal StrXml As String, Optional ByVal blnAllowOverride As Boolean = False) As String()
            Dim arrRes() As String = MyBase.FnSetToDB(StrXml, blnAllowOverride)
            FnKeepNoteName(arrRes, FnEntVar("evOprtnTag"), FnDsRow("INT_tMiscTxnHdr"), "MISC")
            Return arrRes
        End Function

    End Class

End Namespace
