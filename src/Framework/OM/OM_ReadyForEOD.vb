Namespace WELNONO.FAS.OM

    '---------------------------------------------------------------------------
    '	CLASS: 	OM_ReadyForEOD
    '   DESCRIPTION : OM of the Ready for EOD screen (UL_ReadyForEOD_Add): a branch (BrID) made
    '                 ready for a day end of a frequency (Freq, list FREQ) on a business date
    '                 (BusnsDt, the user's business date unless typed), saved in FAS_tReadyForEOD
    '                 keyed by the three. The branch must exist; its name is kept (DBrID). The
    '                 EOD log screen (OM_EODLog) runs the day end only for such a record.
    '---------------------------------------------------------------------------
    Public Class OM_ReadyForEOD
        Inherits OM_Base

        Private Const MainTable As String = "TBLCONTROL"

        Public Sub New()
            MyBase.New()
            FnSaveTable(MainTable, "BrID,BusnsDt,Freq", "", "FAS_tReadyForEOD")
            FnDefault(MainTable, "BusnsDt", "evBusnsDt")
            FnDefault(MainTable, "OprBrID", "evBrId")
            FnServeList("FREQ")
        End Sub

        ' The branch's name from the branch table.
        Protected Overrides Function FnRowsToSave(ByVal objTbl As OMTable) As List(Of OMRow)
            Dim objRows As List(Of OMRow) = MyBase.FnRowsToSave(objTbl)
            For Each objRow As OMRow In objRows
                objRow("DBrID") = FnStr(objDb.FnExecScalar("SELECT BrName FROM SAM_tBranch WHERE BrId = @p0", objRow.FnText("BrID")))
            Next
            Return objRows
        End Function

        Protected Overrides Function FnValidate(ByVal objRows As Dictionary(Of String, List(Of OMRow))) As String
            Dim StrBrId As String = objRows(MainTable)(0).FnText("BrID")
            If objDb.FnExecScalar("SELECT COUNT(*) FROM SAM_tBranch WHERE BrId = @p0", StrBrId) = 0 Then Return FnMsg("OMEOD01", "VALIDATIONS", StrBrId)
            Return ""
        End Function

    End Class

End Namespace
