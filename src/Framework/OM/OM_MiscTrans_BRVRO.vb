Namespace WELNONO.FAS.OM

    '---------------------------------------------------------------------------
    '	CLASS: 	OM_MiscTrans_BRVRO
    '   DESCRIPTION : OM of UL_MiscTrans_BRV_AddRO, the bank receipt voucher with an attached
    '                 office note: a bank receipt voucher (OM_MiscTrans_BRV) whose header also keeps
    '                 the attached file's name (INT_tMiscTxnHdr.Attach; see OM_AttachNote).
    '---------------------------------------------------------------------------
    Public Class OM_MiscTrans_BRVRO
        Inherits OM_MiscTrans_BRV

        Public Shadows Function FnSetToDB(ByVal StrXml As String, Optional ByVal blnAllowOverride As Boolean = False) As String()
            Dim arrRes() As String = MyBase.FnSetToDB(StrXml, blnAllowOverride)
            FnKeepNoteName(arrRes, FnEntVar("evOprtnTag"), FnDsRow("INT_tMiscTxnHdr"), "BRV")
            Return arrRes
        End Function

    End Class

End Namespace
