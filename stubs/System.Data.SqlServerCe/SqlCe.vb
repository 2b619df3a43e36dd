' Stand-in for SQL Server Compact (System.Data.SqlServerCe), which no registry serves: it hands
' on to SQLite through Microsoft.Data.Sqlite, with only the members that TXTAccess calls.
Imports System.Data.Common
Imports System.IO
Imports Microsoft.Data.Sqlite

Public Class SqlCeConnection
    Inherits SqliteConnection

    Public Sub New(ByVal connectionString As String)
        MyBase.New(ToSqlite(connectionString))
    End Sub

    ' Only the file is passed on: this SQLite build has no encryption, so Password is left out.
    ' The file is opened read-write and not created, so a missing database fails to open.
    Private Shared Function ToSqlite(ByVal connectionString As String) As String
        Dim ce As New DbConnectionStringBuilder With {.ConnectionString = connectionString}
        Dim file As String = CStr(ce("Data Source"))
        If file.StartsWith("|DataDirectory|", StringComparison.OrdinalIgnoreCase) Then
            Dim folder As String = If(TryCast(AppDomain.CurrentDomain.GetData("DataDirectory"), String), AppContext.BaseDirectory)
            file = Path.Combine(folder, file.Substring("|DataDirectory|".Length).TrimStart("\"c, "/"c))
        End If
        Dim sqlite As New SqliteConnectionStringBuilder With {
            .DataSource = file.Replace("\"c, Path.DirectorySeparatorChar),
            .Mode = SqliteOpenMode.ReadWrite}
        Return sqlite.ToString()
    End Function
End Class

Public Class SqlCeCommand
    Inherits SqliteCommand

    Public Sub New(ByVal commandText As String, ByVal connection As SqlCeConnection)
        MyBase.New(commandText, connection)
    End Sub
End Class

Public Class SqlCeDataAdapter
    Inherits DbDataAdapter

    Public Sub New(ByVal selectCommandText As String, ByVal selectConnection As SqlCeConnection)
        SelectCommand = New SqlCeCommand(selectCommandText, selectConnection)
    End Sub
End Class
