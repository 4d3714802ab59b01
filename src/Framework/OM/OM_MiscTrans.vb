Namespace WELNONO.FAS.OM

    '---------------------------------------------------------------------------
    '	CLASS: 	OM_MiscTrans
    '   DESCRIPTION : OM of the miscellaneous transaction voucher screen (UL_MiscTrans_Add) and of
    '                 the voucher view (UL_MiscTrans_View). Its vouchers are those of the cash
    '                 receipt voucher (same tables, lines, checks; see OM_MiscTrans_CRV), but it
    '                 opens a voucher of any type, so that the view shows what every voucher
    '                 screen saved. A voucher it adds is of type MTV. An approval keeps the name
    '                 the screen renamed the voucher's office note to (see OM_AttachNote).
    '---------------------------------------------------------------------------
    Public Class OM_MiscTrans
        Inherits OM_MiscTrans_CRV

        Public Sub New()
            MyBase.New()
            FnTable("INT_tMiscTxnHdr").FixedValues.Remove("VchType")
        End Sub

        ' A screen that sends its voucher type (the IBT screens: IBT) opens, changes and deletes
        ' vouchers of that type only.
        Protected Overrides Function FnDoOprtn() As String
            Dim StrVchType As String = FnDsRow("INT_tMiscTxnHdr").FnText("VchType")
            If StrVchType <> "" Then FnFixValue("INT_tMiscTxnHdr", "VchType", StrVchType)
            Return MyBase.FnDoOprtn()
        End Function

        Protected Overrides Function FnRowsToSave(ByVal objTbl As OMTable) As List(Of OMRow)
            Dim objRows As List(Of OMRow) = MyBase.FnRowsToSave(objTbl)
            If objTbl.DsTable = "INT_tMiscTxnHdr" AndAlso objRows.Count > 0 AndAlso UCase(Left(FnEntVar("evOprtnTag"), 1)) = "N" Then
                If objRows(0).FnText("VchType") = "" Then objRows(0)("VchType") = "MTV"
            End If
            Return objRows
        End Function

        Public Shadows Function FnSetToDB(ByVal StrXml As String, Optional ByVal blnAllowOverride As Boolean = False) As String()
            Dim arrRes() As String = MyBase.FnSetToDB(StrXml, blnAllowOverride)
            Dim objHdr As OMRow = FnDsRow("INT_tMiscTxnHdr")
            FnKeepNoteName(arrRes, FnEntVar("evOprtnTag"), objHdr, FnStr(objDb.FnExecScalar("SELECT VchType FROM INT_tMiscTxnHdr WHERE FASTxnID = @p0", objHdr.FnText("FASTxnID"))))
            Return arrRes
        End Function

    End Class

End Namespace
