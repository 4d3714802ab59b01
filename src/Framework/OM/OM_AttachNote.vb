Imports TTDataAccess.FRW.TTDataAccess

Namespace WELNONO.FAS.OM

    '---------------------------------------------------------------------------
    '	MODULE: OM_AttachNote
    '   DESCRIPTION : Vouchers with an attached office note (INT_tMiscTxnHdr.Attach, the file's
    '                 name under the OfficeNoteAttach folder). Their screens rename the note's file as
    '                 they approve the voucher (fnrenamefile); the approval keeps the new name.
    '---------------------------------------------------------------------------
    Friend Module OM_AttachNote

        ' After a save call (arrRes its answer, StrTag its evOprtnTag, objHdr the header row sent):
        ' a successful approval stores the header's Attach.
        Friend Sub FnKeepNoteName(ByVal arrRes() As String, ByVal StrTag As String, ByVal objHdr As OMRow, ByVal StrVchType As String)
            If arrRes(0) <> "-1" OrElse Left(StrTag, 1) <> "A" Then Exit Sub
            Dim objDb As New DAComCon
            objDb.FnExecNonQuery("UPDATE INT_tMiscTxnHdr SET Attach = @p0 WHERE FASTxnID = @p1 AND VchType = @p2", objHdr.FnText("Attach"), objHdr.FnText("FASTxnID"), StrVchType)
        End Sub

    End Module

End Namespace
