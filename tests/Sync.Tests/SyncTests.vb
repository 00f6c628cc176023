Imports System.Data.SQLite
Imports System.IO
Imports DalraBex.DataUtilities
Imports DalraBex.Framework
Imports DalraBex.Framework.ClientDataAccess
Imports Xunit

''' <summary>
''' Two local data files kept in step through the company server stand-in by SyncManager,
''' then the rules the sync rests on: a conflicting edit, a sync while offline, safe sync, a
''' row purged on the server, a new archive date and a restore after an archive.
''' </summary>
Public Class SyncTests
    Implements IDisposable

    ''' <summary>
    ''' Field initializers run in order before the constructor body, so the server is up and both
    ''' data files exist by the time WS is pointed at it.
    ''' </summary>
    Private ReadOnly _server As New StubServer()
    Private ReadOnly _folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    ''' <summary>
    ''' NewDataFile changes the shared Connection.ConnectionString, so after construction the
    ''' program is left on _second until Use is called.
    ''' </summary>
    Private ReadOnly _first As String = NewDataFile(_folder)
    Private ReadOnly _second As String = NewDataFile(_folder)

    Public Sub New()
        ' Every sync in these tests goes through this service, which talks to this fixture's own
        ' server.
        Properties.WS = New DalraBexMS.CompanyAdminService() With {.Url = _server.Url}
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' IsOffline is shared, so it is reset here as well, in case a test that sets it fails
        ' before setting it back.
        Properties.IsOffline = False
        _server.Dispose()
        ' Pooled SQLite connections can keep the data files open, which would make the folder
        ' delete fail.
        Connection.ClearAllPools()
        Directory.Delete(_folder, True)
    End Sub

    ''' <summary>
    ''' A fresh data file with a user of its own who may do everything.
    ''' </summary>
    Private Shared Function NewDataFile(folder As String) As String
        Dim file As String = Path.Combine(folder, Path.GetRandomFileName() & ".db")
        ' CreateDataFile and Execute work on whatever file the shared connection string names, so
        ' it is set first.
        Connection.ConnectionString = "Data Source=" & file
        DataFileMaintenance.CreateDataFile(DataFileMaintenance.DataFileEngine.SQLite)
        Dim userID As Guid = Guid.NewGuid
        Execute("INSERT INTO Users (ID, FirstName, LastName, Permissions, Archived) VALUES (@p0, 'Test', 'User', '', 0)", userID)
        Return file
    End Function

    ''' <summary>
    ''' Makes the program work on this data file, as a second copy of the program would.
    ''' </summary>
    Private Shared Sub Use(file As String)
        Connection.ConnectionString = "Data Source=" & file
        ' Cleared so that sync versions gathered while working on the other file are not carried
        ' over to this one.
        Properties.MaxSyncVersions.Clear()
        Using cn As SQLiteConnection = Connection.GetConnection()
            Using command As New SQLiteCommand("SELECT ID FROM Users", cn)
                ' Each data file holds the single user that NewDataFile added, so this picks up
                ' that file's own user; on an empty table ExecuteScalar gives Nothing and the
                ' current IDs are left alone.
                Dim userID As Object = command.ExecuteScalar()
                If userID IsNot Nothing Then
                    UserPermissions.CurrentUserID = CType(userID, Guid)
                    UpdateResult.CurrentUserID = CType(userID, Guid)
                End If
            End Using
        End Using
    End Sub

    Private Shared Function Sync(file As String) As SyncManager
        Use(file)
        Dim manager As New SyncManager(Nothing, Guid.NewGuid)
        manager.Sync()
        ' The manager is returned so a test can check LastSyncSuccessful.
        Return manager
    End Function

    Private Shared Sub SaveCompany(file As String, id As Guid, company As String)
        Use(file)
        Dim access As New Customers
        Dim customer As Customer = access.GetCustomer(id, New String() {})
        customer.Company = company
        ' Asserting here makes a failed save show up at the save rather than later as a wrong
        ' company.
        Assert.Equal(UpdateResult.UpdateStatus.OK, Customers.UpdateCustomer(id, customer, False).Status)
    End Sub

    Private Function NewCustomerOnBothFiles(company As String) As Guid
        Dim id As Guid = Guid.NewGuid
        Use(_first)
        Customers.CreateCustomer(id)
        SaveCompany(_first, id, company)
        ' The first sync sends the new customer to the server and the second brings it down, so
        ' both files hold the same version.
        Sync(_first)
        Sync(_second)
        Return id
    End Function

    Private Shared Function Company(file As String, id As Guid) As String
        Use(file)
        Return Customers.GetCompany(id)
    End Function

    <Fact>
    Public Sub CustomerCreatedOnOneFileReachesTheOtherAndAnEditComesBack()
        Dim id As Guid = NewCustomerOnBothFiles("Acme Couriers")
        Assert.Equal("Acme Couriers", Company(_second, id))
        ' Company has just switched to _second, so this checks that the file holds no changes
        ' waiting to be sent.
        Assert.Empty(SyncManager.GetItemsChanged().Items)

        SaveCompany(_second, id, "Acme Couriers Ltd")
        Assert.True(Sync(_second).LastSyncSuccessful)
        Assert.True(Sync(_first).LastSyncSuccessful)

        Assert.Equal("Acme Couriers Ltd", Company(_first, id))
    End Sub

    <Fact>
    Public Sub ConflictingEdit_TheServersVersionIsKeptAndTheSyncReportsIt()
        Dim id As Guid = NewCustomerOnBothFiles("Acme Couriers")
        SaveCompany(_second, id, "Sent first")
        ' The server now holds "Sent first", while _first still edits from the older version.
        Sync(_second)
        SaveCompany(_first, id, "Sent second")

        Dim manager As SyncManager = Sync(_first)

        Assert.False(manager.LastSyncSuccessful)
        ' Company calls Use(_first), so this reads the first file after its sync failed.
        Assert.Equal("Sent first", Company(_first, id))
        Assert.Empty(SyncManager.GetItemsChanged().Items)
    End Sub

    <Fact>
    Public Sub SyncWhileOffline_KeepsTheChangesForLater()
        Dim id As Guid = Guid.NewGuid
        Use(_first)
        Customers.CreateCustomer(id)
        SaveCompany(_first, id, "Acme Couriers")
        ' The change is saved while the program is still online, so only the sync itself runs
        ' offline.
        Properties.IsOffline = True

        Sync(_first)

        Dim pending As Synchronizer.ItemsChanged.TableChanged = Assert.Single(SyncManager.GetItemsChanged().Items)
        Assert.Equal("Customers", pending.Name)
        Properties.IsOffline = False
        Sync(_second)
        ' An empty company on the second file shows that the customer never reached the server.
        Assert.Equal("", Company(_second, id))
    End Sub

    <Fact>
    Public Sub SafeSync_ReceivesButSendsNothingWhileTheMarkerFileExists()
        Dim id As Guid = NewCustomerOnBothFiles("Acme Couriers")
        SaveCompany(_second, id, "Changed on the second")
        Sync(_second)
        ' This second edit is saved but not yet synced, so it is the one change that safe sync has
        ' to hold back.
        SaveCompany(_second, id, "Kept on the second")
        SyncManager.SetSafeSyncStatus(True)
        Assert.True(SyncManager.SafeSyncEnabled)

        Sync(_second)
        Sync(_first)

        ' The first file gets the change that was synced earlier, not the one made after safe sync
        ' was turned on.
        Assert.Equal("Changed on the second", Company(_first, id))
        Use(_second)
        Assert.Single(SyncManager.GetItemsChanged().Items)
        SyncManager.SetSafeSyncStatus(False)
        Assert.False(SyncManager.SafeSyncEnabled)
    End Sub

    <Fact>
    Public Sub VerifyTables_DeletesARowPurgedOnTheServer()
        Dim id As Guid = NewCustomerOnBothFiles("Acme Couriers")
        ' BinaryGUID=False makes the Guid parameter compare as text, which is how the store keeps
        ' its IDs.
        Using store As New SQLiteConnection("Data Source=" & _server.StoreFile & ";BinaryGUID=False")
            store.Open()
            Using command As New SQLiteCommand("DELETE FROM Customers WHERE ID = @ID", store)
                command.Parameters.AddWithValue("@ID", id)
                command.ExecuteNonQuery()
            End Using
        End Using
        Use(_first)
        Dim manager As New SyncManager(Nothing, Guid.NewGuid)
        Dim purged As String() = Nothing
        Dim completed As New Threading.ManualResetEventSlim
        ' Both handlers are attached before VerifyTablesAsync runs, so neither event can be
        ' missed.
        AddHandler manager.DataPurged, Sub(tables) purged = tables
        AddHandler manager.VerificationCompleted, Sub(sender, e) completed.Set()

        manager.VerifyTablesAsync()

        ' The wait gives up after 60 seconds, so a hung verification fails the test rather than
        ' blocking it.
        Assert.True(completed.Wait(TimeSpan.FromSeconds(60)))
        Assert.Equal({"Customers"}, purged)
        Assert.Equal("", Company(_first, id))
    End Sub

    <Fact>
    Public Sub FirstSyncWithAnArchiveDate_RemovesTheRowsCreatedBeforeIt()
        Dim order As Guid = Guid.NewGuid
        Use(_first)
        ' ClientChanged = 1 marks both rows as local changes, so the next sync of _first sends
        ' them to the server.
        Execute("INSERT INTO CompanySettings (ID, Name, Value, Archived, ClientChanged) VALUES (@p0, 'ArchiveDate', '2020-01-01', 0, 1)", Guid.NewGuid)
        ' The creation date falls before the archive date, so the row lies on the archived side.
        Execute("INSERT INTO Tracking (ID, OrderID, CreationDate, ClientChanged) VALUES (@p0, 'T-1', @p1, 1)", order, #6/1/2019#)
        Sync(_first)
        Use(_second)
        Dim manager As New SyncManager(Nothing, Guid.NewGuid)
        Dim changed As Integer = 0
        ' The handler counts how many times the event is raised, and the test expects exactly one.
        AddHandler manager.ArchiveDateChanged, Sub(sender, e) changed += 1

        manager.Sync()

        Assert.True(manager.LastSyncSuccessful)
        Assert.Equal(1, changed)
        ' The second file's first sync brings the archive date down, and the older tracking row
        ' must not be there afterwards.
        Assert.Null(New Orders().GetTrackingNumber(order))
    End Sub

    <Fact>
    Public Sub RestoredCustomer_GetsBackTheSubaccountArchivedWithIt()
        Dim id As Guid = Guid.NewGuid
        Use(_first)
        Customers.CreateCustomer(id)
        Dim customer As Customer = New Customers().GetCustomer(id, New String() {})
        ' A subaccount row tied to the customer's ID, so that archiving the customer takes the
        ' subaccount with it.
        customer.SubaccountsDataSet.Tables("CustomerSubaccounts").Rows.Add(Guid.NewGuid, id, "Dispatch")
        Customers.UpdateCustomer(id, customer, False)
        Customers.ArchiveCustomer(id)
        Sync(_first)

        ' The restore runs after the archive was synced, so the subaccount has to come back from
        ' the archived data.
        Customers.RestoreItem(id)

        Assert.Single(New Customers().GetCustomer(id, New String() {}).SubaccountsDataSet.Tables("CustomerSubaccounts").Rows)
    End Sub

End Class
