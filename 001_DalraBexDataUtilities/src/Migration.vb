' Copies local data files (the main, login and report files) from one storage engine to another,
' handling SQL Server Compact and SQLite commands. For the main file, a reader worker maps each
' table's rows onto the target schema and puts them in a shared concurrent queue. A writer worker
' drains that queue into the new file, and the two meet at every table boundary through paired
' auto-reset events. Priority tables go first, and a wait handle plus PriorityTablesCompleted
' signal once they are written; the writer then indexes, optimizes, deprecates the old files and
' records the date in LocalSettings. Login and report files copy synchronously on the caller's
' thread.
Option Compare Text

#Region "Imports"

Imports System.Collections.Concurrent
Imports System.ComponentModel
Imports System.Data.SqlServerCe
Imports System.Data.SQLite
Imports System.IO
Imports System.Threading
Imports System.Text
Imports System.Security.Cryptography
Imports DalraBex.Framework.ClientDataAccess
Imports DalraBex.Framework.ClientDataAccess.DataModels

#End Region ' Imports

Namespace DalraBex.DataUtilities
Public Module Migration

#Region " Declarations "

#Region " Private "

  ''' <summary>
  ''' Timeout in milliseconds for every wait on the migration handles, 450000 ms being seven and a
  ''' half minutes. A worker that waits longer for its partner at a table boundary throws
  ''' TimeoutException, while AwaitPriorityTablesCompleted simply returns.
  ''' </summary>
  Private Const WAIT_HANDLE_TIMEOUT As Integer = 450000

  ''' <summary>
  ''' Created lazily by the ReadWorker and WriteWorker properties and set back to Nothing when each
  ''' worker completes, so every migration runs on fresh workers with freshly attached handlers.
  ''' </summary>
  Private s_readWorker As BackgroundWorker
  Private s_writeWorker As BackgroundWorker
  ''' <summary>
  ''' Shared by the read and write workers: the reader enqueues one Object() per row, laid out in
  ''' target column order, and the writer dequeues and inserts them. It is set to Nothing after a
  ''' migration, so the DataQueue getter makes a new one.
  ''' </summary>
  Private s_dataQueue As ConcurrentQueue(Of Object())
  Private s_dataQueueLogin As ConcurrentQueue(Of Object())
  Private s_dataQueueReports As ConcurrentQueue(Of Object())
  ''' <summary>
  ''' Flag values of State. The reader and writer poll each other's state to decide when a table is
  ''' finished and whether to stop, and IsMigrating masks them with State.Stopped.
  ''' </summary>
  Private s_readState As State
  Private s_writeState As State
  ''' <summary>
  ''' Set from each worker's argument. The reader also uses s_writeEngine to read the target schema.
  ''' Both are reset to Undefined when the writer completes.
  ''' </summary>
  Private s_readEngine As DataFileMaintenance.DataFileEngine
  Private s_writeEngine As DataFileMaintenance.DataFileEngine
  ''' <summary>
  ''' Keeps IsMigrating True while BloatDataFile runs, so no migration starts on the file being
  ''' rebuilt.
  ''' </summary>
  Private s_isBloatingDataFile As Boolean
  ''' <summary>
  ''' Becomes True when the writer reaches its first non-priority table, so the priority signal is
  ''' given once per migration.
  ''' </summary>
  Private s_isPriorityTablesMigrated As Boolean
  Private s_readProgress As Integer
  Private s_writeProgress As Integer
  ''' <summary>
  ''' Count of tables the reader has started, raised with Interlocked.Increment and read by the
  ''' writer with Thread.VolatileRead. When it equals the writer's own table count, both work on the
  ''' same table.
  ''' </summary>
  Private s_readTableIndex As Integer
  Private s_migrationProgressTotal As Integer
  ''' <summary>
  ''' Set when the priority tables are done and again when the writer completes; as an
  ''' AutoResetEvent it lets one waiter through per Set. The read and write handles form the
  ''' per-table handshake between the workers.
  ''' </summary>
  Private s_eventHandle As AutoResetEvent
  Private s_readHandle As AutoResetEvent
  Private s_writeHandle As AutoResetEvent
  Private s_migrationStopwatch As Stopwatch
  ''' <summary>
  ''' Completed with the writer's final State as an Integer in OnWriteCompleted.
  ''' </summary>
  Private s_migrationTaskSource As TaskCompletionSource(Of Integer)

  ''' <summary>
  ''' Built from the priority tables followed by the remaining tables, with duplicates dropped. Both
  ''' workers walk this same sequence, so their table counts line up, and the writer's priority
  ''' check depends on the priority names coming first.
  ''' </summary>
  Private ReadOnly s_tablesSequence As HashSet(Of String) = New HashSet(Of String)(Properties.SyncTablesPriority.Concat(Properties.Tables.Except(Properties.SyncTablesPriority)).ToArray())
  ''' <summary>
  ''' Source of the non-zero random bytes used to fill rows in BloatDataFile.
  ''' </summary>
  Private s_rng As RandomNumberGenerator = RandomNumberGenerator.Create()

#End Region ' Private

#Region " Public "

  ''' <summary>
  ''' Occurs when the background operation has started.
  ''' </summary>
  Public Event Started As CancelEventHandler

  ''' <summary>
  ''' Occurs when the background operation has progressed.
  ''' </summary>
  Public Event ProgressChanged As ProgressChangedEventHandler

  ''' <summary>
  ''' Occurs when the background operation has completed, has been canceled, or has raised an exception.
  ''' </summary>
  Public Event Completed As AsyncCompletedEventHandler

  ''' <summary>
  ''' Occurs when priority tables have been initialized, so the client can start using the data file.
  ''' </summary>
  Public Event PriorityTablesCompleted As EventHandler

  ''' <summary>
  ''' Indicates whether data file migration is required.
  ''' </summary>
  Public ReadOnly Property IsMigrationRequired As Boolean
    Get
      ' Migration is needed when the old SQL Server Compact file still exists and no date has been
      ' recorded. LastMigrationDate returns Nothing, the default Date, when the table or row is
      ' missing.
      Return File.Exists(DataFileMaintenance.GetLocalPath(DataFileMaintenance.DataFileEngine.SQLCE)) AndAlso
             LastMigrationDate = Nothing
    End Get ' IsMigrationRequired
  End Property

  Public ReadOnly Property IsLoginMigrationRequired As Boolean
    Get
      ' Same test for the login data file, using the date stored in the SQLite login file.
      Return File.Exists(DataFileMaintenance.GetLoginPath(DataFileMaintenance.DataFileEngine.SQLCE)) AndAlso
             LastLoginMigrationDate = Nothing
    End Get ' IsLoginMigrationRequired
  End Property

  Public ReadOnly Property IsReportsMigrationRequired As Boolean
    Get
      ' Checks both report files of the old engine. Migration is needed when either file exists
      ' and either report date is still unset.
      Dim hasCustomReportsDB As Boolean = File.Exists(LocalReportStorage.GetDataFilePath(DalraBex.Framework.ClientDataAccess.DataFileMaintenance.DataFileEngine.SQLCE, LocalReportStorage.DBConnections.CustomReports))
      Dim hasReportTemplatesDB As Boolean = File.Exists(LocalReportStorage.GetDataFilePath(DalraBex.Framework.ClientDataAccess.DataFileMaintenance.DataFileEngine.SQLCE, LocalReportStorage.DBConnections.TemplateModifications))
      Dim hasReports As Boolean = hasCustomReportsDB OrElse hasReportTemplatesDB
      Return hasReports AndAlso (LastCustomReportsMigrationDate = Nothing OrElse LastReportTemplatesMigrationDate = Nothing)
    End Get
  End Property

  ''' <summary>
  ''' Indicates whether migration is on-going.
  ''' </summary>
  Public ReadOnly Property IsMigrating As Boolean
    Get
      ' Reading IsBusy first matters: on first access it creates the worker, which sets the state
      ' to Idle, so a never-used worker is not taken for an active one. A state counts as active
      ' when it holds no Stopped bit, for example Busy, Indexing, Finalizing or Unknown (zero).
      Dim isReadActive As Boolean = ReadWorker.IsBusy OrElse (s_readState And State.Stopped) = 0
      Dim isWriteActive As Boolean = WriteWorker.IsBusy OrElse (s_writeState And State.Stopped) = 0
      Return isReadActive OrElse isWriteActive OrElse s_isBloatingDataFile
    End Get ' IsMigrating
  End Property

  ''' <summary>
  ''' Returns the last data file migration date.
  ''' </summary>
  Public ReadOnly Property LastMigrationDate As Date
    Get
      ' Reads the setting written by SetLastMigrationDate. Because the reader is cast to
      ' SQLiteDataReader, the connection must be SQLite. An absent table or row yields the default
      ' Date.
      Using connection As IDbConnection = DataFileMaintenance.GetConnection()
        Using command As IDbCommand = connection.CreateCommand()
          If DataFileMaintenance.TableExists("LocalSettings") Then
            command.CommandText = "SELECT Value FROM LocalSettings WHERE Name = 'LocalDataFileMigrationDate'"
            Using reader As SQLiteDataReader = command.ExecuteReader()
              If reader.Read Then
                Return reader.GetDateTimeOrDefault("Value")
              End If ' reader.Read
            End Using ' reader
          End If ' DataFileMaintenance.TableExists
        End Using ' command
      End Using ' connection
      Return Nothing
    End Get ' LastMigrationDate
  End Property

  Public ReadOnly Property LastLoginMigrationDate As Date
    Get
      ' Checks for the SQLite login file first. Until the login migration creates it, the date
      ' stays at the default, so IsLoginMigrationRequired stays True while the old file exists.
      If File.Exists(DataFileMaintenance.GetLoginPath(DataFileMaintenance.DataFileEngine.SQLite)) Then
        Using connection As IDbConnection = DataFileMaintenance.GetLoginConnection()
          Using command As IDbCommand = connection.CreateCommand()
            If DataFileMaintenance.TableExists(command, "LocalSettings") Then
              command.CommandText = "SELECT Value FROM LocalSettings WHERE Name = 'LocalLoginDataFileMigrationDate'"
              Using reader As SQLiteDataReader = command.ExecuteReader()
                If reader.Read Then
                  Return reader.GetDateTimeOrDefault("Value")
                End If ' reader.Read
              End Using ' reader
            End If ' DataFileMaintenance.TableExists
          End Using ' command
        End Using ' connection
      End If ' File.Exists
      Return Nothing
    End Get ' LastLoginMigrationDate
  End Property

  Public ReadOnly Property LastCustomReportsMigrationDate As Date
    Get
      ' Each report file keeps its own LocalSettings entry, written by SetLastReportsMigrationDate
      ' under a name chosen by report type.
      If Not File.Exists(LocalReportStorage.GetDataFilePath(DataFileMaintenance.DataFileEngine.SQLite, LocalReportStorage.DBConnections.CustomReports)) Then Return Nothing
      Using connection As IDbConnection = LocalReportStorage.GetConnection(DataFileMaintenance.DataFileEngine.SQLite, LocalReportStorage.DBConnections.CustomReports)
        Using command As IDbCommand = connection.CreateCommand()
          If DataFileMaintenance.TableExists(command, "LocalSettings") Then
            command.CommandText = "SELECT Value FROM LocalSettings WHERE Name = 'LocalCustomReportsMigrationDate'"
            Using reader As SQLiteDataReader = command.ExecuteReader()
              If reader.Read Then
                Return reader.GetDateTimeOrDefault("Value")
              End If ' reader.Read
            End Using ' reader
          End If ' DataFileMaintenance.TableExists
        End Using ' command
      End Using ' connection
      Return Nothing
    End Get ' LastCustomReportsMigrationDate
  End Property

  Public ReadOnly Property LastReportTemplatesMigrationDate As Date
    Get
      If Not File.Exists(LocalReportStorage.GetDataFilePath(DataFileMaintenance.DataFileEngine.SQLite, LocalReportStorage.DBConnections.TemplateModifications)) Then Return Nothing
      Using connection As IDbConnection = LocalReportStorage.GetConnection(DataFileMaintenance.DataFileEngine.SQLite, LocalReportStorage.DBConnections.TemplateModifications)
        Using command As IDbCommand = connection.CreateCommand()
          If DataFileMaintenance.TableExists(command, "LocalSettings") Then
            command.CommandText = "SELECT Value FROM LocalSettings WHERE Name = 'LocalReportTemplatesMigrationDate'"
            Using reader As SQLiteDataReader = command.ExecuteReader()
              If reader.Read Then
                Return reader.GetDateTimeOrDefault("Value")
              End If ' reader.Read
            End Using ' reader
          End If ' DataFileMaintenance.TableExists
        End Using ' command
      End Using ' connection
      Return Nothing
    End Get ' LastReportTemplatesMigrationDate
  End Property

  ''' <summary>
  ''' Returns the migration progress percentage.
  ''' </summary>
  Public ReadOnly Property ProgressPercentage As Integer
    Get
      ' Averages the read and write percentages: with 1000 rows in total, 600 read and 400 written
      ' give (60 + 40) / 2 = 50. A zero total (before CalculateProgressTotal runs, or when every
      ' table is empty) gives 0.
      If s_migrationProgressTotal > 0 Then
        Dim readPercentage As Double = (CDbl(s_readProgress) / CDbl(s_migrationProgressTotal)) * 100
        Dim writePercentage As Double = (CDbl(s_writeProgress) / CDbl(s_migrationProgressTotal)) * 100
        ' CInt rounds before the floor and the result is capped at 99. For example, 1000 read and
        ' 999 written of 1000 give 99.95, which rounds to 100 and is reported as 99, so this
        ' percentage never reaches 100.
        Return Convert.ToInt32(Math.Min(Math.Floor(New Decimal(CInt((readPercentage + writePercentage) / 2.0))), 99D))
      End If ' s_migrationProgressTotal > 0
      Return 0
    End Get ' ProgressPercentage
  End Property

  ''' <summary>
  ''' Returns total number of rows that will be migrated.
  ''' </summary>
  Public ReadOnly Property ProgressTotal As Integer
    Get
      Return s_migrationProgressTotal
    End Get ' ProgressTotal
  End Property

  ''' <summary>
  ''' Returns current migration progress.
  ''' </summary>
  Public ReadOnly Property Progress As Integer
    Get
      ' The smaller counter is the number of rows both read and written. The writer adds
      ' rows-affected counts, so rows whose insert was skipped are not counted.
      Return Math.Min(s_readProgress, s_writeProgress)
    End Get ' Progress
  End Property

#End Region ' Public

#Region " Data Queue "

  Private ReadOnly Property DataQueue As ConcurrentQueue(Of Object())
    Get
      If s_dataQueue Is Nothing Then s_dataQueue = New ConcurrentQueue(Of Object())
      Return s_dataQueue
    End Get
  End Property ' DataQueue

  Private ReadOnly Property LoginDataQueue As ConcurrentQueue(Of Object())
    Get
      If s_dataQueueLogin Is Nothing Then s_dataQueueLogin = New ConcurrentQueue(Of Object())
      Return s_dataQueueLogin
    End Get
  End Property ' LoginDataQueue

  Private ReadOnly Property ReportsDataQueue As ConcurrentQueue(Of Object())
    Get
      If s_dataQueueReports Is Nothing Then s_dataQueueReports = New ConcurrentQueue(Of Object())
      Return s_dataQueueReports
    End Get
  End Property ' ReportsDataQueue

#End Region ' Data Queue

#Region " Background Workers "

  Private ReadOnly Property ReadWorker As BackgroundWorker
    Get
      ' Builds the worker together with its handshake handle and resets the state to Idle. A
      ' BackgroundWorker raises its progress and completion events on the synchronization context
      ' of the thread that calls RunWorkerAsync.
      If s_readWorker Is Nothing Then
        s_readState = State.Idle
        s_readHandle = New AutoResetEvent(False)
        s_readWorker = New BackgroundWorker With {.WorkerReportsProgress = True,
                                                  .WorkerSupportsCancellation = True}
        AddHandler s_readWorker.DoWork, AddressOf OnReadWorkerDoWork
        AddHandler s_readWorker.ProgressChanged, AddressOf OnReadProgressChanged
        AddHandler s_readWorker.RunWorkerCompleted, AddressOf OnReadCompleted
      End If ' s_readWorker Is Nothing
      Return s_readWorker
    End Get
  End Property ' ReadWorker

  Private ReadOnly Property WriteWorker As BackgroundWorker
    Get
      If s_writeWorker Is Nothing Then
        s_writeState = State.Idle
        s_writeHandle = New AutoResetEvent(False)
        s_writeWorker = New BackgroundWorker With {.WorkerReportsProgress = True,
                                                   .WorkerSupportsCancellation = True}
        AddHandler s_writeWorker.DoWork, AddressOf OnWriteWorkerDoWork
        AddHandler s_writeWorker.ProgressChanged, AddressOf OnWriteProgressChanged
        AddHandler s_writeWorker.RunWorkerCompleted, AddressOf OnWriteCompleted
      End If ' s_writeWorker Is Nothing
      Return s_writeWorker
    End Get
  End Property ' WriteWorker

#End Region ' Background Workers

#End Region ' Declarations

#Region " Migration "

#Region " Public "

  ''' <summary>
  ''' Migrates content from one data file engine to another.
  ''' </summary>
  ''' <param name="oldEngine">Old data file engine.</param>
  ''' <param name="newEngine">New data file engine.</param>
  ''' <returns>The migration operation result.</returns>
  ''' <remarks>UI Thread.</remarks>
  Public Function MigrateDataFileAsync(ByVal oldEngine As DataFileMaintenance.DataFileEngine,
                                       ByVal newEngine As DataFileMaintenance.DataFileEngine) As Task(Of Integer)
    ' Only one main-file migration can run at a time, because the workers, queue and handles are
    ' shared module state.
    If Not IsMigrating Then
      ' Throws IOException before anything is created if the drive lacks 1.25 times the old file's
      ' size.
      CheckAvailableDriveSpace(oldEngine)

      ' An uncompleted task source is reused, while a completed one is replaced so each run gets a
      ' fresh task.
      If s_migrationTaskSource Is Nothing OrElse
         s_migrationTaskSource.Task.IsCompleted Then s_migrationTaskSource = New TaskCompletionSource(Of Integer)

      ' An existing target file is brought to the current schema rather than recreated, so its
      ' rows stay. SQLite inserts use REPLACE, which overwrites rows with matching keys.
      Dim newDataFilePath = DataFileMaintenance.GetLocalPath(newEngine)
      If Not File.Exists(newDataFilePath) Then
        DataFileMaintenance.CreateDataFile(newEngine)
      Else
        DataFileMaintenance.UpdateDatabaseSchema(newEngine)
      End If

      ' Check all engines are compatible.
      If Not DataFileMaintenance.TestConnection(oldEngine) Then
        Throw New IOException($"Failed to connect to {oldEngine} data file.")
      End If ' DataFileMaintenance.TestConnection
      If Not DataFileMaintenance.TestConnection(newEngine) Then
        Throw New IOException($"Failed to connect to {newEngine} data file.")
      End If ' DataFileMaintenance.TestConnection

      ' Initialize the migration process.
      s_readProgress = 0
      s_writeProgress = 0
      s_readTableIndex = 0
      ' A new handle is created per run, so AwaitPriorityTablesCompleted only sees signals from
      ' this migration.
      s_eventHandle = New AutoResetEvent(False)
      s_migrationStopwatch = Stopwatch.StartNew
      ' The reader reads the target schema through s_writeEngine and may start before the writer.
      s_writeEngine = newEngine
      ' Without this, rows left in the queue by an earlier run would be written into the first
      ' table.
      Do While Not DataQueue.IsEmpty
        Dim dummy As Object() = Nothing
        DataQueue.TryDequeue(dummy)
      Loop ' DataQueue

      ' The state is checked again right before the workers start. The write worker receives the
      ' target engine as its argument.
      If Not IsMigrating Then
        ReadWorker.RunWorkerAsync(oldEngine)
        WriteWorker.RunWorkerAsync(newEngine)
      End If ' Not IsMigrating
      ' The task completes in OnWriteCompleted with the writer's final State value, for example 16
      ' for Completed or 64 for Canceled.
      Return s_migrationTaskSource.Task
    End If ' Not IsMigrating
    ' The task returned here is already completed with -1.
    Return Task.FromResult(-1)
  End Function ' MigrateDataFileAsync

  ''' <summary>
  ''' Blocks the caller until the priority tables are written, the migration ends, or the timeout
  ''' passes. The WaitOne result is discarded, so a timeout returns silently. MigrateDataFileAsync
  ''' must run first to create the handle, and each Set releases only one waiter.
  ''' </summary>
  Public Sub AwaitPriorityTablesCompleted()
    s_eventHandle.WaitOne(WAIT_HANDLE_TIMEOUT)
  End Sub ' AwaitPriorityTablesCompleted

  ''' <summary>
  ''' Migrates the login data file from one engine to another.
  ''' </summary>
  ''' <param name="oldEngine">Old data file engine.</param>
  ''' <param name="newEngine">New data file engine.</param>
  ''' <returns>The migration operation result.</returns>
  ''' <remarks>UI Thread.</remarks>
  Public Function MigrateLoginDataFile(ByVal oldEngine As DataFileMaintenance.DataFileEngine,
                                       ByVal newEngine As DataFileMaintenance.DataFileEngine) As Boolean
    ' Copies the login file synchronously on the calling thread. It returns False while a main
    ' migration or a bloat is running.
    If Not IsMigrating AndAlso IsLoginMigrationRequired Then

      ' Check that all engines are compatible.
      If Not DataFileMaintenance.TestConnection(oldEngine, DataFileMaintenance.GetLoginConnectionString(oldEngine)) Then
        Throw New InvalidOperationException($"Failed to connect to {oldEngine} login data file.")
      End If ' DataFileMaintenance.TestConnection
      ' If the new login file cannot be opened, it is closed, deleted and created afresh. It is
      ' then tested once more before the method gives up with InvalidOperationException.
      If Not DataFileMaintenance.TestConnection(newEngine, DataFileMaintenance.GetLoginConnectionString(newEngine)) Then
        ' If SQLite database is encrypted, then we want to re-create the database (and encrypt it).
        DataFileMaintenance.CloseConnections(newEngine)
        File.Delete(DataFileMaintenance.GetLoginPath(newEngine))
        DataFileMaintenance.CreateLoginDataFile(newEngine)
        If Not DataFileMaintenance.TestConnection(newEngine, DataFileMaintenance.GetLoginConnectionString(newEngine)) Then
          Throw New InvalidOperationException($"Failed to connect to {newEngine} login data file.")
        End If ' DataFileMaintenance.TestConnection
      End If ' DataFileMaintenance.TestConnection

      ' Initialize the migration process.
      Do While Not LoginDataQueue.IsEmpty
        Dim dummy As Object() = Nothing
        LoginDataQueue.TryDequeue(dummy)
      Loop ' LoginDataQueue

      ' Read data from old database and write to new data file.
      Using readConnection As IDbConnection = DataFileMaintenance.GetLoginConnection(oldEngine)
        Using readCommand As IDbCommand = readConnection.CreateCommand
          Using writeConnection As IDbConnection = DataFileMaintenance.GetLoginConnection(newEngine)
            Using writeCommand As IDbCommand = writeConnection.CreateCommand
              ' Each login table is copied whole: all its rows are read into the queue and only
              ' then written, so the queue holds one table at a time.
              For Each tableName In Properties.LoginTables
                ' Get both table schemas.
                Dim oldTable = DataFileMaintenance.GetTableSchema(readCommand, tableName)?.Tables(0)
                Dim newTable = DataFileMaintenance.GetTableSchema(writeCommand, tableName)?.Tables(0)

                ' Create column mapping.
                Dim lastColumnIndex = newTable.Columns.Count - 1
                ' The mapping array has one slot per old column, while each row array has one slot
                ' per new column.
                Dim lastOldColumnIndex = oldTable.Columns.Count - 1
                Dim columnMapping As Integer() = New Integer(lastOldColumnIndex) {}
                For i = 0 To lastOldColumnIndex
                  Dim columnName = oldTable.Columns(i).ColumnName
                  Dim oldColumn = oldTable.Columns(columnName)
                  Dim newColumn = newTable.Columns(columnName)
                  ' The mapping is indexed by old ordinal and holds the new ordinal. For example,
                  ' old columns (A, B, C) and new columns (C, A, B) give the mapping [1, 2, 0], so
                  ' the value of A goes to position 1. The loop runs over the old column count, and
                  ' an old column missing from the new table maps to -1 and is skipped.
                  columnMapping(oldColumn.Ordinal) = If(newColumn IsNot Nothing, newColumn.Ordinal, -1)
                Next

                ' Store data in queue.
                Using reader As Common.DbDataReader = GetDataReader(readCommand, tableName)
                  While reader.Read()
                    ' Sized to the new column count and laid out in new-table order, which is the
                    ' order InitializeParameters gives its parameters. New columns with no old
                    ' counterpart stay Nothing.
                    Dim values = New Object(lastColumnIndex) {}
                    For i = 0 To lastOldColumnIndex
                      If columnMapping(i) < 0 Then Continue For
                      values(columnMapping(i)) = reader.GetValue(i)
                    Next ' i
                    LoginDataQueue.Enqueue(values)
                  End While ' reader.Read()
                End Using ' reader

                ' Write data to new data file.
                InitializeParameters(writeCommand, tableName)
                Dim dequeue As Object() = Nothing
                ' The write command has no transaction here, so each row is its own
                ' ExecuteNonQuery.
                While Not LoginDataQueue.IsEmpty
                  If LoginDataQueue.TryDequeue(dequeue) Then
                    ExecuteInsertQuery(writeCommand, dequeue)
                  End If ' LoginDataQueue.TryDequeue
                End While ' loginDataQueue.IsEmpty
              Next ' tableName

            End Using ' writeCommand
          End Using ' writeConnection

        End Using ' readCommand
      End Using ' readConnection

      ' Finalize the migration process.
      SetLastLoginMigrationDate(newEngine, Date.UtcNow)
      ' The date is written into the new login file before the old file's connections are closed
      ' and the file is deprecated. An exception earlier leaves the old file in place and no date
      ' recorded.
      DataFileMaintenance.CloseConnections(oldEngine)
      DataFileMaintenance.DeprecateFile(DataFileMaintenance.GetLoginPath(oldEngine))

      ' Migration is completed.
      Return True
    End If ' Not IsMigrating
    Return False
  End Function ' MigrateLoginDataFile

  ''' <summary>
  ''' Runs every report connection type and returns False if any call does. Because the single-type
  ''' overload returns True on every path, the result is True whenever no exception escapes.
  ''' </summary>
  Public Function MigrateReportDataFiles(ByVal oldEngine As DataFileMaintenance.DataFileEngine, ByVal newEngine As DataFileMaintenance.DataFileEngine) As Boolean
    Dim isSuccessful As Boolean = True
    For Each type As LocalReportStorage.DBConnections In [Enum].GetValues(GetType(LocalReportStorage.DBConnections))
      isSuccessful = If(Not MigrateReportDataFile(type, oldEngine, newEngine), False, isSuccessful)
    Next ' type

    Return isSuccessful
  End Function

  Public Function MigrateReportDataFile(ByVal type As LocalReportStorage.DBConnections, ByVal oldEngine As DataFileMaintenance.DataFileEngine, ByVal newEngine As DataFileMaintenance.DataFileEngine) As Boolean
    ' The requirement check covers both report files together. The overload below also skips this
    ' type when its old file is missing.
    If IsReportsMigrationRequired Then

      ' Check paths.
      Dim data As String = LocalReportStorage.GetDataFilePath(oldEngine, type)
      Dim dataTo As String = LocalReportStorage.GetDataFilePath(newEngine, type)

      ' The old file is deprecated only after its rows and the migration date have been written to
      ' the new file.
      If MigrateReportDataFile(type, oldEngine, newEngine, data, dataTo) Then
        DataFileMaintenance.DeprecateFile(LocalReportStorage.GetDataFilePath(oldEngine, type))
      End If ' MigrateReportDataFile
    End If

    Return True
  End Function ' MigrateReportDataFile

  Public Function MigrateReportDataFile(ByVal type As LocalReportStorage.DBConnections,
                                        ByVal oldEngine As DataFileMaintenance.DataFileEngine,
                                         ByVal newEngine As DataFileMaintenance.DataFileEngine,
                                         ByVal pathFrom As String,
                                         ByVal pathTo As String) As Boolean
    ' Returns False without touching either file when the source path does not exist.
    If File.Exists(pathFrom) Then
      ' Initialize the migration.
      Do While Not ReportsDataQueue.IsEmpty
        Dim dummy As Object() = Nothing
        ReportsDataQueue.TryDequeue(dummy)
      Loop ' ReportsDataQueue

      ' Connection strings are built from the explicit paths, so this overload copies between
      ' whichever two files it is given.
      Dim strCon As String = LocalReportStorage.GetConnectionString(oldEngine, type, pathFrom)
      Dim newStrCon As String = LocalReportStorage.GetConnectionString(newEngine, type, pathTo)

      ' Make sure connections are closed (otherwise, readConnection cannot be opened).
      LocalReportStorage.CloseConnections(type)

      ' Read data from old database and write to new data file.
      Using readConnection As IDbConnection = DataFileMaintenance.GetConnection(oldEngine, strCon)
        Using readCommand As IDbCommand = readConnection.CreateCommand
          ' Prepare target data file for writing.
          Using writeConnection As IDbConnection = DataFileMaintenance.GetConnection(newEngine, newStrCon)
            Using writeCommand As IDbCommand = writeConnection.CreateCommand
              ' Tables missing from either file are skipped. The rest are copied one whole table
              ' at a time through ReportsDataQueue, as in the login migration.
              For Each tableName In Properties.ReportsTables
                If DataFileMaintenance.TableExists(readCommand, tableName) AndAlso DataFileMaintenance.TableExists(writeCommand, tableName) Then

                  ' Get both table schemas.
                  Dim oldTable = DataFileMaintenance.GetTableSchema(readCommand, tableName)?.Tables(0)
                  Dim newTable = DataFileMaintenance.GetTableSchema(writeCommand, tableName)?.Tables(0)

                  ' Create column mapping.
                  Dim lastColumnIndex = newTable.Columns.Count - 1
                  Dim lastOldColumnIndex = oldTable.Columns.Count - 1
                  ' Same old-to-new ordinal mapping as the login copy. For example, old (A, B)
                  ' against new (B, A, C) gives [1, 0], and C stays Nothing in each row.
                  Dim columnMapping As Integer() = New Integer(lastOldColumnIndex) {}

                  For i = 0 To lastOldColumnIndex
                    Dim columnName = oldTable.Columns(i).ColumnName
                    Dim oldColumn = oldTable.Columns(columnName)
                    Dim newColumn = newTable.Columns(columnName)
                    columnMapping(oldColumn.Ordinal) = If(newColumn IsNot Nothing, newColumn.Ordinal, -1)
                  Next

                  ' Store data in queue.
                  Using reader As Common.DbDataReader = GetDataReader(readCommand, tableName)
                    While reader.Read()
                      Dim values As Object() = New Object(lastColumnIndex) {}
                      For i = 0 To lastOldColumnIndex
                        If columnMapping(i) >= 0 Then values(columnMapping(i)) = reader.GetValue(i)
                      Next ' i
                      ReportsDataQueue.Enqueue(values)
                    End While ' reader.Read()
                  End Using ' reader

                  ' Write data to new data file.
                  InitializeParameters(writeCommand, tableName)
                  Dim dequeue As Object() = Nothing
                  While Not ReportsDataQueue.IsEmpty
                    If ReportsDataQueue.TryDequeue(dequeue) Then
                      ExecuteInsertQuery(writeCommand, dequeue)
                    End If ' ReportsDataQueue.TryDequeue
                  End While ' reportsDataQueue.IsEmpty

                End If ' DataFileMaintenance.TableExists
              Next
            End Using ' writeCommand
          End Using ' writeConnection
        End Using ' readCommand
      End Using ' readConnection

      ' Finalize the migration process.
      SetLastReportsMigrationDate(newEngine, type, Date.UtcNow)

      ' Migration is completed.
      Return True

    End If ' File.Exists
    Return False
  End Function ' MigrateReportDataFile

