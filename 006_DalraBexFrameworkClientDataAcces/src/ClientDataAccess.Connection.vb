' Builds SQLite connections from one of three stored connection strings, sizing the page cache
' from free physical memory and registering custom type mappings when the flags ask for them.
' Every public getter goes through CreateConnection, which opens the connection and attaches
' Disposed, Update and Trace handlers. Disposal detaches those handlers, and row updates on tables
' listed in Branches.LinkTypes trigger Branches.RefreshRecordCaches on the same connection. The
' connection string properties must be assigned before any getter runs, or CreateConnection
' throws.
Imports System.ComponentModel
Imports System.Data.SQLite
Imports System.Runtime.CompilerServices

''' <summary>
''' Exposes properties and methods for managing the connection and 
''' transaction to the local SQLite database.
''' </summary>
Public Module Connection

    ' 300ms is maximum ideal
    Private Const CONNECTION_STATEMENT_SLOW_THRESHOLD_MS As Int64 = 300

    ''' <summary>
    ''' Module-level, so one instance is shared by every caller in the process.
    ''' </summary>
    Public TransactionLocker As New Object

    Private ReadOnly Property ConnectionTimers As New Dictionary(Of Integer, Tuple(Of Stopwatch, String))

    Public Property ConnectionString As String = String.Empty
    Public Property LoginConnectionString As String = String.Empty
    Public Property SyncLogConnectionString As String = String.Empty

    Public ReadOnly Property DefaultConnectionFlags As SQLiteConnectionFlags
        Get
            ' UseConnectionTypes is the flag CreateConnection checks before registering its
            ' Boolean, DateTime, Decimal and Guid type mappings.
            Return SQLiteConnectionFlags.Default _
                Or SQLiteConnectionFlags.UseConnectionTypes _
                Or SQLiteConnectionFlags.RollbackOnException
        End Get
    End Property

    Private Sub StartConnectionTimer(ByVal connection As SQLiteConnection)
    End Sub

    Private Sub UpdateConnectionStatement(ByVal connection As SQLiteConnection, ByVal statement As String)
    End Sub

    Private Sub StopConnectionTimer(ByVal connection As SQLiteConnection)
    End Sub

    ''' <summary>
    ''' Each overload fills any omitted argument with the module's ConnectionString or
    ''' DefaultConnectionFlags, and each returns an already opened connection.
    ''' </summary>
    Public Function GetConnection() As SQLiteConnection
        Return CreateConnection(Connection.ConnectionString, Connection.DefaultConnectionFlags, True)
    End Function

    Public Function GetConnection(ByVal connectionString As String) As SQLiteConnection
        Return CreateConnection(connectionString, Connection.DefaultConnectionFlags, True)
    End Function

    Public Function GetConnection(ByVal connectionFlags As SQLiteConnectionFlags) As SQLiteConnection
        Return CreateConnection(Connection.ConnectionString, connectionFlags, True)
    End Function

    Public Function GetConnection(ByVal connectionString As String, ByVal connectionFlags As SQLiteConnectionFlags) As SQLiteConnection
        Return CreateConnection(connectionString, connectionFlags, True)
    End Function

    Public Function GetLoginConnection() As SQLiteConnection
        Return CreateConnection(Connection.LoginConnectionString, Connection.DefaultConnectionFlags, True)
    End Function

    Public Function GetSyncLogConnection() As SQLiteConnection
        Return CreateConnection(Connection.SyncLogConnectionString, Connection.DefaultConnectionFlags, True)
    End Function

    ''' <summary>
    ''' A null connection is ignored instead of being passed to SQLiteConnection.ClearPool.
    ''' </summary>
    Public Sub ClearPool(ByVal connection As SQLiteConnection)
        If connection IsNot Nothing Then
            SQLiteConnection.ClearPool(connection)
        End If
    End Sub

    Public Sub ClearAllPools()
        SQLiteConnection.ClearAllPools()
    End Sub

    Private Function CreateConnection(ByVal connectionString As String, _
                                      ByVal connectionFlags As SQLiteConnectionFlags, _
                                      ByVal open As Boolean) As SQLiteConnection
        ' An empty string is rejected the same way as Nothing, both with ArgumentNullException.
        If String.IsNullOrEmpty(connectionString) Then
            Throw New ArgumentNullException("connectionString")
        Else
            ' Integer division yields whole megabytes, for example 3000 MB available is over 2048,
            ' so "cache size=64000" is appended. The leading semicolon keeps it a separate key
            ' even when the caller's string has no trailing semicolon.
            Dim availableMegabytes As Long = CLng(My.Computer.Info.AvailablePhysicalMemory) \ 1024 \ 1024
            connectionString &= "; cache size=" & If(availableMegabytes > 4096, 256000 _
                                                         , If(availableMegabytes > 2048, 64000 _
                                                         , If(availableMegabytes > 1024, 32000 _
                                                         , 4000))) & ";"

            Dim result = New SQLiteConnection(connectionString) With _
            {
                .Flags = connectionFlags
            }

            StartConnectionTimer(result)

            ' Names come from ToSQLiteTypeName, for example DbType.Guid gives "GUID", so columns
            ' declared with those names are read back as the mapped DbType.
            If connectionFlags.HasFlag(SQLiteConnectionFlags.UseConnectionTypes) Then
                result.AddTypeMapping(ToSQLiteTypeName(DbType.Boolean), DbType.Boolean, True)
                result.AddTypeMapping(ToSQLiteTypeName(DbType.DateTime), DbType.DateTime, True)
                result.AddTypeMapping(ToSQLiteTypeName(DbType.Decimal), DbType.Decimal, True)
                result.AddTypeMapping(ToSQLiteTypeName(DbType.Guid), DbType.Guid, True)
            End If

            ' Disposed and Update are attached before Open, while Trace is attached only after
            ' Open returns, so a failed Open leaves just these two attached.
            AddHandler result.Disposed, AddressOf OnConnectionDisposed
            AddHandler result.Update, AddressOf OnConnectionUpdate

            If (open) Then
                result.Open()
                AddHandler result.Trace, AddressOf OnConnectionTrace
            End If

            Return result
        End If
    End Function

    Private Sub OnConnectionDisposed(ByVal sender As Object, ByVal e As EventArgs)
        ' Removing Trace is harmless when it was never attached, because RemoveHandler on an
        ' unattached handler does nothing.
        RemoveHandler CType(sender, SQLiteConnection).Disposed, AddressOf OnConnectionDisposed
        RemoveHandler CType(sender, SQLiteConnection).Update, AddressOf OnConnectionUpdate
        RemoveHandler CType(sender, SQLiteConnection).Trace, AddressOf OnConnectionTrace

        StopConnectionTimer(CType(sender, SQLiteConnection))
    End Sub

    Private Sub OnConnectionTrace(ByVal sender As Object, ByVal e As TraceEventArgs)
        UpdateConnectionStatement(CType(sender, SQLiteConnection), e.Statement)
    End Sub

    Private Sub OnConnectionUpdate(ByVal sender As Object, ByVal e As UpdateEventArgs)
        Dim connection = CType(sender, SQLiteConnection)

        Try
            ' Detaching first keeps writes made by RefreshRecordCaches on this connection from
            ' re-entering this handler. The Finally block reattaches it even if the refresh
            ' throws.
            RemoveHandler connection.Update, AddressOf OnConnectionUpdate

            ' The table name from the event is the lookup key, and updates to tables absent from
            ' LinkTypes are ignored.
            If Branches.LinkTypes.ContainsKey(e.Table) Then
                Branches.RefreshRecordCaches(connection, Branches.LinkTypes(e.Table))
            End If
        Finally
            AddHandler connection.Update, AddressOf OnConnectionUpdate
        End Try
    End Sub

End Module
