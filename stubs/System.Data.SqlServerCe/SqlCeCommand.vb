' Stands in for System.Data.SqlServerCe.SqlCeCommand (Microsoft SQL Server Compact): the command
' runs as a System.Data.SQLite command on the connection's SQLite connection.
Imports System.Data.SQLite

Namespace System.Data.SqlServerCe

    Public NotInheritable Class SqlCeCommand
        Inherits DbCommand

        Friend ReadOnly Inner As New SQLiteCommand()
        Private _connection As SqlCeConnection
        Private ReadOnly _parameters As SqlCeParameterCollection

        Public Sub New()
            _parameters = New SqlCeParameterCollection(Inner.Parameters)
        End Sub

        Public Sub New(commandText As String)
            Me.New()
            Me.CommandText = commandText
        End Sub

        Public Sub New(commandText As String, connection As SqlCeConnection)
            Me.New(commandText)
            Me.Connection = connection
        End Sub

        Public Overrides Property CommandText As String
            Get
                Return Inner.CommandText
            End Get
            Set(value As String)
                Inner.CommandText = value
            End Set
        End Property

        Public Overrides Property CommandTimeout As Integer
            Get
                Return Inner.CommandTimeout
            End Get
            Set(value As Integer)
                Inner.CommandTimeout = value
            End Set
        End Property

        Public Overrides Property CommandType As CommandType
            Get
                Return Inner.CommandType
            End Get
            Set(value As CommandType)
                Inner.CommandType = value
            End Set
        End Property

        Public Overrides Property UpdatedRowSource As UpdateRowSource
            Get
                Return Inner.UpdatedRowSource
            End Get
            Set(value As UpdateRowSource)
                Inner.UpdatedRowSource = value
            End Set
        End Property

        Public Overrides Property DesignTimeVisible As Boolean
            Get
                Return Inner.DesignTimeVisible
            End Get
            Set(value As Boolean)
                Inner.DesignTimeVisible = value
            End Set
        End Property

        Public Shadows Property Connection As SqlCeConnection
            Get
                Return _connection
            End Get
            Set(value As SqlCeConnection)
                _connection = value
                Inner.Connection = If(value Is Nothing, Nothing, value.Inner)
            End Set
        End Property

        Protected Overrides Property DbConnection As DbConnection
            Get
                Return _connection
            End Get
            Set(value As DbConnection)
                Connection = DirectCast(value, SqlCeConnection)
            End Set
        End Property

        Public Shadows ReadOnly Property Parameters As SqlCeParameterCollection
            Get
                Return _parameters
            End Get
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                Return _parameters
            End Get
        End Property

        Protected Overrides Property DbTransaction As DbTransaction
            Get
                Return Inner.Transaction
            End Get
            Set(value As DbTransaction)
                Inner.Transaction = DirectCast(value, SQLiteTransaction)
            End Set
        End Property

        Public Overrides Sub Cancel()
            Inner.Cancel()
        End Sub

        Public Overrides Sub Prepare()
            Inner.Prepare()
        End Sub

        Public Overrides Function ExecuteNonQuery() As Integer
            Return Inner.ExecuteNonQuery()
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Return Inner.ExecuteScalar()
        End Function

        Protected Overrides Function ExecuteDbDataReader(behavior As CommandBehavior) As DbDataReader
            Return Inner.ExecuteReader(behavior)
        End Function

        Protected Overrides Function CreateDbParameter() As DbParameter
            Return New SqlCeParameter()
        End Function

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then Inner.Dispose()
            MyBase.Dispose(disposing)
        End Sub

    End Class

End Namespace
