' Stand-in for the Jet OLE DB provider (System.Data.OleDb), which Mono does not implement: the
' members that modmdb calls, handing the SQL unchanged to SQLite (Mono.Data.Sqlite). The report
' database is then a SQLite file at the connection string's Data Source (schema in stubs/I9500.sql).
' The project builds this file only when it is not built on Windows.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Implements IDisposable
        Friend ReadOnly Connection As SqliteConnection

        ''' <summary>Takes the Data Source out of an OLE DB connection string.</summary>
        Public Sub New(ByVal ConnectionString As String)
            Dim builder As New Common.DbConnectionStringBuilder() With {.ConnectionString = ConnectionString}
            Connection = New SqliteConnection("Data Source=" & builder("Data Source").ToString)
        End Sub

        Public Sub Open()
            Connection.Open()
        End Sub

        Public Sub Close()
            Connection.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Connection.Dispose()
        End Sub
    End Class

    Public Class OleDbCommand
        Friend ReadOnly Command As SqliteCommand

        Public Sub New(ByVal CommandText As String, ByVal Connection As OleDbConnection)
            Command = New SqliteCommand(CommandText, Connection.Connection)
        End Sub

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(Command.ExecuteReader())
        End Function
    End Class

    Public Class OleDbDataReader
        Private ReadOnly Reader As SqliteDataReader

        Friend Sub New(ByVal SqliteReader As SqliteDataReader)
            Reader = SqliteReader
        End Sub

        Public Function Read() As Boolean
            Return Reader.Read()
        End Function

        Default Public ReadOnly Property Item(ByVal Ordinal As Integer) As Object
            Get
                Return Reader(Ordinal)
            End Get
        End Property

        Public Sub Close()
            Reader.Close()
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Private ReadOnly Adapter As SqliteDataAdapter

        Public Sub New(ByVal SelectCommand As OleDbCommand)
            Adapter = New SqliteDataAdapter(SelectCommand.Command)
        End Sub

        Public Function Fill(ByVal DataSet As DataSet, ByVal SrcTable As String) As Integer
            Return Adapter.Fill(DataSet, SrcTable)
        End Function
    End Class

End Namespace
