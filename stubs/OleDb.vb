' Stand-in for System.Data.OleDb, which Mono leaves unimplemented: the page's SQL goes as it is to
' SQLite through Mono.Data.Sqlite. It stands at the global level so that the page's OleDb.* binds here.
Imports Mono.Data.Sqlite

Namespace OleDb

    Public Class OleDbConnection
        Friend ReadOnly Connection As SqliteConnection

        ' "Provider=...;" names the OLE DB provider; the rest is SQLite's connection string.
        Public Sub New(connectionString As String)
            Connection = New SqliteConnection(connectionString.Substring(connectionString.IndexOf(";") + 1))
        End Sub

        Public Sub Open()
            Connection.Open()
        End Sub

        Public Sub Dispose()
            Connection.Dispose()
        End Sub
    End Class

    Public Class OleDbCommand
        Private ReadOnly Command As SqliteCommand
        Public ReadOnly Parameters As OleDbParameterCollection

        Public Sub New(sql As String, connection As OleDbConnection)
            Command = New SqliteCommand(sql, connection.Connection)
            Parameters = New OleDbParameterCollection(Command)
        End Sub

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(Command.ExecuteReader())
        End Function

        Public Function ExecuteNonQuery() As Integer
            Return Command.ExecuteNonQuery()
        End Function

        Public Sub Dispose()
            Command.Dispose()
        End Sub
    End Class

    Public Class OleDbParameterCollection
        Private ReadOnly Command As SqliteCommand

        Friend Sub New(command As SqliteCommand)
            Me.Command = command
        End Sub

        ' OLE DB binds ? placeholders by position; the name is only a label.
        Public Sub AddWithValue(name As String, value As Object)
            Command.Parameters.Add(New SqliteParameter With {.Value = value})
        End Sub
    End Class

    Public Class OleDbDataReader
        Private ReadOnly Reader As SqliteDataReader

        Friend Sub New(reader As SqliteDataReader)
            Me.Reader = reader
        End Sub

        Public ReadOnly Property HasRows As Boolean
            Get
                Return Reader.HasRows
            End Get
        End Property

        Default Public ReadOnly Property Item(name As String) As Object
            Get
                Return Reader(name)
            End Get
        End Property

        Public Function Read() As Boolean
            Return Reader.Read()
        End Function

        Public Sub Dispose()
            Reader.Dispose()
        End Sub
    End Class

End Namespace
