Namespace WELNONO.FAS.OM

    '---------------------------------------------------------------------------
    '	CLASS: 	OM_EODLog
    '   DESCRIPTION : OM of the EOD log screen (UL_EODLog_Add). Its one action is Execute (E):
    '                 the day end of a branch (FAS_tTaskBrLink.BrId), frequency (ExecTime, list
    '                 FREQ) and business date (TBLCONTROL.BusnsDt). The branch must exist, must
    '                 have been made ready for that day end (Ready for EOD screen, FAS_tReadyForEOD,
    '                 not a draft or rejected) and must not have run it yet; the run is written to
    '                 the EOD log (FAS_tEODLog, one row a run), which the screens' selector query
    '                 FAS_sViewEODLog reads (clsWELNONO.FnRtnXMLForTTSel). It declares no table
    '                 of its own, so the record actions are refused (OM012).
    '                 The run does the tasks linked to the branch at that frequency (Task Branch
    '                 Link, not a draft or rejected) whose start/end dates hold the business date,
    '                 in Seq.No order, each with its parameter values (Branch Task Parameter Link)
    '                 by the parameter's type: a component task (CM) calls its function through
    '                 reflection (assembly CompName, in the folder Path when given; class
    '                 CompNameSpace.CompClass; function CompFnName), a stored procedure task (SP)
    '                 runs EXEC QryTxt through the data layer. A task that throws, or a function
    '                 that answers False, failed: it is listed with its reason in the screen's
    '                 grid (TBLCONTROL.FailedTsk_GrdXml) and the run is logged Failed, else Completed.
    '---------------------------------------------------------------------------
    Public Class OM_EODLog
        Inherits OM_Base

        Private Const KeyTable As String = "FAS_tTaskBrLink"

        Public Sub New()
            MyBase.New()
            FnDefault("TBLCONTROL", "BusnsDt", "evBusnsDt")
            FnServeList("FREQ")
        End Sub

        Protected Overrides Function FnOtherOprtn(ByVal StrTag As String) As String
            If Left(StrTag, 1) <> "E" Then Return MyBase.FnOtherOprtn(StrTag)
            Dim objKey As OMRow = FnDsRow(KeyTable)
            Dim StrBrId As String = objKey.FnText("BrId")
            Dim StrFreq As String = objKey.FnText("ExecTime")
            Dim StrBusnsDt As String = FnDsRow("TBLCONTROL").FnText("BusnsDt")
            If StrBrId = "" Then Return FnMsg("OM001", "VALIDATIONS", FnCaption("BrId"))
            If StrFreq = "" Then Return FnMsg("OM001", "VALIDATIONS", FnCaption("ExecTime"))
            If StrBusnsDt = "" Then Return FnMsg("OM001", "VALIDATIONS", FnCaption("BusnsDt"))
            If objDb.FnExecScalar("SELECT COUNT(*) FROM SAM_tBranch WHERE BrId = @p0", StrBrId) = 0 Then
                Return FnMsg("OMEOD01", "VALIDATIONS", StrBrId)
            End If
            If objDb.FnExecScalar("SELECT COUNT(*) FROM FAS_tReadyForEOD WHERE BrID = @p0 AND Freq = @p1 AND BusnsDt = @p2 AND RecStatus IN ('U', 'A')", StrBrId, StrFreq, StrBusnsDt) = 0 Then
                Return FnMsg("OMEOD02", "VALIDATIONS", StrBrId, StrFreq, StrBusnsDt)
            End If
            If objDb.FnExecScalar("SELECT COUNT(*) FROM FAS_tEODLog WHERE BrId = @p0 AND ExecTime = @p1 AND BusnsDt = @p2", StrBrId, StrFreq, StrBusnsDt) > 0 Then
                Return FnMsg("OMEOD03", "VALIDATIONS", StrBrId, StrFreq, StrBusnsDt)
            End If
            Dim objFailed As List(Of OMRow) = FnRunTasks(StrBrId, StrFreq, StrBusnsDt)
            FnSetCell(FnDsRow0("TBLCONTROL"), "FailedTsk_GrdXml", FnGridXml(objFailed, New String() {"TaskName", "Status"}, ""))
            Dim StrNow As String = Format(Now, Global_asax.DateFormat & " HH:mm:ss")
            objDb.FnExecNonQuery("INSERT INTO FAS_tEODLog (BrId, ExecTime, BusnsDt, Status, ExecBy, ExecDt, RecStatus, CreatedBy, CreatedDt) VALUES (@p0, @p1, @p2, @p5, @p3, @p4, 'A', @p3, @p4)", _
                StrBrId, StrFreq, StrBusnsDt, FnEntVar("evUsrId"), StrNow, If(objFailed.Count = 0, "Completed", "Failed"))
            If objFailed.Count > 0 Then FnMsg("OMEOD05", "PROCESS", StrBrId, StrFreq, StrBusnsDt, CStr(objFailed.Count)) Else FnMsg("OMEOD04", "PROCESS", StrBrId, StrFreq, StrBusnsDt)
            Return "-1"
        End Function

        ' Runs the branch's tasks of the day end; returns those that failed (TaskName, Status: the reason).
        ' A business date that is no date leaves the tasks' dates unchecked.
        Private Function FnRunTasks(ByVal StrBrId As String, ByVal StrFreq As String, ByVal StrBusnsDt As String) As List(Of OMRow)
            Dim objFailed As New List(Of OMRow)
            Dim dtBusns, dtTask As Date
            Dim blnDated As Boolean = FnDate(StrBusnsDt, dtBusns)
            Dim dtTasks As DataTable = objDb.FnGetDataSet("SELECT e.*, d.StartDt, d.EndDt FROM FAS_tTaskBrLinkDet d JOIN FAS_tTaskBrLink h ON h.BrId = d.BrId AND h.ExecTime = d.ExecTime " & _
                "JOIN FAS_tTaskEntity e ON e.TaskId = d.TaskId WHERE d.BrId = @p0 AND d.ExecTime = @p1 AND h.RecStatus IN ('U', 'A') ORDER BY d.SeqNo, d.SlNo", StrBrId, StrFreq).Tables(0)
            For Each drTask As DataRow In dtTasks.Rows
                Dim objTask As OMRow = FnRowOf(drTask)
                If blnDated AndAlso ((FnDate(objTask.FnText("StartDt"), dtTask) AndAlso dtTask > dtBusns) OrElse (FnDate(objTask.FnText("EndDt"), dtTask) AndAlso dtTask < dtBusns)) Then Continue For
                Dim StrReason As String = ""
                Try
                    Dim objArgs As New List(Of Object)
                    For Each drPrm As DataRow In objDb.FnGetDataSet("SELECT p.PrmType, v.Prmvalue FROM FAS_tTaskPrmEntity p LEFT JOIN FAS_tTaskPrmLinkDet v ON v.TaskId = p.TaskId AND v.PrmId = p.PrmId " & _
                            "AND v.BrId = @p0 AND v.ExecTime = @p1 WHERE p.TaskId = @p2 ORDER BY p.SlNo", StrBrId, StrFreq, objTask.FnText("TaskId")).Tables(0).Rows
                        objArgs.Add(FnPrmValue(FnStr(drPrm("PrmType")), FnStr(drPrm("Prmvalue"))))
                    Next
                    If UCase(objTask.FnText("TaskType")) = "SP" Then
                        Dim arrPrms(objArgs.Count - 1) As String
                        For i As Integer = 0 To objArgs.Count - 1
                            arrPrms(i) = "@p" & i
                        Next
                        objDb.FnExecNonQuery("EXEC " & objTask.FnText("QryTxt") & " " & Join(arrPrms, ", "), objArgs.ToArray())
                    Else
                        Dim objAsm As Reflection.Assembly = If(objTask.FnText("Path") = "", Reflection.Assembly.Load(objTask.FnText("CompName")), _
                            Reflection.Assembly.LoadFrom(IO.Path.Combine(objTask.FnText("Path"), objTask.FnText("CompName"))))
                        Dim StrClass As String = If(objTask.FnText("CompNameSpace") = "", "", objTask.FnText("CompNameSpace") & ".") & objTask.FnText("CompClass")
                        Dim objRes As Object = CallByName(Activator.CreateInstance(objAsm.GetType(StrClass, True, True)), objTask.FnText("CompFnName"), CallType.Method, objArgs.ToArray())
                        If TypeOf objRes Is Boolean AndAlso Not CBool(objRes) Then StrReason = objTask.FnText("CompFnName") & " answered False."
                    End If
                Catch ex As Exception
                    Dim exRoot As Exception = If(TypeOf ex Is Reflection.TargetInvocationException AndAlso Not ex.InnerException Is Nothing, ex.InnerException, ex)
                    StrReason = Trim(Replace(Replace(exRoot.Message, vbCr, ""), vbLf, " "))
                End Try
                If StrReason = "" Then Continue For
                Dim objRow As New OMRow
                objRow("TaskName") = objTask.FnText("TaskName")
                objRow("Status") = StrReason
                objFailed.Add(objRow)
            Next
            Return objFailed
        End Function

        ' A parameter's value by its type (list DATTYP); an empty value is Nothing.
        Private Shared Function FnPrmValue(ByVal StrType As String, ByVal StrValue As String) As Object
            If StrValue = "" Then Return Nothing
            Select Case UCase(StrType)
                Case "INTEGER" : Return CInt(StrValue)
                Case "DECIMAL" : Return Decimal.Parse(StrValue, Globalization.CultureInfo.InvariantCulture)
                Case "DATE" : Return Date.ParseExact(StrValue, Global_asax.DateFormat, Globalization.CultureInfo.InvariantCulture)
                Case "BOOLEAN" : Return InStr("|Y|YES|TRUE|1|", "|" & UCase(StrValue) & "|") > 0
                Case Else : Return StrValue
            End Select
        End Function

        Private Shared Function FnDate(ByVal StrDate As String, ByRef dtValue As Date) As Boolean
            Return Date.TryParseExact(StrDate, Global_asax.DateFormat, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dtValue)
        End Function

    End Class

End Namespace
