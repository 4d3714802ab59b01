Imports System.Globalization

Namespace WELNONO.FAS.OM

    '---------------------------------------------------------------------------
    '	CLASS: 	OM_TaskBrLink
    '   DESCRIPTION : OM of the task branch link screens (UL_TaskBrLink_Add, UL_TaskBrLink_View): the
    '                 tasks a branch runs at an execution time. A link is its header
    '                 (FAS_tTaskBrLink, key BrId + ExecTime; the branch must exist; FreqDet from
    '                 TBLCONTROL) and its tasks (FAS_tTaskBrLinkDet, SlNo 1, 2, ...), the rows of
    '                 the grid (TBLCONTROL.TaskDetails_GrdXml), or with no grid rows the entry
    '                 fields when a task id is given. A link needs at least one task; each task
    '                 must be a saved task entity, once in the link, with a sequence number and a
    '                 start date, and an end date not before its start. An opened link shows its
    '                 tasks in the grid and the first one in the task fields. Its Frequency button opens the
    '                 schedule dialog (FnUIEvent).
    '---------------------------------------------------------------------------
    Public Class OM_TaskBrLink
        Inherits OM_Base

        Private Const MainTable As String = "FAS_tTaskBrLink"
        ' The tasks have no dataset table of their own: they come from and go to the grid.
        Private Const DetTable As String = "TaskDetails"
        Private Shared ReadOnly arrDetCols() As String = {"TaskId", "DTaskId", "Purpose", "StartDt", "EndDt", "SeqNo", "Predec", "Success"}

        Public Sub New()
            MyBase.New()
            FnSaveTable(MainTable, "BrId, ExecTime")
            FnSaveDetail(DetTable, "FAS_tTaskBrLinkDet")

            FnRequire(DetTable, "TaskId", "OMTBL02")
            FnRequire(DetTable, "SeqNo", "OMTBL02")
            FnRequire(DetTable, "StartDt", "OMTBL02")

            FnDefault("TBLCONTROL", "OprBrID", "evBrId")

            FnServeList("FREQ")
        End Sub

        ' The header with FreqDet; the tasks from the grid, or the entry fields when it has none.
        Protected Overrides Function FnRowsToSave(ByVal objTbl As OMTable) As List(Of OMRow)
            Dim objEntry As OMRow = FnDsRow(MainTable)
            Dim objList As New List(Of OMRow)
            If objTbl.DsTable = MainTable Then
                objEntry("FreqDet") = FnDsRow("TBLCONTROL").FnText("FreqDet")
                objEntry("DBrId") = FnBranchName(objEntry.FnText("BrId"))
                objList.Add(objEntry)
                Return objList
            End If
            For Each objGrid As OMRow In FnGridRows(FnDsRow("TBLCONTROL").FnText("TaskDetails_GrdXml"))
                Dim objTask As New OMRow
                For Each StrCol As String In arrDetCols
                    objTask(StrCol) = objGrid.FnLookup(StrCol)
                Next
                objList.Add(objTask)
            Next
            If objList.Count = 0 AndAlso objEntry.FnText("TaskId") <> "" Then objList.Add(objEntry)
            ' An empty or zero number is none; the task's name is taken from the task entity.
            For Each objTask As OMRow In objList
                For Each StrCol As String In New String() {"SeqNo", "Predec", "Success"}
                    If objTask.FnNum(StrCol) = 0 Then objTask(StrCol) = Nothing
                Next
                objTask("DTaskId") = FnStr(objDb.FnExecScalar("SELECT TaskName FROM FAS_tTaskEntity WHERE TaskId = @p0", objTask.FnText("TaskId")))
            Next
            Return objList
        End Function

        Protected Overrides Function FnValidate(ByVal objRows As Dictionary(Of String, List(Of OMRow))) As String
            Dim StrBrId As String = objRows(MainTable)(0).FnText("BrId")
            If FnBranchName(StrBrId) = "" Then Return FnMsg("OMTBL01", "VALIDATIONS", StrBrId)
            Dim objTasks As List(Of OMRow) = objRows(DetTable)
            If objTasks.Count = 0 Then Return FnMsg("OMTBL03", "VALIDATIONS")
            Dim objSeen As New List(Of String)
            For i As Integer = 0 To objTasks.Count - 1
                Dim StrTaskId As String = objTasks(i).FnText("TaskId")
                If objDb.FnExecScalar("SELECT COUNT(*) FROM FAS_tTaskEntity WHERE TaskId = @p0", StrTaskId) = 0 Then Return FnMsg("OMTBL04", "VALIDATIONS", StrTaskId, CStr(i + 1))
                If objSeen.Contains(StrTaskId) Then Return FnMsg("OMTBL05", "VALIDATIONS", StrTaskId, CStr(i + 1))
                objSeen.Add(StrTaskId)
                Dim dtStart, dtEnd As Date
                If Not FnDate(objTasks(i).FnText("StartDt"), dtStart) Then Return FnMsg("OMTBL06", "VALIDATIONS", FnCaption("StartDt"), CStr(i + 1))
                If objTasks(i).FnText("EndDt") <> "" Then
                    If Not FnDate(objTasks(i).FnText("EndDt"), dtEnd) Then Return FnMsg("OMTBL06", "VALIDATIONS", FnCaption("EndDt"), CStr(i + 1))
                    If dtEnd < dtStart Then Return FnMsg("OMTBL07", "VALIDATIONS", "", CStr(i + 1))
                End If
            Next
            Return ""
        End Function

        ' An opened link: FreqDet back into TBLCONTROL, its tasks into the grid (ID = SlNo).
        Protected Overrides Sub FnPutFetched(ByVal objTbl As OMTable, ByVal dtRows As DataTable)
            Dim drCtl As DataRow = FnDsRow0("TBLCONTROL")
            If objTbl.DsTable = MainTable Then
                MyBase.FnPutFetched(objTbl, dtRows)
                If dtRows.Rows.Count > 0 Then FnSetCell(drCtl, "FreqDet", dtRows.Rows(0)("FreqDet"))
                Exit Sub
            End If
            FnPutGrid("TaskDetails", dtRows, arrDetCols)
            ' The task fields of the header row show the first task.
            If dtRows.Rows.Count > 0 Then
                Dim drMain As DataRow = FnDsRow0(MainTable)
                For Each StrCol As String In arrDetCols
                    If dtRows.Columns.Contains(StrCol) Then FnSetCell(drMain, StrCol, dtRows.Rows(0)(StrCol))
                Next
            End If
        End Sub

        ' BTNFrequency: the answer (evOMSplValue, run by the page) opens the schedule dialog
        ' TskSchldr1 with the link's schedule (HDNFreqDet) and puts the one it returns there.
        Protected Overrides Function FnUIEvent(ByVal CtlName As String, ByVal EventName As String) As String
            FnSetEntVar("evOMSplValue", If(CtlName = "BTNFrequency", "<script type='text/javascript'>FnShowDialog('/TskSchldr1.aspx', FnGetEl('HDNFreqDet').value, function (v) { FnSetVal('HDNFreqDet', v); });</script>", ""))
            Return "-1"
        End Function

        Private Function FnBranchName(ByVal StrBrId As String) As String
            Return FnStr(objDb.FnExecScalar("SELECT BrName FROM SAM_tBranch WHERE BrId = @p0", StrBrId))
        End Function

        Private Shared Function FnDate(ByVal StrDate As String, ByRef dtValue As Date) As Boolean
            Return Date.TryParseExact(StrDate, Global_asax.DateFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, dtValue)
        End Function

    End Class

End Namespace
