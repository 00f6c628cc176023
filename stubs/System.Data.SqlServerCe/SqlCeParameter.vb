' Stands in for System.Data.SqlServerCe.SqlCeParameter (Microsoft SQL Server Compact): each
' parameter carries a System.Data.SQLite parameter that the SQLite command is given.
Imports System.Data.SQLite

Namespace System.Data.SqlServerCe

    Public NotInheritable Class SqlCeParameter
        Inherits DbParameter

        Friend ReadOnly Inner As New SQLiteParameter()

        Public Sub New()
        End Sub

        Public Sub New(parameterName As String, value As Object)
            Me.ParameterName = parameterName
            Me.Value = value
        End Sub

        ''' <summary>
        ''' The SqlDbType only picks a DbType through ToDbType and is not kept, whereas SQL Server
        ''' Compact's parameter also has a SqlDbType property, which this stub lacks.
        ''' </summary>
        Public Sub New(parameterName As String, dbType As SqlDbType)
            Me.ParameterName = parameterName
            Me.DbType = ToDbType(dbType)
        End Sub

        ''' <summary>
        ''' The DbType that the SQLite parameter is given for a SQL Server type.
        ''' </summary>
        Private Shared Function ToDbType(type As SqlDbType) As DbType
            Select Case type
                Case SqlDbType.UniqueIdentifier : Return DbType.Guid
                Case SqlDbType.BigInt : Return DbType.Int64
                Case SqlDbType.Int : Return DbType.Int32
                Case SqlDbType.SmallInt : Return DbType.Int16
                Case SqlDbType.TinyInt : Return DbType.Byte
                Case SqlDbType.Bit : Return DbType.Boolean
                Case SqlDbType.Decimal : Return DbType.Decimal
                Case SqlDbType.DateTime : Return DbType.DateTime
                Case SqlDbType.Image : Return DbType.Binary
                ' Every other SqlDbType, Float, Real, Money and VarBinary among them, gives String
                ' here, where SQL Server Compact keeps a matching type such as Double or Binary.
                Case Else : Return DbType.String
            End Select
        End Function

        Public Overrides Property DbType As DbType
            Get
                Return Inner.DbType
            End Get
            Set(value As DbType)
                Inner.DbType = value
            End Set
        End Property

        Public Overrides Property Direction As ParameterDirection
            Get
                Return Inner.Direction
            End Get
            Set(value As ParameterDirection)
                Inner.Direction = value
            End Set
        End Property

        Public Overrides Property IsNullable As Boolean
            Get
                Return Inner.IsNullable
            End Get
            Set(value As Boolean)
                Inner.IsNullable = value
            End Set
        End Property

        Public Overrides Property ParameterName As String
            Get
                Return Inner.ParameterName
            End Get
            Set(value As String)
                Inner.ParameterName = value
            End Set
        End Property

        Public Overrides Property Size As Integer
            Get
                Return Inner.Size
            End Get
            Set(value As Integer)
                Inner.Size = value
            End Set
        End Property

        Public Overrides Property SourceColumn As String
            Get
                Return Inner.SourceColumn
            End Get
            Set(value As String)
                Inner.SourceColumn = value
            End Set
        End Property

        Public Overrides Property SourceColumnNullMapping As Boolean
            Get
                Return Inner.SourceColumnNullMapping
            End Get
            Set(value As Boolean)
                Inner.SourceColumnNullMapping = value
            End Set
        End Property

        Public Overrides Property SourceVersion As DataRowVersion
            Get
                Return Inner.SourceVersion
            End Get
            Set(value As DataRowVersion)
                Inner.SourceVersion = value
            End Set
        End Property

        Public Overrides Property Value As Object
            Get
                Return Inner.Value
            End Get
            Set(value As Object)
                ' SQL Server Compact keeps no time zone: a date is stored as the clock time it shows.
                If TypeOf value Is Date Then value = Date.SpecifyKind(CDate(value), DateTimeKind.Unspecified)
                Inner.Value = value
            End Set
        End Property

        Public Overrides Sub ResetDbType()
            Inner.ResetDbType()
        End Sub

    End Class

End Namespace
