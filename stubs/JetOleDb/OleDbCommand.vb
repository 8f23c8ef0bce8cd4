' Stand-in for the Jet OLE DB provider: runs the given Jet SQL on SQLite. The SQL is adapted
' where the two dialects differ; parameters are bound by position, as Jet binds "?".
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbCommand
        Private ReadOnly sql As String
        Private ReadOnly connection As OleDbConnection
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        ' Outside string literals: "delete * from" loses its "*", True/yes and False/no become 1 and 0,
        ' and the column Group, a keyword in SQLite, is quoted.
        Private Shared ReadOnly jetWords As New Regex("('[^']*')|\bdelete\s+\*|\b(true|yes)\b|\b(false|no)\b|\bgroup\b(?!\s+by\b)", RegexOptions.IgnoreCase)

        Public Sub New(Optional cmdText As String = "", Optional connection As OleDbConnection = Nothing)
            sql = jetWords.Replace(cmdText, AddressOf ToSqlite)
            Me.connection = connection
        End Sub

        Private Shared Function ToSqlite(m As Match) As String
            If m.Groups(1).Success Then Return m.Value
            If m.Groups(2).Success Then Return "1"
            If m.Groups(3).Success Then Return "0"
            If m.Value.ToLower().StartsWith("delete") Then Return "delete"
            Return """" & m.Value & """"
        End Function

        Private Function Prepare() As SqliteCommand
            Dim cmd As New SqliteCommand(sql, connection.Sqlite)
            For Each value As Object In Parameters.Values
                cmd.Parameters.Add(New SqliteParameter() With {.Value = value})
            Next
            Return cmd
        End Function

        Public Function ExecuteNonQuery() As Integer
            Using cmd As SqliteCommand = Prepare()
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        ' The whole result is read at once, so no cursor stays open on the file.
        Public Function ExecuteReader() As OleDbDataReader
            Using cmd As SqliteCommand = Prepare(), reader As SqliteDataReader = cmd.ExecuteReader()
                Return New OleDbDataReader(reader)
            End Using
        End Function
    End Class

    Public Class OleDbParameterCollection
        Friend ReadOnly Values As New List(Of Object)

        ' Jet binds by position: the name is not used.
        Public Sub AddWithValue(parameterName As String, value As Object)
            Values.Add(value)
        End Sub
    End Class

End Namespace
