' The calling program's part, in short: what a DalraBex program does after log-in to join the
' libraries (a local data file, the connection strings, the company server's address, the host
' objects), then one call of each kind through the libraries' own classes, printing what came back.
Imports System.Configuration
Imports System.Data.SQLite
Imports System.IO
Imports DalraBex.DataUtilities
Imports DalraBex.Framework
Imports DalraBex.Framework.ClientDataAccess

Module Program

    ''' <summary>
    ''' What the program hands to DataUtilities when it starts it.
    ''' </summary>
    Private Class ExampleHost
        Implements Host.IDataUtilities
    End Class

    ''' <summary>
    ''' 006 asks this object for data the local data file lacks; it forwards to 001's ServerMethods.
    ''' </summary>
    Private Class ServerDataHost
        Implements IMissingDataHost

        Public Function GetMissingOrders(ParamArray orderIds() As Guid) As List(Of Order) Implements IMissingDataHost.GetMissingOrders
            Return ServerMethods.GetOrders(orderIds)
        End Function

        Public Function GetOrderTotalCost(ParamArray orderIds() As Guid) As Decimal Implements IMissingDataHost.GetOrderTotalCost
            Return ServerMethods.GetTotalCost(orderIds)
        End Function

        Public Function GetOrderTotalCostByGroup(ParamArray orderIdGroups As Guid()()) As Decimal() Implements IMissingDataHost.GetOrderTotalCostByGroup
            Return ServerMethods.GetTotalCostByGroup(orderIdGroups)
        End Function

        Public Function GetCustomerCurrentBalance(customerID As Guid) As Decimal Implements IMissingDataHost.GetCustomerCurrentBalance
            Return ServerMethods.GetCustomerCurrentBalance(customerID)
        End Function
    End Class

    Sub Main()
        ' The company server that the setting names, or else the stand-in, started here.
        Dim url As String = ConfigurationManager.AppSettings("CompanyServerUrl")
        Using server As StubServer = If(String.IsNullOrEmpty(url), New StubServer(), Nothing)
            If server IsNot Nothing Then url = server.Url
            ' The Google Maps stand-in answers from this gazetteer.
            Environment.SetEnvironmentVariable("GOOGLE_MAPS_GAZETTEER", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "gazetteer.txt"))

            ' A new local data file, and the login file, from the shipped schema.
            Dim folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
            Connection.ConnectionString = GetConnectionString(Path.Combine(folder, "Company.sdfx"))
            Connection.LoginConnectionString = GetConnectionString(Path.Combine(folder, "Login.sdfx"))
            Connection.SyncLogConnectionString = GetConnectionString(Path.Combine(folder, "SyncLog.sdfx"))
            DataFileMaintenance.CreateDataFile(DataFileMaintenance.DataFileEngine.SQLite)
            DataFileMaintenance.CreateLoginDataFile(DataFileMaintenance.DataFileEngine.SQLite)

            ' Log-in: the company, the server, the signed-in user.
            Properties.LocalDataConnectionString = Connection.ConnectionString
            Properties.LoginDataConnectionString = Connection.LoginConnectionString
            Properties.WebServiceURL = url
            Properties.WS = New DalraBexMS.CompanyAdminService() With {.BaseURL = url}
            Properties.CurrentCompanyID = "EXAMPLE"
            Properties.CurrentCompanyAccountID = Guid.NewGuid
            ' The signed-in user's row, as the first sync brings it from the server ("" denies nothing).
            Dim userID As Guid = Guid.NewGuid
            Using cn As SQLiteConnection = Connection.GetConnection(), command As New SQLiteCommand("INSERT INTO Users (ID, FirstName, LastName, UserName, Permissions, Archived) VALUES (@ID, 'Example', 'Dispatcher', 'example', '', 0)", cn)
                command.Parameters.AddWithValue("@ID", userID)
                command.ExecuteNonQuery()
            End Using
            Properties.CurrentUserID = userID
            Properties.CurrentUserName = "example"
            UpdateResult.CurrentUserID = userID

            Dim library As Client.IDataUtilities = New HostInterface()
            Dim host As Host.IDataUtilities = New ExampleHost()
            library.Initialize(host)
            DataAccess.MissingDataHost = New ServerDataHost()

            ' A customer, created and read back.
            Dim customerID As Guid = Guid.NewGuid
            Customers.CreateCustomer(customerID)
            Dim customer As Customer = New Customers().GetCustomer(customerID, New String() {})
            customer.Company = "Acme Couriers"
            customer.Name = "Jo Smith"
            Console.WriteLine("Customer saved: {0}", Customers.UpdateCustomer(customerID, customer, False).Status)
            Console.WriteLine("Customer read back: {0}, balance {1:0.00}", Customers.GetCompanyAndContact(customerID), New Customers().GetCurrentBalance(customerID))

            ' An order priced from zone to zone by a price set kept in the data file, plus 10% fuel.
            Dim downtown As New Zone With {.ID = Guid.NewGuid, .Name = "Downtown", .ZipCodes = "20500", .Created = Now, .LastModified = Now}
            Dim airport As New Zone With {.ID = Guid.NewGuid, .Name = "Airport", .ZipCodes = "20166", .Created = Now, .LastModified = Now}
            Call New Zones().CreateItem(downtown)
            Call New Zones().CreateItem(airport)
            Dim priceSets As New PriceSets
            Dim sameDay As New PriceSet With {.ID = Guid.NewGuid, .Name = "Same day", .SelectedZones = New List(Of Zone) From {downtown, airport},
                .SelectedModifiers = New List(Of AccessorialItem), .Schedule = New PriceSetSchedule}
            priceSets.UpdatePriceSet(sameDay, 1, False)
            Dim details As DataSet = priceSets.LoadPriceSetDetails(sameDay.ID)
            Dim price As DataRow = details.Tables("PriceSetDetails").NewRow()
            price("ID") = Guid.NewGuid : price("PriceSetID") = sameDay.ID : price("iFrom") = downtown.ID : price("iTo") = airport.ID : price("Price") = 38.5D
            ' The program marks the rows it edits for the next sync.
            price("Archived") = False : price("LastModified") = Now : price("ClientChanged") = True
            details.Tables("PriceSetDetails").Rows.Add(price)
            priceSets.UpdatePriceSetDetails(sameDay.ID, details)

            Dim order As New Order With {.PriceSet = priceSets.GetPriceSet(sameDay.ID), .Customer = customer}
            order.Pickup.Location = New Destination With {.Zone = downtown}
            order.Delivery.Location = New Destination With {.Zone = airport}
            order.Accessorials.Add(New AccessorialItem With {.ID = Guid.NewGuid, .Name = "Fuel", .Calculation = AccessorialItem.CalculationTypes.FlatPercentage, .Value = 10})
            Console.WriteLine("Order price: base {0:0.00}, total {1:0.00}",
                              order.GetBasePrice(Order.BasePriceTypes.ZoneToZone, True, PriceSet.DataProviders.SQLite, Connection.ConnectionString, False),
                              order.GetOrderTotal(Order.BasePriceTypes.ZoneToZone, True, PriceSet.DataProviders.SQLite, Connection.ConnectionString, False))

            ' A location, geocoded.
            Dim location As New Destination With {.ID = Guid.NewGuid, .CompanyName = "Head office", .Address1 = "1600 Pennsylvania Ave NW", .City = "Washington",
                .State = "DC", .PostalCode = "20500", .Country = "USA", .LastModified = Now}
            Call New Locations().CreateItem(location)
            Dim geocoded = New Geocoding().GetLatLong(location.ID, Properties.CurrentCompanyAccountID, False)
            Console.WriteLine("Geocoded: {0} ({1}, {2})", geocoded.Item1, geocoded.Item2.Message, geocoded.Item2.Service)

            ' Everything above, sent to the company server.
            Dim sync As New SyncManager(Nothing, Guid.NewGuid)
            sync.Sync()
            Console.WriteLine("Sync: {0}, changes left to send: {1}", If(sync.LastSyncSuccessful, "succeeded", "failed"), SyncManager.GetItemsChanged().Items.Count)
            For Each problem As Exception In sync.LastSyncErrors
                Console.WriteLine("  {0}", problem.Message)
            Next

            Connection.ClearAllPools()
            Directory.Delete(folder, True)
        End Using
    End Sub

    ''' <summary>
    ''' As the program builds its SQLite connection strings: with write-ahead logging one
    ''' connection can write while another is still reading.
    ''' </summary>
    Private Function GetConnectionString(filePath As String) As String
        Return New SQLiteConnectionStringBuilder With {
            .DataSource = filePath,
            .DateTimeFormat = SQLiteDateFormats.Ticks,
            .JournalMode = SQLiteJournalModeEnum.Wal,
            .Pooling = True,
            .SyncMode = SynchronizationModes.Full
        }.ToString()
    End Function

End Module