#End Region ' Public

#Region " Private "

  ''' <summary>
  ''' Prepares a reusable insert for one table. Parameters are named @ plus the column name, added
  ''' in schema column order, and typed from each column's .NET type. Callers must put values in
  ''' that same order.
  ''' </summary>
  Private Sub InitializeParameters(ByRef command As IDbCommand, ByVal tableName As String)
    ' Does nothing for a null command, a command without a connection, or an empty table name; the
    ' previous command text and parameters then stay as they were.
    If command IsNot Nothing AndAlso command.Connection IsNot Nothing AndAlso Not String.IsNullOrEmpty(tableName) Then
      command.Parameters.Clear()

      Dim dataSet = DataFileMaintenance.GetTableSchema(command, tableName)
      Dim table = dataSet.Tables(0)

      Dim paramBuilder As New Text.StringBuilder
      Dim columnBuilder As New Text.StringBuilder

      ' Initialize re-used command.
      If command.GetType Is GetType(SQLiteCommand) Then
        ' SQLite gets REPLACE INTO, so a row whose key already exists in the target replaces it
        ' instead of failing. SQL Server Compact gets a plain INSERT.
        columnBuilder.Append("REPLACE INTO ")
      Else
        columnBuilder.Append("INSERT INTO ")
      End If ' command.GetType
      ' No column list is given, so the parameters must cover every column of the table in schema
      ' order.
      columnBuilder.Append(tableName).Append(" VALUES (")

      ' For a table T with columns ID and Name, the text becomes INSERT INTO T VALUES (@ID,
      ' @Name). Parameters are only added for the two handled command types.
      For Each column As DataColumn In table.Columns
        paramBuilder.Clear().Append("@"c).Append(column.ColumnName)
        columnBuilder.Append(paramBuilder.ToString()).Append(","c).Append(" "c)
        If command.GetType Is GetType(SqlCeCommand) Then
          command.Parameters.Add(New SqlCeParameter(paramBuilder.ToString, column.DataType.ToSqlDbType))
        ElseIf command.GetType Is GetType(SQLiteCommand) Then
          command.Parameters.Add(New SQLiteParameter(paramBuilder.ToString, column.DataType.ToDbType))
        End If ' command.GetType
      Next ' column
      ' Drops the trailing comma and space left by the loop before closing the value list.
      columnBuilder.Remove(columnBuilder.Length - 2, 2).Append(")"c)
      command.CommandText = columnBuilder.ToString
    End If ' command.Parameters Is Nothing
  End Sub ' InitializeParameters

  ''' <summary>
  ''' Opens a reader over one whole table on the given command. It returns Nothing for a null
  ''' command, and other command types throw NotSupportedException.
  ''' </summary>
  Private Function GetDataReader(ByRef command As IDbCommand, ByVal tableName As String) As Common.DbDataReader
    If command IsNot Nothing Then
      command.Parameters.Clear()
      Dim reader As Common.DbDataReader
      ' The transaction of a previous call is released before a new one begins.
      If command.Transaction IsNot Nothing Then
        command.Transaction.Dispose()
        command.Transaction = Nothing
      End If ' command.Transaction IsNot Nothing
      ' On SQL Server Compact, an existing index named index_IDArchived_ plus the table name is
      ' set on the command. Otherwise the index name is cleared, so the previous table's index is
      ' not carried over.
      If command.GetType Is GetType(SqlCeCommand) Then
        Dim indexName As String = $"index_IDArchived_{tableName}"
        If DataFileMaintenance.IndexExists(command, tableName, indexName) Then
          CType(command, SqlCeCommand).IndexName = indexName
        Else
          CType(command, SqlCeCommand).IndexName = String.Empty
        End If ' DataFileMaintenance.IndexExists
        ' Tables with a SyncVersion column are read in ascending SyncVersion order through a text
        ' query. The rest are opened directly as a table.
        If DataFileMaintenance.ColumnExists(command, tableName, "SyncVersion") Then
          command.CommandType = CommandType.Text
          command.CommandText = $"SELECT * FROM {tableName} ORDER BY SyncVersion ASC"
        Else
          command.CommandType = CommandType.TableDirect
          command.CommandText = tableName
        End If ' DataFileMaintenance.ColumnExists
        ' Each read runs inside its own transaction on the read connection, which is disposed at
        ' the next call.
        command.Transaction = command.Connection.BeginTransaction()

        reader = CType(command, SqlCeCommand) _
                 .ExecuteResultSet(ResultSetOptions.Scrollable)

      ElseIf command.GetType Is GetType(SQLiteCommand) Then
        ' SELECT * returns columns in table order, which is the order the callers' column mapping
        ' indexes by.
        command.CommandText = $"SELECT * FROM {tableName}"
        command.Transaction = command.Connection.BeginTransaction()
        reader = command.ExecuteReader()
      Else
        Throw New NotSupportedException($"{NameOf(GetDataReader)} does not support the following command type: '{command.GetType().FullName}'")
      End If ' command.GetType Is GetType(SqlCeCommand)  
      Return reader
    End If ' command Is Nothing
    Return Nothing
  End Function ' GetDataReader

  ''' <summary>
  ''' Binds values to the prepared parameters by position and runs the insert, returning the rows
  ''' affected. A null command, null or empty values, or a count mismatch without ignoreCountCheck
  ''' return Nothing, which is 0 as an Integer.
  ''' </summary>
  Private Function ExecuteInsertQuery(ByRef command As IDbCommand,
                                      ByVal values As Object(),
                                      Optional ByVal ignoreCountCheck As Boolean = False) As Integer
    If command IsNot Nothing AndAlso values IsNot Nothing AndAlso values.Length > 0 Then
      ' With ignoreCountCheck the loop still reads one value per parameter, so values must be at
      ' least as long as the parameter list.
      If ignoreCountCheck OrElse command.Parameters.Count = values.Length Then
        If command.GetType Is GetType(SqlCeCommand) Then
          For i = 0 To command.Parameters.Count - 1
            CType(command.Parameters.Item(i), SqlCeParameter).Value = values(i)
          Next ' values
        ElseIf command.GetType Is GetType(SQLiteCommand) Then
          For i = 0 To command.Parameters.Count - 1
            CType(command.Parameters.Item(i), SQLiteParameter).Value = values(i)
          Next ' values
        End If ' command.GetType
        Return command.ExecuteNonQuery
      End If ' ignoreCountCheck OrElse command.Parameters.Count = values.Length
    End If ' command Is Nothing AndAlso values Is Nothing AndAlso values.Length = 0
    Return Nothing
  End Function ' ExecuteInsertQuery

  ''' <summary>
  ''' Sums the row counts of every table in Properties.Tables that exists in the command's file;
  ''' absent tables add nothing. For example, tables with 100, 0 and 50 rows give 150, the divisor
  ''' in ProgressPercentage.
  ''' </summary>
  Private Sub CalculateProgressTotal(ByRef command As IDbCommand)
    If command IsNot Nothing Then
      command.Parameters.Clear()
      ' Reset first, so a repeated migration does not add onto the previous total.
      s_migrationProgressTotal = 0

      If command.GetType Is GetType(SqlCeCommand) OrElse command.GetType Is GetType(SQLiteCommand) Then
        For Each tableName In Properties.Tables
          If DataFileMaintenance.TableExists(command, tableName) Then
            command.CommandText = $"SELECT COUNT(*) FROM {tableName}"
            ' ExecuteScalar returns an Object, which is converted to Integer when added.
            s_migrationProgressTotal += command.ExecuteScalar
          End If ' DataFileMaintenance.TableExists
        Next ' tableName
      Else
        Throw New NotSupportedException($"{NameOf(CalculateProgressTotal)} does not support the following command type: '{command.GetType().FullName}'")
      End If ' command.GetType Is GetType(SqlCeCommand)
    End If ' command Is Nothing
  End Sub ' CalculateProgressTotal

  ''' <summary>
  ''' Writes the main migration date into LocalSettings by updating the row, then inserting it when
  ''' no row matched. Only SQLite is handled; other engines throw NotSupportedException, and a file
  ''' without LocalSettings is left unchanged.
  ''' </summary>
  Private Sub SetLastMigrationDate(ByVal engine As DataFileMaintenance.DataFileEngine, ByVal [date] As Date)
    Using connection As IDbConnection = DataFileMaintenance.GetConnection(engine)
      Using command As IDbCommand = connection.CreateCommand()
        Select Case engine
          Case DataFileMaintenance.DataFileEngine.SQLite
            If DataFileMaintenance.TableExists(command, "LocalSettings") Then
              command.CommandText = "UPDATE LocalSettings SET Name = @Name, Value = @Value WHERE Name = @Name"
              command.Parameters.Add(New SQLiteParameter("@Name", "LocalDataFileMigrationDate"))
              command.Parameters.Add(New SQLiteParameter("@Value", [date]))
              If command.ExecuteNonQuery = 0 Then
                ' The INSERT lists no columns, so it matches only a LocalSettings table with
                ' exactly two columns, Name then Value. It reuses the parameters from the UPDATE.
                command.CommandText = "INSERT INTO LocalSettings VALUES (@Name, @Value)"
                command.ExecuteNonQuery()
              End If ' command.ExecuteNonQuery = 0
            End If ' DataFileMaintenance.TableExists
          Case Else
            Throw New NotSupportedException($"{NameOf(SetLastMigrationDate)} does not support the following data file engine: '{engine}'")
        End Select
      End Using ' command
    End Using ' connection
  End Sub ' SetLastMigrationDate

  ''' <summary>
  ''' Sets the last migration date into the given database connection.
  ''' </summary>
  ''' <param name="engine">Data file engine to use.</param>
  ''' <param name="date">Date to set as migration date.</param>
  ''' <remarks>Any old data file connections must be closed.</remarks>
  Private Sub SetLastLoginMigrationDate(ByVal engine As DataFileMaintenance.DataFileEngine, ByVal [date] As Date)
    ' The data file engine has already been updated in the configuration, thus the login connection will always have the new engine.
    Using connection As IDbConnection = DataFileMaintenance.GetLoginConnection(engine)
      ' Same update-then-insert as SetLastMigrationDate, on the login file with its own setting
      ' name.
      Using command As IDbCommand = connection.CreateCommand()
        Select Case engine
          Case DataFileMaintenance.DataFileEngine.SQLite
            If DataFileMaintenance.TableExists(command, "LocalSettings") Then
              command.CommandText = "UPDATE LocalSettings SET Name = @Name, Value = @Value WHERE Name = @Name"
              command.Parameters.Add(New SQLiteParameter("@Name", "LocalLoginDataFileMigrationDate"))
              command.Parameters.Add(New SQLiteParameter("@Value", [date]))
              If command.ExecuteNonQuery = 0 Then
                command.CommandText = "INSERT INTO LocalSettings VALUES (@Name, @Value)"
                command.ExecuteNonQuery()
              End If ' command.ExecuteNonQuery = 0
            End If ' DataFileMaintenance.TableExists

          Case Else
            Throw New NotSupportedException($"{NameOf(SetLastLoginMigrationDate)} does not support the following data file engine: '{engine}'")
        End Select

      End Using ' command
    End Using ' connection
  End Sub ' SetLastLoginMigrationDate

  ''' <summary>
  ''' Update-then-insert into the report file of the given type. Only SQLite is handled.
  ''' </summary>
  Private Sub SetLastReportsMigrationDate(ByVal engine As DataFileMaintenance.DataFileEngine, ByVal type As LocalReportStorage.DBConnections, ByVal [date] As Date)
    ' CustomReports maps to its own name, and every other type maps to the templates name,
    ' matching what the two date getters read.
    Dim settingName As String = If(type = LocalReportStorage.DBConnections.CustomReports,
      "LocalCustomReportsMigrationDate",
      "LocalReportTemplatesMigrationDate")

    Using connection As IDbConnection = LocalReportStorage.GetConnection(engine, type)
      Using command As IDbCommand = connection.CreateCommand()
        Select Case engine
          Case DataFileMaintenance.DataFileEngine.SQLite
            If DataFileMaintenance.TableExists(command, "LocalSettings") Then
              command.CommandText = "UPDATE LocalSettings SET Name = @Name, Value = @Value WHERE Name = @Name"
              command.Parameters.Add(New SQLiteParameter("@Name", settingName))
              command.Parameters.Add(New SQLiteParameter("@Value", [date]))
              If command.ExecuteNonQuery = 0 Then
                command.CommandText = "INSERT INTO LocalSettings VALUES (@Name, @Value)"
                command.ExecuteNonQuery()
              End If ' command.ExecuteNonQuery = 0
            End If ' DataFileMaintenance.TableExists

          Case Else
            Throw New NotSupportedException($"{NameOf(SetLastReportsMigrationDate)} does not support the following data file engine: '{engine}'")
        End Select

      End Using ' command
    End Using ' connection
  End Sub ' SetLastReportsMigrationDate

  ''' <summary>
  ''' Compares row counts table by table between the old and new main data files and returns the
  ''' names whose counts differ. Tables missing from either file are not compared, and an empty
  ''' array means every compared count matched.
  ''' </summary>
  Private Function VerifyMigrationConsistency(ByVal oldEngine As DataFileMaintenance.DataFileEngine,
                                              ByVal newEngine As DataFileMaintenance.DataFileEngine) As String()
    Dim failedTables As New List(Of String)
    Dim countQuery As String = "SELECT COUNT(*) FROM {0}"

    Using oldConnection As IDbConnection = DataFileMaintenance.GetConnection(oldEngine)
      Using newConnection As IDbConnection = DataFileMaintenance.GetConnection(newEngine)

        For Each tableName In Properties.Tables
          Using oldCommand As IDbCommand = oldConnection.CreateCommand()
            Using newCommand As IDbCommand = newConnection.CreateCommand()
              If DataFileMaintenance.TableExists(oldCommand, tableName) AndAlso
                 DataFileMaintenance.TableExists(newCommand, tableName) Then
                oldCommand.CommandText = String.Format(countQuery, tableName)
                newCommand.CommandText = String.Format(countQuery, tableName)

                Dim oldCount = CInt(oldCommand.ExecuteScalar)
                Dim newCount = CInt(newCommand.ExecuteScalar)
                ' Only totals are compared, so a table with equal counts but different rows
                ' passes.
                If oldCount <> newCount Then
                  failedTables.Add(tableName)
                End If ' oldCount <> newCount
              End If ' DataFileMaintenance.TableExists
            End Using ' newCommand
          End Using ' oldCommand
        Next ' tableName
      End Using ' newConnection
    End Using ' oldConnection

    Return failedTables.ToArray
  End Function ' VerifyMigrationConsistency

