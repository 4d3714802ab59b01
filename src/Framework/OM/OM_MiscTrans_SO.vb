Namespace WELNONO.FAS.OM

    '---------------------------------------------------------------------------
    '	CLASS: 	OM_MiscTrans_SO
    '   DESCRIPTION : OM of the standing order voucher (UL_MiscTrans_SO_Add). Its voucher is saved
    '                 as the cash receipt voucher's (header INT_tMiscTxnHdr with the name of its
    '                 attached office note, Attach; lines INT_tMiscTxnDet from the grid or the entry
    '                 fields, the same checks), with VchType SO; an approval stores the note's new name.
    '---------------------------------------------------------------------------
    Public Class OM_MiscTrans_SO
        Inherits OM_MiscTrans_CRV

        Public Sub New()
            MyBase.New()
            FnFixValue("INT_tMiscTxnHdr", "VchType", "SO")
        End Sub

        ' An approval renames the attached note after the branch, date and voucher (the screen's
        ' fnrenamefile) and sends the new name: it is stored with the approval.
        Protected Overrides Sub FnAuthoriseValues(ByVal StrAct As String, ByVal objVals As OMRow)
            If StrAct = "A" Then objVals("Attach") = FnDsRow("INT_tMiscTxnHdr").FnText("Attach")
        End Sub

    End Class

End Namespace
