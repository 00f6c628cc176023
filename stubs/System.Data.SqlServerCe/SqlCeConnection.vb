' Stands in for System.Data.SqlServerCe.SqlCeConnection (Microsoft SQL Server Compact): the
' connection string is handed to a System.Data.SQLite connection, which does the work.
Imports System.Data.SQLite

Namespace System.Data.SqlServerCe

    Public NotInheritable Class SqlCeConnection
        Inherits DbConnection

        Friend ReadOnly Inner As SQLiteConnection

        Public Sub New()
            Inner = New SQLiteConnection()
        End Sub

        Public Sub New(connectionString As String)
            Inner = New SQLiteConnection(connectionString)
        End Sub

        Public Overrides Property ConnectionString As String
            Get
                Return Inner.ConnectionString
            End Get
            Set(value As String)
                Inner.ConnectionString = value
            End Set
        End Property

        Public Overrides ReadOnly Property Database As String
            Get
                Return Inner.Database
            End Get
        End Property

        Public Overrides ReadOnly Property DataSource As String
            Get
                Return Inner.DataSource
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion As String
            Get
                Return Inner.ServerVersion
            End Get
        End Property

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                Return Inner.State
            End Get
        End Property

        Public Overrides Sub ChangeDatabase(databaseName As String)
            Inner.ChangeDatabase(databaseName)
        End Sub

        Public Overrides Sub Open()
            Try
                Inner.Open()
            Catch ex As SQLiteException
                Throw New SqlCeException(ex)
            End Try
        End Sub

        Public Overrides Sub Close()
            Inner.Close()
        End Sub

        Protected Overrides Function BeginDbTransaction(isolationLevel As IsolationLevel) As DbTransaction
            ' Hands back the SQLite transaction itself rather than a SqlCeTransaction as SQL
            ' Server Compact does; the DbTransaction property of SqlCeCommand casts it back to
            ' SQLiteTransaction.
            Return Inner.BeginTransaction(isolationLevel)
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return New SqlCeCommand(String.Empty, Me)
        End Function

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then Inner.Dispose()
            MyBase.Dispose(disposing)
        End Sub

    End Class

End Namespace
