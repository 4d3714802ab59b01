Namespace WELNONO.DAL_WELNONO
    ''' <summary>The data of the screens' selector (TTSelector) pop-ups.</summary>
    Public Class clsWELNONO

        ''' <summary>Prepares the selector queries: nothing to prepare, each query opens its own connection (DAComCon).</summary>
        Public Function FuncInitComp()
        End Function

        ''' <summary>
        ''' The rows of selector query StrSPName ("NAME:PARAM1.PARAM2...") as {DataSet XML, its XSD}, the two inputs of
        ''' StrManip.FnXMLToDS. A query whose data no table holds yet gives an empty DataSet (no tables).
        ''' StrUnqId is the session's unique id.
        ''' </summary>
        Public Function FnRtnXMLForTTSel(ByVal StrUnqId As String, ByVal StrSPName As String) As String()
            Try
                Dim StrName As String = Split(StrSPName, ":")(0)
                Dim dsSel As DataSet
                Select Case StrName
                    Case "FAS_sViewEODLog"
                        ' The EOD log of a branch, run and business date (BrId.ExecTime.BusnsDt): no table holds it yet.
                        dsSel = New DataSet
                    Case Else
                        Throw New ArgumentException("Unknown selector query " & StrName)
                End Select
                Return New String() {dsSel.GetXml(), dsSel.GetXmlSchema()}
            Catch
                Throw
            End Try
        End Function
    End Class
End Namespace
