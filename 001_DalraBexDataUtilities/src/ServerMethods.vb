' Fetches data from a remote company admin web service and rebuilds full Order objects from the
' DataSet it returns. Each public method creates its own service client, points it at
' Properties.WebServiceURL with a 30-second timeout, and tries the call up to three times with a
' 3-second pause between attempts. GetOrders passes the returned DataSet to GetOrdersFromDataSet,
' which builds one Order per requested ID through MapToOrder. MapToOrder must run MapTracking
' before MapAccessorials, because the accessorial pricing reads the zones, price set, vehicle and
' measurements that MapTracking sets. Option Compare Text makes = and <> on strings
' case-insensitive throughout the module.
Option Compare Text

Imports DalraBex.Framework
Imports DalraBex.Framework.ClientDataAccess
Imports DalraBex.Framework.CompilerExtensions

Namespace DalraBex.DataUtilities
Public Module ServerMethods


    ''' <summary>
    ''' Gets data rows by ID
    ''' </summary>
    Public Function GetDataRows(tableName As String, columnNames() As String, ids() As Guid) As DataTable
        ' The column list is not checked and is passed to the service as given; a missing table
        ' name or ID list returns Nothing without contacting the server.
        If tableName.IsNullOrEmpty() OrElse ids Is Nothing OrElse ids.Length = 0 Then
            Return Nothing
        End If

        Dim result As DataTable = Nothing

        Using service As New DalraBexMS.CompanyAdminService()
            service.BaseURL = Properties.WebServiceURL
            ' The timeout is in milliseconds, so each attempt starts with a 30-second limit.
            service.Timeout = 30000

            ' Attempt i runs from 1 to 3; a success leaves the loop at once, and only the third
            ' failure escapes to the caller, after its own 3-second pause.
            For i As Integer = 1 To 3
                Try
                    result = service.GetDataRows(tableName, columnNames, ids)
                    Exit For
                Catch ex As Exception
                    Threading.Thread.Sleep(3000)
                    ' The timeout grows with the batch size and the attempt number: with 50 IDs it
                    ' goes 30000, then 31050 after the first failure, then 32150 after the second.
                    service.Timeout += 1000 + ids.Length * i

                    If i = 3 Then
                        Throw ex
                    End If
                End Try
            Next
        End Using

        ' Result is Nothing here only if the service itself returned Nothing, since every failure
        ' path either retries or throws.
        Return result
    End Function

    ''' <summary>
    ''' Gets the requested column for rows having SyncVersion between minSyncVersion and maxSyncVersion on the server.
    ''' </summary>
    Public Function GetColumnData(tableName As String, columnName As String, minSyncVersion As Long, maxSyncVersion As Long, maxRecords As Integer) As DataTable
        ' The sync version range and record limit are passed through unchecked; only the table and
        ' column names are validated.
        If tableName.IsNullOrEmpty() OrElse columnName.IsNullOrEmpty() Then Return Nothing

        Dim result As DataTable = Nothing

        Using service As New DalraBexMS.CompanyAdminService()
            service.BaseURL = Properties.WebServiceURL
            service.Timeout = 30000

            For i As Integer = 1 To 3
                Try
                    result = service.GetColumnData(tableName, columnName, minSyncVersion, maxSyncVersion, maxRecords)
                    Exit For
                Catch ex As Exception
                    Threading.Thread.Sleep(3000)
                    ' Unlike the ID-based calls, the increase is a flat second per failure, giving
                    ' 30000, 31000 and 32000 milliseconds.
                    service.Timeout += 1000

                    If i = 3 Then
                        Throw ex
                    End If
                End Try
            Next
        End Using

        Return result
    End Function

    ''' <summary>
    ''' Gets populated orders from the server
    ''' </summary>
    Public Function GetOrders(orderIds() As Guid) As List(Of Order)
        If orderIds Is Nothing OrElse orderIds.Length = 0 Then
            Return Nothing
        End If

        Dim result As DataSet = Nothing

        Using service As New DalraBexMS.CompanyAdminService()
            service.BaseURL = Properties.WebServiceURL
            service.Timeout = 30000

            For i As Integer = 1 To 3
                Try
                    result = service.GetOrders(orderIds)
                    Exit For
                Catch ex As Exception
                    Threading.Thread.Sleep(3000)
                    ' Same growth rule as GetDataRows: 1000 ms plus the order count times the
                    ' attempt number.
                    service.Timeout += 1000 + (orderIds.Length * i)

                    If i = 3 Then
                        Throw ex
                    End If
                End Try
            Next
        End Using

        ' A Nothing DataSet from the service is passed on as Nothing instead of an empty list.
        If result Is Nothing Then
            Return Nothing
        End If

        Return GetOrdersFromDataSet(result, orderIds)
    End Function

    Private Function GetOrdersFromDataSet(ds As DataSet, orderIds() As Guid) As List(Of Order)
        ' The user-defined field setup for tracking records is loaded once per batch and shared by
        ' every order mapped from this DataSet.
        Dim userFields As List(Of UserDefinedField) = (New ClientDataAccess.UserDefinedFields()).GetColumnSetup(UserDefinedField.RecordTypes.Tracking, True)
        Dim result As New List(Of Order)

        ' The output keeps the order of orderIds, with one Order per entry, duplicates included;
        ' an ID absent from the Tracking table still yields an Order whose tracking fields stay
        ' unmapped.
        For Each id As Guid In orderIds
            Dim order As Order = MapToOrder(ds, userFields, id)
            result.Add(order)
        Next

        Return result
    End Function

    ''' <summary>
    ''' Gets the total cost for the specified orderIDs on the server.
    ''' </summary>
    Public Function GetTotalCost(ParamArray orderIds() As Guid) As Decimal
        ' Because of ParamArray, a call with no arguments arrives as an empty array and gives 0
        ' without any server call.
        If orderIds Is Nothing OrElse orderIds.Length = 0 Then
            Return 0
        End If

        Dim result As Decimal = 0

        Using service As New DalraBexMS.CompanyAdminService()
            service.BaseURL = Properties.WebServiceURL
            service.Timeout = 30000

            ' Here the timeout stays at 30000 and the pause happens only between attempts, so a
            ' call that fails three times waits 6 seconds in total before rethrowing.
            For i As Integer = 1 To 3
                Try
                    result = service.GetTotalCost(orderIds)
                    Exit For
                Catch ex As Exception
                    If i = 3 Then
                        Throw ex
                    Else
                        Threading.Thread.Sleep(3000)
                    End If
                End Try
            Next
        End Using

        Return result
    End Function

    ''' <summary>
    ''' Gets the total cost for the specified orderIDs groups on the server.
    ''' </summary>
    Public Function GetTotalCostByGroup(ParamArray orderIdGroups As Guid()()) As Decimal()
        ' An empty array, not Nothing, is returned so callers can index the result by group
        ' position.
        If orderIdGroups Is Nothing OrElse orderIdGroups.Length = 0 Then
            Return New Decimal() {}
        End If

        ' Slot i of the result always belongs to group i. For example, groups {a, b}, Nothing and
        ' {} give {cost of a and b, 0, 0}.
        Dim result(orderIdGroups.Length - 1) As Decimal
        For i As Integer = 0 To orderIdGroups.Length - 1
            Dim orderIDs As Guid() = orderIdGroups(i)
            If orderIDs IsNot Nothing AndAlso orderIDs.Length > 0 Then
                ' Each non-empty group is a separate GetTotalCost call, so each one gets its own
                ' client and its own three attempts.
                result(i) = GetTotalCost(orderIDs)
            Else
                result(i) = 0.0D
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Returns the customer's current balance from the server, using the same three-attempt pattern
    ''' as GetTotalCost.
    ''' </summary>
    Public Function GetCustomerCurrentBalance(ByVal customerID As Guid) As Decimal
        ' Comparing a Guid with Nothing tests for Guid.Empty, so an empty ID gives 0 without a
        ' server call.
        If customerID = Nothing Then
            Return 0
        End If

        Dim result As Decimal = 0
        Using service As New DalraBexMS.CompanyAdminService
            service.BaseURL = Properties.WebServiceURL
            service.Timeout = 30000

            For i As Integer = 1 To 3
                Try
                    result = service.GetCustomerCurrentBalance(customerID)
                    Exit For
                Catch ex As Exception
                    If i = 3 Then
                        Throw ex
                    Else
                        Threading.Thread.Sleep(3000)
                    End If
                End Try
            Next
        End Using
        Return result
    End Function

#Region " Map methods "

    ''' <summary>
    ''' Builds one Order from the Tracking, TrackingModifiers, TrackingModifiersCustomInput and
    ''' UserFields tables of the service DataSet.
    ''' </summary>
    Private Function MapToOrder(ds As DataSet, udfList As List(Of UserDefinedField), id As Guid) As Order
        Dim result As New Order()

        result.ID = id
        ' Rows.Find looks the ID up through the Tracking table's primary key and gives Nothing
        ' when no row matches.
        Dim tracking = ds.Tables("Tracking").Rows.Find(result.ID)
        MapTracking(result, tracking)

        ' Select filters by a quoted GUID text and returns an empty array, never Nothing, when the
        ' order has no modifier rows.
        Dim modifierRows = ds.Tables("TrackingModifiers").Select(String.Format("TrackingID = '{0}'", id))
        Dim customModifierRows = ds.Tables("TrackingModifiersCustomInput").Select(String.Format("TrackingID = '{0}'", id))
        MapAccessorials(result, modifierRows, customModifierRows)

        ' UserFields is scanned row by row on RecordID, so only the first matching row is used.
        Dim userFieldsRow = GetFirstMatchingRow(ds.Tables("UserFields"), "RecordID", result.ID)
        MapUserFields(result, userFieldsRow, udfList)

        ' Called only after all three mapping steps so the snapshot is taken from the fully
        ' populated order.
        result.SnapshotOriginalVersion()

        Return result
    End Function

    Private Sub MapTracking(order As Order, tracking As DataRow)
        ' Without a tracking row, every tracking-based property keeps the default of a new Order.
        If tracking Is Nothing Then Return

        ' Each related record is looked up only when its column yields a non-empty GUID; otherwise
        ' the property keeps its default.
        Dim customerID = tracking.GetGuidOrDefault("CustomerID")
        If customerID <> Nothing Then
            order.Customer = (New ClientDataAccess.Customers()).GetCustomer(customerID, New String() {}, True)
        End If

        Dim companyId = tracking.GetGuidOrDefault("CompanyID")
        If companyId <> Nothing Then
            order.Company = ClientDataAccess.Customers.GetCompanyName(companyId)
        End If

        order.CustomerSubaccountID = tracking.GetGuidOrDefault("CustomerSubaccountID")
        If order.CustomerSubaccountID <> Nothing Then
            order.CustomerSubaccount = ClientDataAccess.Customers.GetSubaccount(order.CustomerSubaccountID)
        End If

        ' One Users data access object serves the dispatcher and all three driver lookups.
        Dim dataAccess As New ClientDataAccess.Users()
        Dim dispatchedById = tracking.GetGuidOrDefault("DispatchedBy")
        If dispatchedById <> Nothing Then
            order.Dispatcher = dataAccess.GetItem(dispatchedById)
        End If

        Dim currentAssignedDriverId = tracking.GetGuidOrDefault("CurrentAssignedDriverID")
        If currentAssignedDriverId <> Nothing Then
            order.DriverCurrentlyAssigned = dataAccess.GetItem(currentAssignedDriverId)
        End If

        Dim pickedUpId = tracking.GetGuidOrDefault("PickedUpByDriverID")
        If pickedUpId <> Nothing Then
            order.Pickup.AssignedDriver = dataAccess.GetItem(pickedUpId)
        End If

        Dim droppedOFfID = tracking.GetGuidOrDefault("DroppedOffByDriverID")
        If droppedOFfID <> Nothing Then
            order.Delivery.AssignedDriver = dataAccess.GetItem(droppedOFfID)
        End If

        order.RouteID = tracking.GetGuidOrDefault("RouteID")
        If order.RouteID <> Nothing Then
            order.RouteName = (New ClientDataAccess.Orders()).GetRouteName(order.RouteID)
        End If

        Dim locationDataAccess As New ClientDataAccess.Locations()
        Dim zoneDataAccess As New ClientDataAccess.Zones()

        Dim pickupLocationID = tracking.GetGuidOrDefault("dFrom")
        If pickupLocationID <> Nothing Then
            order.Pickup.Location = locationDataAccess.GetItem(pickupLocationID)

            ' A pickup location without a zone gets a recommended zone for the order's price set,
            ' but only when the company setting ZoneRecommendationApplyToPricing is "1". Any
            ' failure is swallowed and the location keeps its empty zone.
            If order.Pickup.Location.Zone.ID = Nothing AndAlso ClientDataAccess.CompanySettings.LoadSetting("ZoneRecommendationApplyToPricing") = "1" Then
                Try
                    order.Pickup.Location.Zone = zoneDataAccess.GetItem(zoneDataAccess.GetBestZone(order.Pickup.Location, tracking.GetGuidOrDefault("PriceSet")))
                Catch
                End Try
            End If
        End If

        order.Pickup.LatestArrivalTime = tracking.GetDateTimeOrDefault("TimeReadyBy").ToLocalTime()
        ' Must follow the line above: when EarliestTimeReadyBy has no value, the already converted
        ' latest time is used as the fallback.
        order.Pickup.EarliestArrivalTime = tracking.GetDateTimeOrDefault("EarliestTimeReadyBy", order.Pickup.LatestArrivalTime).ToLocalTime()
        order.Pickup.ActualPickupTime = tracking.GetDateTimeOrDefault("WhenPickedUp").ToLocalTime()
        order.ReceivedFrom = tracking.GetStringOrDefault("PickedUpFrom")

        Dim deliveryLocationID = tracking.GetGuidOrDefault("dTo")
        If deliveryLocationID <> Nothing Then
            order.Delivery.Location = locationDataAccess.GetItem(deliveryLocationID)

            ' Same zone recommendation as for pickup, applied to the delivery location with the
            ' same price set.
            If order.Delivery.Location.Zone.ID = Nothing AndAlso ClientDataAccess.CompanySettings.LoadSetting("ZoneRecommendationApplyToPricing") = "1" Then
                Try
                    Dim bestZoneID = zoneDataAccess.GetBestZone(order.Delivery.Location, tracking.GetGuidOrDefault("PriceSet"))
                    order.Delivery.Location.Zone = zoneDataAccess.GetItem(bestZoneID)
                Catch
                End Try
            End If
        End If

        order.Delivery.LatestArrivalTime = tracking.GetDateTimeOrDefault("NeededBy").ToLocalTime()
        ' Falls back to the delivery's latest time when EarliestNeededBy has no value, so it
        ' depends on the line above.
        order.Delivery.EarliestArrivalTime = tracking.GetDateTimeOrDefault("EarliestNeededBy", order.Delivery.LatestArrivalTime).ToLocalTime()
        order.Delivery.ActualDeliveryTime = tracking.GetDateTimeOrDefault("WhenDroppedOff").ToLocalTime()
        order.DeliveredTo = tracking.GetStringOrDefault("DroppedOffTo")

        ' A COD object exists only when the COD column holds a value. Its options default to
        ' PickupAndDelivery and its payment method to None; a null COD leaves CashOnDelivery as
        ' Nothing.
        If Not tracking("COD") Is DBNull.Value Then
            order.CashOnDelivery = New CashOnDelivery()
            order.CashOnDelivery.AmountToCollect = tracking.GetDecimalOrDefault("COD")
            order.CashOnDelivery.LocationToCollect = tracking.GetEnumOrDefault(Of CashOnDelivery.CODLocation)("CODOptions", CashOnDelivery.CODLocation.PickupAndDelivery)
            order.CashOnDelivery.CollectionType = tracking.GetEnumOrDefault(Of CashOnDelivery.CODCollectionType)("CODPaymentMethod", CashOnDelivery.CODCollectionType.None)
        Else
            order.CashOnDelivery = Nothing
        End If

        ' A signature object is always created; the two required flags map to four cases: both set
        ' gives PickupAndDelivery, one gives Pickup or Delivery, none gives None.
        order.Signature = New DigitalSignature

        Dim collectPickupSignature = tracking.GetBooleanOrDefault("PickupSignatureRequired")
        Dim collectDeliverySignature = tracking.GetBooleanOrDefault("SignatureRequired")
        If collectPickupSignature AndAlso collectDeliverySignature Then
            order.Signature.LocationToCollect = DigitalSignature.Location.PickupAndDelivery
        ElseIf collectPickupSignature Then
            order.Signature.LocationToCollect = DigitalSignature.Location.Pickup
        ElseIf collectDeliverySignature Then
            order.Signature.LocationToCollect = DigitalSignature.Location.Delivery
        Else
            order.Signature.LocationToCollect = DigitalSignature.Location.None
        End If

        Dim priceSetId = tracking.GetGuidOrDefault("PriceSet")
        If priceSetId <> Nothing Then order.PriceSet = (New ClientDataAccess.PriceSets()).GetPriceSet(priceSetId)

        Dim vehicleRequiredId = tracking.GetGuidOrDefault("VehicleRequired")
        If vehicleRequiredId <> Nothing Then order.VehicleRequired = (New ClientDataAccess.VehicleTypes()).GetItem(vehicleRequiredId)

        order.Adjustment = tracking.GetDecimalOrDefault("PriceAdjustment")
        order.BasePrice = tracking.GetDecimalOrDefault("BasePrice")
        order.BasePriceType = tracking.GetEnumOrDefault(Of Order.BasePriceTypes)("BasePriceType", Order.BasePriceTypes.BasePrice)
        ' Billing status comes from a separate lookup by order ID, not from the tracking row.
        order.BillingStatus = If(ClientDataAccess.Orders.GetBilled(order.ID), Order.BillingStatusTypes.Billed, Order.BillingStatusTypes.Unbilled)
        order.CachedTotalCost = tracking.GetDecimalOrDefault("TotalCost")
        order.Comments = tracking.GetStringOrDefault("Comments")
        order.CreationDate = tracking.GetDateTimeOrDefault("CreationDate").ToLocalTime()
        ' Field(Of Decimal?) keeps a database null as Nothing, so an unset percentage stays
        ' distinct from zero.
        order.CustomerAdjustmentPercentage = tracking.Field(Of Decimal?)("CustomerAdjustmentPercentage")
        order.DeclaredValue = tracking.GetDecimalOrDefault("DeclaredValue")
        order.Depth = tracking.GetDecimalOrDefault("Depth")
        order.Description = tracking.GetStringOrDefault("ItemDescription")
        order.DriverSortOrder = tracking.GetIntegerOrDefault("DriverSortOrder")
        order.DriverSortOrderDelivery = tracking.GetIntegerOrDefault("DriverSortOrderDelivery")
        order.Height = tracking.GetDecimalOrDefault("Height")
        order.IncomingTrackingNumber = tracking.GetStringOrDefault("IncomingShipperTrackingNumber")
        order.InvoiceID = tracking.GetGuidOrDefault("InvoiceID")
        order.LastModified = tracking.GetDateTimeOrDefault("LastModified").ToLocalTime()
        order.LastModifiedBy = tracking.GetGuidOrDefault("LastModifiedBy")
        order.Locked = tracking.GetBooleanOrDefault("Locked")
        order.Mileage = tracking.GetDecimalOrDefault("Mileage")
        order.OutgoingTrackingNumber = tracking.GetStringOrDefault("OutgoingShipperTrackingNumber")
        order.PurchaseOrderNumber = tracking.GetStringOrDefault("PurchaseOrderNumber")
        order.Quantity = tracking.GetIntegerOrDefault("Pieces")
        order.ReferenceNumber = tracking.GetStringOrDefault("ReferenceNumber")
        order.RequestedBy = tracking.GetStringOrDefault("RequestedBy")
        ' Waiting is used when the Status column has no usable value.
        order.Status = tracking.GetEnumOrDefault(Of Status.OrderStatusBase)("Status", Status.OrderStatusBase.Waiting)
        order.StatusDetailed = (New ClientDataAccess.Statuses()).GetLastStatusChange(order.ID)
        order.SubmissionSource = tracking.GetEnumOrDefault(Of Order.SubmissionSourceTypes)("SubmissionSource", Order.SubmissionSourceTypes.Unknown)
        order.SyncVersion = tracking.GetLongOrDefault("SyncVersion")
        ' The readable tracking number is taken from the OrderID column, while order.ID remains
        ' the GUID key.
        order.TrackingNumber = tracking.GetStringOrDefault("OrderID")
        order.Weight = tracking.GetDecimalOrDefault("ItemWeight")
        order.WhenSubmitted = tracking.GetDateTimeOrDefault("dtDate").ToLocalTime()
        order.Width = tracking.GetDecimalOrDefault("Width")
    End Sub

    Private Sub MapAccessorials(order As Order, modifiers As DataRow(), customModifiers As DataRow())
        Dim dataAccess As New ClientDataAccess.Orders()

        ' The custom values are loaded first because FillWithValues and
        ' ProcessUserDefinedCustomInput below both receive them.
        order.PriceModifierCustomValues = LoadCustomOrderModifiers(customModifiers)
        Dim accessorials = LoadOrderModifiers(modifiers)
        order.Accessorials = accessorials
        For Each accessorial In order.Accessorials
            ' Cached prices from the modifier rows are added to the order's existing total; rows
            ' costing 5.00 and 12.50 add 17.50.
            order.TotalAccessorialCharges += accessorial.CachedPrice
        Next

        ' Either zone ID stays Guid.Empty when its location or zone is missing.
        Dim pickupZoneId As Guid
        Dim deliveryZoneId As Guid
        If order.Pickup.Location IsNot Nothing AndAlso order.Pickup.Location.Zone IsNot Nothing Then
            pickupZoneId = order.Pickup.Location.Zone.ID
        End If
        If order.Delivery.Location IsNot Nothing AndAlso order.Delivery.Location.Zone IsNot Nothing Then
            deliveryZoneId = order.Delivery.Location.Zone.ID
        End If

        For Each accessorial In order.Accessorials
            ' Each accessorial receives the order's measurements, the zone pair, the wait times
            ' and the custom values, so all of these must be mapped before this loop.
            AccessorialItem.FillWithValues(accessorial,
                                           order.Weight,
                                           order.Mileage,
                                           order.Quantity,
                                           order.Height,
                                           order.Width,
                                           order.Depth,
                                           order.DeclaredValue,
                                           order.BasePriceForAccessorial(accessorial, 0),
                                           New AccessorialItem.ZonePair(pickupZoneId, deliveryZoneId),
                                           order.TotalVolume,
                                           order.Pickup.WaitTime.TotalMinutes,
                                           order.Delivery.WaitTime.TotalMinutes,
                                           order.VehicleRequired,
                                           order.PackageRequired,
                                           order.PriceModifierCustomValues)

            ' Only the first selected modifier in the price set with the same ID supplies the
            ' flat-percentage base and calculation index.
            If order.PriceSet.SelectedModifiers IsNot Nothing Then
                For Each selectedModifier In order.PriceSet.SelectedModifiers
                    If selectedModifier.ID = accessorial.ID Then
                        accessorial.BasePriceForFlatPercentage = selectedModifier.BasePriceForFlatPercentage
                        accessorial.CalculationIndex = selectedModifier.CalculationIndex
                        Exit For
                    End If
                Next
            End If

            ' The base price is set again after the price-set values have been copied onto the
            ' accessorial, and before custom input and group items are processed.
            accessorial.BasePrice = order.BasePriceForAccessorial(accessorial, 0)
            dataAccess.ProcessUserDefinedCustomInput(order.PriceModifierCustomValues, accessorial, order)
            dataAccess.FillGroupItems(accessorial, order)
        Next

        ' Order items and misc compensation come straight from the data access layer by order ID,
        ' not from the service DataSet.
        order.Items = dataAccess.LoadOrderItems(order.ID)
        order.UserMiscCompensation = dataAccess.GetUserMiscCompensationList(order.ID)
    End Sub

    Private Function LoadOrderModifiers(trackingModifiers() As DataRow) As List(Of AccessorialItem)
        Dim list As New List(Of AccessorialItem)
        ' An empty row array returns an empty list without creating the modifiers data access
        ' object.
        If trackingModifiers.Length = 0 Then Return list

        Dim DataAccess As New ClientDataAccess.Modifiers()
        Dim modifier As AccessorialItem

        For Each row In trackingModifiers
            ' The stored modifier is fetched by ModifierID and then overlaid with the row values;
            ' FillTrackingModifier may swap in a new object through ByRef, and that object is what
            ' gets added.
            modifier = DataAccess.GetItem(row.GetGuidOrDefault("ModifierID"))
            FillTrackingModifier(modifier, row)
            list.Add(modifier)
        Next

        Return list
    End Function

    ''' <summary>
    ''' Maps each ModifierID to its custom value as a Double; when a modifier has several rows, the
    ''' first one wins and later ones are ignored.
    ''' </summary>
    Private Function LoadCustomOrderModifiers(customModifiers() As DataRow) As Dictionary(Of Guid, Double)
        Dim priceModifierCustomValues As New Dictionary(Of Guid, Double)
        For Each row In customModifiers
            Dim prikey = row.GetGuidOrDefault("ModifierID")
            Dim val As Double = row.GetDecimalOrDefault("CustomValue")
            If Not priceModifierCustomValues.ContainsKey(prikey) Then
                priceModifierCustomValues.Add(prikey, val)
            End If
        Next
        Return priceModifierCustomValues
    End Function

    Private Sub FillTrackingModifier(ByRef modifier As AccessorialItem, row As DataRow)
        ' A fetched modifier with no Name is replaced by a new custom-input accessorial with a
        ' fresh random ID and a value equal to the row's calculated cost; ByRef hands the
        ' replacement back to the caller.
        If modifier.Name Is Nothing Then
            modifier = New AccessorialItem()
            modifier.ID = Guid.NewGuid()
            modifier.Type = AccessorialItem.AccessorialTypes.UserDefinedCustomInput
            modifier.Value = row.GetDecimalOrDefault("CalculatedCost")
        End If

        ' These row values are applied to both fetched and replaced modifiers, so the row's Name
        ' always overrides the stored one.
        modifier.LinkArchived = False
        modifier.CachedPrice = row.GetDecimalOrDefault("CalculatedCost")
        modifier.LinkID = row.GetGuidOrDefault("ID")
        modifier.Name = row.GetStringOrDefault("Name")
        modifier.CustomInput = row.GetDecimalOrDefault("CustomInput")
    End Sub

    Private Sub MapUserFields(order As Order, userFields As DataRow, udfList As List(Of UserDefinedField))
        ' The list is never Nothing. It stays empty when the order has no UserFields row;
        ' otherwise it gets one entry per configured field, in setup order.
        order.UserDefinedFields = New List(Of UserDefinedField)
        If userFields Is Nothing Then Return

        For Each item In udfList
            Dim field = GetField(userFields, item)
            order.UserDefinedFields.Add(field)
        Next
    End Sub

    Private Function GetField(userFields As DataRow, item As UserDefinedField) As UserDefinedField
        ' A new field is built from the setup entry's column name, active flag and label, so the
        ' shared setup list is not changed.
        Dim udf As New UserDefinedField()
        Dim columnName = item.DatabaseColumnName

        udf.DatabaseColumnName = columnName
        udf.IsActive = item.IsActive
        udf.Label = item.Label

        ' The value slot is chosen by column name prefix; for example, a column named Decimal3
        ' fills only ValueAsDouble. StartsWith is case-sensitive regardless of Option Compare
        ' Text, and a name matching no prefix leaves every value unset.
        If columnName.StartsWith("String") Then udf.ValueAsString = userFields.GetStringOrDefault(columnName)
        If columnName.StartsWith("Bool") Then udf.ValueAsBoolean = userFields.GetBooleanOrDefault(columnName)
        If columnName.StartsWith("Decimal") Then udf.ValueAsDouble = userFields.GetDecimalOrDefault(columnName)
        If columnName.StartsWith("DateTime") Then udf.ValueAsDate = userFields.GetDateTimeOrDefault(columnName)

        Return udf
    End Function

    Private Function GetFirstMatchingRow(table As DataTable, columnName As String, matchID As Guid) As DataRow
        ' Linear scan that returns the first row whose column equals matchID, or Nothing when no
        ' row matches.
        For Each row As DataRow In table.Rows
            Dim id As Guid = row.Item(columnName)
            If id = matchID Then
                Return row
            End If
        Next
        Return Nothing
    End Function


#End Region
End Module
End Namespace