#End Region ' Private

#End Region ' Migration

#Region " Bloating"

  ''' <summary>
  ''' Replaces the engine's data file with a new one and fills it with generated rows until the file
  ''' reaches targetSizeBytes. Rows go in batches of 5000 per transaction, one table per batch,
  ''' cycling through Properties.SyncTables.
  ''' </summary>
  Friend Sub BloatDataFile(ByVal engine As DataFileMaintenance.DataFileEngine, ByVal targetSizeBytes As Long)
    Try
      ' Makes IsMigrating True for the whole run; the outer Finally clears it.
      s_isBloatingDataFile = True
      Dim defaultTable As String = Properties.SyncTables.First
      Dim localPath = DataFileMaintenance.GetLocalPath(engine)
      ' Created before the file is deleted. Refresh after each batch re-reads the length of the
      ' new file at the same path.
      Dim dataFileInfo As New IO.FileInfo(localPath)

      ' Delete old data file.
      DataFileMaintenance.CloseConnections(engine)
      ' Existing contents are lost: connections are closed so the file can be deleted, and then an
      ' empty file with the current schema is created.
      File.Delete(localPath)
      DataFileMaintenance.CreateDataFile(engine)

      Using connection As IDbConnection = DataFileMaintenance.GetConnection(engine)
        ' The size is checked only between batches, so the file can pass the target by up to one
        ' batch's growth.
        While dataFileInfo.Length < targetSizeBytes
          Try
            Using command As IDbCommand = connection.CreateCommand()
              ' Each parameter is filled by its DbType. The batch's shared random string and bytes
              ' go into string and binary columns, while Guid and date columns get fresh values
              ' per row and all other types get False or 0.
              Using transaction As IDbTransaction = connection.BeginTransaction()
                command.Transaction = transaction

                InitializeParameters(command, defaultTable)

                Dim stringContent = GetRandomString(48)
                Dim binaryContent = GetRandomBytes(3840)

                For i = 1 To 5000
                  For Each parameter As IDbDataParameter In command.Parameters
                    Select Case parameter.DbType
                      Case DbType.Boolean
                        parameter.Value = False
                      Case DbType.Binary
                        parameter.Value = binaryContent
                      Case DbType.Date, DbType.DateTime, DbType.DateTime2
                        parameter.Value = Date.UtcNow
                      Case DbType.Guid
                        parameter.Value = Guid.NewGuid()
                      Case DbType.String
                        parameter.Value = stringContent
                      Case Else
                        parameter.Value = 0
                    End Select
                  Next ' parameter
                  command.ExecuteNonQuery()
                Next ' i

                transaction.Commit()
              End Using
            End Using
          Catch ceException As SqlCeException
            ' SQL Server Compact's maximum-size error ends the filling early. Any other failure
            ' moves on to the next table and the loop continues.
            If ceException.Message.Contains("The database file is larger than the configured maximum database size.") Then
              Exit While
            End If
          Catch
            ' Ignore and continue...
          Finally
            ' The table advances after every batch, failed or not: with SyncTables (A, B, C) the
            ' order is A, B, C, A. Under Option Compare Text the comparison with Last is
            ' case-insensitive.
            defaultTable = If(defaultTable = Properties.SyncTables.Last,
                              Properties.SyncTables.First,
                              Properties.SyncTables(Array.IndexOf(Properties.SyncTables, defaultTable) + 1))
            dataFileInfo.Refresh()
          End Try
        End While
      End Using

    Finally
      ' Runs even when filling fails, bringing the rebuilt file's schema up to date.
      s_isBloatingDataFile = False
      DataFileMaintenance.UpdateDatabaseSchema(engine)
    End Try
  End Sub ' BloatDataFile

#End Region ' Bloating

#Region " Helpers "

  ''' <summary>
  ''' Checks if there is enough disk space left to complete migration. 
  ''' </summary>
  ''' <param name="oldEngine">Current data file engine.</param>
  Private Sub CheckAvailableDriveSpace(ByVal oldEngine As DataFileMaintenance.DataFileEngine)
    ' Required space is 1.25 times the old file's size, so an 800,000,000-byte file needs
    ' 1,000,000,000 bytes free.
    Const FACTOR_ROOM As Single = 1.25

    Dim freeDriveSpaceInBytes As Long = DataFileMaintenance.GetAvailableDriveSpace()
    Dim currentFileSizeInBytes As Long = DataFileMaintenance.GetDataFileSize(oldEngine)
    Dim expectedFileSizeInBytes As Long = CLng(currentFileSizeInBytes * FACTOR_ROOM)

    ' The shortfall is shown in decimal units: with 900,000,000 bytes free, the 100,000,000-byte
    ' gap shows as 100.00 MB. The limits are strict, so exactly 1,000,000 bytes is shown in KB.
    If expectedFileSizeInBytes > freeDriveSpaceInBytes Then
      ' Convert the difference in bytes to a user-friendly representation.
      Dim difference As Long = expectedFileSizeInBytes - freeDriveSpaceInBytes
      Dim unitString As String
      Select Case difference
        Case Is > 1000000000 ' Gigabytes
          unitString = ((difference / (1000 * 1000 * 1000)).ToString("N2") & " GB")
        Case Is > 1000000 ' Megabytes
          unitString = ((difference / (1000 * 1000)).ToString("N2") & " MB")
        Case Is > 1000 ' Kilobytes
          unitString = ((difference / 1000).ToString("N2") & " KB")
        Case Else ' Bytes
          unitString = (difference.ToString("N2") & " B")
      End Select
      Throw New IOException($"Not enough disk space to upgrade data file. Additional {unitString} of disk space is required.")
    End If ' expectedFileSizeInBytes > freeDriveSpaceInBytes
  End Sub ' CheckAvailableDriveSpace

#End Region ' Helpers

#Region " Non-Public "

#Region " Random "

  Private Function GetRandomBytes(ByVal length As Integer) As Byte()
    ' New Byte(length) declares the upper bound, so the array holds length + 1 bytes, all
    ' non-zero.
    Dim bytes = New Byte(length) {}
    s_rng.GetNonZeroBytes(bytes)
    Return bytes
  End Function ' GetRandomBytes

  ''' <summary>
  ''' Random bytes are decoded as UTF-8. Invalid sequences become replacement characters, so the
  ''' string's length need not equal length.
  ''' </summary>
  Private Function GetRandomString(ByVal length As Integer) As String
    Return Encoding.UTF8.GetString(GetRandomBytes(length))
  End Function ' GetRandomString

#End Region ' Random

#Region " Workers "

#Region " Read "

  ''' <summary>
  ''' Producer side of the main migration, run on a pool thread at lowest priority. It counts rows
  ''' for progress, then for each table maps old columns onto the target schema, queues every row,
  ''' and waits at the table boundary until the writer has drained that table. Exceptions other than
  ''' AbandonedMutexException reach OnReadCompleted as e.Error.
  ''' </summary>
  Private Sub OnReadWorkerDoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs)
    Dim defaultPriority = Thread.CurrentThread.Priority
    Dim hasIncompatibleSchema As Boolean

    Try
      Thread.CurrentThread.Priority = ThreadPriority.Lowest
      s_readState = State.Initializing
      s_readEngine = CType(e.Argument, DataFileMaintenance.DataFileEngine)
      ReadWorker.ReportProgress(s_writeProgress)
      ' Started is raised on the worker thread, not the starting thread, with the worker's
      ' DoWorkEventArgs.
      RaiseEvent Started(sender, e)

      ' One read connection serves every table. GetDataReader replaces the previous table's
      ' transaction each time.
      Using readConnection As IDbConnection = DataFileMaintenance.GetConnection(s_readEngine)
        Using readCommand As IDbCommand = readConnection.CreateCommand
          ' Calculate total progress units.
          CalculateProgressTotal(readCommand)
          ' Read data from old database and write to new data file.
          For Each tableName In s_tablesSequence
            s_readState = State.Busy
            ' Raised before the table is read. The writer treats equality with its own count,
            ' together with a stopped reader state, as the end of the current table.
            Interlocked.Increment(s_readTableIndex)
            ReadWorker.ReportProgress(s_readProgress)
            ' Cleanup data queue.
            Do While Not DataQueue.IsEmpty
              ' Clears rows the writer did not take, so nothing queued for an earlier table
              ' reaches the next one.
              Dim dummy As Object() = Nothing
              DataQueue.TryDequeue(dummy)
            Loop ' DataQueue

            ' Get both table schemas.
            hasIncompatibleSchema = False
            ' Either schema may come back as Nothing, and then the table is skipped with no rows
            ' queued.
            Dim oldTable = DataFileMaintenance.GetTableSchema(readCommand, tableName)?.Tables(0)
            Dim newTable = DataFileMaintenance.GetTableSchema(s_writeEngine, tableName)?.Tables(0)

            If oldTable IsNot Nothing AndAlso newTable IsNot Nothing Then
              ' Create column mapping.
              Dim lastColumnIndex = newTable.Columns.Count - 1
              ' Indexed by old ordinal; each slot holds the matching new ordinal.
              Dim columnMapping As Integer() = New Integer(lastColumnIndex) {}
              Try ' to map columns in old table schema into new table schema.
                For i = 0 To lastColumnIndex
                  Dim columnName = oldTable.Columns(i).ColumnName()
                  Dim oldColumn = oldTable.Columns(columnName)
                  Dim newColumn = newTable.Columns(columnName)
                  ' A column that cannot be matched by name, or an exception while matching, marks
                  ' the table incompatible. Its rows are then not copied, but both workers still
                  ' meet at the table boundary.
                  If oldColumn IsNot Nothing AndAlso newColumn IsNot Nothing Then
                    columnMapping(oldColumn.Ordinal) = newColumn.Ordinal
                  Else
                    hasIncompatibleSchema = True
                    Exit For
                  End If ' oldColumn IsNot Nothing AndAlso newColumn IsNot Nothing
                Next

              Catch
                hasIncompatibleSchema = True
              End Try

              If Not hasIncompatibleSchema Then
                ' Store data in queue.
                Using reader As Common.DbDataReader = GetDataReader(readCommand, tableName)
                  While reader.Read()
                    Dim values = New Object(lastColumnIndex) {}
                    For i = 0 To lastColumnIndex
                      ' Each row array has the new table's column count and is filled through the
                      ' mapping, so the writer can bind it by position.
                      values(columnMapping(i)) = reader.GetValue(i)
                    Next ' i
                    DataQueue.Enqueue(values)
                    ' Only the reader thread writes this counter; ProgressPercentage reads it from
                    ' other threads.
                    s_readProgress = s_readProgress + 1
                  End While ' reader.Read()
                End Using ' reader
              End If ' Not hasIncompatibleSchema
            End If ' oldTable IsNot Nothing AndAlso newTable IsNot Nothing

            ' Waiting is a Stopped bit. Together with an empty queue and matching table counts, it
            ' lets the writer finish the table.
            s_readState = State.Waiting
            ReadWorker.ReportProgress(s_readProgress)

            ' Wait for data to be written into new data file.
            If s_writeHandle Is Nothing OrElse s_writeState = State.Error Then
              ' A missing write handle or a failed writer ends reading early, and a canceled
              ' writer makes the reader return at once. Otherwise SignalAndWait sets the read
              ' handle and blocks until the writer sets the write handle, so neither side starts
              ' the next table alone.
              Exit For
            ElseIf s_writeState = State.Canceled Then
              Return
            ElseIf Not WaitHandle.SignalAndWait(s_readHandle, s_writeHandle, WAIT_HANDLE_TIMEOUT, False) Then
              ' The TimeoutException reaches OnReadCompleted as e.Error, where it is logged and
              ' rethrown.
              Throw New TimeoutException()
            End If ' s_writeHandle IsNot Nothing AndAlso
          Next ' tableName

        End Using ' readCommand
      End Using ' readConnection
    Catch exception As Threading.AbandonedMutexException
      ' Only an abandoned mutex becomes Aborted here, and the completion handler keeps that state.
      s_readState = State.Aborted
    Finally
      Thread.CurrentThread.Priority = defaultPriority
    End Try
  End Sub ' OnReadWorkerDoWork

#End Region ' Read

#Region " Write "

  ''' <summary>
  ''' Consumer side of the main migration. For each table in the same sequence, it opens a
  ''' connection and transaction, inserts queued rows until the reader has finished the table,
  ''' commits, and meets the reader at the boundary. After all tables it creates indexes, optimizes,
  ''' and deprecates the old data and sync log files.
  ''' </summary>
  Private Sub OnWriteWorkerDoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs)
    Dim defaultPriority = Thread.CurrentThread.Priority
    Try
      Thread.CurrentThread.Priority = ThreadPriority.Normal
      s_writeState = State.Initializing
      s_writeEngine = CType(e.Argument, DataFileMaintenance.DataFileEngine)
      ' Reset per run, so the priority signal is given again in each migration.
      s_isPriorityTablesMigrated = False

      WriteWorker.ReportProgress(s_writeProgress, Nothing)
      Dim writeTableIndex As Integer = 0
      For Each tableName In s_tablesSequence
        s_writeState = State.Busy
        writeTableIndex += 1
        WriteWorker.ReportProgress(s_writeProgress)

        ' Check if priority tables have been migrated.
        If Not s_isPriorityTablesMigrated Then
          ' Reaching the first table outside the priority list shows that every priority table has
          ' been written, since the sequence lists them first. The signal is given before that
          ' table is copied. If every table is a priority table, waiters are released only by
          ' OnWriteCompleted.
          If Not Properties.SyncTablesPriority.Contains(tableName) Then
            ' All priority tables are done.
            s_isPriorityTablesMigrated = True
            ' Releases one caller of AwaitPriorityTablesCompleted. PriorityTablesCompleted is
            ' raised on the worker thread.
            s_eventHandle.Set()
            RaiseEvent PriorityTablesCompleted(sender, New EventArgs)
          End If ' Properties.SyncTablesPriority.Contains
        End If ' Not s_isPriorityTablesMigrated

        ' Don't create indexes on tables on the first migration phase; otherwise, 
        ' data import operations become very slow due to the index rebuild on every insert.
        Dim ignoreCountCheck As Boolean = tableName = "LocalSettings"

        ' Write data to new data file.
        Using writeConnection As IDbConnection = DataFileMaintenance.GetConnection(s_writeEngine)
          ' Every table gets its own connection and transaction, so each table is committed
          ' separately and a later error does not undo tables already written.
          Using writeCommand As IDbCommand = writeConnection.CreateCommand
            Using writeTransaction = writeConnection.BeginTransaction()
              writeCommand.Transaction = writeTransaction

              ' A table missing from the new file is not written, and the writer goes straight to
              ' the boundary.
              If DataFileMaintenance.TableExists(writeCommand, tableName) Then
                InitializeParameters(writeCommand, tableName)
                Dim dequeue As Object() = Nothing
                ' The drain loop ends only when three things hold: the queue is empty; the reader
                ' has started this same table, or has failed, been canceled or aborted; and the
                ' reader is in a stopped state such as Waiting. For example, with both on table 3
                ' and the reader still Busy, the writer keeps polling every 50 ms.
                Try
                  ' Sync migration queue.
                  Do
                    ' Wait for the queue to fill up or to stop migration.
                    If DataQueue.IsEmpty Then Thread.Sleep(50)
                    While DataQueue.TryDequeue(dequeue)
                      ' For LocalSettings (name compared case-insensitively) the count check is
                      ' skipped. Each insert's rows-affected count is added to the write progress.
                      s_writeProgress += ExecuteInsertQuery(writeCommand, dequeue, ignoreCountCheck)
                    End While
                  Loop Until DataQueue.IsEmpty AndAlso (Thread.VolatileRead(s_readTableIndex) = writeTableIndex OrElse (s_readState And (State.Error Or State.Canceled Or State.Aborted)) > 0) AndAlso (s_readState And (State.Error Or State.Canceled Or State.Stopped Or State.Aborted)) > 0
                Catch ex As Exception
                  Throw
                Finally
                  ' The commit sits in Finally, so rows inserted before an exception are kept
                  ' while the exception still propagates to OnWriteCompleted.
                  writeCommand.Transaction.Commit()
                End Try
              End If ' DataFileMaintenance.TableExists

              writeConnection.Close()

            End Using ' writeTransaction
          End Using ' writeCommand
        End Using ' writeConnection

        s_writeState = State.Waiting
        WriteWorker.ReportProgress(s_writeProgress)

        ' Mirror of the reader's boundary. A missing read handle or a failed reader skips to
        ' indexing, a canceled reader makes the writer return, and otherwise the writer sets its
        ' handle and waits for the reader's.
        If s_readHandle Is Nothing OrElse s_readState = State.Error Then
          Exit For
        ElseIf s_readState = State.Canceled Then
          Return
        ElseIf Not WaitHandle.SignalAndWait(s_writeHandle, s_readHandle, WAIT_HANDLE_TIMEOUT, False) Then
          Throw New TimeoutException()
        End If
      Next ' tableName

      ' Create indexes once done.
      s_writeState = State.Indexing
      WriteWorker.ReportProgress(s_writeProgress)
      ' Indexes are built only after all rows are in, for every table of Properties.Tables that
      ' has a schema in the new file.
      For Each tableName In Properties.Tables
        Using writeConnection As IDbConnection = DataFileMaintenance.GetConnection(s_writeEngine)
          Using writeCommand = writeConnection.CreateCommand()
            Using tableSchema = DataFileMaintenance.GetTableSchema(writeCommand, tableName)
              If tableSchema IsNot Nothing Then
                If tableSchema.Tables.Count > 0 Then
                  DataFileMaintenance.CreateIndexes(writeCommand, tableSchema.Tables(0))
                End If
              End If
            End Using

            writeConnection.Close()
          End Using ' writeCommand
        End Using ' writeConnection
      Next ' tableName

      ' Optimize the database to free up unused disk space.
      s_writeState = State.Optimizing
      WriteWorker.ReportProgress(s_writeProgress)
      DataFileMaintenance.OptimizeDatabase(CType(e.Argument, DataFileMaintenance.DataFileEngine))

      ' Finalize the migration process.
      s_writeState = State.Finalizing
      WriteWorker.ReportProgress(s_writeProgress)
      ' The old engine's connections are closed before its data file and sync log are deprecated.
      ' The migration date itself is written later, in OnWriteCompleted.
      DataFileMaintenance.CloseConnections(s_readEngine)
      DataFileMaintenance.DeprecateFile(DataFileMaintenance.GetLocalPath(s_readEngine))
      DataFileMaintenance.DeprecateFile(DataFileMaintenance.GetSyncLogPath(s_readEngine))

    Catch exception As Threading.AbandonedMutexException
      ' As in the reader, only an abandoned mutex maps to Aborted.
      s_writeState = State.Aborted
    Finally
      Thread.CurrentThread.Priority = defaultPriority
    End Try
  End Sub ' OnWriteWorkerDoWork

#End Region ' Write

#Region " Progress "

  ''' <summary>
  ''' Both progress handlers report the combined percentage and pass the reporting worker's State as
  ''' user state, so listeners see read and write states interleaved.
  ''' </summary>
  Private Sub OnReadProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)
    RaiseEvent ProgressChanged(Nothing, New ProgressChangedEventArgs(ProgressPercentage, s_readState))
  End Sub ' OnReadProgressChanged

  Private Sub OnWriteProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)
    RaiseEvent ProgressChanged(Nothing, New ProgressChangedEventArgs(ProgressPercentage, s_writeState))
  End Sub ' OnWriteProgressChanged

#End Region ' Progress

#Region " Complete "

  ''' <summary>
  ''' Settles the reader's final state. An error is logged to a web service (failures of that
  ''' logging are ignored) and then rethrown from the completion handler. Otherwise, a reader abort
  ''' or writer error gives Aborted, a cancel gives Canceled, and anything else gives Completed.
  ''' </summary>
  Private Sub OnReadCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
    Try
      If e.Error IsNot Nothing Then
        s_readState = State.Error

        ' Log exception at backend.
        Try
          Using proxy As New DalraBex.DataUtilities.DratelorWS.DratelorServices
            proxy.LogException2(Properties.AppName,
                                $"{Properties.CurrentUserName} (Version: {My.Application.Info.Version.ToString(3)})",
                                Properties.CurrentCompanyID,
                                e.Error.StackTrace,
                                e.Error.GetType.FullName,
                                e.Error.Source,
                                e.Error.TargetSite?.Name,
                                e.Error.Message,
                                e.Error.InnerException?.Message,
                                e.Error.InnerException?.StackTrace,
                                String.Empty,
                                String.Empty,
                                Nothing)
          End Using ' proxy

        Catch
          ' Ignore
        End Try

        Throw e.Error

      ElseIf s_readState = State.Aborted OrElse s_writeState = State.Error Then
        s_readState = State.Aborted

      ElseIf e.Cancelled OrElse s_readState = State.Canceled Then
        s_readState = State.Canceled

      Else
        s_readState = State.Completed
      End If ' e.Error IsNot Nothing

    Finally
      ' The worker and its handle are discarded even on error, so the next ReadWorker access
      ' builds fresh ones and resets the state to Idle.
      s_readWorker.Dispose()
      s_readHandle.Dispose()
      s_readWorker = Nothing
      s_readHandle = Nothing

    End Try
  End Sub ' OnReadCompleted

  ''' <summary>
  ''' Settles the writer's final state in the same order as the reader. The migration date is
  ''' written only on success, so a failed, aborted or canceled run records no date.
  ''' </summary>
  Private Sub OnWriteCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
    Try
      If e.Error IsNot Nothing Then
        s_writeState = State.Error

        ' Log exception at backend.
        Try
          Using proxy As New DalraBex.DataUtilities.DratelorWS.DratelorServices
            proxy.LogException2(Properties.AppName,
                                $"{Properties.CurrentUserName} (Version: {My.Application.Info.Version.ToString(3)})",
                                Properties.CurrentCompanyID,
                                e.Error.StackTrace,
                                e.Error.GetType.FullName,
                                e.Error.Source,
                                e.Error.TargetSite?.Name,
                                e.Error.Message,
                                e.Error.InnerException?.Message,
                                e.Error.InnerException?.StackTrace,
                                String.Empty,
                                String.Empty,
                                Nothing)
          End Using ' proxy

        Catch
          ' Ignore
        End Try

        Throw e.Error

      ElseIf s_writeState = State.Aborted OrElse s_readState = State.Error Then
        s_writeState = State.Aborted

      ElseIf e.Cancelled OrElse s_readState = State.Canceled Then
        s_writeState = State.Canceled

      Else
        SetLastMigrationDate(s_writeEngine, Date.UtcNow)
        s_writeState = State.Completed
      End If ' e.Error IsNot Nothing

    Finally
      ' Everything in Finally runs even when the error is rethrown: priority waiters are released,
      ' the worker, handle and queue are dropped, the engines reset to Undefined, Completed is
      ' raised, and the task completes, all before the exception leaves the handler.
      s_eventHandle.Set()
      s_migrationStopwatch?.Stop()
      s_writeWorker?.Dispose()
      s_writeHandle?.Dispose()
      s_writeWorker = Nothing
      s_writeHandle = Nothing

      s_dataQueue = Nothing
      s_readEngine = DataFileMaintenance.DataFileEngine.Undefined
      s_writeEngine = DataFileMaintenance.DataFileEngine.Undefined

      ' Completed carries the error, the worker's own cancellation flag, and the final State as
      ' user state.
      RaiseEvent Completed(Nothing, New AsyncCompletedEventArgs(e.Error, e.Cancelled, s_writeState))
      ' TrySetResult leaves an already completed task unchanged.
      s_migrationTaskSource?.TrySetResult(s_writeState)
    End Try
  End Sub ' OnWriteCompleted

  ''' <summary>
  ''' Sets the same event as the write worker, releasing one thread blocked in
  ''' AwaitPriorityTablesCompleted.
  ''' </summary>
  Private Sub OnPriorityTablesCompleted(ByVal sender As Object, ByVal e As EventArgs)
    s_eventHandle.Set()
  End Sub ' OnPriorityTablesCompleted

