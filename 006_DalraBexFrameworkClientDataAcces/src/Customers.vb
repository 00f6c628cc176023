' Loads, saves, archives, restores and queries customer records in a SQLite database, together
' with their company names, subaccounts, event subscriptions, branch assignments and price sets.
' GetCustomer builds a Customer from the Customers row and its child tables. It defers loading
' price sets until the object raises PriceSetsRequested, which LoadCustomerPriceSets handles.
' UpdateCustomer writes the object back and reconciles the same child tables inside one
' transaction. CreateCustomer only inserts a skeleton row, so callers such as
' CreateCustomerForPartnerAccount follow it with UpdateCustomer. Option Compare Text makes the
' file's string "=" and "<>" comparisons case-insensitive, but it does not affect Contains or
' dictionary lookups.
Option Compare Text

Imports DalraBex.Framework.CompilerExtensions

Partial Public Class Customers
    Inherits DataAccess

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Builds a new dictionary on every read, mapping column names to their maximum text lengths.
    ''' Keys follow the SQL column spelling (for example "WebSite") and use the default
    ''' case-sensitive comparer, so a lookup has to use the exact casing.
    ''' </summary>
    Public Overrides ReadOnly Property ColumnMaxLengths As Dictionary(Of String, Integer)
        Get
            Return New Dictionary(Of String, Integer) From {
               {"AccountNumber", 50},
               {"Address1", 50},
               {"Address2", 50},
               {"BillingEmail", 50},
               {"City", 50},
               {"Company", 50},
               {"Country", 50},
               {"CreditCardAddress", 50},
               {"CreditCardName", 50},
               {"CreditCardNumber", 50},
               {"CreditCardPostalCode", 50},
               {"DefaultInvoiceTemplate", 50},
               {"DestinationCategories", 1000},
               {"Email", 500},
               {"Fax", 50},
               {"Name", 50},
               {"Password", 50},
               {"Phone", 50},
               {"PostalCode", 50},
               {"PriceSets", 500},
               {"PurchaseOrderNumber", 50},
               {"ReferenceNumber", 50},
               {"State", 50},
               {"TimeZone", 50},
               {"WebSite", 75}
            }
        End Get
    End Property

    ''' <summary>
    ''' Convenience overload that ignores no properties and bypasses the cache, so every call goes
    ''' to the database.
    ''' </summary>
    Function GetCustomer(customerID As Guid) As Customer
        Return GetCustomer(customerID, New String() {})
    End Function

    ''' <summary>
    ''' With caching on, the key combines the customer ID with the concatenated ignore list, so
    ''' loads that skip different properties are cached as separate entries. The factory delegate
    ''' runs the uncached overload only when the cache has no entry; 300 is passed straight to the
    ''' cache helper.
    ''' </summary>
    Function GetCustomer(customerID As Guid, propertiesToIgnore As String(), allowCaching As Boolean) As Customer
        If allowCaching Then
            Return Cache.GetObjectFromCache(Of Customer)(String.Format("Customers.{0}.{1}", customerID, String.Join(String.Empty, propertiesToIgnore)), 300, Function() GetCustomer(customerID, propertiesToIgnore))
        Else
            Return GetCustomer(customerID, propertiesToIgnore)
        End If
    End Function

    ''' <summary>
    ''' Returns a new Customer even when no row matches; in that case ID stays Guid.Empty, but the
    ''' child-table queries below still run against the requested customerID. Each entry in
    ''' propertiesToIgnore has the form "Customer.&lt;Property&gt;" and must match exactly, because
    ''' array Contains uses ordinal comparison. All queries share one connection that is opened here
    ''' and disposed at the end.
    ''' </summary>
    Function GetCustomer(customerID As Guid, propertiesToIgnore As String()) As Customer
        Dim customerItem As New Customer
        Dim priceSetIDs As String = String.Empty

        Using connection = GetConnection()
            Using command As New SQLite.SQLiteCommand("SELECT * FROM Customers WHERE ID = @ID", connection)
                command.Parameters.AddWithValue("@ID", customerID)
                Using reader As SQLite.SQLiteDataReader = command.ExecuteReader
                    ' At most one row is expected for the ID. If several came back, the last one
                    ' would overwrite the earlier values.
                    While reader.Read()
                        customerItem.ID = reader.GetGuidOrDefault("ID")
                        customerItem.AccountNumber = reader.GetStringOrDefault("AccountNumber")
                        customerItem.Address1 = reader.GetStringOrDefault("Address1")
                        customerItem.Address2 = reader.GetStringOrDefault("Address2")
                        customerItem.Adjustment = reader.GetDecimalOrDefault("Adjustment")
                        customerItem.Archived = reader.GetBooleanOrDefault("Archived")
                        customerItem.BillingContactName = reader.GetStringOrDefault("BillingContactName")
                        customerItem.BillingEmail = reader.GetStringOrDefault("BillingEmail")
                        ' Runs a second query on the same connection while this reader is still
                        ' open, and stores the assigned branches as their string form.
                        customerItem.Branches = Branches.GetAssignedBranches(connection, customerItem).ToBranchString
                        customerItem.City = reader.GetStringOrDefault("City")
                        customerItem.Comments = reader.GetStringOrDefault("Comments")
                        customerItem.Company = reader.GetStringOrDefault("Company")
                        customerItem.Country = reader.GetStringOrDefault("Country")
                        customerItem.CreditCardAddress = reader.GetStringOrDefault("CreditCardAddress")
                        customerItem.CreditCardExpirationMonth = reader.GetIntegerOrDefault("CreditCardExpirationMonth")
                        customerItem.CreditCardExpirationYear = reader.GetIntegerOrDefault("CreditCardExpirationYear")
                        customerItem.CreditCardName = reader.GetStringOrDefault("CreditCardName")
                        ' The column holds ciphertext. The helper decrypts it with AES and the
                        ' result is wrapped in a SecureString; UpdateCustomer must encrypt with
                        ' the same method and passphrase argument, or this read cannot recover the
                        ' number.
                        customerItem.CreditCardNumberSecure = reader.GetEncryptedStringOrDefault("CreditCardNumber", "YOUR_PASSPHRASE", Crypto.EncryptionMethod.AES).ToSecureString
                        customerItem.CreditCardPostalCode = reader.GetStringOrDefault("CreditCardPostalCode")
                        customerItem.CWPContactsAccessAllOrders = reader.GetBooleanOrDefault("CWPContactsAccessAllOrders")
                        customerItem.DefaultInvoiceTemplate = reader.GetStringOrDefault("DefaultInvoiceTemplate")
                        customerItem.DefaultPriceSet = reader.GetGuidOrDefault("DefaultPriceSet")
                        customerItem.DestinationCategories = reader.GetStringOrDefault("DestinationCategories")
                        customerItem.Email = reader.GetStringOrDefault("Email")
                        customerItem.EmailConfirmationOnAssigned = reader.GetBooleanOrDefault("EmailConfirmationOnAssigned")
                        customerItem.EmailConfirmationOnDelivered = reader.GetBooleanOrDefault("EmailConfirmationOnDelivered")
                        customerItem.EmailConfirmationOnPickedUp = reader.GetBooleanOrDefault("EmailConfirmationOnPickedUp")
                        customerItem.Fax = reader.GetStringOrDefault("Fax")
                        customerItem.FaxConfirmationOnDelivered = reader.GetBooleanOrDefault("FaxConfirmationOnDelivered")
                        customerItem.GrantCWPAccess = reader.GetBooleanOrDefault("GrantCWPAccess")
                        ' This is the only flag whose fallback is True, so a NULL column shows the
                        ' price calculation rather than hiding it.
                        customerItem.ShowCWPOrderPriceCalculation = reader.GetBooleanOrDefault("ShowCWPOrderPriceCalculation", True)
                        customerItem.Inactive = reader.GetBooleanOrDefault("Inactive")
                        customerItem.InvoiceEmail = reader.GetBooleanOrDefault("InvoiceEmail")
                        customerItem.InvoiceFax = reader.GetBooleanOrDefault("InvoiceFax")
                        customerItem.InvoicePostal = reader.GetBooleanOrDefault("InvoicePostal")
                        customerItem.InvoiceTermDays = reader.GetIntegerOrDefault("InvoiceTermDays")
                        customerItem.IsDispatcher = reader.GetBooleanOrDefault("IsDispatcher")
                        ' ToLocalTime treats a value of Unspecified kind as UTC, so the stored
                        ' timestamp is shifted by the machine's offset before it reaches the
                        ' object.
                        customerItem.LastModified = reader.GetDateTimeOrDefault("LastModified").ToLocalTime
                        customerItem.LastModifiedBy = reader.GetGuidOrDefault("LastModifiedBy")
                        customerItem.Name = reader.GetStringOrDefault("Name")
                        customerItem.OrderEntryRequiredFields = reader.GetStringOrDefault("OrderEntryRequiredFields")
                        customerItem.OrderEntryPaymentRequired = reader.GetBooleanOrDefault("OrderEntryPaymentRequired")
                        ' Read through the same AES decryption path as the card number;
                        ' UpdateCustomer writes this column with Crypto.EncryptAES using the
                        ' matching passphrase argument.
                        customerItem.Password = reader.GetEncryptedStringOrDefault("Password", "YOUR_PASSPHRASE", Crypto.EncryptionMethod.AES)
                        customerItem.Phone = reader.GetStringOrDefault("Phone")
                        customerItem.PostalCode = reader.GetStringOrDefault("PostalCode")
                        ' Falls back to BasePriceTypes.NONE when the column gives no value.
                        ' UpdateCustomer stores this enum as its integer value.
                        customerItem.PricingMethod = reader.GetEnumOrDefault(Of Order.BasePriceTypes)("PricingMethod", Order.BasePriceTypes.NONE)
                        customerItem.PurchaseOrderNumber = reader.GetStringOrDefault("PurchaseOrderNumber")
                        customerItem.ReferenceNumber = reader.GetStringOrDefault("ReferenceNumber")
                        customerItem.State = reader.GetStringOrDefault("State")
                        customerItem.SyncVersion = reader.GetLongOrDefault("SyncVersion")
                        customerItem.TimeZone = reader.GetStringOrDefault("TimeZone")
                        customerItem.Website = reader.GetStringOrDefault("Website")
                        priceSetIDs = reader.GetStringOrDefault("PriceSets")

                        ' The schedule is stored as a binary-serialized blob, so callers that do
                        ' not need it can skip deserialization by ignoring
                        ' "Customer.BillingCycleSchedule".
                        If Not propertiesToIgnore.Contains(String.Format("{0}.{1}", "Customer", "BillingCycleSchedule")) Then
                            customerItem.BillingCycleSchedule = reader.GetDeserializedBlobOrDefault(Of Schedule)("BillingCycleSchedule")
                        End If
                    End While
                End Using
            End Using

            ' Loaded only after the main reader is disposed, so the adapter can use the
            ' connection. Archived rows are excluded, and names are ordered case-insensitively.
            If Not propertiesToIgnore.Contains(String.Format("{0}.{1}", "Customer", "CompanyNamesDataSet")) Then
                Using command As New SQLite.SQLiteCommand("SELECT * FROM CompanyNames WHERE CustomerID = @CustomerID AND (Archived = 0 OR Archived IS NULL) ORDER BY CompanyName COLLATE NOCASE", connection)
                    command.Parameters.AddWithValue("@CustomerID", customerID)
                    ' A template DataSet with the table's schema is created first, so that Fill
                    ' adds rows to a known "CompanyNames" table. UpdateCustomer later reads that
                    ' table's pending changes back.
                    customerItem.CompanyNamesDataSet = Me.GetTemplateDataSet(connection, "CompanyNames")
                    Using adapter As New SQLite.SQLiteDataAdapter(command)
                        If adapter.Fill(customerItem.CompanyNamesDataSet, "CompanyNames") > 0 Then
                            ' Mirrors each filled row into the CompanyNames list, so the customer
                            ' exposes the names both as a DataSet for editing and as typed
                            ' objects. ID must be a non-null Guid here, or DirectCast throws.
                            For Each row As DataRow In customerItem.CompanyNamesDataSet.Tables(0).Rows
                                Dim item As New CompanyName With {
                                    .ID = DirectCast(row("ID"), Guid),
                                    .CustomerID = customerID,
                                    .CompanyName = row("CompanyName")?.ToString
                                }
                                customerItem.CompanyNames.Add(item)
                            Next
                        End If
                    End Using
                End Using
            End If

            ' Follows the same template-then-fill pattern as company names. The result stays a
            ' DataSet, whose row changes UpdateCustomer turns into inserts, updates and soft
            ' deletes.
            If Not propertiesToIgnore.Contains(String.Format("{0}.{1}", "Customer", "SubaccountsDataSet")) Then
                Using command As New SQLite.SQLiteCommand("SELECT * FROM CustomerSubaccounts WHERE CustomerID = @CustomerID AND (Archived = 0 OR Archived IS NULL)", connection)
                    command.Parameters.AddWithValue("@CustomerID", customerID)
                    customerItem.SubaccountsDataSet = Me.GetTemplateDataSet(connection, "CustomerSubaccounts")
                    Using adapter As New SQLite.SQLiteDataAdapter(command)
                        adapter.Fill(customerItem.SubaccountsDataSet, "CustomerSubaccounts")
                    End Using
                End Using
            End If

            ' Price sets are not loaded here. The handler runs only when the Customer raises
            ' PriceSetsRequested, which keeps the cost of GetPriceSet calls out of every customer
            ' load.
            If Not propertiesToIgnore.Contains(String.Format("{0}.{1}", "Customer", "PriceSets")) Then
                AddHandler customerItem.PriceSetsRequested, AddressOf LoadCustomerPriceSets
            End If

            ' Collects the action IDs of non-archived subscriptions. A row whose ActionID reads as
            ' Guid.Empty is skipped, so an empty ID never enters Notifications.
            If Not propertiesToIgnore.Contains(String.Format("{0}.{1}", "Customer", "Notifications")) Then
                Using command As New SQLite.SQLiteCommand("SELECT * FROM EventSubscriptions WHERE CustomerID = @CustomerID AND (Archived = 0 OR Archived IS NULL)", connection)
                    command.Parameters.AddWithValue("@CustomerID", customerID)
                    Using reader As SQLite.SQLiteDataReader = command.ExecuteReader
                        While reader.Read()
                            Dim eventActionID As Guid = reader.GetGuidOrDefault("ActionID")
                            If eventActionID <> Nothing Then
                                customerItem.Notifications.Add(eventActionID)
                            End If
                        End While
                    End Using
                End Using
            End If
        End Using

        Return customerItem
    End Function

    ''' <summary>
    ''' Event handler attached by GetCustomer. It rereads the PriceSets column for the customer in
    ''' e, resolves it to price set objects and assigns them to the sender. If nothing resolves, the
    ''' sender's PriceSets is left as it was.
    ''' </summary>
    Private Sub LoadCustomerPriceSets(sender As Object, e As Customer.PSEventArgs)
        Dim customerID As Guid = e.CustomerID
        Dim customerItem As Customer = DirectCast(sender, Customer)

        Using connection = GetConnection()
            Using command As New SQLite.SQLiteCommand("SELECT PriceSets FROM Customers WHERE (ID = @ID)", connection)
                command.Parameters.AddWithValue("@ID", customerID)
                Dim priceSetIDs As String = String.Empty
                Using reader As SQLite.SQLiteDataReader = command.ExecuteReader
                    While reader.Read()
                        priceSetIDs = reader.GetStringOrDefault("PriceSets")
                    End While
                End Using

                Dim priceSetGuids As New List(Of Guid)
                ' The column is a comma-separated list of AutoNumberIDs, the format UpdateCustomer
                ' writes. Only entries that parse as integers are kept. For example, "3, 7,x,,12"
                ' splits into "3", " 7", "x", "" and "12". The blank entry and "x" are dropped,
                ' and " 7" passes because Integer.TryParse allows surrounding spaces. That leaves
                ' "3,  7, 12" to place in the IN list.
                Dim list = Split(priceSetIDs, ",").Where(Function(x) Not String.IsNullOrWhiteSpace(x) AndAlso Integer.TryParse(x, Nothing))
                Dim text = String.Join(", ", list)

                If Not String.IsNullOrWhiteSpace(text) Then
                    ' The command is reused for the second query. Its parameters are cleared
                    ' because this text has none, and the ID list is inlined from the
                    ' integer-filtered values above. Only Type 0, non-archived sets are returned.
                    command.CommandText = "SELECT ID FROM PriceSets WHERE (AutoNumberID IN (" & text & ")) AND (Type = 0) AND ((Archived = 0) OR (Archived IS NULL)) ORDER BY Urgency COLLATE NOCASE"
                    command.Parameters.Clear()
                    Using reader As SQLite.SQLiteDataReader = command.ExecuteReader
                        While reader.Read()
                            priceSetGuids.Add(reader.GetGuid("ID"))
                        End While
                    End Using

                    If priceSetGuids.Count > 0 Then
                        Dim results As New Concurrent.ConcurrentBag(Of PriceSet)
                        ' Each price set is fetched in parallel into a ConcurrentBag, whose order
                        ' is arbitrary. The SQL ORDER BY is therefore lost, and the list is sorted
                        ' by Urgency again on the next lines.
                        Threading.Tasks.Parallel.ForEach(priceSetGuids, Sub(id) results.Add(Me.PriceSets.GetPriceSet(id)))
                        customerItem.PriceSets = results.ToList
                        customerItem.PriceSets.Sort(Function(x, y) x.Urgency.CompareTo(y.Urgency))
                    End If
                End If
            End Using
        End Using


    End Sub

    ''' <summary>
    ''' Forced overload: it skips the sync-version check, so the caller's values overwrite the row
    ''' even if another change happened in between.
    ''' </summary>
    Shared Function UpdateCustomer(customerID As Guid, customer As Customer) As UpdateResult
        Return UpdateCustomer(customerID, customer, True)
    End Function

    ''' <summary>
    ''' Returns a fresh UpdateResult without touching the database when the user lacks
    ''' EditCustomers, the ID is Guid.Empty, or customer is Nothing. Otherwise every write below
    ''' happens in one transaction. An exception before Commit leaves the transaction uncommitted,
    ''' and disposing it rolls the work back, so the customer row and its child tables change
    ''' together or not at all.
    ''' </summary>
    Shared Function UpdateCustomer(customerID As Guid, customer As Customer, forceUpdate As Boolean) As UpdateResult
        Dim result As New UpdateResult
        If UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.EditCustomers) Then
            Return result
        ElseIf customerID = Nothing Then
            Return result
        ElseIf customer Is Nothing Then
            Return result
        End If

        ' When not forced, the stored SyncVersion is compared with the object's. On a mismatch the
        ' method returns that result and writes nothing.
        If Not forceUpdate Then
            result = UpdateResult.CompareSyncVersion("Customers", customerID, customer.SyncVersion)
            If result.Status = UpdateResult.UpdateStatus.SyncVersionsDoNotMatch Then
                Return result
            End If
        End If

        Using conn = Connection.GetConnection()
            Using transaction = conn.BeginTransaction
                Using command As New SQLite.SQLiteCommand(String.Empty, conn, transaction)

                    command.CommandText = "UPDATE Customers SET Company = @Company, Name = @Name, Address1 = @Address1, Address2 = @Address2, City = @City, State = @State, PostalCode = @PostalCode, Country = @Country, Phone = @Phone, Fax = @Fax, Email = @Email, WebSite = @WebSite, AccountNumber = @AccountNumber, Password = @Password, PriceSets = @PriceSets, DefaultPriceSet = @DefaultPriceSet, GrantCWPAccess = @GrantCWPAccess, ShowCWPOrderPriceCalculation = @ShowCWPOrderPriceCalculation, DestinationCategories = @DestinationCategories, IsDispatcher = @IsDispatcher, Adjustment = @Adjustment, OrderEntryPaymentRequired = @OrderEntryPaymentRequired, EmailConfirmationOnAssigned = @EmailConfirmationOnAssigned, EmailConfirmationOnPickedUp = @EmailConfirmationOnPickedUp, EmailConfirmationOnDelivered = @EmailConfirmationOnDelivered, FaxConfirmationOnDelivered = @FaxConfirmationOnDelivered, InvoiceEmail = @InvoiceEmail, InvoicePostal = @InvoicePostal, InvoiceFax = @InvoiceFax, InvoiceTermDays = @InvoiceTermDays, BillingCycleSchedule = @BillingCycleSchedule, BillingContactName = @BillingContactName, BillingEmail = @BillingEmail, CreditCardNumber = @CreditCardNumber, CreditCardExpirationMonth = @CreditCardExpirationMonth, CreditCardExpirationYear = @CreditCardExpirationYear, CreditCardName = @CreditCardName, CreditCardAddress = @CreditCardAddress, CreditCardPostalCode = @CreditCardPostalCode, TimeZone = @TimeZone, ReferenceNumber = @ReferenceNumber, PurchaseOrderNumber = @PurchaseOrderNumber, Comments = @Comments, OrderEntryRequiredFields = @OrderEntryRequiredFields, Inactive = @Inactive, PricingMethod = @PricingMethod, CWPContactsAccessAllOrders = @CWPContactsAccessAllOrders, ClientChanged = @ClientChanged, DefaultInvoiceTemplate = @DefaultInvoiceTemplate WHERE ID = @ID"

                    command.Parameters.AddWithValue("@ID", customerID)
                    command.Parameters.AddWithValue("@Company", customer.Company)
                    command.Parameters.AddWithValue("@Name", customer.Name)
                    command.Parameters.AddWithValue("@Address1", customer.Address1)
                    command.Parameters.AddWithValue("@Address2", customer.Address2)
                    command.Parameters.AddWithValue("@City", customer.City)
                    command.Parameters.AddWithValue("@State", customer.State)
                    command.Parameters.AddWithValue("@PostalCode", customer.PostalCode)
                    command.Parameters.AddWithValue("@Country", customer.Country)
                    command.Parameters.AddWithValue("@Phone", customer.Phone)
                    command.Parameters.AddWithValue("@Fax", customer.Fax)
                    command.Parameters.AddWithValue("@Email", customer.Email)
                    command.Parameters.AddWithValueSafe("@BillingContactName", customer.BillingContactName)
                    command.Parameters.AddWithValueSafe("@BillingEmail", customer.BillingEmail)
                    command.Parameters.AddWithValue("@WebSite", customer.Website)
                    command.Parameters.AddWithValue("@AccountNumber", customer.AccountNumber)

                    ' Both Nothing and an empty password are stored as NULL; any other value is
                    ' encrypted before storage and decrypted by GetCustomer.
                    If String.IsNullOrEmpty(customer.Password) Then
                        command.Parameters.AddWithValue("@Password", DBNull.Value)
                    Else
                        Dim encryptedPassword As String = Crypto.EncryptAES(customer.Password, "YOUR_PASSPHRASE")
                        command.Parameters.AddWithValue("@Password", encryptedPassword)
                    End If

                    ' Stores the assigned price sets as comma-joined AutoNumberIDs, for example
                    ' "3,7,12". LoadCustomerPriceSets parses that format back into IDs.
                    command.Parameters.AddWithValue("@PriceSets", String.Join(",", customer.PriceSets.Select(Function(x) x.AutoNumberID)))
                    command.Parameters.AddWithValue("@DefaultPriceSet", customer.DefaultPriceSet)
                    command.Parameters.AddWithValue("@GrantCWPAccess", customer.GrantCWPAccess)
                    command.Parameters.AddWithValue("@ShowCWPOrderPriceCalculation", customer.ShowCWPOrderPriceCalculation)
                    command.Parameters.AddWithValue("@DestinationCategories", customer.DestinationCategories)
                    command.Parameters.AddWithValue("@IsDispatcher", customer.IsDispatcher)
                    command.Parameters.AddWithValue("@Adjustment", customer.Adjustment)
                    command.Parameters.AddWithValue("@EmailConfirmationOnAssigned", customer.EmailConfirmationOnAssigned)
                    command.Parameters.AddWithValue("@EmailConfirmationOnPickedUp", customer.EmailConfirmationOnPickedUp)
                    command.Parameters.AddWithValue("@EmailConfirmationOnDelivered", customer.EmailConfirmationOnDelivered)
                    command.Parameters.AddWithValue("@FaxConfirmationOnDelivered", customer.FaxConfirmationOnDelivered)
                    command.Parameters.AddWithValue("@InvoiceEmail", customer.InvoiceEmail)
                    command.Parameters.AddWithValue("@InvoicePostal", customer.InvoicePostal)
                    command.Parameters.AddWithValue("@InvoiceFax", customer.InvoiceFax)
                    command.Parameters.AddWithValue("@InvoiceTermDays", customer.InvoiceTermDays)

                    ' The null-conditional gives Nothing when there is no SecureString, and If
                    ' treats that as False. A missing or empty card number is therefore written as
                    ' an empty string, never as NULL or ciphertext.
                    If customer.CreditCardNumberSecure?.Length > 0 Then
                        Dim creditCardNumber As String = Crypto.EncryptAES(customer.CreditCardNumberSecure.ToPlainTextString, "YOUR_PASSPHRASE")
                        command.Parameters.AddWithValue("@CreditCardNumber", creditCardNumber)
                    Else
                        command.Parameters.AddWithValue("@CreditCardNumber", "")
                    End If

                    command.Parameters.AddWithValue("@CreditCardExpirationMonth", customer.CreditCardExpirationMonth)
                    command.Parameters.AddWithValue("@CreditCardExpirationYear", customer.CreditCardExpirationYear)
                    ' With Option Compare Text, a string "= Nothing" is True for both Nothing and
                    ' "", so each of these three columns receives "" instead of NULL.
                    command.Parameters.AddWithValue("@CreditCardName", IIf(customer.CreditCardName = Nothing, "", customer.CreditCardName))
                    command.Parameters.AddWithValue("@CreditCardAddress", IIf(customer.CreditCardAddress = Nothing, "", customer.CreditCardAddress))
                    command.Parameters.AddWithValue("@CreditCardPostalCode", IIf(customer.CreditCardPostalCode = Nothing, "", customer.CreditCardPostalCode))
                    ' Unlike the card fields, TimeZone uses "Is Nothing": only a null value
                    ' becomes NULL, and an empty string is stored as "".
                    If customer.TimeZone Is Nothing Then
                        command.Parameters.AddWithValue("@TimeZone", DBNull.Value)
                    Else
                        command.Parameters.AddWithValue("@TimeZone", customer.TimeZone)
                    End If
                    command.Parameters.AddWithValue("@ReferenceNumber", customer.ReferenceNumber)
                    command.Parameters.AddWithValue("@PurchaseOrderNumber", customer.PurchaseOrderNumber)
                    command.Parameters.AddWithValue("@Comments", customer.Comments)
                    command.Parameters.AddWithValue("@OrderEntryRequiredFields", customer.OrderEntryRequiredFields)
                    command.Parameters.AddWithValue("@OrderEntryPaymentRequired", customer.OrderEntryPaymentRequired)
                    command.Parameters.AddWithValue("@Inactive", customer.Inactive)
                    command.Parameters.AddWithValue("@PricingMethod", CInt(customer.PricingMethod))
                    command.Parameters.AddWithValue("@CWPContactsAccessAllOrders", customer.CWPContactsAccessAllOrders)
                    command.Parameters.AddWithValue("@DefaultInvoiceTemplate", If(customer.DefaultInvoiceTemplate = Nothing, "", customer.DefaultInvoiceTemplate))
                    ' Marks the row as changed on the client side; every child-table write below
                    ' sets the same flag.
                    command.Parameters.AddWithValue("@ClientChanged", True)

                    ' The schedule is binary-serialized into a byte array so it fits a Binary
                    ' parameter. A null schedule is stored as NULL, which the read path's
                    ' GetDeserializedBlobOrDefault handles.
                    Dim blobParam As New SQLite.SQLiteParameter("@BillingCycleSchedule", Data.DbType.Binary)
                    If customer.BillingCycleSchedule Is Nothing Then
                        blobParam.Value = DBNull.Value
                    Else
                        Dim bf As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
                        Using ms As New IO.MemoryStream
                            bf.Serialize(ms, customer.BillingCycleSchedule)
                            ms.Seek(0, IO.SeekOrigin.Begin)
                            blobParam.Value = ms.ToArray
                            ms.Close()
                        End Using
                    End If
                    command.Parameters.Add(blobParam)

                    command.ExecuteNonQuery()

                    ' Branch assignment is passed the same connection and transaction, so it
                    ' commits or rolls back with the customer row.
                    Branches.AssignBranches(conn, customer, customer.Branches, transaction)

                    If customer.CompanyNamesDataSet IsNot Nothing Then
                        If customer.CompanyNamesDataSet.Tables("CompanyNames") IsNot Nothing Then
                            ' GetChanges returns a copy that holds only added, modified and
                            ' deleted rows, or Nothing when there are none. The row-state changes
                            ' made in this loop affect that copy, not the customer's DataSet.
                            Dim changes As DataTable = customer.CompanyNamesDataSet.Tables("CompanyNames").GetChanges
                            If changes IsNot Nothing Then
                                For Each row As DataRow In changes.Rows
                                    ' A deleted row has no Current version, so its values are read
                                    ' from Original; using Current there would throw.
                                    Dim version As DataRowVersion = If(row.RowState = DataRowState.Deleted, DataRowVersion.Original, DataRowVersion.Current)
                                    command.Parameters.Clear()
                                    command.Parameters.AddWithValue("@ID", row("ID", version))
                                    command.Parameters.AddWithValue("@CustomerID", customerID)
                                    command.Parameters.AddWithValue("@CompanyName", row("CompanyName", version))
                                    command.Parameters.AddWithValue("@Archived", row("Archived", version))

                                    ' A new row without an ID gets a fresh Guid. If the INSERT
                                    ' fails, for example because the ID already exists, the row is
                                    ' reset and marked Modified. Execution then falls through to
                                    ' the next If, which issues an UPDATE for the same row
                                    ' instead.
                                    If row.RowState = DataRowState.Added Then
                                        If command.Parameters("@ID").Value Is DBNull.Value Then
                                            command.Parameters("@ID").Value = Guid.NewGuid
                                        End If
                                        command.CommandText = "INSERT INTO CompanyNames (ID, CustomerID, CompanyName, Archived, ClientChanged) VALUES (@ID, @CustomerID, @CompanyName, @Archived, 1)"
                                        Try
                                            command.ExecuteNonQuery()
                                        Catch ex As Exception
                                            row.AcceptChanges()
                                            row.SetModified()
                                        End Try
                                    End If

                                    If row.RowState = DataRowState.Modified Then
                                        command.CommandText = "UPDATE CompanyNames SET CustomerID = @CustomerID, CompanyName = @CompanyName, Archived = @Archived, ClientChanged = 1 WHERE (ID = @ID)"
                                        command.ExecuteNonQuery()
                                    End If

                                    ' Deleting a company name is a soft delete: the row is only
                                    ' flagged Archived, and GetCustomer's query then stops
                                    ' returning it.
                                    If row.RowState = DataRowState.Deleted Then
                                        command.CommandText = "UPDATE CompanyNames SET Archived = 1, ClientChanged = 1 WHERE (ID = @ID)"
                                        command.ExecuteNonQuery()
                                    End If
                                Next
                            End If
                        End If
                    End If

                    ' Same change-replay pattern as company names. Deleted rows use Original
                    ' values, a failed insert falls back to an update, and deletes become Archived
                    ' = 1.
                    If customer.SubaccountsDataSet IsNot Nothing Then
                        If customer.SubaccountsDataSet.Tables("CustomerSubaccounts") IsNot Nothing Then
                            Dim changes As DataTable = customer.SubaccountsDataSet.Tables("CustomerSubaccounts").GetChanges
                            If changes IsNot Nothing Then
                                For Each row As DataRow In changes.Rows
                                    Dim version As DataRowVersion = If(row.RowState = DataRowState.Deleted, DataRowVersion.Original, DataRowVersion.Current)
                                    command.Parameters.Clear()
                                    command.Parameters.AddWithValue("@ID", row("ID", version))
                                    command.Parameters.AddWithValue("@CustomerID", customerID)
                                    command.Parameters.AddWithValue("@Name", row("Name", version))
                                    command.Parameters.AddWithValue("@Email", row("Email", version))
                                    command.Parameters.AddWithValue("@Phone", row("Phone", version))
                                    command.Parameters.AddWithValue("@Password", row("Password", version))
                                    command.Parameters.AddWithValue("@Archived", row("Archived", version))

                                    If row.RowState = DataRowState.Added Then
                                        If command.Parameters("@ID").Value Is DBNull.Value Then
                                            command.Parameters("@ID").Value = Guid.NewGuid
                                        End If
                                        command.CommandText = "INSERT INTO CustomerSubaccounts (ID, CustomerID, Name, Email, Phone, Password, Archived, ClientChanged) VALUES (@ID, @CustomerID, @Name, @Email, @Phone, @Password, @Archived, 1)"
                                        Try
                                            command.ExecuteNonQuery()
                                        Catch ex As Exception
                                            row.AcceptChanges()
                                            row.SetModified()
                                        End Try
                                    End If

                                    If row.RowState = DataRowState.Modified Then
                                        command.CommandText = "UPDATE CustomerSubaccounts SET CustomerID = @CustomerID, Name = @Name, Email = @Email, Phone = @Phone, Password = @Password, Archived = @Archived, ClientChanged = 1 WHERE (ID = @ID)"
                                        command.ExecuteNonQuery()
                                    End If

                                    If row.RowState = DataRowState.Deleted Then
                                        command.CommandText = "UPDATE CustomerSubaccounts SET Archived = 1, ClientChanged = 1 WHERE (ID = @ID)"
                                        command.ExecuteNonQuery()
                                    End If
                                Next
                            End If
                        End If
                    End If

                    ' Reads every subscription for the customer, archived or not, so the loops
                    ' below can revive an archived one instead of inserting a duplicate.
                    command.CommandText = "SELECT ActionID FROM EventSubscriptions WHERE (CustomerID = @ID)"
                    command.Parameters.Clear()
                    command.Parameters.AddWithValue("@ID", customerID)
                    Dim existingNotifications As New List(Of Guid)
                    Using reader As System.Data.SQLite.SQLiteDataReader = command.ExecuteReader()
                        While reader.Read()
                            Dim eventID As Guid = reader.GetGuidOrDefault("ActionID")
                            If eventID <> Nothing Then
                                existingNotifications.Add(eventID)
                            End If
                        End While
                        reader.Close()
                    End Using

                    ' Inserts subscriptions for action IDs that have no row yet. Then every
                    ' existing row is archived if its ID is no longer in Notifications and
                    ' unarchived if it is. Example: existing {A, B} and desired {B, C} insert C,
                    ' archive A and set B to Archived = 0.
                    For Each eventID As Guid In customer.Notifications
                        If Not existingNotifications.Contains(eventID) Then
                            command.CommandText = "INSERT INTO EventSubscriptions (ID, ActionID, CustomerID, Archived, ClientChanged) VALUES (@ID, @ActionID, @CustomerID, @Archived, 1)"
                            command.Parameters.Clear()
                            command.Parameters.AddWithValue("@ID", Guid.NewGuid)
                            command.Parameters.AddWithValue("@ActionID", eventID)
                            command.Parameters.AddWithValue("@CustomerID", customer.ID)
                            command.Parameters.AddWithValue("@Archived", False)
                            command.ExecuteNonQuery()
                        End If
                    Next

                    For Each eventID As Guid In existingNotifications
                        If Not customer.Notifications.Contains(eventID) Then
                            command.CommandText = "UPDATE EventSubscriptions SET Archived = 1, ClientChanged = 1 WHERE (ActionID = @ID) AND (CustomerID = @CustomerID)"
                        Else
                            command.CommandText = "UPDATE EventSubscriptions SET Archived = 0, ClientChanged = 1 WHERE (ActionID = @ID) AND (CustomerID = @CustomerID)"
                        End If
                        command.Parameters.Clear()
                        command.Parameters.AddWithValue("@ID", eventID)
                        command.Parameters.AddWithValue("@CustomerID", customer.ID)
                        command.ExecuteNonQuery()
                    Next

                    transaction.Commit()
                End Using
            End Using
        End Using

        Return result
    End Function

    ''' <summary>
    ''' Returns an empty CompanyName (ID Guid.Empty) when no row matches; the last row read wins if
    ''' several match.
    ''' </summary>
    Shared Function GetCompanyName(itemID As Guid) As CompanyName
        Dim returnValue As New CompanyName

        Using conn = Connection.GetConnection()
            Using cmd As New SQLite.SQLiteCommand("SELECT * FROM CompanyNames WHERE ID = @ID", conn)
                cmd.Parameters.AddWithValue("@ID", itemID)
                Using dr As SQLite.SQLiteDataReader = cmd.ExecuteReader
                    While dr.Read
                        returnValue.ID = dr.GetGuidOrDefault("ID")
                        returnValue.CustomerID = dr.GetGuidOrDefault("CustomerID")
                        returnValue.CompanyName = dr.GetStringOrDefault("CompanyName")
                    End While
                End Using
            End Using
        End Using

        Return returnValue
    End Function

    ''' <summary>
    ''' Returns an empty Subaccount when the ID is not found. The password column is not copied into
    ''' the object.
    ''' </summary>
    Shared Function GetSubaccount(itemID As Guid) As Subaccount
        Dim returnValue As New Subaccount

        Using conn = Connection.GetConnection()
            Using cmd As New SQLite.SQLiteCommand("SELECT * FROM CustomerSubaccounts WHERE ID = @ID", conn)
                cmd.Parameters.AddWithValue("@ID", itemID)
                Using dr As SQLite.SQLiteDataReader = cmd.ExecuteReader
                    While dr.Read
                        returnValue.ID = dr.GetGuidOrDefault("ID")
                        returnValue.CustomerID = dr.GetGuidOrDefault("CustomerID")
                        returnValue.Name = dr.GetStringOrDefault("Name")
                        returnValue.Email = dr.GetStringOrDefault("Email")
                        returnValue.Phone = dr.GetStringOrDefault("Phone")
                    End While
                End Using
            End Using
        End Using

        Return returnValue
    End Function

    ''' <summary>
    ''' Soft-archives the customer, its subaccounts and its destination links and removes branch
    ''' assignments, all in one transaction. It returns silently without ArchiveCustomers
    ''' permission.
    ''' </summary>
    Public Shared Sub ArchiveCustomer(customerID As Guid)
        If UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.ArchiveCustomers) Then
            Return
        End If

        Using conn = Connection.GetConnection()
            Using transaction = conn.BeginTransaction
                Using command As New SQLite.SQLiteCommand("UPDATE Customers SET Archived = 1, ClientChanged = 1 WHERE (ID = @ID)", conn, transaction)

                    command.Parameters.AddWithValue("@ID", customerID)
                    command.ExecuteNonQuery()

                    command.CommandText = "UPDATE CustomerSubaccounts SET Archived = 1, ClientChanged = 1 WHERE (CustomerID = @ID)"
                    command.ExecuteNonQuery()

                    command.CommandText = "UPDATE DestinationsCustomersLink SET Archived = 1, ClientChanged = 1 WHERE (CustomerID = @ID)"
                    command.ExecuteNonQuery()

                    Branches.UnassignBranches(conn, Branch.RecordType.Customer, customerID, transaction)

                    transaction.Commit()
                End Using
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Undoes ArchiveCustomer for the customer row. Child rows are restored only if their
    ''' LastModified lies within five minutes either side of the customer's own LastModified. For
    ''' example, a customer timestamp of 10:00 restores subaccounts and links modified between 09:55
    ''' and 10:05. The timestamp is read before any update in this method.
    ''' </summary>
    Public Shared Sub RestoreItem(itemID As Guid)
        If UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.EditCustomers) Then
            Return
        End If

        Dim modified As DateTime = LastModified(itemID)
        ' LastModified returns Nothing (DateTime.MinValue) when the row or value is missing.
        ' Falling back to UtcNow also avoids MinValue.AddMinutes(-5), which would throw
        ' ArgumentOutOfRangeException.
        If modified = Nothing Then
            modified = DateTime.UtcNow
        End If

        Using conn = Connection.GetConnection()
            Using transaction As System.Data.SQLite.SQLiteTransaction = conn.BeginTransaction
                Using command As New SQLite.SQLiteCommand("UPDATE Customers SET Archived = 0, ClientChanged = 1 WHERE (ID = @ID)", conn, transaction)

                    command.Parameters.AddWithValue("@ID", itemID)
                    command.ExecuteNonQuery()

                    command.CommandText = "UPDATE CustomerSubaccounts SET Archived = 0, ClientChanged = 1 WHERE (CustomerID = @ID) AND (LastModified BETWEEN @StartDate AND @EndDate)"
                    command.Parameters.AddWithValue("@StartDate", modified.AddMinutes(-5))
                    command.Parameters.AddWithValue("@EndDate", modified.AddMinutes(5))
                    command.ExecuteNonQuery()

                    command.CommandText = "UPDATE DestinationsCustomersLink SET Archived = 0, ClientChanged = 1 WHERE (CustomerID = @ID) AND (LastModified BETWEEN @StartDate AND @EndDate)"
                    command.ExecuteNonQuery()

                    transaction.Commit()
                End Using
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Reads on its own connection, outside RestoreItem's transaction. It returns the first
    ''' non-null value, or Nothing if there is none.
    ''' </summary>
    Private Shared Function LastModified(itemID As Guid) As DateTime
        Using conn = Connection.GetConnection()
            Using command As New SQLite.SQLiteCommand("SELECT LastModified FROM Customers WHERE ID = @ID", conn)
                command.Parameters.AddWithValue("@ID", itemID)
                Using reader As SQLite.SQLiteDataReader = command.ExecuteReader
                    While reader.Read
                        If Not reader.IsDBNull(0) Then Return reader.GetDateTime(0)
                    End While
                End Using
            End Using
        End Using
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns String.Empty both when the customer does not exist and when Company is NULL.
    ''' </summary>
    Public Shared Function GetCompany(itemID As Guid) As String
        Using conn = Connection.GetConnection()
            Using command As New SQLite.SQLiteCommand("SELECT Company FROM Customers WHERE ID = @ID", conn)
                command.Parameters.AddWithValue("@ID", itemID)
                Using reader As SQLite.SQLiteDataReader = command.ExecuteReader
                    While reader.Read
                        If Not reader.IsDBNull(0) Then Return reader.GetString(0)
                    End While
                End Using
            End Using
        End Using

        Return String.Empty
    End Function

    ''' <summary>
    ''' Joins only the non-empty parts. "CompanyX" with an empty name gives "CompanyX", both give
    ''' "CompanyX, ContactY", and neither gives "".
    ''' </summary>
    Public Shared Function GetCompanyAndContact(itemID As Guid) As String
        Dim company As String = String.Empty
        Dim contact As String = String.Empty
        Using conn = Connection.GetConnection()
            Using command As New SQLite.SQLiteCommand("SELECT Company, Name FROM Customers WHERE ID = @ID", conn)
                command.Parameters.AddWithValue("@ID", itemID)
                Using reader As SQLite.SQLiteDataReader = command.ExecuteReader
                    While reader.Read
                        If Not reader.IsDBNull(0) Then company = reader.GetString(0)
                        If Not reader.IsDBNull(1) Then contact = reader.GetString(1)
                    End While
                End Using
            End Using
        End Using

        Return String.Join(", ", {company, contact}.Where(Function(x) Not String.IsNullOrEmpty(x)))
    End Function

    ''' <summary>
    ''' Hard delete of the Customers row only, with no transaction and no child-table cleanup. It is
    ''' gated by the ArchiveCustomers permission, not a separate delete permission.
    ''' </summary>
    Public Shared Sub DeleteCustomer(customerID As Guid)
        If UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.ArchiveCustomers) Then
            Return
        End If

        Using conn = Connection.GetConnection()
            Using command As New SQLite.SQLiteCommand("DELETE FROM Customers WHERE ID = @ID", conn)
                command.Parameters.AddWithValue("@ID", customerID)
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Inserts only the ID and Archived = 0; callers fill the rest through UpdateCustomer
    ''' afterwards.
    ''' </summary>
    Public Shared Sub CreateCustomer(customerID As Guid)
        If UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.AddCustomers) Then
            Return
        End If

        Using conn = Connection.GetConnection()
            Using command As New SQLite.SQLiteCommand("INSERT INTO Customers (ID, Archived) VALUES (@ID, 0)", conn)
                command.Parameters.AddWithValue("@ID", customerID)
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Public Shared Function ActiveCustomerCount() As Int64
        Using conn = Connection.GetConnection()
            Using command As New SQLite.SQLiteCommand("SELECT COUNT(*) FROM Customers WHERE (Archived = 0 OR Archived IS NULL)", conn)
                ' SQLite returns COUNT(*) as a 64-bit integer, which is why DirectCast to Long
                ' succeeds here.
                Return DirectCast(command.ExecuteScalar(), Long)
            End Using
        End Using
    End Function

    Public Function GetCurrentBalance(customerID As Guid) As Decimal
        Using connection = GetConnection()
            Return GetCurrentBalance(connection, customerID)
        End Using
    End Function

    Public Function GetCurrentBalance(ByRef connection As SQLite.SQLiteConnection, customerID As Guid) As Decimal
        Dim balance As Decimal = 0

        'what records are not balanced to invoices?
        Using command As New SQLite.SQLiteCommand("SELECT Orders FROM Invoices WHERE ((Archived = 0) OR (Archived IS NULL)) AND (CustomerID = @CustomerID)", connection)
            command.Parameters.AddWithValue("@CustomerID", customerID)
            Dim chunkList As New List(Of String)
            Dim localOrderLists As New List(Of String)
            Dim operations As New List(Of Guid())
            Using reader As System.Data.SQLite.SQLiteDataReader = command.ExecuteReader()
                While reader.Read
                    chunkList.Add(reader.GetStringOrDefault("Orders"))
                End While
            End Using

            ' Each invoice's Orders column is a comma-separated list of order GUIDs, and
            ' unparseable entries are dropped. If RecordsExist reports those IDs in "Tracking",
            ' the raw list is totalled through OrderListTotal. Otherwise the parsed IDs are queued
            ' for batch costing.
            For Each item As String In chunkList
                Dim idList As New List(Of Guid)
                Dim ids() As String = item.Split({CChar(",")}, StringSplitOptions.RemoveEmptyEntries)
                For Each coded As String In ids
                    Dim result As Guid
                    If Guid.TryParse(coded, result) Then idList.Add(result)
                Next

                If RecordsExist(idList, "Tracking", False) Then
                    localOrderLists.Add(item)
                Else
                    operations.Add(idList.ToArray)
                End If
            Next

            For Each item As String In localOrderLists
                balance += Me.Orders.OrderListTotal(item, False, True)
            Next

            ' Queued ID arrays are appended to a batch, which is costed once it passes 200 IDs or
            ' the last invoice is reached. For invoices of 150, 100 and 30 IDs, the first two
            ' flush together as 250 and the last flushes as 30. A batch can therefore exceed 200
            ' IDs.
            If operations.Count > 0 Then
                Dim hugeList As New List(Of Guid)
                For i As Integer = 0 To operations.Count - 1
                    hugeList.AddRange(operations(i))
                    If hugeList.Count > 200 Or i = operations.Count - 1 Then
                        Dim sw As New Stopwatch
                        sw.Start()
                        balance += GetOrderTotalCost(hugeList.ToArray)
                        sw.Stop()
                        hugeList.Clear()
                    End If
                Next
            End If

            ' SUM yields NULL when the customer has no matching payments; that value goes through
            ' GetDecimalOrDefault before being subtracted.
            command.CommandText = "SELECT SUM(Amount) AS TotalAmount FROM Payments WHERE ((Archived = 0) OR (Archived IS NULL)) AND (CustomerID = @CustomerID)"
            Using reader As System.Data.SQLite.SQLiteDataReader = command.ExecuteReader
                If reader.Read Then
                    balance -= reader.GetDecimalOrDefault("TotalAmount")
                End If
            End Using
        End Using

        Return balance
    End Function

    ''' <summary>
    ''' Matches company, contact and first address line case-insensitively among non-archived
    ''' customers. It returns the first match's ID, or Guid.Empty when nothing matches.
    ''' </summary>
    Public Shared Function ExistingRecordID(companyName As String, contactName As String, addressLine1 As String) As Guid
        Using conn = Connection.GetConnection()
            Using command As New SQLite.SQLiteCommand("SELECT ID FROM Customers WHERE ((Archived = 0) OR (Archived IS NULL)) AND (Company = @CompanyName COLLATE NOCASE) AND (Name = @ContactName COLLATE NOCASE) AND (Address1 = @Address1 COLLATE NOCASE)", conn)
                command.Parameters.AddWithValue("@CompanyName", companyName)
                command.Parameters.AddWithValue("@ContactName", contactName)
                command.Parameters.AddWithValue("@Address1", addressLine1)
                Using reader As SQLite.SQLiteDataReader = command.ExecuteReader
                    If reader.Read Then
                        Return reader.GetGuidOrDefault("ID")
                    End If
                End Using
            End Using
        End Using
        Return Guid.Empty
    End Function

    ''' <summary>
    ''' Records the time in UTC and flags the row with ClientChanged.
    ''' </summary>
    Public Shared Sub UpdateCustomerPortalAccessTimestamp(customerID As Guid)
        Using conn = Connection.GetConnection()
            Using command As New SQLite.SQLiteCommand("UPDATE Customers Set CWPAccessLastChanged = @CWPAccessLastChanged, ClientChanged = 1 WHERE (ID = @ID)", conn)
                command.Parameters.AddWithValue("@CWPAccessLastChanged", DateTime.UtcNow)
                command.Parameters.AddWithValue("@ID", customerID)
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Comparison ignores case and skips archived customers, so an archived customer's account
    ''' number is not reported as taken.
    ''' </summary>
    Public Shared Function AccountNumberExists(accountNumber As String) As Boolean
        Dim returnValue As Boolean = False

        Using conn = Connection.GetConnection
            Using cmd As New SQLite.SQLiteCommand("SELECT ID FROM Customers WHERE AccountNumber = @AccountNumber COLLATE NOCASE AND ((Archived = 0) OR (Archived IS NULL))", conn)
                cmd.Parameters.AddWithValue("@AccountNumber", accountNumber)
                Using dr As SQLite.SQLiteDataReader = cmd.ExecuteReader
                    If dr.Read Then returnValue = True
                    dr.Close()
                End Using
            End Using
        End Using

        Return returnValue
    End Function

    ''' <summary>
    ''' The customer must have Inactive = 0. A NULL Inactive does not satisfy "= 0" in SQL, so such
    ''' a customer counts as not active, unlike Archived, where NULL is accepted. The If guards
    ''' against ExecuteScalar returning Nothing.
    ''' </summary>
    Public Shared Function IsCustomerActive(customerId As Guid) As Boolean
        Dim result As Boolean

        Using conn = Connection.GetConnection
            Using cmd As New SQLite.SQLiteCommand("SELECT COUNT(*) FROM Customers WHERE ID = @ID AND Inactive = 0 AND ((Archived = 0) OR (Archived IS NULL))", conn)
                cmd.Parameters.AddWithValue("@ID", customerId)
                result = CLng(If(cmd.ExecuteScalar, 0)) > 0
            End Using
        End Using

        Return result
    End Function

    ''' <summary>
    ''' Builds a Customer whose Company combines both arguments, for example "PartnerCo (P42)". It
    ''' inserts the skeleton row and then applies a forced update. UpdateCustomer also requires
    ''' EditCustomers, so without that permission only the bare row from CreateCustomer is left.
    ''' </summary>
    Public Shared Sub CreateCustomerForPartnerAccount(customerID As Guid, partnerName As String, partnerCompanyID As String)
        If UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.AddCustomers) Then
            Return
        End If
        Dim customerItem As New Customer With {
            .ID = customerID,
            .Company = String.Format("{0} ({1})", partnerName, partnerCompanyID),
            .Name = partnerName,
            .Comments = "Partner account for " & partnerCompanyID,
            .Archived = False
        }
        CreateCustomer(customerItem.ID)
        UpdateCustomer(customerItem.ID, customerItem)
    End Sub

End Class
