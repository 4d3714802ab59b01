Imports TTDataAccess.FRW.TTDataAccess
Imports System.Security

Namespace WELNONO.SAM
    ''' <summary>The menu-rights check the screens make when they load.</summary>
    Public Class ClsSecurity

        ''' <summary>
        ''' Whether user StrUsrId, holding job role StrJobRole, may open the menu row StrMnuId (a row's MId or its ScrId:
        ''' the screens pass either part of their page value). Returns {"-1", ""} when the role holds the row, otherwise
        ''' {"1", ERRMSG} with the refusal message (resource SAM_MnuNotAllowed); StrErrMsg gets the same ERRMSG.
        ''' StrUnqId, StrDateTime and StrBrId are the request's unique id, time and branch.
        ''' </summary>
        Public Function FuncisMnuValid(ByVal StrUnqId As String, ByVal StrUsrId As String, ByVal StrMnuId As String, ByVal StrDateTime As String, ByVal StrBrId As String, ByVal StrJobRole As String, ByRef StrErrMsg As String) As String()
            Try
                Dim objDb As New DAComCon
                Dim objCount As Object = objDb.FnExecScalar( _
                    "SELECT COUNT(*) FROM SAM_tUser u JOIN SAM_tRoleMenu r ON r.JobRole = u.JobRole JOIN SAM_tMenu m ON m.MId = r.MId " & _
                    "WHERE u.UsrId = @p0 AND u.JobRole = @p1 AND (m.MId = @p2 OR m.ScrId = @p2)", StrUsrId, StrJobRole, StrMnuId)
                If CInt(objCount) > 0 Then
                    StrErrMsg = ""
                    Return New String() {"-1", ""}
                End If

                Dim objMsg As Object = objDb.FnExecScalar( _
                    "SELECT ResValue FROM FRW_tResource WHERE ResKey = 'SAM_MnuNotAllowed' AND ResType = 'MSG' " & _
                    "AND LangId = COALESCE((SELECT LangId FROM SAM_tUser WHERE UsrId = @p0), 'EN')", StrUsrId)
                Dim StrMsg As String = If(objMsg Is Nothing OrElse IsDBNull(objMsg), "SAM_MnuNotAllowed", CStr(objMsg))
                StrErrMsg = "<ERRMSG><MSGVALUE>" & SecurityElement.Escape(StrMsg) & "</MSGVALUE><VALIDATIONS/></ERRMSG>"
                Return New String() {"1", StrErrMsg}
            Catch
                Throw
            End Try
        End Function
    End Class
End Namespace
