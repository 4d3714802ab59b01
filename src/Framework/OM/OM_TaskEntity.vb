Namespace WELNONO.FAS.OM

    '---------------------------------------------------------------------------
    '	CLASS: 	OM_TaskEntity
    '   DESCRIPTION : OM of the task entity screens (UL_TaskEntity_Add, UL_TaskEntity_View). A task
    '                 is its header (FAS_tTaskEntity, key TaskId as typed) and its parameters
    '                 (FAS_tTaskPrmEntity, SlNo 1, 2, ...), the rows of the grid
    '                 (TBLCONTROL.ParamDet_GrdXml); with no grid rows the entry fields are the one
    '                 parameter when a parameter name is given, else the task has none. A parameter
    '                 without a PrmId takes the next id after the highest of the task's rows. Task type SP (stored procedure) needs the SP
    '                 name (QryTxt), CM (component) the component, class and function names; the
    '                 screen's CBOTaskType event enables the fields of the type chosen (TBLOMTASK).
    '---------------------------------------------------------------------------
    Public Class OM_TaskEntity
        Inherits OM_Base

        Private Const MainTable As String = "FAS_tTaskEntity"
        Private Const PrmTable As String = "FAS_tTaskPrmEntity"
        Private Shared ReadOnly arrSPCols() As String = {"QryTxt"}
        Private Shared ReadOnly arrCompCols() As String = {"Path", "CompName", "CompNameSpace", "CompClass", "CompFnName", "CompFnRtnType"}
        Private Shared ReadOnly arrPrmCols() As String = {"PrmId", "PrmName", "PrmType", "OptionalPrm", "OutputPrm"}

        Public Sub New()
            MyBase.New()
            FnSaveTable(MainTable, "TaskId")
            FnSaveDetail(PrmTable)

            FnRequire(MainTable, "TaskName", "OM001")
            FnRequire(MainTable, "TaskType", "OM001")
            FnRequire(PrmTable, "PrmName", "OMTSK01")
            FnRequire(PrmTable, "PrmType", "OMTSK01")

            FnDefault("TBLCONTROL", "OprBrID", "evBrId")

            FnServeList("BSDON")
            FnServeList("TSKTY")
            FnServeList("DATTYP")
        End Sub

        ' The task's parameters: the grid rows, or the entry fields when the grid has none.
        Protected Overrides Function FnRowsToSave(ByVal objTbl As OMTable) As List(Of OMRow)
            If objTbl.DsTable <> PrmTable Then Return MyBase.FnRowsToSave(objTbl)
            Dim objPrms As New List(Of OMRow)
            For Each objGrid As OMRow In FnGridRows(FnDsRow("TBLCONTROL").FnText("ParamDet_GrdXml"))
                Dim objPrm As New OMRow
                For Each StrCol As String In arrPrmCols
                    objPrm(StrCol) = objGrid.FnLookup(StrCol)
                Next
                objPrms.Add(objPrm)
            Next
            Dim objEntry As OMRow = FnDsRow(PrmTable)
            If objPrms.Count = 0 AndAlso objEntry.FnText("PrmName") <> "" Then objPrms.Add(objEntry)
            ' A new parameter takes the next id after the highest the task's rows hold.
            Dim intLast As Integer = 0
            For Each objPrm As OMRow In objPrms
                intLast = Math.Max(intLast, CInt(objPrm.FnNum("PrmId")))
            Next
            For Each objPrm As OMRow In objPrms
                If objPrm.FnText("PrmId") = "" Then
                    intLast += 1
                    objPrm("PrmId") = CStr(intLast)
                End If
            Next
            Return objPrms
        End Function

        ' The fields of the task type: the SP name, or the component's names.
        Protected Overrides Function FnValidate(ByVal objRows As Dictionary(Of String, List(Of OMRow))) As String
            Dim objTask As OMRow = objRows(MainTable)(0)
            Dim arrNeeded() As String = {}
            Select Case UCase(objTask.FnText("TaskType"))
                Case "SP" : arrNeeded = arrSPCols
                Case "CM" : arrNeeded = New String() {"CompName", "CompClass", "CompFnName"}
            End Select
            For Each StrCol As String In arrNeeded
                If objTask.FnText(StrCol) = "" Then Return FnMsg("OMTSK02", "VALIDATIONS", FnCaption(StrCol), objTask.FnText("TaskType"))
            Next
            Return ""
        End Function

        ' An opened task: its parameters go into the grid (ID = SlNo); the entry fields stay empty.
        Protected Overrides Sub FnPutFetched(ByVal objTbl As OMTable, ByVal dtRows As DataTable)
            If objTbl.DsTable <> PrmTable Then
                MyBase.FnPutFetched(objTbl, dtRows)
                Exit Sub
            End If
            FnPutGrid("ParamDet", dtRows, arrPrmCols)
        End Sub

        ' CBOTaskType: the fields of the type chosen are enabled, those of the other type
        ' disabled and cleared (TBLOMTASK rows, one a control).
        Protected Overrides Function FnUIEvent(ByVal CtlName As String, ByVal EventName As String) As String
            If CtlName <> "CBOTaskType" OrElse DsFlds Is Nothing OrElse Not DsFlds.Tables.Contains("TBLOMTASK") Then Return "-1"
            Dim StrType As String = UCase(FnDsRow(MainTable).FnText("TaskType"))
            Dim dtTask As DataTable = DsFlds.Tables("TBLOMTASK")
            dtTask.Rows.Clear()
            For Each StrCol As String In arrSPCols
                FnAddTaskRow(dtTask, "TXT" & StrCol, StrType <> "CM")
            Next
            For Each StrCol As String In arrCompCols
                FnAddTaskRow(dtTask, If(StrCol = "CompFnRtnType", "CBO", "TXT") & StrCol, StrType <> "SP")
            Next
            Return "-1"
        End Function

        Private Sub FnAddTaskRow(ByVal dtTask As DataTable, ByVal StrCtlId As String, ByVal blnEnable As Boolean)
            Dim dr As DataRow = dtTask.NewRow()
            FnSetCell(dr, "CTLID", StrCtlId)
            FnSetCell(dr, "ENABLE", If(blnEnable, "true", "false"))
            FnSetCell(dr, "CLEARCTL", If(blnEnable, "false", "true"))
            dtTask.Rows.Add(dr)
        End Sub

    End Class

End Namespace