#End Region ' Complete

#End Region ' Workers

#End Region ' Non-Public

#Region " Enums "

  ''' <summary>
  ''' Bit flags, so a state can be tested by masking: (state And Stopped) = 0 means the worker is
  ''' active.
  ''' </summary>
  <Flags()> Public Enum State
    Unknown = 0
    Idle = 1 << 0
    Initializing = 1 << 1
    Busy = 1 << 2
    Waiting = 1 << 3
    Completed = 1 << 4
    [Error] = 1 << 5
    Canceled = 1 << 6
    Aborted = 1 << 7
    ''' <summary>
    ''' Combines Idle, Waiting, Completed, Error, Canceled and Aborted: 1 + 8 + 16 + 32 + 64 + 128 =
    ''' 249. Waiting counts as stopped, so a worker paused at a table boundary lets its partner
    ''' finish the table.
    ''' </summary>
    Stopped = Idle Or Waiting Or Completed Or [Error] Or Canceled Or Aborted
    ''' <summary>
    ''' Indexing, Verifying, Optimizing and Finalizing lie outside Stopped, so IsMigrating stays
    ''' True while the writer does its closing steps.
    ''' </summary>
    Indexing = 1 << 8
    Verifying = 1 << 9
    Optimizing = 1 << 10
    Finalizing = 1 << 11
  End Enum ' State

#End Region ' Enums

End Module ' Migration
End Namespace ' DalraBex.DataUtilities
