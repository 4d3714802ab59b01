Namespace WELNONO.FAS.OM

    '---------------------------------------------------------------------------
    '	CLASS: 	OM_MiscTransTDS
    '   DESCRIPTION : OM of the TDS credit voucher screen (UL_MiscTrans_Add_TDSCredit). Its dataset,
    '                 grid and checks are those of the cash receipt voucher (OM_MiscTrans_CRV): a
    '                 header in INT_tMiscTxnHdr (VchType TDS) and its lines in INT_tMiscTxnDet. The
    '                 header also keeps Attach, the file name of the attached office note; the screen
    '                 renames that file when the voucher is approved, and the approval keeps the new
    '                 name.
    '---------------------------------------------------------------------------
    Public Class OM_MiscTransTDS
        Inherits OM_MiscTrans_CRV

        Public Sub New()
            MyBase.New()
            FnFixValue("INT_tMiscTxnHdr", "VchType", "TDS")
        End Sub

        Public Shadows Function FnSetToDB(ByVal StrXml As String, Optional ByVal blnAllowOverride As Boolean = False) As String()
            Dim arrRes() As String = MyBase.FnSetToDB(StrXml, blnAllowOverride)
            FnKeepNoteName(arrRes, FnEntVar("evOprtnTag"), FnDsRow("INT_tMiscTxnHdr"), "TDS")
            Return arrRes
        End Function

    End Class

End Namespace
