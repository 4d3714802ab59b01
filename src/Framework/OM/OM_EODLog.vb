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
            Dim StrNow As String = Format(Now, Global_asax.DateFormat & " HH:mm:ss")
            objDb.FnExecNonQuery("INSERT INTO FAS_tEODLog (BrId, ExecTime, BusnsDt, Status, ExecBy, ExecDt, RecStatus, CreatedBy, CreatedDt) VALUES (@p0, @p1, @p2, 'Completed', @p3, @p4, 'A', @p3, @p4)", _
                StrBrId, StrFreq, StrBusnsDt, FnEntVar("evUsrId"), StrNow)
            FnMsg("OMEOD04", "PROCESS", StrBrId, StrFreq, StrBusnsDt)
            Return "-1"
        End Function

    End Class

End Namespace
