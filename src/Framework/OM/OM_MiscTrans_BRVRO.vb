Namespace WELNONO.FAS.OM

    '---------------------------------------------------------------------------
    '	CLASS: 	OM_MiscTrans_BRVRO
    '   DESCRIPTION : OM of UL_MiscTrans_BRV_AddRO, the bank receipt voucher with an attached
    '                 office note: a bank receipt voucher (OM_MiscTrans_BRV) whose header also keeps
    '                 the attached file's name (INT_tMiscTxnHdr.Attach). The screen renames the
    '                 attached file as it approves a voucher (fnrenamefile); the approval keeps the
    '                 new name.
    '---------------------------------------------------------------------------
    Public Class OM_MiscTrans_BRVRO
        Inherits OM_MiscTrans_BRV

        Public Shadows Function FnSetToDB(ByVal StrXml As String, Optional ByVal blnAllowOverride As Boolean = False) As String()
            Dim arrRes() As String = MyBase.FnSetToDB(StrXml, blnAllowOverride)
            If arrRes(0) = "-1" AndAlso Left(FnEntVar("evOprtnTag"), 1) = "A" Then
                Dim objHdr As OMRow = FnDsRow("INT_tMiscTxnHdr")
                objDb.FnExecNonQuery("UPDATE INT_tMiscTxnHdr SET Attach = @p0 WHERE FASTxnID = @p1 AND VchType = 'BRV'", objHdr.FnText("Attach"), objHdr.FnText("FASTxnID"))
            End If
            Return arrRes
        End Function

    End Class

End Namespace
