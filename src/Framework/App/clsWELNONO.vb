Imports TTDataAccess.FRW.TTDataAccess

Namespace WELNONO.DAL_WELNONO
    ''' <summary>The data of the screens' selector (TTSelector) pop-ups.</summary>
    Public Class clsWELNONO

        ''' <summary>Prepares the selector queries: nothing to prepare, each query opens its own connection (DAComCon).</summary>
        Public Function FuncInitComp()
        End Function

        ''' <summary>
        ''' The rows of selector query StrSPName ("NAME:PARAM1.PARAM2...") as {DataSet XML, its XSD}, the two inputs of
        ''' StrManip.FnXMLToDS.
        ''' StrUnqId is the session's unique id.
        ''' </summary>
        Public Function FnRtnXMLForTTSel(ByVal StrUnqId As String, ByVal StrSPName As String) As String()
            Try
                Dim StrName As String = Split(StrSPName, ":")(0)
                Dim dsSel As DataSet
                Select Case StrName
                    Case "FAS_sViewEODLog"
                        ' The EOD log (FAS_tEODLog) of a branch, frequency and business date (BrId.ExecTime.BusnsDt;
                        ' the date as dd/MM/yyyy or dd-MM-yyyy).
                        Dim StrParams() As String = Split(Mid(StrSPName, Len(StrName) + 2) & "..", ".")
                        dsSel = New DAComCon().FnGetDataSet("SELECT BrId, ExecTime, BusnsDt, Status, ExecBy, ExecDt FROM FAS_tEODLog " & _
                            "WHERE BrId = @p0 AND ExecTime = @p1 AND BusnsDt = @p2 ORDER BY ExecDt", Trim(StrParams(0)), Trim(StrParams(1)), Replace(Trim(StrParams(2)), "-", "/"))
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
