' Stand-in for System.Data.OleDb, whose Mono build throws "not implemented". It is compiled into
' Servicios on a non-Windows build and keeps the Access database as a SQLite file, through
' Mono.Data.Sqlite. The connection string is read the way the form writes it: the Data Source value
' (or a bare file path) names the file, `\` is taken as the local separator, Provider is ignored.
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Inherits DbConnection

        Private _connectionString As String = ""
        Private _inner As New SqliteConnection()

        Public Sub New(connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Overrides Property ConnectionString As String
            Get
                Return _connectionString
            End Get
            Set(value As String)
                _connectionString = value
                ' Only Data Source reaches SQLite; other keywords, which the real OleDbConnection
                ' passes to its provider, are dropped.
                _inner.ConnectionString = "Data Source=" & DataSource
            End Set
        End Property

        Public Overrides ReadOnly Property DataSource As String
            Get
                Dim ruta As String = _connectionString
                If ruta.Contains("=") Then
                    ruta = ""
                    For Each parte As String In _connectionString.Split(";"c)
                        Dim par() As String = parte.Split(New Char() {"="c}, 2)
                        If par.Length = 2 AndAlso par(0).Trim().Equals("Data Source", StringComparison.OrdinalIgnoreCase) Then ruta = par(1)
                    Next
                End If
                Return ruta.Trim().Replace("\"c, IO.Path.DirectorySeparatorChar)
            End Get
        End Property

        Public Overrides ReadOnly Property Database As String
            Get
                Return IO.Path.GetFileNameWithoutExtension(DataSource)
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion As String
            Get
                Return _inner.ServerVersion
            End Get
        End Property

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                Return _inner.State
            End Get
        End Property

        Public Overrides Sub Open()
            _inner.Open()
        End Sub

        Public Overrides Sub Close()
            _inner.Close()
        End Sub

        Public Overrides Sub ChangeDatabase(databaseName As String)
            _inner.ChangeDatabase(databaseName)
        End Sub

        Protected Overrides Function BeginDbTransaction(isolationLevel As IsolationLevel) As DbTransaction
            Return _inner.BeginTransaction(isolationLevel)
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            ' Gives a SqliteCommand, where System.Data.OleDb gives an OleDbCommand, so a cast to
            ' OleDbCommand fails here.
            Return _inner.CreateCommand()
        End Function

        Friend ReadOnly Property Inner As SqliteConnection
            Get
                Return _inner
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Unlike the real adapter, not a DbDataAdapter: it has only this constructor and Fill.
    ''' </summary>
    Public Class OleDbDataAdapter
        Private ReadOnly _adapter As SqliteDataAdapter

        Public Sub New(selectCommandText As String, selectConnection As OleDbConnection)
            _adapter = New SqliteDataAdapter(selectCommandText, selectConnection.Inner)
        End Sub

        Public Function Fill(dataSet As DataSet, srcTable As String) As Integer
            Return _adapter.Fill(dataSet, srcTable)
        End Function
    End Class

End Namespace
