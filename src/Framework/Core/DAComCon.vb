Imports Mono.Data.Sqlite
Imports System.Configuration
Imports System.IO
Imports System.Web.Hosting

Namespace TTDataAccess.FRW.TTDataAccess
    ''' <summary>
    ''' The data access of the framework: one SQLite file under the site (app setting FASDatabase). When the file is
    ''' absent it is created from the schema and seed files shipped beside it (FAS.schema.sql, FAS.seed.sql).
    ''' Values go in as parameters @p0, @p1, ... in the order given.
    ''' </summary>
    Public Class DAComCon
        ''' <summary>
        ''' Serialises the check for the database file and its creation across requests.
        ''' </summary>
        Private Shared ReadOnly InitLock As New Object
        ''' <summary>
        ''' The resolved path is worked out on the first call and then reused for the life of the
        ''' application domain.
        ''' </summary>
        Private Shared StrDbPath As String

        Public Shared Function FnDbPath() As String
            If StrDbPath Is Nothing Then
                Dim StrSetting As String = ConfigurationManager.AppSettings("FASDatabase")
                ' A missing key gives Nothing, which VB compares equal to "", so both cases fall
                ' back to the default.
                If StrSetting = "" Then StrSetting = "~/App_Data/FAS.db"
                ' Paths starting with ~ are mapped under the site, and any other path is used as
                ' given.
                StrDbPath = If(StrSetting.StartsWith("~"), HostingEnvironment.MapPath(StrSetting), StrSetting)
            End If
            Return StrDbPath
        End Function

        Public Function FnGetConnection() As SqliteConnection
            Dim StrPath As String = FnDbPath()
            SyncLock InitLock
                ' The check runs inside the lock, so two first requests cannot both build the
                ' file.
                If Not File.Exists(StrPath) Then FnCreateDb(StrPath)
            End SyncLock
            Dim objCon As New SqliteConnection("Data Source=" & StrPath & ";Version=3;")
            objCon.Open()
            ' A locked database makes commands wait up to 5000 milliseconds instead of failing at
            ' once.
            Using objCmd As New SqliteCommand("PRAGMA busy_timeout=5000", objCon)
                objCmd.ExecuteNonQuery()
            End Using
            ' The caller owns the open connection and must dispose it. The methods below do this
            ' with Using.
            Return objCon
        End Function

        Private Shared Sub FnCreateDb(ByVal StrPath As String)
            Dim StrDir As String = Path.GetDirectoryName(StrPath)
            ' The file is built under a .new name and moved into place only after both scripts
            ' have run. A failed build leaves nothing at StrPath, so the next call tries again,
            ' and the stale .new is deleted first.
            Dim StrTmp As String = StrPath & ".new"
            If File.Exists(StrTmp) Then File.Delete(StrTmp)
            Using objCon As New SqliteConnection("Data Source=" & StrTmp & ";Version=3;")
                objCon.Open()
                ' The schema must run before the seed, whose rows need its tables. Both scripts
                ' are read from the database file's own folder.
                For Each StrFile As String In New String() {"FAS.schema.sql", "FAS.seed.sql"}
                    Using objCmd As New SqliteCommand(File.ReadAllText(Path.Combine(StrDir, StrFile)), objCon)
                        objCmd.ExecuteNonQuery()
                    End Using
                Next
            End Using
            File.Move(StrTmp, StrPath)
        End Sub

        Private Shared Function FnCommand(ByVal objCon As SqliteConnection, ByVal StrSql As String, ByVal Params() As Object) As SqliteCommand
            Dim objCmd As New SqliteCommand(StrSql, objCon)
            ' Parameters are named by position. With {"A", Nothing}, @p0 is A and @p1 is SQL NULL
            ' through DBNull.
            For i As Integer = 0 To Params.Length - 1
                objCmd.Parameters.AddWithValue("@p" & i, If(Params(i) Is Nothing, DBNull.Value, Params(i)))
            Next
            Return objCmd
        End Function

        ''' <summary>Runs a query and returns its rows as table "Table" of a new DataSet.</summary>
        Public Function FnGetDataSet(ByVal StrSql As String, ByVal ParamArray Params() As Object) As DataSet
            Dim ds As New DataSet
            Using objCon = FnGetConnection(), objCmd = FnCommand(objCon, StrSql, Params)
                Using objDA As New SqliteDataAdapter(objCmd)
                    objDA.Fill(ds, "Table")
                End Using
            End Using
            Return ds
        End Function

        Public Function FnExecNonQuery(ByVal StrSql As String, ByVal ParamArray Params() As Object) As Integer
            Using objCon = FnGetConnection(), objCmd = FnCommand(objCon, StrSql, Params)
                Return objCmd.ExecuteNonQuery()
            End Using
        End Function

        Public Function FnExecScalar(ByVal StrSql As String, ByVal ParamArray Params() As Object) As Object
            Using objCon = FnGetConnection(), objCmd = FnCommand(objCon, StrSql, Params)
                Return objCmd.ExecuteScalar()
            End Using
        End Function

        ''' <summary>Runs the given statements (each SQL with its parameters) in one transaction.</summary>
        Public Sub FnExecInTxn(ByVal Stmts As List(Of KeyValuePair(Of String, Object())))
            Using objCon = FnGetConnection()
                Using objTxn = objCon.BeginTransaction()
                    ' Each Value is used as the parameter array, whose Length FnCommand reads, so
                    ' a statement without parameters needs an empty array.
                    For Each kv In Stmts
                        Using objCmd = FnCommand(objCon, kv.Key, kv.Value)
                            objCmd.Transaction = objTxn
                            objCmd.ExecuteNonQuery()
                        End Using
                    Next
                    ' If any statement throws, Commit is skipped and disposing the transaction
                    ' rolls all of them back.
                    objTxn.Commit()
                End Using
            End Using
        End Sub
    End Class
End Namespace
