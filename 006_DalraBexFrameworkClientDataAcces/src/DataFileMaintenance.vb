Imports System.Data.Common
Imports System.Data.SQLite
Imports System.Data.SqlServerCe
Imports System.IO

''' <summary>
''' Creates, opens, inspects and upgrades the local data files: the company data file, the login
''' file and the sync log. SQLite files are made from the schema scripts shipped in this assembly;
''' SQL Server Compact files, the earlier engine, are only opened and read so they can be migrated.
''' The SQLite paths come from the connection strings the Connection module keeps, the SQL Server
''' Compact ones from those ConnectionPool keeps.
''' </summary>
Public Module DataFileMaintenance

    Public Enum DataFileEngine
        Undefined = 0
        SQLCE = 1
        SQLite = 2
    End Enum

    Private Const SCHEMA_RESOURCE As String = "Schema.sql"
    Private Const LOGIN_SCHEMA_RESOURCE As String = "LoginSchema.sql"
    Private Const ARCHIVE_DATE_SETTING As String = "ArchiveDate"
    Private Const DEPRECATED_FILE_EXTENSION As String = ".deprecated"

    ''' <summary>
    ''' Local settings whose names start with this mark a table as verified against the server.
    ''' </summary>
    Public Const TABLE_VERIFICATION_MARKER_PREFIX As String = "TableVerified."

#Region " Paths "

    ''' <summary>
    ''' The folder of the SQLite company data file.
    ''' </summary>
    Public ReadOnly Property LocalDataFileDirectory As String
        Get
            Return Path.GetDirectoryName(GetLocalPath(DataFileEngine.SQLite))
        End Get
    End Property

    Public Function GetLocalPath(ByVal engine As DataFileEngine) As String
        Return GetDataSource(GetConnectionString(engine))
    End Function

    Public Function GetLoginPath(ByVal engine As DataFileEngine) As String
        Return GetDataSource(GetLoginConnectionString(engine))
    End Function

    ''' <summary>
    ''' Only the SQLite generation keeps a sync log, so other engines give String.Empty.
    ''' </summary>
    Public Function GetSyncLogPath(ByVal engine As DataFileEngine) As String
        Return If(engine = DataFileEngine.SQLite, GetDataSource(Connection.SyncLogConnectionString), String.Empty)
    End Function

    ''' <summary>
    ''' An empty or missing connection string gives String.Empty.
    ''' </summary>
    Private Function GetDataSource(ByVal connectionString As String) As String
        Dim builder As New DbConnectionStringBuilder With {.ConnectionString = connectionString}
        Dim dataSource As Object = Nothing

        Return If(builder.TryGetValue("Data Source", dataSource), CStr(dataSource), String.Empty)
    End Function

#End Region

#Region " Connections "

    Private Function GetConnectionString(ByVal engine As DataFileEngine) As String
        Select Case engine
            Case DataFileEngine.SQLCE : Return ConnectionPool.ConnectionString
            Case DataFileEngine.SQLite : Return Connection.ConnectionString
        End Select

        Throw EngineNotSupported(NameOf(GetConnectionString), engine)
    End Function

    Public Function GetLoginConnectionString(ByVal engine As DataFileEngine) As String
        Select Case engine
            Case DataFileEngine.SQLCE : Return ConnectionPool.SharedLoginConnectionString
            Case DataFileEngine.SQLite : Return Connection.LoginConnectionString
        End Select

        Throw EngineNotSupported(NameOf(GetLoginConnectionString), engine)
    End Function

    ''' <summary>
    ''' Returns an opened connection, which the caller disposes. Without a connection string the
    ''' engine's company data file is opened.
    ''' </summary>
    Public Function GetConnection(Optional ByVal engine As DataFileEngine = DataFileEngine.SQLite,
                                  Optional ByVal connectionString As String = Nothing) As IDbConnection
        If connectionString Is Nothing Then connectionString = GetConnectionString(engine)

        Select Case engine
            Case DataFileEngine.SQLCE
                Dim compactConnection As New SqlCeConnection(connectionString)
                compactConnection.Open()
                Return compactConnection
            Case DataFileEngine.SQLite
                Return Connection.GetConnection(connectionString)
        End Select

        Throw EngineNotSupported(NameOf(GetConnection), engine)
    End Function

    Public Function GetLoginConnection(Optional ByVal engine As DataFileEngine = DataFileEngine.SQLite) As IDbConnection
        Return GetConnection(engine, GetLoginConnectionString(engine))
    End Function

    ''' <summary>
    ''' True when the file opens and its catalogue can be read; reading the catalogue reads the
    ''' file itself, which opening alone may not do (an encrypted or foreign file fails here).
    ''' </summary>
    Public Function TestConnection(ByVal engine As DataFileEngine, Optional ByVal connectionString As String = Nothing) As Boolean
        Try
            Using testedConnection As IDbConnection = GetConnection(engine, connectionString)
                Using command As IDbCommand = testedConnection.CreateCommand()
                    command.CommandText = If(engine = DataFileEngine.SQLite,
                                             "SELECT COUNT(*) FROM sqlite_master",
                                             "SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES")
                    command.ExecuteScalar()
                End Using
            End Using

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Releases every connection of the engine, so its files can be moved or deleted.
    ''' </summary>
    Public Sub CloseConnections(ByVal engine As DataFileEngine)
        Select Case engine
            Case DataFileEngine.SQLCE : ConnectionPool.CloseAndDisposeAllThreadConnections()
            Case DataFileEngine.SQLite : Connection.ClearAllPools()
            Case Else : Throw EngineNotSupported(NameOf(CloseConnections), engine)
        End Select
    End Sub

    Private Function EngineNotSupported(ByVal methodName As String, ByVal engine As DataFileEngine) As NotSupportedException
        Return New NotSupportedException(String.Format("{0} does not support the following data file engine: '{1}'", methodName, engine))
    End Function

