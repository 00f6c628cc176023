Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlServerCe
Imports System.Threading

<System.Obsolete("Deprecated. Use ClientDataAccess.Connection module instead.")> _
Public Class ConnectionPool
    ' Maps thread ID to connection.
    Private Shared s_threadConnectionMap As New Dictionary(Of Integer, SqlCeConnection)()
    ''' <summary>
    ''' Holds the Thread object for each ID so maintenance can test IsAlive. Both maps are changed
    ''' together under s_threadConnectionMapLocker.
    ''' </summary>
    Private Shared s_threadMap As New Dictionary(Of Integer, Thread)()
    Private Shared s_threadConnectionMapLocker As New Object()

    ''' <summary>
    ''' Returns the dictionary itself, not a copy.
    ''' </summary>
    Public Shared ReadOnly Property ThreadConnectionMap As Dictionary(Of Integer, SqlCeConnection)
        Get
            Return s_threadConnectionMap
        End Get
    End Property

    Private Shared s_connectionString As String

    Public Shared Property ConnectionString As String
        Get
            Return s_connectionString
        End Get
        Set
            s_connectionString = Value
        End Set
    End Property

    Public Sub New(ByVal dbConnectionString As String)
        ' Sets the shared string for every caller; the instance itself holds no state.
        s_connectionString = dbConnectionString
    End Sub

    ''' <summary>
    ''' Creates a new connection for the thread calling the method. If there is already a connection for the thread it is returned. 
    ''' </summary>
    Public Shared ReadOnly Property Connection() As SqlCeConnection
        Get
            Dim conn As SqlCeConnection = Nothing
            Dim threadId As Integer = Thread.CurrentThread.ManagedThreadId
            Dim connectionExist As Boolean

            SyncLock s_threadConnectionMapLocker
                connectionExist = s_threadConnectionMap.ContainsKey(threadId)
            End SyncLock

            ' Does the thread already have a connection?
            If connectionExist Then
                SyncLock s_threadConnectionMapLocker
                    conn = s_threadConnectionMap(threadId)
                    s_threadMap(threadId) = Thread.CurrentThread
                End SyncLock
                ' Is the connection closed?
                If conn.State = ConnectionState.Closed Then
                    ' Reopen the connection.
                    Try
                        ' A connection disposed by CloseAndDisposeAllThreadConnections throws here
                        ' instead of reopening.
                        conn.Open()
                    Catch ex As ObjectDisposedException
                        ' OK then, I'm not going to reopen it, I'm going to create a new one instead. 
                        conn = New SqlCeConnection(s_connectionString)
                        conn.Open()

                        ' Add the connection to the connection map for this thread.
                        SyncLock s_threadConnectionMapLocker
                            If s_threadConnectionMap.ContainsKey(threadId) Then
                                s_threadConnectionMap(threadId) = conn
                            Else
                                s_threadConnectionMap.Add(threadId, conn)
                            End If
                            If s_threadMap.ContainsKey(threadId) Then
                                s_threadMap(threadId) = Thread.CurrentThread
                            Else
                                s_threadMap.Add(threadId, Thread.CurrentThread)
                            End If
                        End SyncLock
                    End Try

                    ' Maintenance runs only when a connection was reopened or created, never when
                    ' an already open one is returned.
                    PerformThreadPoolMaintenance()
                End If
            Else
                ' There is no connection for this thread. Create one here. 
                conn = New SqlCeConnection(s_connectionString)
                ' Opened outside the lock, so a slow open does not hold up other threads waiting
                ' on the maps.
                conn.Open()

                ' Add it to the connection map.
                SyncLock s_threadConnectionMapLocker
                    If s_threadConnectionMap.ContainsKey(threadId) Then
                        s_threadConnectionMap(threadId) = conn
                    Else
                        s_threadConnectionMap.Add(threadId, conn)
                    End If
                    If s_threadMap.ContainsKey(threadId) Then
                        s_threadMap(threadId) = Thread.CurrentThread
                    Else
                        s_threadMap.Add(threadId, Thread.CurrentThread)
                    End If
                End SyncLock

                PerformThreadPoolMaintenance()
            End If
            Return conn
        End Get
    End Property

    ''' <summary>
    ''' Closes all connections in the ThreadConnectionMap
    ''' </summary>
    Public Shared Sub CloseAllThreadConnections()
        ' Entries stay in the map, so the Connection property reopens each one on its thread's
        ' next call.
        SyncLock s_threadConnectionMapLocker
            For Each kvp In s_threadConnectionMap
                kvp.Value.Close()
            Next
        End SyncLock

        ' The shared login connection is only closed here; its getter reopens it on the next use.
        s_sharedLoginConnection?.Close()
    End Sub

    ''' <summary>
    ''' Closes and disposes all connections in the ThreadConnectionMap.
    ''' </summary>
    Public Shared Sub CloseAndDisposeAllThreadConnections()
        ' Disposed connections stay in the map. The next Connection call on that thread gets
        ' ObjectDisposedException from Open and replaces the connection.
        SyncLock s_threadConnectionMapLocker
            For Each kvp In s_threadConnectionMap
                DisposeOfConnection(kvp.Value)
            Next
        End SyncLock

        s_sharedLoginConnection?.Close()
        s_sharedLoginConnection?.Dispose()
        s_sharedLoginConnection = Nothing
    End Sub

    ''' <summary>
    ''' Disposes and unmaps every connection whose thread has ended or has no entry in s_threadMap.
    ''' Keys are collected first and removed after the loop, because a Dictionary cannot change
    ''' while it is being enumerated.
    ''' </summary>
    Public Shared Sub PerformThreadPoolMaintenance()
        SyncLock s_threadConnectionMapLocker
            ' Create a list of threads to close.
            Dim threadList As New List(Of Integer)()

            ' Populate thread list.
            For Each kvp In s_threadConnectionMap
                If s_threadMap.ContainsKey(kvp.Key) Then
                    If Not s_threadMap(kvp.Key).IsAlive Then
                        ' Thread is no longer alive. 
                        ' Close connection and add the thread to the removal list.
                        DisposeOfConnection(kvp.Value)
                        threadList.Add(kvp.Key)
                    End If
                Else
                    ' There is no Thread in the mapping thread->thread for this connection.
                    ' Close connection and add the (connection) thread to the removal list.
                    DisposeOfConnection(kvp.Value)
                    threadList.Add(kvp.Key)
                End If
            Next

            ' Remove all pending threads from the mapping.
            For Each i As Integer In threadList
                s_threadMap.Remove(i)
                s_threadConnectionMap.Remove(i)
            Next
        End SyncLock
    End Sub

    ''' <summary>
    ''' Closed before it is disposed.
    ''' </summary>
    Private Shared Sub DisposeOfConnection(ByRef connection As SqlCeConnection)
        connection.Close()
        connection.Dispose()
    End Sub

    ' Some operations should be safe to perform on the same connection, no matter which
    ' thread is trying to access it.
    ' One example is logging in through the VPL. The login procedure usually consists of 
    ' several steps and methods. Some of these methods can be executed by different threads
    ' which, in this case, should use the same connection. For these methods, use the shared
    ' login connection instead.
    Private Shared s_sharedLoginConnectionString As String
    Private Shared s_sharedLoginConnection As SqlCeConnection
    Public Shared Property SharedLoginConnectionString As String
        Get
            Return s_sharedLoginConnectionString
        End Get
        Set
            s_sharedLoginConnectionString = Value
        End Set
    End Property
    Public Shared ReadOnly Property SharedLoginConnection As SqlCeConnection
        Get
            ' Created only once, so changing SharedLoginConnectionString later does not affect a
            ' connection that already exists.
            If s_sharedLoginConnection Is Nothing Then
                s_sharedLoginConnection = New SqlCeConnection(s_sharedLoginConnectionString)
            End If
            If s_sharedLoginConnection.State = ConnectionState.Closed Then
                s_sharedLoginConnection.Open()
            End If
            Return s_sharedLoginConnection
        End Get
    End Property


End Class
