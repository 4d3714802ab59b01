Namespace WELNONO.FAS.OM

    '---------------------------------------------------------------------------
    '	CLASS: 	OM_BrTaskPrmLink
    '   DESCRIPTION : OM of the branch task parameter screens (UL_BrTaskPrmLink_Add,
    '                 UL_BrTaskPrmLink_View): the values of a task's parameters for a branch and an
    '                 execution time. A record is its header (FAS_tTaskPrmLink, key BrId + ExecTime +
    '                 TaskId; the task must be linked to the branch at that time (FAS_tTaskBrLinkDet),
    '                 TskBrLnk_FK the SlNo of that link; Note from TBLCONTROL) and its values
    '                 (FAS_tTaskPrmLinkDet, SlNo 1, 2, ...), the rows of the grid
    '                 (TBLCONTROL.PrmDet_GrdXml), or with no grid rows the entry fields when a
    '                 parameter id is given. Each value's PrmId must be a parameter of the task
    '                 (FAS_tTaskPrmEntity: its name, optional and output flags are taken from there),
    '                 given once; every parameter that is not optional needs a value.
    '---------------------------------------------------------------------------
    Public Class OM_BrTaskPrmLink
        Inherits OM_Base

        Private Const MainTable As String = "FAS_tTaskPrmLink"
        Private Const PrmTable As String = "FAS_tTaskPrmEntity"
        ' The values have no dataset table of their own: they come from and go to the grid.
        Private Const DetTable As String = "PrmDet"
        Private Shared ReadOnly arrDetCols() As String = {"PrmId", "PrmName", "Prmvalue", "OptionalPrm", "OutputPrm"}

        Public Sub New()
            MyBase.New()
            FnSaveTable(MainTable, "BrId, ExecTime, TaskId")
            FnSaveDetail(DetTable, "FAS_tTaskPrmLinkDet")

            FnRequire(DetTable, "PrmId", "OMBTP02")

            FnDefault("TBLCONTROL", "OprBrID", "evBrId")

            FnServeList("FREQ")
        End Sub

        ' The header with the link, names and Note; the values from the grid, or the entry fields
        ' when it has none, with the parameter's name and flags.
        Protected Overrides Function FnRowsToSave(ByVal objTbl As OMTable) As List(Of OMRow)
            Dim objEntry As OMRow = FnDsRow(MainTable)
            Dim objList As New List(Of OMRow)
            If objTbl.DsTable = MainTable Then
                objEntry("Note") = FnDsRow("TBLCONTROL").FnText("Note")
                objEntry("DBrId") = FnStr(objDb.FnExecScalar("SELECT BrName FROM SAM_tBranch WHERE BrId = @p0", objEntry.FnText("BrId")))
                objEntry("DTaskId") = FnStr(objDb.FnExecScalar("SELECT TaskName FROM FAS_tTaskEntity WHERE TaskId = @p0", objEntry.FnText("TaskId")))
                objEntry("TskBrLnk_FK") = FnLinkSlNo(objEntry)
                objList.Add(objEntry)
                Return objList
            End If
            For Each objGrid As OMRow In FnGridRows(FnDsRow("TBLCONTROL").FnText("PrmDet_GrdXml"))
                Dim objVal As New OMRow
                For Each StrCol As String In arrDetCols
                    objVal(StrCol) = objGrid.FnLookup(StrCol)
                Next
                objList.Add(objVal)
            Next
            If objList.Count = 0 AndAlso objEntry.FnText("PrmId") <> "" Then objList.Add(objEntry)
            Dim dtPrms As DataTable = FnTaskPrms(objEntry.FnText("TaskId"))
            For Each objVal As OMRow In objList
                Dim drPrm() As DataRow = dtPrms.Select("PrmId = '" & objVal.FnText("PrmId").Replace("'", "''") & "'")
                If drPrm.Length > 0 Then
                    For Each StrCol As String In New String() {"PrmName", "OptionalPrm", "OutputPrm"}
                        objVal(StrCol) = drPrm(0)(StrCol)
                    Next
                End If
            Next
            Return objList
        End Function

        Protected Overrides Function FnValidate(ByVal objRows As Dictionary(Of String, List(Of OMRow))) As String
            Dim objHdr As OMRow = objRows(MainTable)(0)
            If objHdr.FnText("TskBrLnk_FK") = "" Then Return FnMsg("OMBTP01", "VALIDATIONS", objHdr.FnText("TaskId"), objHdr.FnText("BrId"), objHdr.FnText("ExecTime"))
            Dim dtPrms As DataTable = FnTaskPrms(objHdr.FnText("TaskId"))
            Dim objVals As List(Of OMRow) = objRows(DetTable)
            Dim objSeen As New List(Of String)
            For i As Integer = 0 To objVals.Count - 1
                Dim StrPrmId As String = objVals(i).FnText("PrmId")
                If dtPrms.Select("PrmId = '" & StrPrmId.Replace("'", "''") & "'").Length = 0 Then Return FnMsg("OMBTP03", "VALIDATIONS", StrPrmId, objHdr.FnText("TaskId"))
                If objSeen.Contains(StrPrmId) Then Return FnMsg("OMBTP04", "VALIDATIONS", StrPrmId, CStr(i + 1))
                objSeen.Add(StrPrmId)
            Next
            For Each drPrm As DataRow In dtPrms.Rows
                If FnStr(drPrm("OptionalPrm")) = "Y" Then Continue For
                Dim objVal As OMRow = objVals.Find(Function(r) r.FnText("PrmId") = FnStr(drPrm("PrmId")))
                If objVal Is Nothing OrElse objVal.FnText("Prmvalue") = "" Then Return FnMsg("OMBTP05", "VALIDATIONS", FnStr(drPrm("PrmName")))
            Next
            Return ""
        End Function

        ' An opened record: Note back into TBLCONTROL, its values into the grid (ID = SlNo), the
        ' first value in the entry fields.
        Protected Overrides Sub FnPutFetched(ByVal objTbl As OMTable, ByVal dtRows As DataTable)
            Dim drCtl As DataRow = FnDsRow0("TBLCONTROL")
            If objTbl.DsTable = MainTable Then
                MyBase.FnPutFetched(objTbl, dtRows)
                If dtRows.Rows.Count > 0 Then FnSetCell(drCtl, "Note", dtRows.Rows(0)("Note"))
                Exit Sub
            End If
            FnPutGrid("PrmDet", dtRows, arrDetCols)
            If dtRows.Rows.Count > 0 Then
                FnCopyRow(dtRows.Rows(0), FnDsRow0(MainTable))
                If DsFlds.Tables.Contains(PrmTable) Then FnCopyRow(dtRows.Rows(0), FnDsRow0(PrmTable))
            End If
        End Sub

        ' The SlNo of the task's link to the branch at the execution time ("" when not linked).
        Private Function FnLinkSlNo(ByVal objHdr As OMRow) As String
            Return FnStr(objDb.FnExecScalar("SELECT SlNo FROM FAS_tTaskBrLinkDet WHERE BrId = @p0 AND ExecTime = @p1 AND TaskId = @p2",
                                            objHdr.FnText("BrId"), objHdr.FnText("ExecTime"), objHdr.FnText("TaskId")))
        End Function

        Private Function FnTaskPrms(ByVal StrTaskId As String) As DataTable
            Return objDb.FnGetDataSet("SELECT PrmId, PrmName, OptionalPrm, OutputPrm FROM FAS_tTaskPrmEntity WHERE TaskId = @p0 ORDER BY SlNo", StrTaskId).Tables(0)
        End Function

    End Class

End Namespace
