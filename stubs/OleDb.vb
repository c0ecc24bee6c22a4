' Stand-in for System.Data.OleDb and its Jet provider: Mono's OleDb is not implemented and Jet runs
' on Windows only. These are the OleDb types and members the program calls; they hand the work on
' to SQLite through Mono.Data.Sqlite, so the *.mdb file the user opens is an SQLite database.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb
    Public Class OleDbConnection
        Friend ReadOnly Sqlite As New SqliteConnection()

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        ''' <summary>
        ''' Only the Data Source of the OLE DB string is kept: it names the SQLite file.
        ''' </summary>
        Public WriteOnly Property ConnectionString As String
            Set(ByVal value As String)
                Dim parts As New Common.DbConnectionStringBuilder()
                Dim source As Object = Nothing
                parts.ConnectionString = value
                parts.TryGetValue("Data Source", source)
                Sqlite.ConnectionString = "Data Source=" & source
            End Set
        End Property

        Public ReadOnly Property State As ConnectionState
            Get
                Return Sqlite.State
            End Get
        End Property

        Public Sub Open()
            Sqlite.Open()
        End Sub

        Public Sub Close()
            Sqlite.Close()
        End Sub

        Public Sub Dispose()
            Sqlite.Dispose()
        End Sub
    End Class

    Public Class OleDbCommand
        Friend ReadOnly Sqlite As New SqliteCommand()

        Public Sub New()
        End Sub

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
            CommandText = cmdText
            Me.Connection = connection
        End Sub

        Public Property CommandText As String
            Get
                Return Sqlite.CommandText
            End Get
            Set(ByVal value As String)
                Sqlite.CommandText = value
            End Set
        End Property

        Public WriteOnly Property Connection As OleDbConnection
            Set(ByVal value As OleDbConnection)
                Sqlite.Connection = value.Sqlite
            End Set
        End Property

        Public ReadOnly Property Parameters As New OleDbParameterCollection(Me)

        Public Function ExecuteNonQuery() As Integer
            Return Sqlite.ExecuteNonQuery()
        End Function
    End Class

    ''' <summary>
    ''' OLE DB parameters are positional: each value fills the next ? of the command, whatever name
    ''' it is given.
    ''' </summary>
    Public Class OleDbParameterCollection
        Private ReadOnly owner As OleDbCommand

        Friend Sub New(ByVal command As OleDbCommand)
            owner = command
        End Sub

        Public Sub AddWithValue(ByVal parameterName As String, ByVal value As Object)
            owner.Sqlite.Parameters.Add(New SqliteParameter() With {.Value = value})
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Public Property SelectCommand As OleDbCommand

        Public Function Fill(ByVal dataSet As DataSet) As Integer
            Return New SqliteDataAdapter(SelectCommand.Sqlite).Fill(dataSet)
        End Function
    End Class
End Namespace
