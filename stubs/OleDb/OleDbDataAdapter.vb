' Stand-in for System.Data.OleDb.OleDbDataAdapter with the Jet provider, which Mono does not
' implement. It opens the file named by the connection string's Data Source in the folder that
' OLEDB_DATA_DIR names, as an SQLite database, and runs the SQL there unchanged.
Namespace OleDb

    Public Class OleDbDataAdapter
        Inherits Common.DbDataAdapter

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnectionString As String)
            Dim Builder As New Common.DbConnectionStringBuilder
            Builder.ConnectionString = selectConnectionString
            Dim DataSource As String = CStr(Builder("Data Source"))
            Dim FileName As String = DataSource.Substring(DataSource.LastIndexOfAny({"\"c, "/"c}) + 1)
            Dim FilePath As String = IO.Path.Combine(Environment.GetEnvironmentVariable("OLEDB_DATA_DIR"), FileName)

            Dim Connection As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & FilePath & ";FailIfMissing=True")
            CType(Me, IDbDataAdapter).SelectCommand = New Mono.Data.Sqlite.SqliteCommand(selectCommandText, Connection)
        End Sub
    End Class
End Namespace
