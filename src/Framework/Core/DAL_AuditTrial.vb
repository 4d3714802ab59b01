Imports TTDataAccess.FRW.TTDataAccess

Namespace WELNONOFRW.FRW.TTAuditTrail
    ''' <summary>The audit trail of the screens' actions (table FRW_tAuditTrail).</summary>
    Public Class DAL_AuditTrial
        ''' <summary>
        ''' Records one action: the session's unique id, the audit type ("Screen"), the user, the screen id, the
        ''' business date as the screen formats it and the action ("Add", "Modify", "PageLoad" ...), with the time it
        ''' was logged. Returns the number of rows written.
        ''' </summary>
        Public Function FnCallFrmUIInsertAudit(ByVal StrUnqId As String, ByVal StrAuditType As String, ByVal StrUsrId As String, ByVal StrScrId As String, ByVal StrAuditDt As String, ByVal StrAction As String) As Integer
            Try
                Dim objDb As New DAComCon
                Return objDb.FnExecNonQuery("INSERT INTO FRW_tAuditTrail (UnqId, AuditType, UsrId, ScrId, AuditDt, Action, LoggedAt) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6)", _
                                            StrUnqId, StrAuditType, StrUsrId, StrScrId, StrAuditDt, StrAction, Format(Now, "yyyy-MM-dd HH:mm:ss"))
            Catch
                Throw
            End Try
        End Function
    End Class
End Namespace