#End Region

#Region " Files "

    ''' <summary>
    ''' Creates the company data file with the shipped schema. SQLite is the only engine that
    ''' creates files.
    ''' </summary>
    Public Sub CreateDataFile(ByVal engine As DataFileEngine)
        CreateFile(NameOf(CreateDataFile), engine, GetConnectionString(engine), SCHEMA_RESOURCE)
        ' A new file holds none of the local settings cached from the file it replaces.
        Cache.InvalidateObjectInCache("LocalSettings.", Cache.CacheItemNameMatch.StartsWith)
    End Sub

    Public Sub CreateLoginDataFile(ByVal engine As DataFileEngine)
        CreateFile(NameOf(CreateLoginDataFile), engine, GetLoginConnectionString(engine), LOGIN_SCHEMA_RESOURCE)
    End Sub

    Private Sub CreateFile(ByVal methodName As String, ByVal engine As DataFileEngine, ByVal connectionString As String, ByVal schemaResource As String)
        If engine <> DataFileEngine.SQLite Then Throw EngineNotSupported(methodName, engine)

        Dim filePath As String = GetDataSource(connectionString)
        Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(filePath)))
        SQLiteConnection.CreateFile(filePath)

        Using fileConnection As SQLiteConnection = Connection.GetConnection(connectionString)
            ExecuteScript(fileConnection, schemaResource)
        End Using
    End Sub

    ''' <summary>
    ''' Adds to an existing file the tables and columns of the shipped schema that it lacks.
    ''' Nothing is dropped or altered.
    ''' </summary>
    Public Sub UpdateDatabaseSchema(ByVal engine As DataFileEngine)
        If engine <> DataFileEngine.SQLite Then Throw EngineNotSupported(NameOf(UpdateDatabaseSchema), engine)

        Using schema As DataSet = GetSchemaDataSet(True)
            Using fileConnection As SQLiteConnection = Connection.GetConnection(GetConnectionString(engine))
                ' The script creates only the tables that do not exist yet.
                ExecuteScript(fileConnection, SCHEMA_RESOURCE)

                Using command As SQLiteCommand = fileConnection.CreateCommand()
                    For Each table As DataTable In schema.Tables
                        For Each column As DataColumn In table.Columns
                            CreateColumn(command, table.TableName, column.ColumnName, column.DataType)
                        Next
                    Next
                End Using
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Retires a file that a newer one replaces: it is kept, renamed with DEPRECATED_FILE_EXTENSION,
    ''' so it is no longer found. A path with no file is left alone.
    ''' </summary>
    Public Sub DeprecateFile(ByVal filePath As String)
        If File.Exists(filePath) Then
            Dim deprecatedPath As String = filePath & DEPRECATED_FILE_EXTENSION
            If File.Exists(deprecatedPath) Then File.Delete(deprecatedPath)
            File.Move(filePath, deprecatedPath)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the file to free the space of deleted rows.
    ''' </summary>
    Public Sub OptimizeDatabase(ByVal engine As DataFileEngine)
        If engine <> DataFileEngine.SQLite Then Throw EngineNotSupported(NameOf(OptimizeDatabase), engine)

        Using fileConnection As SQLiteConnection = Connection.GetConnection(GetConnectionString(engine))
            Using command As New SQLiteCommand("VACUUM", fileConnection)
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Private Sub ExecuteScript(ByVal fileConnection As SQLiteConnection, ByVal schemaResource As String)
        Using reader As New StreamReader(Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(schemaResource))
            Using command As New SQLiteCommand(reader.ReadToEnd(), fileConnection)
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' The size in bytes of the engine's company data file; 0 when there is none.
    ''' </summary>
    Public Function GetDataFileSize(ByVal engine As DataFileEngine) As Long
        Dim filePath As String = GetLocalPath(engine)
        Return If(File.Exists(filePath), New FileInfo(filePath).Length, 0L)
    End Function

    ''' <summary>
    ''' The free bytes of the drive that holds the data file folder.
    ''' </summary>
    Public Function GetAvailableDriveSpace() As Long
        Return New DriveInfo(Path.GetPathRoot(Path.GetFullPath(LocalDataFileDirectory))).AvailableFreeSpace
    End Function

#End Region

#Region " Schema "

    Public Function TableExists(ByVal tableName As String) As Boolean
        Using fileConnection As SQLiteConnection = Connection.GetConnection()
            Using command As IDbCommand = fileConnection.CreateCommand()
                Return TableExists(command, tableName)
            End Using
        End Using
    End Function

    Public Function TableExists(ByVal command As IDbCommand, ByVal tableName As String) As Boolean
        Return CountInCatalog(command,
                              "SELECT COUNT(*) FROM sqlite_master WHERE type = 'table' AND name = @p0 COLLATE NOCASE",
                              "SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = @p0",
                              tableName) > 0
    End Function

    Public Function ColumnExists(ByVal command As IDbCommand, ByVal tableName As String, ByVal columnName As String) As Boolean
        Return CountInCatalog(command,
                              "SELECT COUNT(*) FROM pragma_table_info(@p0) WHERE name = @p1 COLLATE NOCASE",
                              "SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = @p0 AND COLUMN_NAME = @p1",
                              tableName, columnName) > 0
    End Function

    Public Function IndexExists(ByVal command As IDbCommand, ByVal tableName As String, ByVal indexName As String) As Boolean
        Return CountInCatalog(command,
                              "SELECT COUNT(*) FROM sqlite_master WHERE type = 'index' AND tbl_name = @p0 COLLATE NOCASE AND name = @p1 COLLATE NOCASE",
                              "SELECT COUNT(*) FROM INFORMATION_SCHEMA.INDEXES WHERE TABLE_NAME = @p0 AND INDEX_NAME = @p1",
                              tableName, indexName) > 0
    End Function

    ''' <summary>
    ''' Runs the catalogue query of the command's engine with the values as @p0, @p1. Callers
    ''' reuse the command, so it is left without parameters.
    ''' </summary>
    Private Function CountInCatalog(ByVal command As IDbCommand, ByVal sqliteQuery As String, ByVal compactQuery As String, ByVal ParamArray values As String()) As Long
        command.CommandType = CommandType.Text
        command.CommandText = If(TypeOf command Is SQLiteCommand, sqliteQuery, compactQuery)

        For i As Integer = 0 To values.Length - 1
            Dim parameter As IDbDataParameter = command.CreateParameter()
            parameter.ParameterName = "@p" & i
            parameter.Value = values(i)
            command.Parameters.Add(parameter)
        Next

        Try
            Return CLng(command.ExecuteScalar())
        Finally
            command.Parameters.Clear()
        End Try
    End Function

    ''' <summary>
    ''' Adds the column, typed by ToSQLiteTypeName, when the table lacks it (SQLite files only).
    ''' </summary>
    Public Sub CreateColumn(ByVal command As IDbCommand, ByVal tableName As String, ByVal columnName As String, ByVal type As Type)
        If Not ColumnExists(command, tableName, columnName) Then
            command.CommandText = String.Format("ALTER TABLE [{0}] ADD COLUMN [{1}] {2} NULL", tableName, columnName, type.ToSQLiteTypeName())
            command.ExecuteNonQuery()
        End If
    End Sub

    ''' <summary>
    ''' Creates index_IDArchived_{table} on (ID, Archived), the index a table is read through,
    ''' when the table has both columns and not the index yet.
    ''' </summary>
    Public Sub CreateIndexes(ByVal command As IDbCommand, ByVal table As DataTable)
        Dim indexName As String = "index_IDArchived_" & table.TableName

        If table.Columns.Contains("ID") AndAlso table.Columns.Contains("Archived") AndAlso
           Not IndexExists(command, table.TableName, indexName) Then
            command.CommandText = String.Format("CREATE INDEX [{0}] ON [{1}] (ID, Archived)", indexName, table.TableName)
            command.ExecuteNonQuery()
        End If
    End Sub

    ''' <summary>
    ''' A DataSet holding the columns of one table, or Nothing when the table does not exist.
    ''' </summary>
    Public Function GetTableSchema(ByVal command As IDbCommand, ByVal tableName As String) As DataSet
        If Not TableExists(command, tableName) Then Return Nothing

        Dim schema As New DataSet
        command.CommandText = String.Format("SELECT * FROM [{0}]", tableName)
        Using reader As IDataReader = command.ExecuteReader(CommandBehavior.SchemaOnly)
            schema.Load(reader, LoadOption.OverwriteChanges, tableName)
        End Using

        Return schema
    End Function

    Public Function GetTableSchema(ByVal engine As DataFileEngine, ByVal tableName As String) As DataSet
        Using fileConnection As IDbConnection = GetConnection(engine)
            Using command As IDbCommand = fileConnection.CreateCommand()
                Return GetTableSchema(command, tableName)
            End Using
        End Using
    End Function

    Public Function GetTableSchema(ByVal adapter As DbDataAdapter, ByVal tableName As String) As DataSet
        Dim schema As New DataSet
        adapter.FillSchema(schema, SchemaType.Mapped, tableName)
        Return schema
    End Function

    ''' <summary>
    ''' The shipped schema, one empty table per table of the company data file. Without
    ''' includeLocalTables the tables kept on this computer only (those with no SyncVersion) and
    ''' the local ClientChanged marker are left out.
    ''' </summary>
    Public Function GetSchemaDataSet(ByVal includeLocalTables As Boolean) As DataSet
        Dim schema As New DataSet
        Dim tableNames As New List(Of String)

        Using memoryConnection As SQLiteConnection = Connection.GetConnection("Data Source=:memory:")
            ExecuteScript(memoryConnection, SCHEMA_RESOURCE)

            Using command As New SQLiteCommand("SELECT name FROM sqlite_master WHERE type = 'table' ORDER BY name", memoryConnection)
                Using reader As SQLiteDataReader = command.ExecuteReader()
                    While reader.Read()
                        tableNames.Add(reader.GetString(0))
                    End While
                End Using
            End Using

            Using command As SQLiteCommand = memoryConnection.CreateCommand()
                For Each tableName As String In tableNames
                    Using tableSchema As DataSet = GetTableSchema(command, tableName)
                        If includeLocalTables OrElse tableSchema.Tables(0).Columns.Contains("SyncVersion") Then
                            If Not includeLocalTables AndAlso tableSchema.Tables(0).Columns.Contains("ClientChanged") Then tableSchema.Tables(0).Columns.Remove("ClientChanged")
                            schema.Merge(tableSchema)
                        End If
                    End Using
                Next
            End Using
        End Using

        Return schema
    End Function

#End Region

#Region " Settings "

    ''' <summary>
    ''' Deletes every table verification marker, so each table is verified again.
    ''' </summary>
    Public Sub ResetTableVerificationMarkers()
        Using fileConnection As SQLiteConnection = Connection.GetConnection()
            Using command As New SQLiteCommand("DELETE FROM LocalSettings WHERE Name LIKE @Prefix || '%'", fileConnection)
                command.Parameters.AddWithValue("@Prefix", TABLE_VERIFICATION_MARKER_PREFIX)
                command.ExecuteNonQuery()
            End Using
        End Using

        Cache.InvalidateObjectInCache("LocalSettings." & TABLE_VERIFICATION_MARKER_PREFIX, Cache.CacheItemNameMatch.StartsWith)
    End Sub

    ''' <summary>
    ''' The company's archive date (company setting ArchiveDate): records dated before it are
    ''' archived on the server. Date.MinValue while none is set.
    ''' </summary>
    Public ReadOnly Property CompanyArchiveDate As Date
        Get
            Return CompanySettings.LoadSetting(Of Date)(ARCHIVE_DATE_SETTING, Date.MinValue)
        End Get
    End Property

#End Region

End Module
