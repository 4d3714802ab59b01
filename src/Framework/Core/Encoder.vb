Namespace WELNONOFRW.FRW.TTDeveloper
    ''' <summary>
    ''' The encoding of free text (narration) kept in the screens' datasets: HTML entities, so that the text travels
    ''' in the XML messages and pages as plain characters. Decode reverses Encode and leaves text that was never
    ''' encoded as it is.
    ''' </summary>
    Public Class Encoder
        Public Function Encode(ByVal StrText As String) As String
            Try
                Return HttpUtility.HtmlEncode(StrText)
            Catch
                Throw
            End Try
        End Function

        Public Function Decode(ByVal StrText As String) As String
            Try
                Return HttpUtility.HtmlDecode(StrText)
            Catch
                Throw
            End Try
        End Function
    End Class
End Namespace
