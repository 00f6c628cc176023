Imports System.Data.SQLite
Imports DalraBex.Framework
Imports DalraBex.Framework.ClientDataAccess
Imports Xunit

''' <summary>
''' The data classes on a fresh local data file, then the rules they rest on:
''' a stale SyncVersion is refused, an action without permission is refused, and a price set's
''' zones are found as used and read back at once after a save.
''' </summary>
<Collection(TestDataFile.CollectionName)>
Public Class DataClassTests

    ''' <summary>
    ''' A fresh data file with a logged-in user, as the program has after log-in. The user's
    ''' Permissions column lists the denied permission numbers (none: all allowed).
    ''' </summary>
    Friend Shared Function NewDataFileWithUser(ParamArray deniedPermissions As User.PermissionType()) As Guid
        ' Create points the shared Connection strings at a new temporary folder and builds the
        ' data and login files there, so each test that starts here sees an empty schema with none
        ' of another test's rows.
        TestDataFile.Create()
        Dim userID As Guid = Guid.NewGuid
        Using cn As SQLiteConnection = Connection.GetConnection()
            Using command As New SQLiteCommand("INSERT INTO Users (ID, FirstName, LastName, Permissions, Archived) VALUES (@ID, 'Test', 'User', @Permissions, 0)", cn)
                command.Parameters.AddWithValue("@ID", userID)
                ' Each denied permission is stored as its enum's integer, comma-joined. For
                ' example, denying two permissions stores their two numbers as "a,b". The other
                ' test class also writes negative numbers here to grant permissions.
                command.Parameters.AddWithValue("@Permissions", String.Join(",", deniedPermissions.Select(Function(x) CInt(x))))
                command.ExecuteNonQuery()
            End Using
        End Using
        ' Both shared CurrentUserID properties must name the inserted user before any data class
        ' runs. Because they are shared, they keep the previous test's user until a test calls
        ' this again.
        UserPermissions.CurrentUserID = userID
        UpdateResult.CurrentUserID = userID
        Return userID
    End Function

    ''' <summary>
    ''' Creates the zone through the Zones class rather than raw SQL, so matching and lookups run on
    ''' a zone saved the normal way. PolygonPoints takes "x,y" pairs separated by "|", and the zone
    ''' tests pass empty strings for any matching rule a zone should not use.
    ''' </summary>
    Private Shared Function NewZone(name As String, zipCodes As String, cities As String, polygon As String) As Zone
        Dim zone As New Zone With {.ID = Guid.NewGuid, .Name = name, .ZipCodes = zipCodes, .Cities = cities, .PolygonPoints = polygon, .Created = Now, .LastModified = Now}
        Call New Zones().CreateItem(zone)
        Return zone
    End Function

    <Fact>
    Public Sub CustomerIsCreatedUpdatedArchivedRestoredAndDeleted()
        NewDataFileWithUser()
        Dim id As Guid = Guid.NewGuid
        Dim access As New Customers

        ' CreateCustomer takes only the ID. The company, name and password are then filled on the
        ' read-back object and saved through UpdateCustomer, whose status must be OK for the later
        ' checks to mean anything.
        Customers.CreateCustomer(id)
        Dim customer As Customer = access.GetCustomer(id, New String() {})
        customer.Company = "Acme Couriers"
        customer.Name = "Jo Smith"
        customer.Password = "s3cret"
        Assert.Equal(UpdateResult.UpdateStatus.OK, Customers.UpdateCustomer(id, customer, False).Status)

        Dim stored As Customer = access.GetCustomer(id, New String() {})
        Assert.Equal("Acme Couriers", stored.Company)
        Assert.Equal("s3cret", stored.Password)
        ' The expected text shows that GetCompanyAndContact joins the company and the contact name
        ' with ", ".
        Assert.Equal("Acme Couriers, Jo Smith", Customers.GetCompanyAndContact(id))
        ' An invoiced order that is not in the local file is left to the missing-data host; none is set.
        Execute("INSERT INTO Invoices (ID, CustomerID, Orders, Archived) VALUES (@p0, @p1, @p2, 0)", Guid.NewGuid, id, Guid.NewGuid.ToString)
        ' The invoice's only order ID has no Tracking row, so it adds nothing and the balance is
        ' expected to stay at 0.
        Assert.Equal(0D, access.GetCurrentBalance(id))

        ' Archiving and restoring are checked in both directions through IsCustomerActive before
        ' the row is finally deleted.
        Customers.ArchiveCustomer(id)
        Assert.False(Customers.IsCustomerActive(id))
        Customers.RestoreItem(id)
        Assert.True(Customers.IsCustomerActive(id))
        Customers.DeleteCustomer(id)
        ' After DeleteCustomer, RecordExists must no longer find the ID.
        Assert.False(DataAccess.RecordExists(id, "Customers", True))
    End Sub

    <Fact>
    Public Sub LocationIsStoredAndLinkedToCustomers()
        NewDataFileWithUser()
        Dim customerID As Guid = Guid.NewGuid
        Customers.CreateCustomer(customerID)
        Dim access As New Locations
        Dim location As New Destination With {.ID = Guid.NewGuid, .CompanyName = "Depot", .Address1 = "1 Main St", .City = "Springfield", .PostalCode = "12345", .LastModified = Now}

        access.CreateItem(location)
        ' UpdateLinkedCustomerIDs replaces the location's whole customer list. Passing an empty
        ' list later removes the link made here.
        access.UpdateLinkedCustomerIDs(location.ID, New List(Of Guid) From {customerID})

        Assert.Equal("Depot", access.GetItem(location.ID).CompanyName)
        ' The link is read from both ends: from the customer here, and from the location below.
        Assert.Equal({location.ID}, access.GetLinkedDestinationIDs(customerID))
        access.UpdateLinkedCustomerIDs(location.ID, New List(Of Guid))
        Assert.Empty(access.GetLinkedCustomerIDs(location.ID))
    End Sub

    <Fact>
    Public Sub BestZoneIsFoundByPolygonThenPostalCodeThenCity()
        NewDataFileWithUser()
        Dim square As Zone = NewZone("A Square", "", "", "10,10|10,20|20,20|20,10")
        Dim postal As Zone = NewZone("B Postal", "12345,67890", "", "")
        Dim city As Zone = NewZone("C City", "", "Springfield", "")
        Dim equator As Zone = NewZone("D Equator", "", "", "-5,30|-5,40|5,40|5,30")
        Dim access As New Zones

        ' The point 15,15 is inside the 10–20 square, while the postal code and the city also
        ' match other zones. The square wins, so a polygon hit comes before the other kinds of
        ' match.
        Assert.Equal(square.ID, access.GetBestZone("15,15", "67890", "Springfield", Guid.Empty))
        ' The point 0,0 is outside both polygons: the square spans 10–20, and the equator zone's
        ' second coordinate spans 30–40. The postal code 67890 then decides, ahead of the matching
        ' city.
        Assert.Equal(postal.ID, access.GetBestZone("0,0", "67890", "Springfield", Guid.Empty))
        ' The postal code 55555 is in no zone's list, so the city is left to decide. This overload
        ' reads the postal code and city from a Destination.
        Assert.Equal(city.ID, access.GetBestZone(New Destination With {.PostalCode = "55555", .City = "Springfield"}, Guid.Empty))
        ' The point 0,35 is inside the -5..5 by 30..40 polygon. With an empty postal code and
        ' city, only a polygon can match.
        Assert.Equal(equator.ID, access.GetBestZone("0,35", "", "", Guid.Empty))
    End Sub

    <Fact>
    Public Sub PriceSetKeepsZonesDetailsModifierLinksAndSchedule()
        NewDataFileWithUser()
        Dim fromZone As Zone = NewZone("From", "1", "", "")
        Dim toZone As Zone = NewZone("To", "2", "", "")
        Dim modifier As New AccessorialItem With {.ID = Guid.NewGuid, .Name = "Waiting time", .Value = 5}
        Call New Modifiers().CreateItem(modifier)
        Dim access As New PriceSets
        Dim priceSet As New PriceSet With {.ID = Guid.NewGuid, .Name = "Rush", .SelectedZones = New List(Of Zone) From {fromZone, toZone},
                                           .SelectedModifiers = New List(Of AccessorialItem) From {modifier}, .Schedule = New PriceSetSchedule}
        ' The 45-minute offset is read back after the save to show that the schedule is stored
        ' with the set.
        priceSet.Schedule.DueDateOffset.InMinutes = 45

        ' The 7 becomes the set's AutoNumberID. The zones and the modifier are saved with the set
        ' in this one call.
        Assert.Equal(UpdateResult.UpdateStatus.OK, access.UpdatePriceSet(priceSet, 7, False).Status)
        Dim details As DataSet = access.LoadPriceSetDetails(priceSet.ID)
        ' Prices are edited as a DataSet. A new PriceSetDetails row prices the trip from the From
        ' zone to the To zone at 12.5, and GetPrice must find that value for the same pair.
        Dim detail As DataRow = details.Tables("PriceSetDetails").NewRow()
        detail("ID") = Guid.NewGuid : detail("PriceSetID") = priceSet.ID : detail("iFrom") = fromZone.ID : detail("iTo") = toZone.ID : detail("Price") = 12.5D : detail("Archived") = False
        details.Tables("PriceSetDetails").Rows.Add(detail)
        access.UpdatePriceSetDetails(priceSet.ID, details)

        Dim stored As PriceSet = access.GetPriceSet(priceSet.ID)
        Assert.Equal(7, stored.AutoNumberID)
        Assert.Equal(2, stored.SelectedZones.Count)
        Assert.Equal(modifier.ID, Assert.Single(stored.SelectedModifiers).ID)
        Assert.Equal(45, stored.Schedule.DueDateOffset.InMinutes)
        ' GetPrice is given the data provider and the connection string, not an open connection.
        Assert.Equal(12.5, stored.GetPrice(fromZone, toZone, PriceSet.DataProviders.SQLite, Connection.ConnectionString))

        ' A customer's link to the old number moves to the new one.
        Dim customerID As Guid = Guid.NewGuid
        Execute("INSERT INTO Customers (ID, PriceSets, Archived) VALUES (@p0, '3,7', 0)", customerID)
        ' The customer's PriceSets column is a comma list of auto numbers. Renumbering 7 to 12
        ' must rewrite only that entry, so "3,7" becomes "3,12".
        access.UpdateAutoNumberIDForAllCustomers(7, 12)
        Using cn As SQLiteConnection = Connection.GetConnection(), command As New SQLiteCommand("SELECT PriceSets FROM Customers WHERE ID = @ID", cn)
            command.Parameters.AddWithValue("@ID", customerID)
            Assert.Equal("3,12", command.ExecuteScalar())
        End Using
    End Sub

    <Fact>
    Public Sub ModifierGroupKeepsItsMembersAndDropsALinkToItself()
        NewDataFileWithUser()
        Dim access As New Modifiers
        Dim group As New AccessorialItem With {.ID = Guid.NewGuid, .Name = "Extras", .IsGroup = True}
        Dim member As New AccessorialItem With {.ID = Guid.NewGuid, .Name = "Stairs", .Value = 3}
        access.CreateItem(group)
        access.CreateItem(member)

        ' The group is passed among its own members. Only the other member may be stored, and the
        ' group must not appear as a member of any group.
        access.UpdateGroupItems(group.ID, New List(Of AccessorialItem) From {member, group})

        Assert.Equal(member.ID, Assert.Single(access.GetItem(group.ID).GroupItems).ID)
        Assert.Equal(group.ID, Assert.Single(access.GroupsUsingModifier(member.ID)).ID)
        Assert.Empty(access.GroupsUsingModifier(group.ID))
    End Sub

    <Fact>
    Public Sub UpdateWithStaleSyncVersionIsRefused()
        NewDataFileWithUser()
        Dim zone As Zone = NewZone("North", "100", "", "")
        ' Raw SQL raises the stored SyncVersion to 5 and sets another user's ID as LastModifiedBy,
        ' while the object in hand still carries version 4.
        Execute("UPDATE PriceSetLocations SET SyncVersion = 5, LastModifiedBy = @p0 WHERE ID = @p1", Guid.NewGuid, zone.ID)
        zone.SyncVersion = 4
        zone.Name = "South"

        ' The save is refused with SyncVersionsDoNotMatch, and the stored name stays "North"
        ' instead of taking the stale copy's "South".
        Assert.Equal(UpdateResult.UpdateStatus.SyncVersionsDoNotMatch, New Zones().UpdateItem(zone, False).Status)
        Assert.Equal("North", New Zones().GetItem(zone.ID).Name)
    End Sub

    <Fact>
    Public Sub PriceSetUsingAZoneIsFoundAndItsNewZonesAreReadBackAtOnce()
        NewDataFileWithUser()
        Dim north As Zone = NewZone("North", "1", "", "")
        Dim south As Zone = NewZone("South", "2", "", "")
        Dim access As New PriceSets
        Dim priceSet As New PriceSet With {.ID = Guid.NewGuid, .Name = "Rush", .SelectedZones = New List(Of Zone) From {north},
                                           .SelectedModifiers = New List(Of AccessorialItem), .Schedule = New PriceSetSchedule}
        access.UpdatePriceSet(priceSet, -1, False)

        Assert.Equal(priceSet.ID, Assert.Single(New Zones().PriceSetsUsingZone(north.ID)).ID)
        Dim stored As PriceSet = access.GetPriceSet(priceSet.ID)
        ' The zone list is swapped on the read-back copy and saved again. The stored zones must be
        ' replaced rather than added to, and the very next read must show South alone.
        stored.SelectedZones = New List(Of Zone) From {south}
        access.UpdatePriceSet(stored, -1, False)
        Assert.Equal(south.ID, Assert.Single(access.GetPriceSet(priceSet.ID).SelectedZones).ID)
    End Sub

    <Fact>
    Public Sub ActionWithoutPermissionIsRefused()
        ' With AddCustomers denied, CreateCustomer is expected to write nothing. The test expects
        ' no exception: the row just does not appear.
        NewDataFileWithUser(User.PermissionType.AddCustomers)
        Dim id As Guid = Guid.NewGuid

        Customers.CreateCustomer(id)

        Assert.False(DataAccess.RecordExists(id, "Customers", True))
    End Sub

    <Fact>
    Public Sub LinkWithoutTheLocationAssignmentPermissionIsRefused()
        ' Only the assignment permission is denied, so the customer and the location are still
        ' created. That leaves the empty link list as the single effect of the refusal.
        NewDataFileWithUser(User.PermissionType.EditCustomerLocationAssignment)
        Dim customerID As Guid = Guid.NewGuid
        Customers.CreateCustomer(customerID)
        Dim access As New Locations
        Dim location As New Destination With {.ID = Guid.NewGuid, .CompanyName = "Depot", .LastModified = Now}
        access.CreateItem(location)

        access.UpdateLinkedCustomerIDs(location.ID, New List(Of Guid) From {customerID})

        Assert.Empty(access.GetLinkedCustomerIDs(location.ID))
    End Sub

End Class
