' Stand-in for the Jet OLE DB provider: a reader over a result that was read in full.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbDataReader
        Private ReadOnly names As New List(Of String)
        Private ReadOnly types As New List(Of Type)
        Friend ReadOnly Rows As New List(Of Object())
        Private current As Integer = -1

        Friend Sub New(reader As SqliteDataReader)
            For i As Integer = 0 To reader.FieldCount - 1
                names.Add(reader.GetName(i))
                types.Add(reader.GetFieldType(i))
            Next
            While reader.Read()
                Dim row(reader.FieldCount - 1) As Object
                reader.GetValues(row)
                Rows.Add(row)
            End While
        End Sub

        Public Function Read() As Boolean
            current += 1
            Return current < Rows.Count
        End Function

        Public ReadOnly Property HasRows As Boolean
            Get
                Return Rows.Count > 0
            End Get
        End Property

        Public ReadOnly Property FieldCount As Integer
            Get
                Return names.Count
            End Get
        End Property

        Public Function GetName(i As Integer) As String
            Return names(i)
        End Function

        Public Function GetFieldType(i As Integer) As Type
            Return types(i)
        End Function

        Default Public ReadOnly Property Item(i As Integer) As Object
            Get
                Return Rows(current)(i)
            End Get
        End Property

        Default Public ReadOnly Property Item(name As String) As Object
            Get
                Return Rows(current)(names.FindIndex(Function(n) String.Equals(n, name, StringComparison.OrdinalIgnoreCase)))
            End Get
        End Property

        ''' <summary>
        ''' Close does nothing in this stub, unlike OleDbDataReader, which closes the reader; all
        ''' rows were already read when it was made.
        ''' </summary>
        Public Sub Close()
        End Sub
    End Class

End Namespace
