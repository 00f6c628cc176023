Imports System.ComponentModel
Imports System.IO
Imports System.Windows.Forms
Imports DalraBex.Framework.ClientDataAccess
Imports System.Data.SQLite

Namespace DalraBex.DataUtilities

'Just a wrapper for the Synchronizer class in DalraBex.DataUtilities... 
'needed for bindings support in the main WinForms dev project
Public Class SyncManager

#Region "Private class variables"

    Private Shared s_lastSyncErrors As List(Of Exception)   'holds a list of errors that occurred during a sync
                                                            'the SyncManager object is destroyed and recreated after every sync
                                                            'so we need to maintain a static list

    'flag to suspend SyncProgressChanged event during Silent sync
    Private _suspendProgressEvents As Boolean = False

#End Region

#Region "Protected class variables"
    'Let the Synchronizer class handle most of the work 
    Protected Friend _synchronizer As DataUtilities.Synchronizer

#End Region

#Region "Events"

    'Event when the archive date changes
    Public Event ArchiveDateChanged As EventHandler

    'Event when data is purged
    Public Event DataPurged(ByVal tablesPurged() As String)

    'Event when data table has been verified for valid lookup values - after sync
    Public Event DataTableVerified As EventHandler

    'Event when data table is being verified for valid lookup values - after sync
    Public Event DataTableVerifying As EventHandler

    'Raised when the schema update manipulates data items...
    Public Event SchemaUpdateProgressChanged As ProgressChangedEventHandler

    'Raised when a synchronization has been completed
    Public Event SyncCompleted As EventHandler

    'Raised when the progress of a synchronization changes since we're not using Synchronizer's events
    'we will raise this to replace those events
    Public Event SyncProgressChanged As ProgressChangedEventHandler

    'Raised when the verification process starts
    Public Event VerificationStarted As CancelEventHandler

    'Raised when the progress of the verification process changes
    Public Event VerificationProgressChanged As ProgressChangedEventHandler

    'Raised when the verification process completes
    Public Event VerificationCompleted As AsyncCompletedEventHandler
#End Region

#Region "Public class variables"

    Public ReadOnly Property LastSyncLog As String

    Public ReadOnly Property SyncNotificationClientID As Guid

    Public ReadOnly Property OwnerForm As Form

#End Region

    Public Sub New(ByRef owner As Form, clientID As Guid)
        MyBase.New()

        _OwnerForm = owner
        _SyncNotificationClientID = clientID
        'instantiate the Synchronizer class
        _synchronizer = New DataUtilities.Synchronizer(owner, clientID, Properties.WS.Url, Properties.WS.Credentials)

        ' Delegate the following events to the Synchronizer object
        AddHandler _synchronizer.ArchiveDateChanged, AddressOf Synchronizer_ArchiveDateChanged
        AddHandler _synchronizer.DataPurged, AddressOf Synchronizer_DataPurged
        AddHandler _synchronizer.DataTableVerified, AddressOf Synchronizer_DataTableVerified
        AddHandler _synchronizer.DataTableVerifying, AddressOf Synchronizer_DataTableVerifying
        AddHandler _synchronizer.SchemaUpdateProgressChanged, AddressOf Synchronizer_SchemaUpdateProgressChanged
        AddHandler _synchronizer.SyncCompleted, AddressOf Synchronizer_SyncCompleted
        AddHandler _synchronizer.SyncProgressChanged, AddressOf Synchronizer_SyncProgressChanged
        AddHandler _synchronizer.VerificationStarted, AddressOf Synchronizer_VerificationStarted
        AddHandler _synchronizer.VerificationProgressChanged, AddressOf Synchronizer_VerificationProgressChanged
        AddHandler _synchronizer.VerificationCompleted, AddressOf Synchronizer_VerificationCompleted
    End Sub

#Region "Class Properties"
    Public ReadOnly Property LastSyncErrors As List(Of Exception)
        Get
            If s_lastSyncErrors Is Nothing Then
                s_lastSyncErrors = New List(Of Exception)
            End If
            Return s_lastSyncErrors
        End Get
    End Property

    Public ReadOnly Property LastSyncSuccessful As Boolean
        Get
            ' The getter never returns Nothing, so this is True before any sync has run and
            ' whenever the last sync recorded no errors.
            Return LastSyncErrors?.Count = 0
        End Get
    End Property

    Public Shared ReadOnly Property SafeSyncEnabled As Boolean
        Get
            ' Safe sync is indicated only by the file existing. Its contents are never read. The
            ' file name must match the one in SetSafeSyncStatus.
            Dim filename As String = Path.Combine(DataFileMaintenance.LocalDataFileDirectory, "ReadOnlyState.bin")
            If File.Exists(filename) Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

