Imports DalraBex.DataUtilities
Imports DalraBex.Framework
Imports DalraBex.Framework.ClientDataAccess
Imports Xunit

''' <summary>
''' 006 asks for what the local data file lacks, a calling program's host forwards to
''' ServerMethods and the company server answers; then the rules the answers rest on.
''' </summary>
<Collection(TestDataFile.CollectionName)>
Public Class ServerMethodsTests
    Implements IDisposable

    ''' <summary>
    ''' These IDs are used both in the local file and in the stub server's SQL, which ties the two
    ''' together.
    ''' </summary>
    Private ReadOnly _orderID As Guid = Guid.NewGuid
    Private ReadOnly _modifierID As Guid = Guid.NewGuid
    Private ReadOnly _customerID As Guid = Guid.NewGuid
    Private ReadOnly _folder As String
    Private ReadOnly _server As StubServer

    Public Sub New()
        _folder = TestDataFile.Create()
        SignIn("")
        ' MissingDataHost is shared, which is why Dispose sets it back to Nothing.
        DataAccess.MissingDataHost = New ServerDataHost()
        ' In the SQL, {0} is the order, {1} the modifier, {2} the customer and {3} a second order
        ' of the fixed ID, costing 7.5; the other arguments are new IDs for the remaining rows.
        _server = New StubServer(ServerTables("Tracking", "TrackingModifiers", "TrackingModifiersCustomInput", "UserFields", "Invoices", "Payments") & String.Format(
            "INSERT INTO Tracking (ID, OrderID, CustomerID, TotalCost, ItemWeight, Pieces, COD, CODOptions) VALUES ('{0}', 'T-1001', '{2}', 42.5, 10, 2, 20, 1);
             INSERT INTO Tracking (ID, OrderID, TotalCost) VALUES ('{3}', 'T-1002', 7.5);
             INSERT INTO TrackingModifiers (ID, TrackingID, ModifierID, Name, CalculatedCost, CustomInput) VALUES ('{4}', '{0}', '{1}', 'Stairs (3 flights)', 15, 3);
             INSERT INTO TrackingModifiersCustomInput (ID, TrackingID, ModifierID, CustomValue) VALUES ('{5}', '{0}', '{1}', 3);
             INSERT INTO UserFields (ID, RecordType, RecordID, String1) VALUES ('{6}', 1, '{0}', 'Fragile');",
            _orderID, _modifierID, _customerID, New Guid("22222222-0000-0000-0000-000000000000"), Guid.NewGuid, Guid.NewGuid, Guid.NewGuid))
        ' ServerMethods reach the server through WebServiceURL, not through Properties.WS.
        Properties.WebServiceURL = _server.Url
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        DataAccess.MissingDataHost = Nothing
        _server.Dispose()
        Connection.ClearAllPools()
        IO.Directory.Delete(_folder, True)
    End Sub

    ' An order known only to the server comes back as a Framework Order with its modifier
    ' (named and priced as on the order, valued by its custom input) and its user-defined field.
    <Fact>
    Public Sub AnOrderMissingLocallyIsMappedFromTheServer()
        ' A local Modifiers row with the same ID is added, yet the expected name and price below
        ' are the ones the server's TrackingModifiers row holds.
        Local("INSERT INTO Modifiers (ID, Name, ControlType) VALUES (@p0, 'Stairs', 7)", _modifierID)
        ' The local setup gives String1 of record type 1 the label Handling; the server's
        ' UserFields row supplies its value, Fragile.
        Local("INSERT INTO UserFieldsSetup (ID, RecordType, String1Active, String1Label) VALUES (@p0, 1, 1, 'Handling')", Guid.NewGuid)

        ' This goes through MissingDataHost, so ServerDataHost forwards it to
        ' ServerMethods.GetOrders.
        Dim order As Order = New Orders().GetMissingOrders(_orderID).Single()

        Assert.Equal(_orderID, order.ID)
        Assert.Equal("T-1001", order.TrackingNumber)
        Assert.Equal(42.5D, order.CachedTotalCost)
        Assert.Equal(20D, order.CashOnDelivery.AmountToCollect)
        Dim stairs As AccessorialItem = order.Accessorials.Single()
        ' Price 15 comes from CalculatedCost, and Value 3.0 from the custom input of 3.
        Assert.Equal((_modifierID, "Stairs (3 flights)", 15D, 3.0), (stairs.ID, stairs.Name, CDec(stairs.CachedPrice), stairs.Value))
        Assert.Equal(15D, order.TotalAccessorialCharges)
        Assert.Equal({"Handling", "Fragile"}, {order.UserDefinedFields.Single().Label, order.UserDefinedFields.Single().ValueAsString})
    End Sub

    <Fact>
    Public Sub AnIdTheServerLacksStillGivesAnOrderHoldingOnlyThatId()
        Dim unknown As Guid = Guid.NewGuid

        ' Results follow the order of the IDs asked for: the ID the server lacks comes first, with
        ' a cost of 0.
        Dim orders As List(Of Order) = ServerMethods.GetOrders({unknown, _orderID})

        Assert.Equal({unknown, _orderID}, orders.Select(Function(o) o.ID))
        Assert.Equal({0D, 42.5D}, orders.Select(Function(o) o.CachedTotalCost))
    End Sub

    ' The local balance totals invoiced orders that the local file lacks on the server.
    <Fact>
    Public Sub ABalanceTotalsOrdersMissingLocallyOnTheServer()
        ' Neither invoiced order is in the local file, so both costs come from the server: 42.5 +
        ' 7.5 = 50, less the local payment of 20, gives 30.
        Local("INSERT INTO Invoices (ID, CustomerID, Orders, Archived) VALUES (@p0, @p1, @p2, 0)", Guid.NewGuid, _customerID, _orderID.ToString() & ",22222222-0000-0000-0000-000000000000")
        Local("INSERT INTO Payments (ID, CustomerID, Amount, Archived) VALUES (@p0, @p1, 20, 0)", Guid.NewGuid, _customerID)

        Assert.Equal(30D, New Customers().GetCurrentBalance(_customerID))
    End Sub

    <Fact>
    Public Sub TheServerKeepsTheCustomersBalanceAndNoCustomerHasNone()
        ' This second server holds the invoice and payment itself: one order of 80 less a payment
        ' of 30 gives 50.
        Using server As New StubServer(ServerTables("Tracking", "Invoices", "Payments") & String.Format(
            "INSERT INTO Tracking (ID, TotalCost) VALUES ('{0}', 80);
             INSERT INTO Invoices (ID, CustomerID, Orders, Archived) VALUES ('{1}', '{2}', '{0}', 0);
             INSERT INTO Payments (ID, CustomerID, Amount, Archived) VALUES ('{3}', '{2}', 30, 0);", _orderID, Guid.NewGuid, _customerID, Guid.NewGuid))
            ' Only this inner server is disposed by the Using block; the constructor's server is
            ' disposed in Dispose.
            Properties.WebServiceURL = server.Url

            Assert.Equal(50D, ServerMethods.GetCustomerCurrentBalance(_customerID))
            Assert.Equal(0D, ServerMethods.GetCustomerCurrentBalance(Guid.Empty))
        End Using
    End Sub

    <Fact>
    Public Sub EachGroupIsTotalledApartAndAnEmptyGroupIsZero()
        Dim other As New Guid("22222222-0000-0000-0000-000000000000")

        ' Each group is totalled on its own: {order} gives 42.5, {} gives 0, and {order, other}
        ' gives 42.5 + 7.5 = 50.
        Assert.Equal({42.5D, 0D, 50D}, ServerMethods.GetTotalCostByGroup({_orderID}, {}, {_orderID, other}))
    End Sub

    ' The sync engine's look-ups: rows by ID with the columns asked for, a column by SyncVersion range.
    <Fact>
    Public Sub RowsAreFetchedByIdAndColumnsBySyncVersion()
        ' The three zones have SyncVersions of 5, 9 and 12.
        Using server As New StubServer(String.Format(
            "CREATE TABLE Zones (ID GUID PRIMARY KEY, Name TEXT, SyncVersion BIGINT);
             INSERT INTO Zones VALUES ('{0}', 'North', 5), ('{1}', 'South', 9), ('{2}', 'East', 12);", _orderID, _customerID, _modifierID))
            Properties.WebServiceURL = server.Url

            Dim rows As DataTable = ServerMethods.GetDataRows("Zones", {"Name"}, {_customerID})
            ' Both 9 and 12 lie between 6 and 20, yet only South is expected back.
            Dim column As DataTable = ServerMethods.GetColumnData("Zones", "Name", 6, 20, 1)

            Assert.Equal("South", rows.Rows.Cast(Of DataRow).Single()("Name"))
            Assert.Equal("South", column.Rows.Cast(Of DataRow).Single()("Name"))
            ' An empty ID list gives Nothing, not an empty table.
            Assert.Null(ServerMethods.GetDataRows("Zones", {"Name"}, {}))
        End Using
    End Sub

    ' Applied to pricing and narrowed to the order's price set, the zone recommendation gives a
    ' pickup without a zone the zone that the price set selects.
    <Fact>
    Public Sub AZonelessPickupTakesAZoneOfTheOrdersPriceSet()
        Dim locationID As Guid = Guid.NewGuid
        Dim priceSetID As Guid = Guid.NewGuid
        Dim selectedZoneID As Guid = Guid.NewGuid
        Local("INSERT INTO Destinations (ID, CompanyName, PostalCode, Archived) VALUES (@p0, 'Dock', '12345', 0)", locationID)
        ' Both zones cover postal code 12345, and the other zone sorts first by name, so only the
        ' price set's selection can account for the zone expected below.
        Local("INSERT INTO PriceSetLocations (ID, Name, ZipCodes, Archived) VALUES (@p0, 'A Other', '12345', 0), (@p1, 'B Selected', '12345', 0)", Guid.NewGuid, selectedZoneID)
        Local("INSERT INTO PriceSets (ID, Name, Archived) VALUES (@p0, 'Standard', 0)", priceSetID)
        Local("INSERT INTO PriceSetSelectedZones (ID, PriceSetID, ZoneID, Archived) VALUES (@p0, @p1, @p2, 0)", Guid.NewGuid, priceSetID, selectedZoneID)
        Local("INSERT INTO CompanySettings (ID, Name, Value) VALUES (@p0, 'ZoneRecommendationApplyToPricing', '1'), (@p1, 'ZoneRecommendationReference', '2')", Guid.NewGuid, Guid.NewGuid)
        Using server As New StubServer(ServerTables("Tracking", "TrackingModifiers", "TrackingModifiersCustomInput", "UserFields") & String.Format(
            "INSERT INTO Tracking (ID, OrderID, dFrom, PriceSet) VALUES ('{0}', 'T-1003', '{1}', '{2}');", _orderID, locationID, priceSetID))
            Properties.WebServiceURL = server.Url

            Assert.Equal(selectedZoneID, ServerMethods.GetOrders({_orderID}).Single().Pickup.Location.Zone.ID)
        End Using
    End Sub

    ' A server fault is tried three times, then reaches the caller.
    <Fact>
    Public Sub AFaultIsRetriedThenThrown()
        ' This stub server is made with no tables, and every call to it ends in a fault.
        Using server As New StubServer()
            Properties.WebServiceURL = server.Url

            ' The SoapException reaches the caller unchanged.
            Assert.Throws(Of Web.Services.Protocols.SoapException)(Function() ServerMethods.GetTotalCost(_orderID))
        End Using
    End Sub

End Class
