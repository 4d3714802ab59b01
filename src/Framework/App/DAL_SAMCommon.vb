Imports TTDataAccess.FRW.TTDataAccess

Namespace WELNONO
    ''' <summary>Common look-ups of the SAM tables.</summary>
    Public Class DAL_SAMCommon

        ''' <summary>
        ''' The name shown as a page's caption for StrPrefix: the menu name of that menu id, else the name of that
        ''' product id, else "".
        ''' </summary>
        Public Function FnGetPrdName(ByVal StrPrefix As String) As String
            Try
                Dim objDb As New DAComCon
                Dim objName As Object = objDb.FnExecScalar( _
                    "SELECT COALESCE((SELECT MenuName FROM SAM_tMenu WHERE MId = @p0), (SELECT PrdName FROM SAM_tProduct WHERE PrdId = @p0), '')", StrPrefix)
                If objName Is Nothing OrElse IsDBNull(objName) Then Return ""
                Return CStr(objName)
            Catch
                Throw
            End Try
        End Function
    End Class
End Namespace