#End Region

    Public Shared Sub SetSafeSyncStatus(ByVal safeSyncOn As Boolean)

        Dim filename As String = Path.Combine(DataFileMaintenance.LocalDataFileDirectory, "ReadOnlyState.bin")

        ' Both branches check first, so turning the flag on or off twice in a row is harmless.
        If safeSyncOn Then
            If Not File.Exists(filename) Then
                ' File.Create returns an open FileStream. Disposing it at once releases the handle
                ' so the file can be deleted later.
                File.Create(filename).Dispose()
            End If
        Else
            If File.Exists(filename) Then
                File.Delete(filename)
            End If
        End If
    End Sub

    Public Sub Sync()
        ' When a sync is already running this call does nothing, so LastSyncLog and LastSyncErrors
        ' keep the previous sync's values.
        If Not Properties.IsSynchronizing Then

            _LastSyncLog = _synchronizer.Synchronize
            'Cache the list of errors so the main dev can get to it later
            s_lastSyncErrors = _synchronizer.SyncErrors
        End If
    End Sub

    Public Sub SyncSilent()
        If Not Properties.IsSynchronizing Then
            Try
                'suspend the SyncProgressChanged event to ensure the progress changed event doesn't fire during a silent sync
                _suspendProgressEvents = True
                Sync()
            Finally
                _suspendProgressEvents = False
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Most robust way to trigger a full sync
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub ResetMaxSyncVersion()
        Synchronizer.ResetMaxSyncVersion()
    End Sub

    Public Shared Sub ResetTableVerificationMarkers()
        DataFileMaintenance.ResetTableVerificationMarkers()
    End Sub

    Public Shared Function GetItemsChanged() As DataUtilities.Synchronizer.ItemsChanged
        Dim itemsChanged As New Synchronizer.ItemsChanged
        Dim tableChanged As Synchronizer.ItemsChanged.TableChanged = Nothing
        Dim changes As Integer

        Using cn As SQLiteConnection = Connection.GetConnection

            ' One command is reused for every sync table within a single connection.
            Using cm As New SQLiteCommand(cn)
                For Each tableName As String In Properties.SyncTables
                    ' Reset on each pass so a table with no changes cannot re-add the previous
                    ' table's entry.
                    tableChanged = Nothing
                    ' CInt throws OverflowException if a count exceeds Integer range. Only tables
                    ' with a positive count are listed, so the result is empty when nothing is
                    ' pending.
                    changes = CInt(Synchronizer.GetItemsChanged(cm, tableName))
                    If changes > 0 Then
                        tableChanged = New Synchronizer.ItemsChanged.TableChanged(tableName, changes)
                    End If
                    If tableChanged IsNot Nothing Then
                        itemsChanged.Items.Add(tableChanged)
                    End If
                Next
            End Using
        End Using

        Return itemsChanged
    End Function

    Public Sub VerifyTablesAsync()
        _synchronizer.VerifyTablesAsync()
    End Sub

#Region "Synchronizer events delegates"

    Public Sub Synchronizer_SyncProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs)
        If Not _suspendProgressEvents Then

            ' These are copied before the event is raised so that handlers reading Properties see
            ' the values for this progress step.
            Properties.SyncProgressTotal = _synchronizer.SyncProgressTotal
            Properties.SyncProgress = _synchronizer.SyncProgress
            Properties.CurrentSyncType = _synchronizer.CurrentSyncType
            Properties.SyncCurrentTypeVerification = _synchronizer.SyncCurrentTypeVerification
            RaiseEvent SyncProgressChanged(sender, e)
        End If
    End Sub

    Public Sub Synchronizer_SyncCompleted(sender As Object, e As System.EventArgs)
        If Not _suspendProgressEvents Then
            RaiseEvent SyncCompleted(sender, e)
        End If
    End Sub

    Public Sub Synchronizer_SchemaUpdateProgressChanged(sender As Object, e As ProgressChangedEventArgs)
        If Not _suspendProgressEvents Then
            RaiseEvent SchemaUpdateProgressChanged(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' This handler and the ones below it forward their events without checking the silent flag.
    ''' </summary>
    Public Sub Synchronizer_DataTableVerifying(sender As Object, e As EventArgs)
        RaiseEvent DataTableVerifying(sender, e)
    End Sub

    Public Sub Synchronizer_DataTableVerified(sender As Object, e As EventArgs)
        RaiseEvent DataTableVerified(sender, e)
    End Sub

    Public Sub Synchronizer_ArchiveDateChanged(sender As Object, e As EventArgs)
        RaiseEvent ArchiveDateChanged(sender, e)
    End Sub

    Public Sub Synchronizer_DataPurged(ByVal tablesPurged() As String)
        RaiseEvent DataPurged(tablesPurged)
    End Sub

    Private Sub Synchronizer_VerificationStarted(sender As Object, e As CancelEventArgs)
        RaiseEvent VerificationStarted(sender, e)
    End Sub

    Private Sub Synchronizer_VerificationProgressChanged(sender As Object, e As ProgressChangedEventArgs)
        RaiseEvent VerificationProgressChanged(sender, e)
    End Sub

    Private Sub Synchronizer_VerificationCompleted(sender As Object, e As System.ComponentModel.AsyncCompletedEventArgs)
        RaiseEvent VerificationCompleted(sender, e)
    End Sub


#End Region

End Class

End Namespace
