Namespace WELNONO.FAS.OM

    '---------------------------------------------------------------------------
    '	CLASS: 	OM_MiscTrans_BPVRO
    '   DESCRIPTION : OM of the bank payment voucher screen UL_MiscTrans_Add_BPVRO: the vouchers,
    '                 lines and checks of the cash receipt voucher (OM_MiscTrans_CRV), of type
    '                 BPVRO; the header also keeps the cheque (as OM_MiscTrans_BPV) and the office
    '                 note's file name (Attach); the approval keeps the name the screen renamed the
    '                 note to (see OM_AttachNote).
    '---------------------------------------------------------------------------
    Public Class OM_MiscTrans_BPVRO
        Inherits OM_MiscTrans_CRV

        Public Sub New()
            MyBase.New()
            FnFixValue("INT_tMiscTxnHdr", "VchType", "BPVRO")
        End Sub

        Public Shadows Function FnSetToDB(ByVal StrXml As String, Optional ByVal blnAllowOverride As Boolean = False) As String()
            Dim arrRes() As String = MyBase.FnSetToDB(StrXml, blnAllowOverride)
            FnKeepNoteName(arrRes, FnEntVar("evOprtnTag"), FnDsRow("INT_tMiscTxnHdr"), "BPVRO")
            Return arrRes
        End Function

    End Class

End Namespace
