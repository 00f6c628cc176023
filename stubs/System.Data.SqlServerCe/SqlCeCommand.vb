' Stands in for System.Data.SqlServerCe.SqlCeCommand (Microsoft SQL Server Compact): the command
' runs as a System.Data.SQLite command on the connection's SQLite connection. What SQLite lacks is
' done here: TableDirect (a whole table, in the order of IndexName when set), the catalogue views
' INFORMATION_SCHEMA.TABLES, COLUMNS and INDEXES (read from sqlite_master, names compared without
' case as SQL Server Compact does), and SqlCeException for the provider's errors.
Imports System.Collections.Generic
Imports System.Data.SQLite
Imports System.Text.RegularExpressions

Namespace System.Data.SqlServerCe

    Public NotInheritable Class SqlCeCommand
        Inherits DbCommand

        Friend ReadOnly Inner As New SQLiteCommand()
        Private _connection As SqlCeConnection
        Private _commandText As String = String.Empty
        Private _commandType As CommandType = CommandType.Text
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
                Return _commandText
            End Get
            Set(value As String)
                _commandText = value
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
                Return _commandType
            End Get
            Set(value As CommandType)
                _commandType = value
            End Set
        End Property

        ''' <summary>
        ''' The index a TableDirect command reads the table through: the rows come in its order.
        ''' </summary>
        Public Property IndexName As String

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
            Execute(Function()
                        Inner.Prepare()
                        Return True
                    End Function)
        End Sub

        Public Overrides Function ExecuteNonQuery() As Integer
            Return Execute(Function() Inner.ExecuteNonQuery())
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Return Execute(Function() Inner.ExecuteScalar())
        End Function

        Protected Overrides Function ExecuteDbDataReader(behavior As CommandBehavior) As DbDataReader
            Return Execute(Function() New SqlCeDataReader(Inner.ExecuteReader(behavior)))
        End Function

        ''' <summary>
        ''' The SQLite reader reads forward only, which is how the result sets are read.
        ''' </summary>
        Public Function ExecuteResultSet(options As ResultSetOptions) As SqlCeResultSet
            ' The options argument is ignored, so Scrollable still gives a reader that moves only
            ' forward, where SQL Server Compact's scrollable result set can move back and go to
            ' any row.
            Return Execute(Function() New SqlCeResultSet(Inner.ExecuteReader()))
        End Function

        ''' <summary>
        ''' Gives the SQLite command the statement SQL Server Compact would run, then runs it.
        ''' </summary>
        Private Function Execute(Of T)(run As Func(Of T)) As T
            Try
                Inner.CommandText = If(_commandType = CommandType.TableDirect, TableDirectQuery(), CatalogQuery(_commandText))
                Return run()
            Catch ex As SQLiteException
                Throw New SqlCeException(ex)
            End Try
        End Function

        Private Function TableDirectQuery() As String
            Dim query As String = String.Format("SELECT * FROM [{0}]", _commandText)
            If String.IsNullOrEmpty(IndexName) Then Return query

            Dim columns As New List(Of String)
            Using indexInfo As New SQLiteCommand("SELECT name FROM pragma_index_info(@index) ORDER BY seqno", Inner.Connection)
                indexInfo.Parameters.AddWithValue("@index", IndexName)
                Using reader As SQLiteDataReader = indexInfo.ExecuteReader()
                    While reader.Read()
                        columns.Add("[" & reader.GetString(0) & "]")
                    End While
                End Using
            End Using

            ' The index's columns are always ordered ascending, whatever direction the index
            ' declares for them, where SQL Server Compact reads the rows in the index's own order,
            ' descending columns included.
            Return query & " ORDER BY " & String.Join(", ", columns)
        End Function

        Private Shared Function CatalogQuery(commandText As String) As String
            Return Regex.Replace(commandText, "INFORMATION_SCHEMA\.(TABLES|COLUMNS|INDEXES)\b",
                                 Function(view) CatalogViews(view.Groups(1).Value.ToUpperInvariant()), RegexOptions.IgnoreCase)
        End Function

        ''' <summary>
        ''' Each view offers only the name columns listed here, while SQL Server Compact's views
        ''' also carry columns such as TABLE_TYPE and DATA_TYPE; a query that selects one of those
        ''' fails in SQLite with no such column.
        ''' </summary>
        Private Shared ReadOnly CatalogViews As New Dictionary(Of String, String) From {
            {"TABLES", "(SELECT name COLLATE NOCASE AS TABLE_NAME FROM sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite!_%' ESCAPE '!')"},
            {"COLUMNS", "(SELECT m.name COLLATE NOCASE AS TABLE_NAME, c.name COLLATE NOCASE AS COLUMN_NAME FROM sqlite_master m, pragma_table_info(m.name) c WHERE m.type = 'table')"},
            {"INDEXES", "(SELECT tbl_name COLLATE NOCASE AS TABLE_NAME, name COLLATE NOCASE AS INDEX_NAME FROM sqlite_master WHERE type = 'index')"}}

        Protected Overrides Function CreateDbParameter() As DbParameter
            Return New SqlCeParameter()
        End Function

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then Inner.Dispose()
            MyBase.Dispose(disposing)
        End Sub

    End Class

End Namespace
