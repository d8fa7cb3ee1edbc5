'Stand-in for the Jet OLE DB provider, which Mono lacks ("OleDb is not implemented"): only the members that
'DSetTableAdapters calls, reading tc.dll as an SQLite database through Mono.Data.Sqlite. Compiled in off Windows only.
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Implements IDisposable

        Friend ReadOnly Connection As SqliteConnection

        'Opens the Data Source that the Jet connection string names, its backslashes as this platform's separator; a missing file is not created.
        Public Sub New(ByVal connectionString As String)
            Dim Jet As New DbConnectionStringBuilder With {.ConnectionString = connectionString}
            Dim Sqlite As New SqliteConnectionStringBuilder With {.FailIfMissing = True,
                .DataSource = CStr(Jet("Data Source")).Replace("\"c, IO.Path.DirectorySeparatorChar)}
            Connection = New SqliteConnection(Sqlite.ConnectionString)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Connection.Dispose()
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Private ReadOnly Adapter As SqliteDataAdapter

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnection As OleDbConnection)
            Adapter = New SqliteDataAdapter(selectCommandText, selectConnection.Connection)
        End Sub

        Public Function Fill(ByVal dataTable As DataTable) As Integer
            Return Adapter.Fill(dataTable)
        End Function
    End Class
End Namespace
