Imports System.Data.SQLite
Imports DalraBex.Framework.CompilerExtensions

''' <summary>
''' Reads orders from the local Tracking tables (Tracking, TrackingModifiers,
''' TrackingModifiersCustomInput, TrackingItems, OrdersUsersMiscCompensation, OrdersBilled) and
''' works out order totals and user pay from them.
''' </summary>
Public Class Orders
    Inherits DataAccess

    ''' <summary>
    ''' Loads one Tracking row by its primary ID; the detailed GetOrder fills every other field from
    ''' that row and from the look-ups it starts.
    ''' </summary>
    Friend Const SQL_SELECT As String = "SELECT * FROM Tracking WHERE ID = @ID"

#Region " Properties & Ctor "

    ''' <summary>
    ''' Kept empty on purpose, so every column-length lookup through ColumnMaxLengths finds no
    ''' entry.
    ''' </summary>
    Private _ColumnMaxLengths As New Dictionary(Of String, Integer)
    ''' <summary>
    ''' Orders are only read and shared here, so no column limit is checked.
    ''' </summary>
    Public Overrides ReadOnly Property ColumnMaxLengths As Dictionary(Of String, Integer)
        Get
            Return _ColumnMaxLengths
        End Get
    End Property

#End Region

#Region " Orders "

    ''' <summary>
    ''' An ID that matches no Tracking row gives an Order whose ID is Guid.Empty.
    ''' </summary>
    Public Function GetOrder(orderID As Guid) As Order
        ' Passes an empty ignore list, so the call goes through the connection-opening overload
        ' and loads every detail.
        Return GetOrder(orderID, New String() {})
    End Function

    Public Function GetOrder(orderID As Guid, propertiesToIgnore As String()) As Order
        ' Opens a connection for this call alone and passes no transaction. The Using block
        ' disposes the connection after the Order has been built, so everything the result needs
        ' must already be loaded by then.
        Using connection As SQLiteConnection = GetConnection()
            Return GetOrder(connection, Nothing, orderID, propertiesToIgnore, True)
        End Using
    End Function

    ''' <summary>
    ''' Reads the Tracking row inside the given transaction. With loadDetails the accessorials,
    ''' items, misc compensation, user fields and last status are loaded as well. Entries in
    ''' propertiesToIgnore take the form "Order.&lt;Property&gt;" and skip that lookup.
    ''' </summary>
    Public Function GetOrder(ByRef connection As SQLiteConnection, ByRef transaction As SQLiteTransaction, orderID As Guid, propertiesToIgnore As String(), loadDetails As Boolean) As Order
        Dim result As New Order()
        If propertiesToIgnore Is Nothing Then propertiesToIgnore = New String() {}
        ' Each name is prefixed with "Order." before the check. For example, ignore("Items") is
        ' True only when the list holds "Order.Items".
        Dim ignore = Function(name As String) propertiesToIgnore.Contains("Order." & name)

        Using command As New SQLiteCommand(SQL_SELECT, connection, transaction)
            command.Parameters.AddWithValue("@ID", orderID)
            Using reader As SQLiteDataReader = command.ExecuteReader()
                ' With no matching row the method returns at once. The fresh Order skips the
                ' lookups, billing status, branches, details and SnapshotOriginalVersion.
                If Not reader.Read Then Return result
                With reader
                    result.ID = .GetGuid("ID")
                    result.TrackingNumber = .GetStringOrDefault("OrderID")
                    result.RequestedBy = .GetStringOrDefault("RequestedBy")
                    result.CustomerSubaccountID = .GetGuidOrDefault("CustomerSubaccountID")
                    result.RouteID = .GetGuidOrDefault("RouteID")
                    result.Pickup.LatestArrivalTime = .GetDateTimeOrDefault("TimeReadyBy").ToLocalTime
                    ' The value of TimeReadyBy is passed as the fallback for EarliestTimeReadyBy,
                    ' so the earliest pickup time can fall back to the latest one. Both values are
                    ' converted to local time.
                    result.Pickup.EarliestArrivalTime = .GetDateTimeOrDefault("EarliestTimeReadyBy", .GetDateTimeOrDefault("TimeReadyBy")).ToLocalTime
                    result.Pickup.ActualPickupTime = .GetDateTimeOrDefault("WhenPickedUp").ToLocalTime
                    result.ReceivedFrom = .GetStringOrDefault("PickedUpFrom")
                    result.Delivery.LatestArrivalTime = .GetDateTimeOrDefault("NeededBy").ToLocalTime
                    ' Same fallback as the pickup window: NeededBy is passed as the fallback value
                    ' for EarliestNeededBy.
                    result.Delivery.EarliestArrivalTime = .GetDateTimeOrDefault("EarliestNeededBy", .GetDateTimeOrDefault("NeededBy")).ToLocalTime
                    result.Delivery.ActualDeliveryTime = .GetDateTimeOrDefault("WhenDroppedOff").ToLocalTime
                    result.DeliveredTo = .GetStringOrDefault("DroppedOffTo")
                    ' CashOnDelivery is built only when the COD column holds a value. Otherwise
                    ' the property keeps whatever a new Order gives it.
                    If Not .IsDBNull(.GetOrdinal("COD")) Then
                        result.CashOnDelivery = New CashOnDelivery() With {
                            .AmountToCollect = reader.GetDecimalOrDefault("COD"),
                            .LocationToCollect = reader.GetEnumOrDefault(Of CashOnDelivery.CODLocation)("CODOptions", CashOnDelivery.CODLocation.PickupAndDelivery),
                            .CollectionType = reader.GetEnumOrDefault(Of CashOnDelivery.CODCollectionType)("CODPaymentMethod", CashOnDelivery.CODCollectionType.None)}
                    End If
                    ' The two flags are merged into one location. For example, pickup True and
                    ' delivery False gives Pickup, and both False gives None.
                    result.Signature = New DigitalSignature
                    Dim pickupSignature As Boolean = .GetBooleanOrDefault("PickupSignatureRequired")
                    Dim deliverySignature As Boolean = .GetBooleanOrDefault("SignatureRequired")
                    result.Signature.LocationToCollect = If(pickupSignature AndAlso deliverySignature, DigitalSignature.Location.PickupAndDelivery,
                                                          If(pickupSignature, DigitalSignature.Location.Pickup,
                                                          If(deliverySignature, DigitalSignature.Location.Delivery, DigitalSignature.Location.None)))
                    result.Adjustment = .GetDecimalOrDefault("PriceAdjustment")
                    result.BasePrice = .GetDecimalOrDefault("BasePrice")
                    result.BasePriceType = .GetEnumOrDefault(Of Order.BasePriceTypes)("BasePriceType", Order.BasePriceTypes.BasePrice)
                    result.CachedTotalCost = .GetDecimalOrDefault("TotalCost")
                    result.Comments = .GetStringOrDefault("Comments")
                    result.CreationDate = .GetDateTimeOrDefault("CreationDate").ToLocalTime
                    ' This field and the two DriverSortOrder fields are set only when their column
                    ' is not NULL. A missing value then leaves the Order default instead of the
                    ' reader's fallback.
                    If Not .IsDBNull(.GetOrdinal("CustomerAdjustmentPercentage")) Then result.CustomerAdjustmentPercentage = .GetDecimalOrDefault("CustomerAdjustmentPercentage")
                    result.DeclaredValue = .GetDecimalOrDefault("DeclaredValue")
                    result.Depth = .GetDecimalOrDefault("Depth")
                    result.Description = .GetStringOrDefault("ItemDescription")
                    If Not .IsDBNull(.GetOrdinal("DriverSortOrder")) Then result.DriverSortOrder = .GetIntegerOrDefault("DriverSortOrder")
                    If Not .IsDBNull(.GetOrdinal("DriverSortOrderDelivery")) Then result.DriverSortOrderDelivery = .GetIntegerOrDefault("DriverSortOrderDelivery")
                    result.Height = .GetDecimalOrDefault("Height")
                    result.IncomingTrackingNumber = .GetStringOrDefault("IncomingShipperTrackingNumber")
                    result.OutgoingTrackingNumber = .GetStringOrDefault("OutgoingShipperTrackingNumber")
                    result.InvoiceID = .GetGuidOrDefault("InvoiceID")
                    result.LastModified = .GetDateTimeOrDefault("LastModified").ToLocalTime
                    result.LastModifiedBy = .GetGuidOrDefault("LastModifiedBy")
                    result.Locked = .GetBooleanOrDefault("Locked")
                    result.Mileage = .GetDecimalOrDefault("Mileage")
                    result.PartnerAccountSharedID = .GetGuidOrDefault("PartnerAccountSharedID")
                    result.PartnerAccountSenderID = .GetGuidOrDefault("PartnerAccountSenderID")
                    result.PartnerAccountReceiverID = .GetGuidOrDefault("PartnerAccountReceiverID")
                    result.PurchaseOrderNumber = .GetStringOrDefault("PurchaseOrderNumber")
                    result.Quantity = .GetIntegerOrDefault("Pieces")
                    result.ReferenceNumber = .GetStringOrDefault("ReferenceNumber")
                    ' A missing or unreadable Status reads as Waiting. A missing SubmissionSource
                    ' reads as Unknown.
                    result.Status = .GetEnumOrDefault(Of Status.OrderStatusBase)("Status", Status.OrderStatusBase.Waiting)
                    result.SubmissionSource = .GetEnumOrDefault(Of Order.SubmissionSourceTypes)("SubmissionSource", Order.SubmissionSourceTypes.Unknown)
                    result.SyncVersion = .GetLongOrDefault("SyncVersion")
                    result.Weight = .GetDecimalOrDefault("ItemWeight")
                    result.WhenSubmitted = .GetDateTimeOrDefault("dtDate").ToLocalTime
                    result.Width = .GetDecimalOrDefault("Width")

                    ' The foreign keys are copied into locals first, because the reader is closed
                    ' below and the lookups need these IDs afterwards.
                    Dim customerID As Guid = .GetGuidOrDefault("CustomerID")
                    Dim companyID As Guid = .GetGuidOrDefault("CompanyID")
                    Dim dispatchedByID As Guid = .GetGuidOrDefault("DispatchedBy")
                    Dim assignedDriverID As Guid = .GetGuidOrDefault("CurrentAssignedDriverID")
                    Dim pickedUpByID As Guid = .GetGuidOrDefault("PickedUpByDriverID")
                    Dim droppedOffByID As Guid = .GetGuidOrDefault("DroppedOffByDriverID")
                    Dim pickupLocationID As Guid = .GetGuidOrDefault("dFrom")
                    Dim deliveryLocationID As Guid = .GetGuidOrDefault("dTo")
                    Dim priceSetID As Guid = .GetGuidOrDefault("PriceSet")
                    Dim vehicleRequiredID As Guid = .GetGuidOrDefault("VehicleRequired")
                    ' Every column must be read before this point. After this the reader is gone,
                    ' and the lookups that follow run further commands on the same connection.
                    reader.Close()

                    ' The looked-up records come from their own tables; an empty ID leaves the
                    ' property at its default.
                    If customerID <> Nothing AndAlso Not ignore("Customer") Then result.Customer = Me.Customers.GetCustomer(customerID, propertiesToIgnore, False)
                    If companyID <> Nothing Then result.Company = Customers.GetCompanyName(companyID)
                    If result.CustomerSubaccountID <> Nothing Then result.CustomerSubaccount = Customers.GetSubaccount(result.CustomerSubaccountID)
                    If dispatchedByID <> Nothing Then result.Dispatcher = Me.Users.GetItem(dispatchedByID, propertiesToIgnore)
                    If assignedDriverID <> Nothing Then result.DriverCurrentlyAssigned = Me.Users.GetItem(assignedDriverID, propertiesToIgnore)
                    If pickedUpByID <> Nothing Then result.Pickup.AssignedDriver = Me.Users.GetItem(pickedUpByID, propertiesToIgnore)
                    If droppedOffByID <> Nothing Then result.Delivery.AssignedDriver = Me.Users.GetItem(droppedOffByID, propertiesToIgnore)
                    ' The route name is read on the caller's connection and transaction. The other
                    ' lookups go through their own access objects.
                    If result.RouteID <> Nothing Then result.RouteName = GetRouteName(connection, transaction, result.RouteID)
                    If pickupLocationID <> Nothing Then result.Pickup.Location = Me.Locations.GetItem(pickupLocationID)
                    If deliveryLocationID <> Nothing Then result.Delivery.Location = Me.Locations.GetItem(deliveryLocationID)
                    If priceSetID <> Nothing AndAlso Not ignore("PriceSet") Then result.PriceSet = Me.PriceSets.GetPriceSet(priceSetID, propertiesToIgnore)
                    If vehicleRequiredID <> Nothing Then result.VehicleRequired = Me.VehicleTypes.GetItem(vehicleRequiredID)
                End With
            End Using
        End Using

        ' Billing status and branches are set for every order that was found, even when
        ' loadDetails is False.
        result.BillingStatus = If(GetBilled(connection, transaction, result.ID), Order.BillingStatusTypes.Billed, Order.BillingStatusTypes.Unbilled)
        result.Branches = Branches.GetAssignedBranches(connection, result).ToBranchString

        If loadDetails Then
            ' The custom input values are loaded before the accessorials because LoadAccessorials
            ' reads order.PriceModifierCustomValues when it fills and prices them.
            result.PriceModifierCustomValues = LoadCustomInputValues(connection, transaction, result.ID)
            If Not ignore("Accessorials") Then LoadAccessorials(connection, transaction, result)
            ' Items, misc compensation and the last status change use the caller's connection and
            ' transaction. UserDefinedFields goes through its own access object.
            If Not ignore("Items") Then result.Items = LoadOrderItems(connection, transaction, result.ID)
            If Not ignore("UserMiscCompensation") Then result.UserMiscCompensation = GetUserMiscCompensationList(connection, transaction, result.ID)
            If Not ignore("UserDefinedFields") Then result.UserDefinedFields = Me.UserDefinedFields.GetItems(result.ID, UserDefinedField.RecordTypes.Tracking, False)
            If Not ignore("StatusDetailed") Then result.StatusDetailed = Me.Statuses.GetLastStatusChange(connection, transaction, result.ID)
        End If

        ' Called last, so the snapshot holds every value loaded above.
        result.SnapshotOriginalVersion()
        Return result
    End Function

    Public Function GetTrackingNumber(orderID As Guid) As String
        ' The tracking number is stored in the Tracking column named OrderID, not in ID.
        Return GetValue(Of String)(orderID, "Tracking", "OrderID", True)
    End Function

    Public Function GetRouteName(routeID As Guid) As String
        Using connection As SQLiteConnection = GetConnection()
            ' Opens its own connection and reads with no transaction.
            Return GetRouteName(connection, Nothing, routeID)
        End Using
    End Function

    Public Function GetRouteName(ByRef connection As SQLiteConnection, ByRef transaction As SQLiteTransaction, routeID As Guid) As String
        Using command As New SQLiteCommand("SELECT Name FROM Routes WHERE ID = @ID", connection, transaction)
            command.Parameters.AddWithValue("@ID", routeID)
            Dim value As Object = command.ExecuteScalar()
            ' An unknown route returns Nothing from ExecuteScalar, and a NULL Name returns DBNull.
            ' Both become String.Empty, so callers never get Nothing.
            Return If(value Is Nothing OrElse value Is DBNull.Value, String.Empty, value.ToString)
        End Using
    End Function

    ''' <summary>
    ''' True when a live OrdersBilled row holds the order.
    ''' </summary>
    Public Shared Function GetBilled(orderID As Guid) As Boolean
        ' Shared, so it takes a connection from Connection.GetConnection instead of the instance's
        ' GetConnection.
        Using conn As SQLiteConnection = Connection.GetConnection()
            Return GetBilled(conn, Nothing, orderID)
        End Using
    End Function

    Public Shared Function GetBilled(ByRef connection As SQLiteConnection, ByRef transaction As SQLiteTransaction, orderID As Guid) As Boolean
        Using command As New SQLiteCommand("SELECT COUNT(*) FROM OrdersBilled WHERE OrderID = @OrderID AND (Archived = 0 OR Archived IS NULL)", connection, transaction)
            command.Parameters.AddWithValue("@OrderID", orderID)
            ' Rows with Archived 0 or NULL count as live. COUNT(*) comes back as a number, so CInt
            ' makes it an integer and any count above zero means billed.
            Return CInt(command.ExecuteScalar()) > 0
        End Using
    End Function

    ''' <summary>
    ''' Sums the totals of the orders in a comma-separated ID list. Unparseable and unknown IDs
    ''' count as 0.
    ''' </summary>
    Public Function OrderListTotal(orderIDs As String, useCustomerAdjustment As Boolean, useCachedPrice As Boolean) As Decimal
        ' Starts at zero, so an empty list gives 0.
        Dim total As Decimal = 0D
        Using connection As SQLiteConnection = GetConnection()
            For Each orderID As Guid In orderIDs.ToGuidList()
                ' Every order is loaded with all details and no ignore list, all on one shared
                ' connection.
                Dim order As Order = GetOrder(connection, Nothing, orderID, New String() {}, True)
                ' An ID that matches no Tracking row gives an Order whose ID is empty, so that
                ' order is skipped and adds nothing.
                If order.ID = Nothing Then Continue For
                ' Each order is priced with its own BasePriceType. The connection string is handed
                ' on so the pricing reads from the same database.
                total += order.GetOrderTotal(order.BasePriceType, useCustomerAdjustment, PriceSet.DataProviders.SQLite, connection.ConnectionString, useCachedPrice).ToDecimal
            Next
        End Using
        Return total
    End Function

#End Region

#Region " Accessorials and Items "

    ''' <summary>
    ''' Builds the modifier ID to value map that LoadAccessorials and ProcessUserDefinedCustomInput
    ''' use to price custom-input accessorials. Only rows that are not archived are read.
    ''' </summary>
    Private Function LoadCustomInputValues(ByRef connection As SQLiteConnection, ByRef transaction As SQLiteTransaction, orderID As Guid) As Dictionary(Of Guid, Double)
        Dim result As New Dictionary(Of Guid, Double)
        Using command As New SQLiteCommand("SELECT ModifierID, CustomValue FROM TrackingModifiersCustomInput WHERE TrackingID = @ID AND (Archived = 0 OR Archived IS NULL)", connection, transaction)
            command.Parameters.AddWithValue("@ID", orderID)
            Using reader As SQLiteDataReader = command.ExecuteReader()
                While reader.Read
                    ' The first value for a modifier wins.
                    Dim modifierID As Guid = reader.GetGuidOrDefault("ModifierID")
                    ' A duplicate ModifierID is skipped instead of added again, which would throw
                    ' on Dictionary.Add.
                    If Not result.ContainsKey(modifierID) Then result.Add(modifierID, reader.GetDecimalOrDefault("CustomValue"))
                End While
            End Using
        End Using
        Return result
    End Function

    ''' <summary>
    ''' Loads the order's TrackingModifiers rows as accessorials and fills them with the order's
    ''' values. A row whose modifier is unknown becomes a custom-input accessorial priced at its
    ''' stored cost.
    ''' </summary>
    Private Sub LoadAccessorials(ByRef connection As SQLiteConnection, ByRef transaction As SQLiteTransaction, order As Order)
        ' The rows are buffered first so the reader is closed before Modifiers.GetItem runs other
        ' queries. Item1 is the link row ID, Item2 the modifier ID, Item3 the stored name, Item4
        ' the calculated cost and Item5 the custom input.
        Dim rows As New List(Of Tuple(Of Guid, Guid, String, Decimal, Decimal))
        Using command As New SQLiteCommand("SELECT ID, ModifierID, Name, CalculatedCost, CustomInput FROM TrackingModifiers WHERE TrackingID = @ID AND (Archived = 0 OR Archived IS NULL)", connection, transaction)
            command.Parameters.AddWithValue("@ID", order.ID)
            Using reader As SQLiteDataReader = command.ExecuteReader()
                While reader.Read
                    rows.Add(Tuple.Create(reader.GetGuidOrDefault("ID"), reader.GetGuidOrDefault("ModifierID"), reader.GetStringOrDefault("Name"), reader.GetDecimalOrDefault("CalculatedCost"), reader.GetDecimalOrDefault("CustomInput")))
                End While
            End Using
        End Using

        ' The list is replaced rather than appended to, so calling this again does not duplicate
        ' accessorials.
        order.Accessorials = New List(Of AccessorialItem)
        ' A missing location or zone gives Guid.Empty for that side of the zone pair.
        Dim pickupZoneID As Guid = If(order.Pickup.Location?.Zone Is Nothing, Guid.Empty, order.Pickup.Location.Zone.ID)
        Dim deliveryZoneID As Guid = If(order.Delivery.Location?.Zone Is Nothing, Guid.Empty, order.Delivery.Location.Zone.ID)
        Dim modifierAccess As Modifiers = Me.Modifiers

        For Each row In rows
            ' An empty modifier ID skips the lookup altogether.
            Dim accessorial As AccessorialItem = If(row.Item2 = Nothing, Nothing, modifierAccess.GetItem(row.Item2))
            If accessorial Is Nothing OrElse accessorial.Name Is Nothing Then
                accessorial = New AccessorialItem() With {.ID = Guid.NewGuid, .Type = AccessorialItem.AccessorialTypes.UserDefinedCustomInput, .Value = row.Item4}
            End If
            accessorial.LinkArchived = False
            accessorial.LinkID = row.Item1
            ' The name stored on the order row replaces the modifier's own name, so the order
            ' keeps the name it was saved with.
            accessorial.Name = row.Item3
            ' CachedPrice is the cost saved on the row, not a fresh calculation.
            accessorial.CachedPrice = row.Item4
            accessorial.CustomInput = row.Item5
            order.Accessorials.Add(accessorial)
            ' Adds each cached price to the running total. For example, rows costing 5 and 7.5 add
            ' 12.5.
            order.TotalAccessorialCharges += accessorial.CachedPrice
        Next

        ' A second pass runs once the list is complete. Each accessorial is filled with the
        ' order's measurements, zone pair, wait times, vehicle, package and custom values.
        For Each accessorial In order.Accessorials
            AccessorialItem.FillWithValues(accessorial, order.Weight, order.Mileage, order.Quantity, order.Height, order.Width, order.Depth, order.DeclaredValue,
                                           order.BasePriceForAccessorial(accessorial, 0), New AccessorialItem.ZonePair(pickupZoneID, deliveryZoneID), order.TotalVolume,
                                           order.Pickup.WaitTime.TotalMinutes, order.Delivery.WaitTime.TotalMinutes, order.VehicleRequired, order.PackageRequired, order.PriceModifierCustomValues)
            If order.PriceSet?.SelectedModifiers IsNot Nothing Then
                ' The selected modifier is matched on the accessorial's ID. Only its
                ' flat-percentage base and calculation index are copied over.
                Dim selected = order.PriceSet.SelectedModifiers.FirstOrDefault(Function(x) x.ID = accessorial.ID)
                If selected IsNot Nothing Then
                    accessorial.BasePriceForFlatPercentage = selected.BasePriceForFlatPercentage
                    accessorial.CalculationIndex = selected.CalculationIndex
                End If
            End If
            ' The base price is worked out again after the price-set settings are copied, so it is
            ' computed with them in place.
            accessorial.BasePrice = order.BasePriceForAccessorial(accessorial, 0)
            ' The custom value is applied first and group items are filled after it.
            ProcessUserDefinedCustomInput(order.PriceModifierCustomValues, accessorial, order)
            FillGroupItems(accessorial, order)
        Next
    End Sub

    ''' <summary>
    ''' A custom-input accessorial is priced by the value the user typed for it on this order,
    ''' when the order holds one; its group items likewise.
    ''' </summary>
    Public Sub ProcessUserDefinedCustomInput(customValues As Dictionary(Of Guid, Double), accessorial As AccessorialItem, order As Order)
        ' With no accessorial or no value map there is nothing to set, so the method returns
        ' without a change.
        If accessorial Is Nothing OrElse customValues Is Nothing Then Exit Sub
        ' The value is looked up by the accessorial's own ID. A custom-input accessorial with no
        ' entry keeps its current Value.
        If accessorial.Type = AccessorialItem.AccessorialTypes.UserDefinedCustomInput AndAlso customValues.ContainsKey(accessorial.ID) Then
            accessorial.Value = customValues(accessorial.ID)
        End If
        If accessorial.IsGroup AndAlso accessorial.GroupItems IsNot Nothing Then
            For Each groupItem In accessorial.GroupItems
                ' Recurses into each group item, so nested groups at any depth get their custom
                ' values.
                ProcessUserDefinedCustomInput(customValues, groupItem, order)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Gives every group item, at any depth, the order values of its top accessorial.
    ''' </summary>
    Public Sub FillGroupItems(accessorial As AccessorialItem, order As Order)
        ' Only group accessorials have items to fill, so a non-group or a Nothing accessorial is
        ' left as it is.
        If accessorial Is Nothing OrElse Not accessorial.IsGroup Then Exit Sub
        ' The accessorial is passed as both the group to fill and the source of the values.
        accessorial.FillGroupItemsWithValues(accessorial, order.PriceModifierCustomValues)
    End Sub

    Public Function LoadOrderItems(orderID As Guid) As List(Of Item)
        Using connection As SQLiteConnection = GetConnection()
            ' Opens its own connection and reads with no transaction.
            Return LoadOrderItems(connection, Nothing, orderID)
        End Using
    End Function

    ''' <summary>
    ''' Returns the order's items that are not archived. The list is empty when there are none or
    ''' the order is unknown.
    ''' </summary>
    Public Function LoadOrderItems(ByRef connection As SQLiteConnection, ByRef transaction As SQLiteTransaction, orderID As Guid) As List(Of Item)
        Dim result As New List(Of Item)
        Using command As New SQLiteCommand("SELECT * FROM TrackingItems WHERE OrderID = @OrderID AND (Archived = 0 OR Archived IS NULL)", connection, transaction)
            command.Parameters.AddWithValue("@OrderID", orderID)
            Using reader As SQLiteDataReader = command.ExecuteReader()
                While reader.Read
                    result.Add(New Item() With {
                        .ID = reader.GetGuid("ID"),
                        .OrderID = reader.GetGuidOrDefault("OrderID"),
                        .TrackingID = reader.GetStringOrDefault("TrackingID"),
                        .Weight = reader.GetDoubleOrDefault("Weight"),
                        .WeightMeasurement = reader.GetEnumOrDefault(Of Measurements.Weight)("WeightMeasurement"),
                        .DimensionalWeight = reader.GetDoubleOrDefault("DimensionalWeight"),
                        .Description = reader.GetStringOrDefault("Description"),
                        .Comments = reader.GetStringOrDefault("Comments"),
                        .Height = reader.GetDoubleOrDefault("Height"),
                        .Width = reader.GetDoubleOrDefault("Width"),
                        .Depth = reader.GetDoubleOrDefault("Depth"),
                        .LastModified = reader.GetDateTimeOrDefault("LastModified").ToLocalTime,
                        .LastModifiedBy = reader.GetGuidOrDefault("LastModifiedBy"),
                        .SyncVersion = reader.GetLongOrDefault("SyncVersion")})
                End While
            End Using
        End Using
        Return result
    End Function

    Public Function GetUserMiscCompensationList(orderID As Guid) As List(Of UserMiscCompensation)
        Using connection As SQLiteConnection = GetConnection()
            ' Opens its own connection and reads with no transaction.
            Return GetUserMiscCompensationList(connection, Nothing, orderID)
        End Using
    End Function

    ''' <summary>
    ''' Returns every misc compensation row of the order that is not archived, for all users.
    ''' GetUserCompensation filters by user afterwards.
    ''' </summary>
    Public Function GetUserMiscCompensationList(ByRef connection As SQLiteConnection, ByRef transaction As SQLiteTransaction, orderID As Guid) As List(Of UserMiscCompensation)
        Dim result As New List(Of UserMiscCompensation)
        Using command As New SQLiteCommand("SELECT * FROM OrdersUsersMiscCompensation WHERE OrderID = @OrderID AND (Archived = 0 OR Archived IS NULL)", connection, transaction)
            command.Parameters.AddWithValue("@OrderID", orderID)
            Using reader As SQLiteDataReader = command.ExecuteReader()
                While reader.Read
                    result.Add(New UserMiscCompensation() With {
                        .ID = reader.GetGuid("ID"),
                        .OrderID = reader.GetGuidOrDefault("OrderID"),
                        .UserID = reader.GetGuidOrDefault("UserID"),
                        .UserRole = reader.GetEnumOrDefault(Of UserMiscCompensation.UserRoles)("UserRole"),
                        .Description = reader.GetStringOrDefault("Description"),
                        .Value = reader.GetDoubleOrDefault("Value"),
                        .Type = reader.GetEnumOrDefault(Of UserMiscCompensation.TypesOfCompensation)("Type"),
                        .LastModified = reader.GetDateTimeOrDefault("LastModified").ToLocalTime,
                        .LastModifiedBy = reader.GetGuidOrDefault("LastModifiedBy"),
                        .CreationDate = reader.GetDateTimeOrDefault("CreationDate").ToLocalTime,
                        .SyncVersion = reader.GetLongOrDefault("SyncVersion")})
                End While
            End Using
        End Using
        Return result
    End Function

#End Region

#Region " Compensation "

    ''' <summary>
    ''' One user's pay for one order. As dispatcher (DispatchedBy) the user earns the dispatcher
    ''' package rate; as driver each leg the user collected or delivered (or, with the company
    ''' setting, is still assigned to) earns half of the driver's order pay: package rate,
    ''' distance, gross commission on the commissionable total, the accessorials' fixed and
    ''' percentage compensation and the driver's own price set. Misc compensation rows of the
    ''' user add money or hours for their role.
    ''' </summary>
    Public Function GetUserCompensation(orderID As Guid, userID As Guid, includeFullOrderDetails As Boolean, useCachedPrice As Boolean, propertiesToIgnore As String()) As User.Compensation
        ' The order is loaded with all its details, because accessorials and misc compensation
        ' feed the pay.
        Dim result As New User.Compensation
        Dim order As Order = GetOrder(orderID, propertiesToIgnore)
        Dim user As User = Me.Users.GetItem(userID, propertiesToIgnore)
        ' An unknown order or user gives an empty Compensation, with no pay and no details.
        If order.ID = Nothing OrElse user Is Nothing OrElse user.ID = Nothing Then Return result

        ' The connection string is passed to the pricing calls below so they read the same
        ' database.
        Dim connectionString As String = Connection.ConnectionString
        Dim dispatcherPay As Decimal = 0D
        Dim driverPay As Decimal = 0D

        ' The dispatcher counts as one whole order, paid at the dispatcher package rate.
        If order.Dispatcher IsNot Nothing AndAlso order.Dispatcher.ID = userID Then
            result.DispatcherOrders = 1
            result.DispatcherOrdersTotal = user.DispatcherPackageRate
            dispatcherPay += result.DispatcherOrdersTotal
        End If

        ' The setting is read with False as its fallback. Only when it is True do legs that have
        ' no driver count for the currently assigned driver.
        Dim defaultToAssigned As Boolean = CompanySettings.LoadSetting("DefaultToAssignedDriverForCompensation", False) = True
        Dim assignedID As Guid = If(order.DriverCurrentlyAssigned Is Nothing, Guid.Empty, order.DriverCurrentlyAssigned.ID)
        ' For example, with no pickup driver, the setting on and the user assigned, pickupID
        ' becomes the user. A delivered-by user on top of that gives share 1.0.
        Dim pickupID As Guid = If(order.Pickup.AssignedDriver Is Nothing, If(defaultToAssigned, assignedID, Guid.Empty), order.Pickup.AssignedDriver.ID)
        Dim deliveryID As Guid = If(order.Delivery.AssignedDriver Is Nothing, If(defaultToAssigned, assignedID, Guid.Empty), order.Delivery.AssignedDriver.ID)
        Dim share As Decimal = (If(pickupID = userID, 0.5D, 0D) + If(deliveryID = userID, 0.5D, 0D))

        ' A share of 0 skips all driver pay. A share of 0.5 or 1 scales every driver amount below.
        If share > 0 Then
            result.DriverOrders = share
            result.DriverOrdersTotal = share * user.DriverPackageRate
            result.DriverDistance = share * order.Mileage.ToDecimal
            ' The distance has already been scaled by the share. For example, 20 miles at share
            ' 0.5 and a rate of 2 gives 10 miles and 20.
            result.DriverDistanceTotal = result.DriverDistance * user.MileageRate
            ' The order is priced without the customer adjustment, using its own base price type
            ' and the useCachedPrice choice.
            Dim commissionable As Decimal = order.GetOrderTotal(order.BasePriceType, False, PriceSet.DataProviders.SQLite, connectionString, useCachedPrice, True).ToDecimal
            ' The rate is a percentage. For example, share 0.5, a commissionable total of 200 and
            ' a rate of 10 gives 0.5 × 200 × 10 / 100 = 10.
            result.DriverCommission = share * commissionable * user.GrossCommissionRate / 100D
            If order.Accessorials IsNot Nothing Then
                For Each accessorial In order.Accessorials
                    result.DriverFlatCompensation += share * accessorial.GetFlatCompensationCost()
                    result.DriverPercentCompensation += share * accessorial.GetPercentCompensationCost()
                Next
            End If
            ' The driver's own price set is priced on the order's pickup and delivery zones.
            ' Either zone is Nothing when its location is missing.
            If user.PriceSet <> Nothing Then
                Dim driverPriceSet As PriceSet = Me.PriceSets.GetPriceSet(user.PriceSet)
                If driverPriceSet IsNot Nothing AndAlso driverPriceSet.ID <> Nothing Then
                    result.DriverPriceSet = share * driverPriceSet.GetPrice(order.Pickup.Location?.Zone, order.Delivery.Location?.Zone, PriceSet.DataProviders.SQLite, connectionString).ToDecimal
                End If
            End If
            ' driverPay adds up every driver amount that was scaled by the share. It feeds only
            ' the order detail below.
            driverPay += result.DriverOrdersTotal + result.DriverDistanceTotal + result.DriverCommission + result.DriverFlatCompensation + result.DriverPercentCompensation + result.DriverPriceSet
        End If

        If order.UserMiscCompensation IsNot Nothing Then
            ' Only this user's rows count. The row's role, not the user's part on the order,
            ' decides whether it pays as dispatcher or as driver.
            For Each misc In order.UserMiscCompensation.Where(Function(x) x.UserID = userID)
                Dim value As Decimal = misc.Value.ToDecimal
                Select Case misc.UserRole
                    Case UserMiscCompensation.UserRoles.Dispatcher
                        ' In this single-line If, both statements after Else run together.
                        ' Dispatcher time is only counted, while dispatcher money adds to both
                        ' DispatcherMisc and dispatcherPay.
                        If misc.Type = UserMiscCompensation.TypesOfCompensation.Time Then result.DispatcherTime += value Else result.DispatcherMisc += value : dispatcherPay += value
                    Case UserMiscCompensation.UserRoles.Driver
                        If misc.Type = UserMiscCompensation.TypesOfCompensation.Time Then
                            result.DriverTime += value
                            ' Driver time is paid at the hourly rate. For example, 2 hours at 15
                            ' adds 30 to the total and to driverPay.
                            result.DriverTimeTotal += value * user.DriverHourlyRate
                            driverPay += value * user.DriverHourlyRate
                        Else
                            result.DriverMisc += value
                            driverPay += value
                        End If
                End Select
            Next
        End If

        If includeFullOrderDetails Then
            ' A dispatcher detail is added even when the pay is 0, as long as the user dispatched
            ' the order.
            If dispatcherPay <> 0 OrElse result.DispatcherOrders > 0 Then
                result.DispatcherOrderDetails.Add(New User.Compensation.OrderDetail With {.Order = order, .OrderDate = order.WhenSubmitted, .TrackingNumber = order.TrackingNumber, .Compensation = dispatcherPay, .DetailInformation = "Dispatcher"})
            End If
            ' A driver detail is added when any driver pay exists or the user handled a leg, even
            ' a leg that pays 0.
            If driverPay <> 0 OrElse share > 0 Then
                result.DriverOrderDetails.Add(New User.Compensation.OrderDetail With {.Order = order, .OrderDate = order.WhenSubmitted, .TrackingNumber = order.TrackingNumber, .Compensation = driverPay, .DetailInformation = "Driver"})
            End If
        End If

        Return result
    End Function

#End Region

#Region " Data Exchange "

    ''' <summary>
    ''' Gives a local order that was never shared a new shared ID and the receiving partner.
    ''' False when the order does not exist or was already shared.
    ''' </summary>
    Public Function InitializePartnerAccountSharedID(ByRef connection As SQLiteConnection, ByRef transaction As SQLiteTransaction, partner As Partner, orderID As Guid) As Boolean
        ' The IS NULL condition means only an unshared order is changed, so a second call leaves
        ' the first shared ID in place. ClientChanged = 1 marks the row as changed.
        Using command As New SQLiteCommand("UPDATE Tracking SET PartnerAccountSharedID = @SharedID, PartnerAccountReceiverID = @ReceiverID, ClientChanged = 1 WHERE ID = @ID AND PartnerAccountSharedID IS NULL", connection, transaction)
            command.Parameters.AddWithValue("@SharedID", Guid.NewGuid)
            command.Parameters.AddWithValue("@ReceiverID", partner.ID)
            command.Parameters.AddWithValue("@ID", orderID)
            ' No row is changed for an unknown order or one that is already shared, so the method
            ' returns False.
            Return command.ExecuteNonQuery() > 0
        End Using
    End Function

    ''' <summary>
    ''' Stores the partner's tracking number on the order shared under sharedID.
    ''' </summary>
    Public Sub UpdateSharedOutgoingTrackingNumber(ByRef connection As SQLiteConnection, ByRef transaction As SQLiteTransaction, sharedID As Guid, trackingNumber As String)
        ' Every row carrying this shared ID is updated and flagged ClientChanged. An unknown
        ' shared ID changes nothing, and no result is returned.
        Using command As New SQLiteCommand("UPDATE Tracking SET OutgoingShipperTrackingNumber = @TrackingNumber, ClientChanged = 1 WHERE PartnerAccountSharedID = @SharedID", connection, transaction)
            command.Parameters.AddWithValue("@TrackingNumber", trackingNumber)
            command.Parameters.AddWithValue("@SharedID", sharedID)
            command.ExecuteNonQuery()
        End Using
    End Sub

#End Region

End Class
