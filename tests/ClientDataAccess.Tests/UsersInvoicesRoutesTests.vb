Imports System.Data.SQLite
Imports System.Drawing
Imports DalraBex.Framework
Imports DalraBex.Framework.ClientDataAccess
Imports DalraBex.Framework.CompilerExtensions
Imports Xunit

''' <summary>
''' The data classes on a fresh local data file (users and pay, vehicles,
''' invoices, payments, routes, statuses, user-defined fields, workflow, partners, branches and
''' orders), then the rules they rest on: stored permission numbers, user-defined dates kept in
''' UTC, invoice totals and overpayment.
''' </summary>
<Collection(TestDataFile.CollectionName)>
Public Class UsersInvoicesRoutesTests

    ''' <summary>
    ''' Seeds the data file, the user and both shared current-user IDs exactly as the other test
    ''' class does.
    ''' </summary>
    Private Shared Function NewDataFileWithUser(ParamArray deniedPermissions As User.PermissionType()) As Guid
        Return DataClassTests.NewDataFileWithUser(deniedPermissions)
    End Function

    Private Shared Function Rows(sql As String, ParamArray values As Object()) As DataRowCollection
        Dim table As New DataTable
        Using cn As SQLiteConnection = Connection.GetConnection()
            Using command As New SQLiteCommand(sql, cn)
                For index As Integer = 0 To values.Length - 1
                    command.Parameters.AddWithValue("@p" & index, values(index))
                Next
                Using adapter As New SQLiteDataAdapter(command)
                    adapter.Fill(table)
                End Using
            End Using
        End Using
        ' The rows belong to a DataTable filled in memory, so they stay readable after the
        ' connection and adapter are disposed.
        Return table.Rows
    End Function

    ''' <summary>
    ''' A delivered order submitted today, 10 miles long, priced at its cached total.
    ''' </summary>
    Private Shared Function NewOrder(total As Decimal, Optional driverID As Guid = Nothing, Optional customerID As Guid = Nothing) As Guid
        Dim id As Guid = Guid.NewGuid
        ' The date is 9:00 today local time, converted to UTC, so it still falls on today when
        ' read back in the local zone, including New York. BasePrice and TotalCost both take @p4,
        ' and both driver columns take @p5. An omitted optional Guid arrives as Guid.Empty.
        Execute("INSERT INTO Tracking (ID, OrderID, dtDate, Status, CustomerID, BasePrice, TotalCost, Mileage, PickedUpByDriverID, DroppedOffByDriverID, Archived) " &
                "VALUES (@p0, @p1, @p2, 3, @p3, @p4, @p4, 10, @p5, @p5, 0)",
                id, "T-" & id.ToString.Substring(0, 6), Date.Today.AddHours(9).ToUniversalTime, customerID, total, driverID)
        Return id
    End Function

    Private Shared Function NewDriver() As User
        ' These rates feed the pay tests: 10 per hour, 4 per delivered order and 0.5 per mile.
        Dim driver As New User With {.ID = Guid.NewGuid, .FirstName = "Dee", .LastName = "Driver", .UserName = "dee", .Password = "pa55",
                                     .IsDriver = True, .DriverHourlyRate = 10, .DriverPackageRate = 4, .MileageRate = 0.5D}
        Call New Users().CreateItem(driver)
        Return driver
    End Function

    Private Shared Function NewBranch(name As String) As Branch
        Dim result As New Branch With {.ID = Guid.NewGuid, .Name = name, .Color = Color.Red}
        Branches.CreateBranch(result)
        Return result
    End Function

    ''' <summary>
    ''' Branching is set up once per process (as at log-in); later switches go through SwitchTo.
    ''' </summary>
    Private Shared Sub SwitchTo(userID As Guid, ParamArray branchIDs As Guid())
        ' InitializeBranching receives the branch IDs comma-joined and is called only while
        ' branching is uninitialized. SwitchTo then runs on every call, so the requested branches
        ' are active either way.
        If Not Branches.IsInitialized Then Branches.InitializeBranching(userID, String.Join(",", branchIDs))
        Branches.SwitchTo(userID, branchIDs)
    End Sub

    Private Shared Sub AssignCustomer(customerID As Guid, ParamArray branchList As Branch())
        ' AssignBranches writes through the connection it is handed. The Using closes that
        ' connection as soon as the assignment is done.
        Using cn As SQLiteConnection = Connection.GetConnection()
            Branches.AssignBranches(cn, Branch.RecordType.CUSTOMERS, customerID, branchList)
        End Using
    End Sub

    Private Shared Function NewPayment(customerID As Guid, invoiceID As Guid, amount As Decimal) As Payment
        Dim result As New Payment With {.ID = Guid.NewGuid, .CustomerID = customerID, .InvoiceID = invoiceID, .Amount = amount, .Date = Now}
        Call New Payments().CreateItem(result)
        Return result
    End Function

    Private Shared Function NewInvoice(customerID As Guid, ParamArray orderIDs As Guid()) As Invoice
        Dim access As New Invoices
        ' Each invoice takes one more than the local highest number, so a fresh file numbers its
        ' first invoice 1 and its second 2. The order IDs are stored in Orders as a comma list.
        Dim result As New Invoice With {.ID = Guid.NewGuid, .CustomerID = customerID, .InvoiceNumber = access.GetLocalInvoiceNumber + 1,
                                        .InvoiceDate = Now, .Orders = String.Join(",", orderIDs)}
        access.CreateItem(result)
        Return result
    End Function

    ''' <summary>
    ''' Runs a test in New York time, as a user outside UTC would, and restores the zone after.
    ''' </summary>
    Private Shared Sub InNewYorkTime(test As Action)
        ' The previous TZ value is kept so it can be restored. If it was Nothing, setting it back
        ' removes the variable again.
        Dim zone As String = Environment.GetEnvironmentVariable("TZ")
        Environment.SetEnvironmentVariable("TZ", "America/New_York")
        ' TimeZoneInfo caches the local zone, so the cache is cleared after TZ changes, and again
        ' after it is restored. Without this, Date conversions would keep using the old zone.
        TimeZoneInfo.ClearCachedData()
        Try
            test()
        Finally
            ' This runs in Finally, so a failed assertion still returns later tests to the
            ' original zone.
            Environment.SetEnvironmentVariable("TZ", zone)
            TimeZoneInfo.ClearCachedData()
        End Try
    End Sub

    <Fact>
    Public Sub DriverSessionAndDeliveredOrderMakeThePayroll()
        NewDataFileWithUser()
        Dim driver As User = NewDriver()
        Dim access As New Users
        Dim start As Date = Date.Today.AddHours(7)
        ' The session runs from 7:00 to 9:00 today, which gives the two hours paid at the hourly
        ' rate.
        access.CreateItem(New UserSession With {.ID = Guid.NewGuid, .UserID = driver.ID, .LogInType = 2, .LogInTime = start, .LogOutTime = start.AddHours(2), .LastModified = Now})
        NewOrder(20D, driver.ID)

        Assert.Equal("pa55", access.GetItem(driver.ID).Password)
        Assert.Single(access.GetSessions(driver.ID))
        Dim pay As User.Compensation = access.GetCompensation(access.GetItem(driver.ID), Date.Today, Date.Today, True, True, False, Enumerations.Reports.OrderDateTypes.Submitted, New String() {})
        ' 2 hours at 10, one order at 4 and 10 miles at 0.5.
        Assert.Equal(29D, pay.GrandTotal)
        ' The one delivered order produces exactly one driver order detail.
        Assert.Single(pay.DriverOrderDetails)
    End Sub

    ''' <summary>
    ''' Outside UTC: a dispatcher's order hours are paid without a session, a driver's session just
    ''' after local midnight counts its two hours, and a session read and saved keeps its times.
    ''' </summary>
    <Fact>
    Public Sub PayAndSessionsKeepLocalTimesOutsideUtc()
        InNewYorkTime(
            Sub()
                NewDataFileWithUser()
                Dim access As New Users
                Dim dispatcher As New User With {.ID = Guid.NewGuid, .FirstName = "Di", .LastName = "Spatch", .UserName = "di", .Password = "pa55",
                                                 .IsDispatcher = True, .DispatcherHourlyRate = 20}
                access.CreateItem(dispatcher)
                Dim orderID As Guid = NewOrder(20D)
                ' The order is marked as dispatched by the dispatcher, and a misc compensation of
                ' 1.5 is attached to it. At the dispatcher's rate of 20, the expected total is 1.5
                ' × 20 = 30, with no session logged.
                Execute("UPDATE Tracking SET DispatchedBy = @p0 WHERE ID = @p1", dispatcher.ID, orderID)
                Execute("INSERT INTO OrdersUsersMiscCompensation (ID, OrderID, UserID, UserRole, Value, Type, Archived) VALUES (@p0, @p1, @p2, 1, 1.5, 2, 0)", Guid.NewGuid, orderID, dispatcher.ID)
                Assert.Equal(30D, access.GetCompensation(dispatcher, Date.Today, Date.Today, True, False, False, Enumerations.Reports.OrderDateTypes.Submitted, New String() {}).DispatcherTimeTotal)

                Dim driver As User = NewDriver()
                ' The session runs from 1:00 to 3:00 local time. In New York that is a few hours
                ' later in UTC and still on the same day, and the expected driver time is the full
                ' 2 hours.
                Dim session As New UserSession With {.ID = Guid.NewGuid, .UserID = driver.ID, .LogInType = 2, .LogInTime = Date.Today.AddHours(1), .LogOutTime = Date.Today.AddHours(3), .LastModified = Now}
                access.CreateItem(session)
                Assert.Equal(2D, access.GetCompensation(driver, Date.Today, Date.Today, True, False, False, Enumerations.Reports.OrderDateTypes.Submitted, New String() {}).DriverTime)
                ' A session that is read and saved back unchanged must not have its LogInTime
                ' moved by the zone offset.
                access.UpdateSession(access.GetSession(session.ID))
                Assert.Equal(session.LogInTime, access.GetSession(session.ID).LogInTime)
            End Sub)
    End Sub

    <Fact>
    Public Sub VehicleKeepsItsTypeAndMaintenance()
        NewDataFileWithUser()
        Dim van As New VehicleType With {.ID = Guid.NewGuid, .Name = "Van"}
        Call New VehicleTypes().CreateItem(van)
        Call New PackageTypes().CreateItem(New PackageType With {.ID = Guid.NewGuid, .Name = "Pallet"})
        Dim oilChange As New VehicleMaintenance With {.ID = Guid.NewGuid, .Name = "Oil change", .MileageInterval = 5000}
        Call New VehicleMaintenanceItems().CreateItem(oilChange)
        Dim access As New Vehicles
        Dim vehicle As New Vehicle With {.ID = Guid.NewGuid, .FleetIDNumber = "V-7", .VehicleType = van}
        access.CreateItem(vehicle)
        ' Maintenance history is attached after the vehicle exists and saved through UpdateItem.
        ' The entry read back takes its Name from the oil-change item it points to.
        vehicle.MaintenanceHistory = New List(Of VehicleMaintenanceHistory) From {
            New VehicleMaintenanceHistory With {.ID = Guid.NewGuid, .VehicleID = vehicle.ID, .MaintenanceItemID = oilChange.ID, .MileageLastPerformed = 12000}}
        access.UpdateItem(vehicle)

        Dim stored As Vehicle = access.GetItem(vehicle.ID)
        Assert.Equal("Van", stored.VehicleType.Name)
        Dim maintenance As VehicleMaintenanceHistory = Assert.Single(stored.MaintenanceHistory)
        Assert.Equal("Oil change", maintenance.Name)
        Assert.Equal(12000, maintenance.MileageLastPerformed)
        ' The package type is only created, never linked, and is checked through GetList.
        Assert.Equal("Pallet", Assert.Single(New PackageTypes().GetList()).Name)
    End Sub

    <Fact>
    Public Sub InvoiceIsNumberedMarkedPaidAndLocked()
        NewDataFileWithUser()
        Dim customerID As Guid = Guid.NewGuid
        Dim orderID As Guid = NewOrder(20D)
        Dim access As New Invoices
        Dim invoice As Invoice = NewInvoice(customerID, orderID)
        ' A second invoice with no orders takes number 2 and stays unpaid, so the paid and unpaid
        ' filters each return one invoice.
        NewInvoice(customerID)

        access.MarkInvoiceAsPaid(invoice.ID, True)
        access.LockInvoice(invoice.ID, True)

        Assert.Equal(2L, access.GetLocalInvoiceNumber)
        Dim paid As Invoice = Assert.Single(access.GetInvoices(customerID, Invoices.InvoicePaidType.PaidOnly))
        Assert.Equal(1L, paid.InvoiceNumber)
        Assert.True(paid.Locked)
        Assert.Equal(2L, Assert.Single(access.GetInvoices(customerID, Invoices.InvoicePaidType.UnpaidOnly)).InvoiceNumber)
        ' An invoice with no Paid value is unpaid.
        Execute("UPDATE Invoices SET Paid = NULL WHERE InvoiceNumber = 2")
        Assert.Equal(2L, Assert.Single(access.GetInvoices(customerID, Invoices.InvoicePaidType.UnpaidOnly)).InvoiceNumber)
        ' The first invoice's number comes back as the string "1".
        Assert.Equal("1", access.FindInvoiceContainingOrder(orderID))
    End Sub

    <Fact>
    Public Sub PaymentsAreStoredTotalledAndCreditIsFound()
        NewDataFileWithUser()
        Dim customerID As Guid = Guid.NewGuid
        Dim invoice As Invoice = NewInvoice(customerID, NewOrder(50D))
        Dim access As New Payments
        Dim first As Payment = NewPayment(customerID, invoice.ID, 20D)
        NewPayment(customerID, invoice.ID, 5D)
        ' A payment with Guid.Empty as its invoice is tied to no invoice. EvaluateType is expected
        ' to call it a credit adjustment.
        Dim credit As Payment = NewPayment(customerID, Guid.Empty, 15D)

        ' The first payment is raised from 20 to 30 and saved, so the invoice's total becomes 30 +
        ' 5 = 35. The credit is not counted because it has no invoice.
        first.Amount = 30D
        access.UpdateItem(first)
        Assert.Equal(35D, access.PaymentTotalForInvoice(invoice.ID))
        Assert.Equal(Payment.Types.CreditAdjustment, Payments.EvaluateType(credit.ID))
        Assert.Equal(credit.ID, Assert.Single(Payments.GetCreditPayments()).ID)
        ' Archiving the first payment leaves one payment for the invoice.
        access.ArchiveItem(first.ID)
        Assert.Single(Payments.GetPayments(invoice.ID))
    End Sub

    <Fact>
    Public Sub RouteKeepsItsStopsAsSerialisedOrdersAndItsZones()
        Dim userID As Guid = NewDataFileWithUser()
        Dim zone As New Zone With {.ID = Guid.NewGuid, .Name = "Docks", .ZipCodes = "100", .Created = Now, .LastModified = Now}
        Call New Zones().CreateItem(zone)
        Dim access As New Routes
        ' The assigned driver and the stop's customer are objects that carry only an ID.
        Dim route As New Route With {.ID = Guid.NewGuid, .Name = "North loop", .AssignedDriver = New User With {.ID = userID}, .ColorCoding = Color.Red, .Active = True,
                                     .Items = New List(Of RouteItem)}
        route.Items.Add(New RouteItem With {.ID = Guid.NewGuid, .RouteID = route.ID, .Identifier = 3, .Customer = New Customer With {.ID = Guid.NewGuid}, .Comments = "Back door", .Schedule = New Schedule})
        ' OccupiedZones is not set in the initializer, so a new Route must already hold an empty
        ' list for Add to work.
        route.OccupiedZones.Add(New OccupiedZone With {.ID = Guid.NewGuid, .RouteID = route.ID, .ZoneID = zone.ID, .Start = New TimeSpan(8, 0, 0), .End = New TimeSpan(12, 0, 0)})

        access.UpdateRoute(route, True)

        Dim stored As Route = access.GetRoute(route.ID)
        ' The colors are compared by ToArgb because System.Drawing.Color equality also compares
        ' the name. A color rebuilt from stored ARGB values does not equal the named Color.Red.
        Assert.Equal(Color.Red.ToArgb, stored.ColorCoding.ToArgb)
        Dim routeStop As RouteItem = Assert.Single(stored.Items)
        Assert.Equal("Back door", routeStop.Comments)
        Assert.Equal(3, routeStop.Identifier)
        Assert.Equal("Docks", Assert.Single(stored.OccupiedZones).Name)
        ' A stored object of a type outside the data's own is not built.
        Using stream As New IO.MemoryStream
            ' A Uri is binary-serialized and passed back through a SELECT parameter. The reader
            ' then sees those exact bytes as a blob, without any table being involved.
            Call New Runtime.Serialization.Formatters.Binary.BinaryFormatter().Serialize(stream, New Uri("http://localhost/"))
            Using cn As SQLiteConnection = Connection.GetConnection(), command As New SQLiteCommand("SELECT @p0", cn)
                command.Parameters.AddWithValue("@p0", stream.ToArray)
                Using reader As SQLiteDataReader = command.ExecuteReader
                    reader.Read()
                    ' The expected result is Nothing, the default value, rather than an exception.
                    Assert.Null(reader.GetDeserializedBlobOrDefault(Of Uri)(0))
                End Using
            End Using
        End Using
        ' Archiving hides the route from LoadRoutes. Its stop row stays in RouteStops, marked as
        ' archived.
        access.ArchiveRoute(route.ID)
        Assert.Empty(access.LoadRoutes())
        Assert.True(CBool(Assert.Single(Rows("SELECT Archived FROM RouteStops WHERE RouteID = @p0", route.ID))(0)))
    End Sub

    <Fact>
    Public Sub OrderStatusHistoryGivesTheLatestStatus()
        NewDataFileWithUser()
        Dim access As New Statuses
        ' The new status is saved through UpdateItem. Its Level of 1.5 makes it the only status
        ' listed under the Dispatched base.
        Dim atDepot As New Status With {.ID = Guid.NewGuid, .Name = "At depot", .Level = 1.5D}
        access.UpdateItem(atDepot)
        Dim orderID As Guid = NewOrder(10D)

        ' Two changes are logged five minutes apart, the first with no custom status. The later
        ' one must count as the last change, and its ID and the description text passed in must
        ' come back unchanged.
        access.InsertOrderStatusChange(orderID, "Received", 1, Guid.Empty, Now.AddMinutes(-5))
        access.InsertOrderStatusChange(orderID, "At the depot", 1, atDepot.ID, Now)

        Assert.Equal(atDepot.ID, Assert.Single(access.GetItemList(Status.OrderStatusBase.Dispatched)).ID)
        Dim last As Status = access.GetLastStatusChange(orderID)
        Assert.Equal(atDepot.ID, last.ID)
        Assert.Equal("At the depot", last.Description)
        Assert.Equal(2, access.GetStatusChanges(orderID).Tables(0).Rows.Count)
    End Sub

    <Fact>
    Public Sub UserDefinedFieldSetupAndValuesAreKept()
        NewDataFileWithUser()
        Dim access As New UserDefinedFields
        ' The labels map to the fixed columns String1 and Decimal1. GetItems returns the fields in
        ' that order, so index 0 is Department and index 1 is Pallets.
        access.SaveColumnSetup(UserDefinedField.RecordTypes.Tracking, New List(Of UserDefinedField) From {
            New UserDefinedField With {.DatabaseColumnName = "String1", .IsActive = True, .Label = "Department"},
            New UserDefinedField With {.DatabaseColumnName = "Decimal1", .IsActive = True, .Label = "Pallets"}})
        Dim orderID As Guid = Guid.NewGuid
        ' GetItems returns one field per configured column, even for an order that has no stored
        ' values yet.
        Dim fields As List(Of UserDefinedField) = access.GetItems(orderID, UserDefinedField.RecordTypes.Tracking, True)
        fields(0).ValueAsString = "Sales"
        ' A Double written to the Decimal1 column must read back as the same value, 4.
        fields(1).ValueAsDouble = 4

        access.UpdateItem(orderID, UserDefinedField.RecordTypes.Tracking, fields)

        Dim stored As List(Of UserDefinedField) = access.GetItems(orderID, UserDefinedField.RecordTypes.Tracking, True)
        Assert.Equal({"Department", "Pallets"}, stored.Select(Function(x) x.Label))
        Assert.Equal("Sales", stored(0).ValueAsString)
        Assert.Equal(4.0, stored(1).ValueAsDouble)
    End Sub

    <Fact>
    Public Sub UserDefinedDateIsReadBackAsEntered()
        ' The file keeps UTC; outside UTC a date read back without conversion would move.
        InNewYorkTime(
            Sub()
                NewDataFileWithUser()
                Dim access As New UserDefinedFields
                access.SaveColumnSetup(UserDefinedField.RecordTypes.Tracking, New List(Of UserDefinedField) From {
                    New UserDefinedField With {.DatabaseColumnName = "DateTime1", .IsActive = True, .Label = "Collected"}})
                Dim orderID As Guid = Guid.NewGuid
                Dim fields As List(Of UserDefinedField) = access.GetItems(orderID, UserDefinedField.RecordTypes.Tracking, True)
                ' New York is five hours behind UTC on this winter date, so 2:00 PM is stored as
                ' 7:00 PM UTC. It must convert back to 2:00 PM when read.
                fields(0).ValueAsDate = #1/5/2026 2:00:00 PM#

                access.UpdateItem(orderID, UserDefinedField.RecordTypes.Tracking, fields)

                Assert.Equal(#1/5/2026 2:00:00 PM#, access.GetItems(orderID, UserDefinedField.RecordTypes.Tracking, True)(0).ValueAsDate)
            End Sub)
    End Sub

    <Fact>
    Public Sub OrderEventIsQueuedOnlyForSubscribedCustomers()
        NewDataFileWithUser()
        Dim actionID As Guid = Guid.NewGuid
        Dim subscriber As Guid = Guid.NewGuid
        ' The action fires on Delivered with the customer scope, and only the subscriber customer
        ' is subscribed to it.
        Execute("INSERT INTO Actions (ID, EventType, Scope, Archived) VALUES (@p0, @p1, @p2, 0)", actionID, CInt(Workflow.Events.Delivered), CInt(Workflow.Scope.Customers))
        Execute("INSERT INTO EventSubscriptions (ID, ActionID, CustomerID, Archived) VALUES (@p0, @p1, @p2, 0)", Guid.NewGuid, actionID, subscriber)
        Dim orderID As Guid = Guid.NewGuid
        Dim access As New Workflow

        ' Two delivered events are raised, one for the subscriber and one for an unknown customer.
        ' Only the first may queue a row.
        access.Process_OrderEvents(New OrderEventArgs With {.EventType = Workflow.Events.Delivered, .OrderID = orderID, .CustomerID = subscriber})
        access.Process_OrderEvents(New OrderEventArgs With {.EventType = Workflow.Events.Delivered, .OrderID = Guid.NewGuid, .CustomerID = Guid.NewGuid})

        ' Exactly one row is expected in EventProcessing, carrying the action, the order ID and
        ' the RaiseOnServer flag.
        Dim queued As DataRow = Assert.Single(Rows("SELECT * FROM EventProcessing").Cast(Of DataRow))
        Assert.Equal(actionID, queued("ActionID"))
        Assert.Equal(orderID, queued("param_OrderID"))
        Assert.True(CBool(queued("RaiseOnServer")))
    End Sub

    <Fact>
    Public Sub PartnerAccountIsReadBackWithItsKey()
        NewDataFileWithUser()
        ' The authorization key is held as a SecureString built by the ToSecureString extension.
        Dim account As New PartnershipAccount With {.ID = Guid.NewGuid, .Name = "Acme", .CompanyID = "ACME01", .UserID = Guid.NewGuid,
                                                    .AuthorizationKey = "s3cret-key".ToSecureString, .LastModified = Now}

        ' A first save of the account is expected to return 1.
        Assert.Equal(1, Partners.UpdateAccount(account, True))

        Assert.Equal("s3cret-key", Partners.GetAccount(account.ID).AuthorizationKey.ToPlainTextString)
        ' FindAccount is given a newly built SecureString, so the key must be matched by its
        ' content and not by the object.
        Assert.Equal(account.ID, Partners.FindAccount("ACME01", "s3cret-key".ToSecureString).ID)
        ' Saving the account also creates a user under the account's UserID, marked as a company
        ' with "(Partner Account)" as its last name. Archiving the account then stops
        ' IsPartnerUser from reporting that user.
        Dim partnerUser As User = New Users().GetItem(account.UserID)
        Assert.Equal("(Partner Account)", partnerUser.LastName)
        Assert.True(partnerUser.IsCompany)
        Partners.ArchiveAccount(account.ID)
        Assert.False(Partners.IsPartnerUser(account.UserID))
    End Sub

    <Fact>
    Public Sub SwitchedBranchListsItsRecordsAndLinkWritesRefreshTheCache()
        Dim userID As Guid = NewDataFileWithUser()
        Dim north As Branch = NewBranch("North")
        Dim south As Branch = NewBranch("South")
        Dim first As Guid = Guid.NewGuid
        Dim second As Guid = Guid.NewGuid
        ' The first customer goes to North and the second to South before any branch is switched
        ' on.
        AssignCustomer(first, north)
        AssignCustomer(second, south)
        Try
            ' With only North active, filtering the two IDs leaves just the first.
            SwitchTo(userID, north.ID)
            Assert.Equal({first}, Branches.SelectAssignedRecordIDs(Branch.RecordType.CUSTOMERS, {first, second}))
            Assert.True(Branches.IsAssignedToBranch(Branch.RecordType.CUSTOMERS, first))

            ' While North is active, the second customer is added to North and the first loses all
            ' its branches. The checks that follow must see both changes at once, which is why
            ' these writes refresh the cached assignments.
            AssignCustomer(second, north)
            Using cn As SQLiteConnection = Connection.GetConnection()
                Branches.UnassignBranches(cn, Branch.RecordType.CUSTOMERS, first)
            End Using

            Assert.Equal({second}, Branches.SelectAssignedRecordIDs(Branch.RecordType.CUSTOMERS, {first, second}))
            Dim assigned As Branch = Assert.Single(Branches.GetAssignedBranches(Branch.RecordType.CUSTOMERS, second))
            Assert.Equal("North", assigned.Name)
            ' The branch returned with the assignment carries the same LastModified as the branch
            ' read directly by ID.
            Assert.Equal(Branches.GetBranch(north.ID).LastModified, assigned.LastModified)
            ' A record with no branch reports the single Unclassified branch.
            Assert.Equal(Branch.Unclassified, Assert.Single(Branches.GetAssignedBranches(Branch.RecordType.CUSTOMERS, first)))

            ' With both branches active, a record that either one holds stays in a list.
            Dim third As Guid = Guid.NewGuid
            AssignCustomer(third, south)
            Branches.SwitchTo(userID, {north.ID, south.ID})
            Dim customers As New List(Of Customer) From {New Customer With {.ID = second}, New Customer With {.ID = third}}
            ' The second customer is in North and the third in South. With both branches active,
            ' neither is removed.
            Branches.RemoveInvalidRecords(Branch.RecordType.CUSTOMERS, customers)
            Assert.Equal(2, customers.Count)
        Finally
            ' Switching back to the global branch in Finally keeps the shared branching state from
            ' filtering later tests, even when an assertion fails.
            Branches.SwitchTo(userID, {Branch.Global.ID})
        End Try
    End Sub

    <Fact>
    Public Sub OrderIsReadBackWithModifiersItemsFieldsAndPay()
        NewDataFileWithUser()
        Dim driver As User = NewDriver()
        Dim modifier As New AccessorialItem With {.ID = Guid.NewGuid, .Name = "Stairs", .Value = 5, .FlatCompensation = 2}
        Call New Modifiers().CreateItem(modifier)
        Dim orderID As Guid = NewOrder(20D, driver.ID)
        ' The order gets a modifier costing 5, one item, and a misc compensation of 3 for the
        ' driver.
        Execute("INSERT INTO TrackingModifiers (ID, TrackingID, ModifierID, Name, CalculatedCost, Archived) VALUES (@p0, @p1, @p2, 'Stairs', 5, 0)", Guid.NewGuid, orderID, modifier.ID)
        Execute("INSERT INTO TrackingItems (ID, OrderID, Description, Archived) VALUES (@p0, @p1, 'Box', 0)", Guid.NewGuid, orderID)
        Execute("INSERT INTO OrdersUsersMiscCompensation (ID, OrderID, UserID, UserRole, Value, Type, Archived) VALUES (@p0, @p1, @p2, 2, 3, 1, 0)", Guid.NewGuid, orderID, driver.ID)
        Dim fields As New UserDefinedFields
        fields.SaveColumnSetup(UserDefinedField.RecordTypes.Tracking, New List(Of UserDefinedField) From {New UserDefinedField With {.DatabaseColumnName = "String1", .IsActive = True, .Label = "Department"}})
        Dim field As UserDefinedField = Assert.Single(fields.GetItems(orderID, UserDefinedField.RecordTypes.Tracking, True))
        field.ValueAsString = "Sales"
        fields.UpdateItem(orderID, UserDefinedField.RecordTypes.Tracking, New List(Of UserDefinedField) From {field})
        Dim access As New Orders

        Dim order As Order = access.GetOrder(orderID)

        Assert.Equal(driver.ID, order.Delivery.AssignedDriver.ID)
        Assert.Equal("Stairs", Assert.Single(order.Accessorials).Name)
        Assert.Equal("Box", Assert.Single(order.Items).Description)
        Assert.Equal("Sales", order.UserDefinedFields.Single(Function(x) x.IsActive).ValueAsString)
        ' The list holds the order and one token that is not a GUID. The expected 25 equals the
        ' order's 20 plus the modifier's 5, so the bad token adds nothing.
        Assert.Equal(25D, access.OrderListTotal(orderID.ToString & ",not-an-id", False, True))
        ' Package rate 4, 10 miles at 0.5, the modifier's flat 2 and misc money 3.
        Assert.Equal(14D, Assert.Single(access.GetUserCompensation(orderID, driver.ID, True, True, New String() {}).DriverOrderDetails).Compensation)
    End Sub

    <Fact>
    Public Sub UserPermissions_StoredNumbersGrantOrDenyAndADeniedWriteIsBlocked()
        Dim userID As Guid = NewDataFileWithUser()
        ' A negative number grants, a plain one denies: invoices may be edited, not created.
        Execute("UPDATE Users SET Permissions = @p0 WHERE ID = @p1", "-43,42", userID)
        Dim messages As New List(Of String)
        Dim granted As New List(Of User.PermissionType())
        ' The handlers are kept in variables so the same delegates can be removed in Finally. The
        ' events are shared, so a handler left attached would keep collecting from later tests.
        Dim onDenied As UserPermissions.PermissionDeniedEventHandler = Sub(e) messages.Add(e.Message)
        Dim onGranted As UserPermissions.PermissionGrantedEventHandler = Sub(e) granted.Add(e.PermissionTypes)
        AddHandler UserPermissions.PermissionDenied, onDenied
        AddHandler UserPermissions.PermissionGranted, onGranted
        Try
            ' NewInvoice saves through CreateItem. The create is refused, exactly one denial
            ' message is raised, and no row is written.
            Dim invoice As Invoice = NewInvoice(Guid.NewGuid)

            Assert.False(DataAccess.RecordExists(invoice.ID, "Invoices", True))
            Assert.Equal({"You do not have permission to create invoices."}, messages)
            ' The edit check succeeds, and by then exactly one granted event has fired, carrying
            ' only EditInvoice.
            Assert.True(UserPermissions.IsPermissionGranted(Nothing, User.PermissionType.EditInvoice))
            Assert.Equal(User.PermissionType.EditInvoice, Assert.Single(Assert.Single(granted)))
        Finally
            RemoveHandler UserPermissions.PermissionDenied, onDenied
            RemoveHandler UserPermissions.PermissionGranted, onGranted
        End Try
    End Sub

    <Fact>
    Public Sub InvoiceTotalIsTheSumOfItsLiveOrders()
        NewDataFileWithUser()
        ' The archived order, worth 7, is still listed on the invoice.
        Dim archived As Guid = NewOrder(7D)
        Execute("UPDATE Tracking SET Archived = 1 WHERE ID = @p0", archived)
        Dim invoice As Invoice = NewInvoice(Guid.NewGuid, NewOrder(20D), NewOrder(15.5D), archived)

        ' Only the live orders count: 20 + 15.5 = 35.5, while OrderList still holds all three IDs.
        Assert.Equal(35.5D, Invoices.GetTotalAmount(invoice.ID))
        Assert.Equal(3, New Invoices().GetItem(invoice.ID, True).OrderList.Count)
    End Sub

    <Fact>
    Public Sub PaymentBeyondTheInvoiceTotalIsAnOverpayment()
        NewDataFileWithUser()
        Dim customerID As Guid = Guid.NewGuid
        ' Against the 35.5 invoice, the first 30 fits. The following 10 brings the paid sum to 40,
        ' so the second payment is the overpayment, and the balance is 35.5 − 40 = −4.5.
        Dim invoice As Invoice = NewInvoice(customerID, NewOrder(35.5D))
        Dim first As Payment = NewPayment(customerID, invoice.ID, 30D)
        Dim second As Payment = NewPayment(customerID, invoice.ID, 10D)
        ' Every invoiced order is in the local file, so the balance needs no missing-data host.

        Assert.Equal(Payment.Types.None, Payments.EvaluateType(first.ID))
        Assert.Equal(Payment.Types.OverPayment, Payments.EvaluateType(second.ID))
        ' The excess-payment data set lists the second payment alone.
        Assert.Equal(second.ID, Assert.Single(Payments.GetExcessivePaymentsDataSet(customerID).Tables(0).Rows.Cast(Of DataRow))("ID"))
        Assert.Equal(-4.5D, New Customers().GetCurrentBalance(customerID))
        ' An invoice paid exactly leaves no credit.
        Dim exact As Guid = Guid.NewGuid
        ' Paying 12 on an invoice for 12 leaves the customer no credit.
        NewPayment(exact, NewInvoice(exact, NewOrder(12D)).ID, 12D)
        Assert.False(Payments.IsCreditAvailable(exact))
    End Sub

End Class
