' Stand-in for the Jet OLE DB provider (Microsoft.Jet.OLEDB.4.0), which does not exist here.
' The database named by "Data Source" is an SQLite file opened through Mono.Data.Sqlite; when
' the file is missing it is created from the script of the same name with the extension .sql.
Imports System.IO
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Private ReadOnly dataFile As String
        Friend Sqlite As SqliteConnection

        Public Sub New(connectionString As String)
            For Each part As String In connectionString.Split(";"c)
                Dim pair() As String = part.Split(New Char() {"="c}, 2)
                If pair.Length = 2 AndAlso pair(0).Trim().ToLower() = "data source" Then
                    dataFile = pair(1).Trim().Replace("\", "/")
                End If
            Next
        End Sub

        Public Sub Open()
            Dim isNew As Boolean = Not File.Exists(dataFile)
            Sqlite = New SqliteConnection("Data Source=" & dataFile)
            Sqlite.Open()
            If isNew Then
                Dim script As String = Path.ChangeExtension(dataFile, ".sql")
                If Not File.Exists(script) Then
                    script = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Path.GetFileName(script))
                End If
                Using cmd As New SqliteCommand(File.ReadAllText(script), Sqlite)
                    cmd.ExecuteNonQuery()
                End Using
            End If
        End Sub

        Public Sub Close()
            If Sqlite IsNot Nothing Then Sqlite.Close()
        End Sub

        ' Returns one row per user table, with its name in the column TABLE_NAME.
        Public Function GetOleDbSchemaTable(schema As Guid, restrictions As Object()) As DataTable
            Dim tables As New DataTable()
            tables.Columns.Add("TABLE_NAME", GetType(String))
            For Each row As Object() In New OleDbCommand("select name from sqlite_master where type = 'table'", Me).ExecuteReader().Rows
                tables.Rows.Add(row)
            Next
            Return tables
        End Function
    End Class

End Namespace
