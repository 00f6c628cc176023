' Reads and writes routes, their stops and their occupied zones in a local SQLite database,
' turning rows into Route, RouteItem and OccupiedZone objects and back. For loading, LoadRoutes
' calls GetRoute for each unarchived route. GetRoute fills the route's zones through
' LoadOccupiedZones and its stops through LoadRouteStops, which calls GetRouteStop once per row.
' For saving, UpdateRoute upserts the route row and, when asked, passes each stop and zone to
' UpdateRouteStop and UpdateOccupiedZone. Each method opens its own connection from GetConnection,
' so nested calls run on separate connections. Writes set ClientChanged = 1, and removal only sets
' Archived = 1 instead of deleting the row.
Imports System.Data.SQLite
Imports System.Drawing
Imports Dratelor

Public Class Routes
    Inherits DataAccess

    ''' <summary>
    ''' A new empty dictionary is built on every read, so this class registers no maximum length for
    ''' any column.
    ''' </summary>
    Public Overrides ReadOnly Property ColumnMaxLengths As Dictionary(Of String, Integer)
        Get
            Return New Dictionary(Of String, Integer)
        End Get
    End Property

    ''' <summary>
    ''' The parameter is matched against Tracking.RouteID, so it is a route ID. The result holds the
    ''' IDs of tracking rows in status 1, 2 or 7, or is empty when none match.
    ''' </summary>
    Public Function RouteItemsInTracking(ByVal itemID As Guid) As List(Of Guid)
        Dim items As New List(Of Guid)

        Using connection As SQLiteConnection = GetConnection()
            Using command As New SQLiteCommand("SELECT ID FROM Tracking WHERE (RouteID = @RouteID) AND (Status IN (1, 2, 7))", connection)
                command.Parameters.AddWithValue("@RouteID", itemID)

                Using reader As SQLiteDataReader = command.ExecuteReader()
                    Do While reader.Read()
                        items.Add(reader.GetGuid("ID"))
                    Loop
                End Using
            End Using
        End Using

        Return items
    End Function
    ''' <summary>
    ''' Deserializes the OrderData blob of the stop row with this ID and returns on the first row
    ''' read. Archived rows are not filtered out here. Nothing comes back when no row has the ID.
    ''' </summary>
    Public Function GetRouteStopOrder(ByVal itemID As Guid) As Order
        Using connection As SQLiteConnection = GetConnection()
            Using command As New SQLiteCommand("SELECT OrderData FROM RouteStops WHERE (ID = @ID)", connection)
                command.Parameters.AddWithValue("@ID", itemID)

                Using reader As SQLiteDataReader = command.ExecuteReader()
                    Do While reader.Read()
                        Return reader.GetDeserializedBlobOrDefault(Of Order)("OrderData")
                    Loop
                End Using
            End Using
        End Using

        Return Nothing
    End Function

    Public Function GetColumnData(ByVal itemID As Guid, ByVal columnName As String) As String
        ' The column name becomes part of the SQL text because it cannot be bound as a parameter.
        ' Each closing bracket is doubled so that the name stays one quoted identifier: "a]b"
        ' becomes "[a]]b]".
        Dim quotedColumnName As String = "[" & Replace(columnName, "]", "]]") & "]"

        Using connection As SQLiteConnection = GetConnection()
            Using command As New SQLiteCommand($"SELECT {quotedColumnName} FROM Routes WHERE (ID = @ID)", connection)
                command.Parameters.AddWithValue("@ID", itemID)

                Dim result As Object = command.ExecuteScalar

                ' The value is taken from a reader over the same query and looked up by the
                ' unquoted column name. A null value gives Nothing through ?. whereas a missing
                ' route row gives String.Empty.
                Using reader As SQLiteDataReader = command.ExecuteReader()
                    If reader.Read Then
                        Return reader.GetValueOrDefault(columnName)?.ToString
                    End If
                End Using
            End Using
        End Using

        Return String.Empty
    End Function

    ''' <summary>
    ''' Both updates run on one command without a transaction, so if the second statement fails, the
    ''' change to RouteStops stays.
    ''' </summary>
    Public Sub MoveRouteStop(ByVal itemID As Guid, ByVal newRouteID As Guid)
        Using connection As SQLiteConnection = GetConnection()
            Using command As New SQLiteCommand("UPDATE RouteStops SET RouteID = @RouteID, ClientChanged = 1 WHERE (ID = @ID)", connection)
                command.Parameters.AddWithValue("@RouteID", newRouteID)
                command.Parameters.AddWithValue("@ID", itemID)

                command.ExecuteNonQuery()

                'We have changed to the RouteStopItem / RouteStopSubType model, so there may not be
                'anything in the RouteItems table per se.  However, this statement should help update
                'any legacy rows in the RouteItem table, and remain compatible with the new model
                command.CommandText = "UPDATE RouteItems SET RouteID = @RouteID, ClientChanged = 1 WHERE (ID = @ID)"

                ' The @RouteID and @ID parameters bound for the first statement are reused
                ' unchanged, since the second text uses the same names.
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Only the ID is read here, sorted by name without regard to case. Each route is then loaded
    ''' in full by GetRoute on a new connection while this reader is still open. Routes for which
    ''' GetRoute returns Nothing are left out.
    ''' </summary>
    Public Function LoadRoutes() As List(Of Route)
        Dim routes As New List(Of Route)

        Using connection As SQLiteConnection = GetConnection()
            Using command As New SQLiteCommand("SELECT ID FROM Routes WHERE (Archived = 0) ORDER BY Name COLLATE NOCASE", connection)
                Using reader As SQLiteDataReader = command.ExecuteReader()
                    Do While reader.Read()
                        Dim route As Route = GetRoute(reader.GetGuid("ID"))

                        If Not route Is Nothing Then routes.Add(route)
                    Loop
                End Using
            End Using
        End Using

        Return routes
    End Function
    ''' <summary>
    ''' Returns Nothing when no row has the ID. If several rows were read, the route built from the
    ''' last one would be returned.
    ''' </summary>
    Public Function GetRoute(ByVal itemID As Guid) As Route
        Dim route As Route = Nothing

        Using connection As SQLiteConnection = GetConnection()
            Using command As New SQLiteCommand("SELECT * FROM Routes WHERE ID = @ID", connection)
                command.Parameters.AddWithValue("@ID", itemID)

                Using reader As SQLiteDataReader = command.ExecuteReader()
                    Do While reader.Read()
                        route = New Route

                        route.ID = reader.GetGuid("ID")
                        route.Name = reader.GetStringOrDefault("Name")
                        ' The colour is stored as the signed ARGB integer written by ToArgb in
                        ' UpdateRoute. A stored -1 (all bits set) comes back as opaque white.
                        route.ColorCoding = Color.FromArgb(reader.GetIntegerOrDefault("Color"))
                        ' Zones and stops are loaded using the ID just read, each on its own
                        ' connection.
                        route.OccupiedZones = LoadOccupiedZones(route.ID)
                        route.Items = LoadRouteStops(route.ID)
                        route.Archived = reader.GetBooleanOrDefault("Archived")
                        ' Active falls back to True when the column has no value, while Archived
                        ' uses the helper's default.
                        route.Active = reader.GetBooleanOrDefault("Active", True)
                        ' The stored value is converted to local time before it is kept on the
                        ' route.
                        route.LastModified = reader.GetDateTimeOrDefault("LastModified").ToLocalTime
                        route.LastModifiedBy = reader.GetGuidOrDefault("LastModifiedBy")
                        ' The driver object is resolved through Users from the stored DriverID.
                        route.AssignedDriver = Users.GetItem(reader.GetGuidOrDefault("DriverID"))
                        ' This value is what UpdateRoute compares against the table when it is
                        ' called with forceUpdate False.
                        route.SyncVersion = reader.GetLongOrDefault("SyncVersion")
                    Loop
                End Using
            End Using
        End Using

        Return route
    End Function

    ''' <summary>
    ''' A NULL Archived counts as not archived. The query matches LoadRouteStops but returns IDs
    ''' only, with no further queries.
    ''' </summary>
    Public Function GetRouteStopIDs(ByVal routeID As Guid) As List(Of Guid)
        Dim items As List(Of Guid) = New List(Of Guid)()

        Using connection As SQLiteConnection = GetConnection
            Using command As New SQLiteCommand("SELECT ID FROM RouteStops WHERE (RouteID = @ID) AND (Archived = 0 OR Archived IS NULL)", connection)
                command.Parameters.AddWithValue("@ID", routeID)

                Using reader As SQLiteDataReader = command.ExecuteReader()
                    Do While reader.Read()
                        items.Add(reader.GetGuid("ID"))
                    Loop
                End Using
            End Using
        End Using

        Return items
    End Function

    ''' <summary>
    ''' Runs one GetRouteStop query per matching ID, each on a new connection, while this reader
    ''' stays open.
    ''' </summary>
    Public Function LoadRouteStops(ByVal RouteID As Guid) As List(Of RouteItem)
        Dim items As New List(Of RouteItem)

        Using connection As SQLiteConnection = GetConnection()
            Using command As New SQLiteCommand("SELECT ID FROM RouteStops WHERE (RouteID = @ID) AND (Archived = 0 OR Archived IS NULL)", connection)
                command.Parameters.AddWithValue("@ID", RouteID)

                Dim itemID As Guid

                Using dataReader As SQLiteDataReader = command.ExecuteReader()
                    Do While dataReader.Read()
                        itemID = dataReader.GetGuid("ID")

                        ' Rows whose ID reads as the empty GUID are skipped.
                        If itemID = Nothing Then
                            'We have a major problem
                        Else
                            ' GetRouteStop returns Nothing when the row has no order blob, and
                            ' that Nothing is still added to the list.
                            items.Add(GetRouteStop(itemID))
                        End If
                    Loop
                End Using
            End Using
        End Using

        Return items
    End Function
    ''' <summary>
    ''' Rebuilds a stop from its stored order: the deserialized Order is copied onto a new
    ''' RouteItem, and the row's own columns are laid over it. The archive filter also applies when
    ''' the stop is fetched by ID, so an archived stop gives Nothing. A missing row or a missing
    ''' order blob also gives Nothing.
    ''' </summary>
    Public Function GetRouteStop(ByVal itemID As Guid) As RouteItem
        Dim item As RouteItem = Nothing

        Using connection As SQLiteConnection = GetConnection()
            Using command As SQLiteCommand = connection.CreateCommand

                command.CommandText = "SELECT * FROM RouteStops WHERE (ID = @ID) AND (Archived = 0 OR Archived IS NULL)"
                command.Parameters.AddWithValue("@ID", itemID)

                Using reader As SQLiteDataReader = command.ExecuteReader()
                    While reader.Read()
                        Dim impliedOrder As Order = reader.GetDeserializedBlobOrDefault(Of Order)("OrderData")
                        If Not impliedOrder Is Nothing Then
                            item = New RouteItem
                            ' Whatever Copy returns is cast to RouteItem and replaces the fresh
                            ' instance.
                            item = CType(impliedOrder.Copy(item), RouteItem)
                        End If

                        If Not item Is Nothing Then
                            ' The ID is set from the requested ID, so it matches the row whatever
                            ' the copy left in it.
                            item.ID = itemID
                            item.Identifier = reader.GetIntegerOrDefault("Identifier")
                            item.Archived = reader.GetBooleanOrDefault("Archived")
                            item.RouteID = reader.GetGuidOrDefault("RouteID")
                            item.Schedule = reader.GetDeserializedBlobOrDefault(Of Schedule)("ScheduleData")
                            If Not item.Schedule Is Nothing Then
                                ' LastRunDate is kept in its own column and overwrites the value
                                ' in the deserialized schedule. When there is no schedule, the
                                ' column is ignored.
                                item.Schedule.LastRunDate = reader.GetValueOrDefault(Of Date?)("LastRunDate")
                            End If
                            item.SyncVersion = reader.GetLongOrDefault("SyncVersion")
                        End If
                    End While
                End Using
            End Using
        End Using

        Return item
    End Function

    ''' <summary>
    ''' Zone rows are RouteItems of type 2 for the route, ordered by start time. Rows with an empty
    ''' ZoneID, or whose zone Zones.GetItem does not return, are skipped. Name and ZipCodes come
    ''' from the current zone, not from this table.
    ''' </summary>
    Public Function LoadOccupiedZones(ByVal RouteID As Guid) As List(Of OccupiedZone)
        Dim occupiedZones As New List(Of OccupiedZone)

        Using connection As SQLiteConnection = GetConnection()
            Using command As New SQLiteCommand("SELECT * FROM RouteItems WHERE (RouteID = @RouteID) AND (RouteItemType = 2) AND (Archived = 0 OR Archived IS NULL) ORDER BY ZoneStartTime", connection)
                command.Parameters.AddWithValue("@RouteID", RouteID)

                Dim zoneID As Guid

                Using reader As SQLiteDataReader = command.ExecuteReader()
                    Do While reader.Read()
                        zoneID = reader.GetGuidOrDefault("ZoneID")

                        If Not zoneID = Nothing Then
                            Dim occZone As Zone = Zones.GetItem(zoneID)

                            If Not occZone Is Nothing Then
                                ' Start and End keep only the local time of day, so the stored
                                ' date is dropped. For example, 14:30 UTC read on a machine at
                                ' UTC+2 becomes 16:30.
                                occupiedZones.Add(New OccupiedZone With {.ID = reader.GetGuid("ID"),
                                                                         .Name = occZone.Name,
                                                                         .RouteID = RouteID,
                                                                         .ZipCodes = occZone.ZipCodes,
                                                                         .ZoneID = occZone.ID,
                                                                         .Start = reader.GetDateTimeOrDefault("ZoneStartTime").ToLocalTime.TimeOfDay,
                                                                         .End = reader.GetDateTimeOrDefault("ZoneEndTime").ToLocalTime.TimeOfDay})
                            End If
                        End If
                    Loop
                End Using
            End Using
        End Using

        Return occupiedZones
    End Function
    ''' <summary>
    ''' Unlike LoadOccupiedZones, this lookup does not filter on Archived, so an archived zone is
    ''' still returned. Nothing comes back when the row is missing, has no ZoneID, or its zone
    ''' cannot be found.
    ''' </summary>
    Public Function GetOccupiedZone(ByVal itemID As Guid) As OccupiedZone
        Using connection As SQLiteConnection = GetConnection()
            Using command As New SQLiteCommand("SELECT * FROM RouteItems WHERE (ID = @ID) AND (RouteItemType = 2)", connection)
                command.Parameters.AddWithValue("@ID", itemID)

                Dim occZone As OccupiedZone
                Dim zoneID As Guid

                Using reader As SQLiteDataReader = command.ExecuteReader()
                    Do While reader.Read()
                        zoneID = reader.GetGuidOrDefault("ZoneID")

                        If Not zoneID = Nothing Then
                            Dim zone As Zone = Zones.GetItem(zoneID)

                            If Not zone Is Nothing Then
                                occZone = New OccupiedZone With {.ID = reader.GetGuid("ID"),
                                                                 .Name = zone.Name,
                                                                 .ZipCodes = zone.ZipCodes,
                                                                 .ZoneID = zone.ID,
                                                                 .Start = reader.GetDateTimeOrDefault("ZoneStartTime").ToLocalTime.TimeOfDay,
                                                                 .End = reader.GetDateTimeOrDefault("ZoneEndTime").ToLocalTime.TimeOfDay}

                                ' RouteID is read from the row, because there is no route argument
                                ' to copy it from here.
                                occZone.RouteID = reader.GetGuidOrDefault("RouteID")

                                Return occZone
                            End If
                        End If
                    Loop
                End Using
            End Using
        End Using

        Return Nothing
    End Function

    Public Function UpdateRoute(ByVal CurrentRoute As Route, ByVal updateSubItems As Boolean) As UpdateResult
        ' Passing forceUpdate True skips the sync version check.
        Return UpdateRoute(CurrentRoute, updateSubItems, True)
    End Function
    Public Function UpdateRoute(ByVal CurrentRoute As Route, ByVal updateSubItems As Boolean, ByVal forceUpdate As Boolean) As UpdateResult
        Dim result As New UpdateResult

        ' When permission is denied, a new UpdateResult is returned and nothing is written.
        ' Callers cannot tell this case from success by a status set here.
        If UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.ManageRoutes) Then Return result

        If Not forceUpdate Then
            'We want to try and avoid overwritting changes that happened
            'after this user started making changes

            result = UpdateResult.CompareSyncVersion("Routes", CurrentRoute.ID, CurrentRoute.SyncVersion)
            ' On a mismatch nothing is written. Otherwise this same result object is returned
            ' after the save.
            If result.Status = UpdateResult.UpdateStatus.SyncVersionsDoNotMatch Then Return result
        End If


        Using connection As SQLiteConnection = GetConnection()
            Using command As New SQLiteCommand("SELECT COUNT(*) FROM Routes WHERE ID = @ID", connection)
                command.Parameters.AddWithValue("@ID", CurrentRoute.ID)
                ' The row count decides between UPDATE and INSERT for the same parameter set.
                Dim rowCount As Long = CLng(command.ExecuteScalar)

                Dim SQLCommand As String

                ' The UPDATE does not touch SyncVersion or LastModified, only the listed fields
                ' and ClientChanged.
                If rowCount > 0 Then
                    SQLCommand = "UPDATE Routes " &
                            "SET DriverID = @DriverID, Name = @Name, Color = @Color, Active = @Active, Archived = @Archived, ClientChanged = 1 " &
                            "WHERE ID = @ID"
                Else
                    SQLCommand = "INSERT INTO Routes (ID, DriverID, Name, Color, Active, Archived, ClientChanged) " &
                           "VALUES (@ID, @DriverID, @Name, @Color, @Active, @Archived, 1)"
                End If

                ' The count query's @ID binding is cleared because every parameter, @ID included,
                ' is bound again below.
                command.Parameters.Clear()

                command.CommandText = SQLCommand
                command.Parameters.AddWithValue("@ID", CurrentRoute.ID)
                ' AssignedDriver is read without a null check, so a route with no driver throws
                ' here, after the count query has run.
                command.Parameters.AddWithValue("@DriverID", CurrentRoute.AssignedDriver.ID)
                command.Parameters.AddWithValue("@Name", CurrentRoute.Name)
                command.Parameters.AddWithValue("@Color", CurrentRoute.ColorCoding.ToArgb)
                command.Parameters.AddWithValue("@Active", CurrentRoute.Active)
                command.Parameters.AddWithValue("@Archived", CurrentRoute.Archived)

                command.ExecuteNonQuery()

                ' Each stop and zone is saved through the forced overloads, on new connections and
                ' outside any transaction, and their results are discarded. The route row is
                ' already written when they run. Stops or zones missing from these lists are not
                ' archived here.
                If updateSubItems Then
                    For Each item As RouteItem In CurrentRoute.Items
                        UpdateRouteStop(item)
                    Next

                    For Each occZone As OccupiedZone In CurrentRoute.OccupiedZones
                        UpdateOccupiedZone(occZone)
                    Next
                End If
            End Using
        End Using

        Return result
    End Function

    Public Function UpdateRouteStop(ByVal routeStopItem As RouteItem) As UpdateResult
        ' Passing forceUpdate True skips the sync version check.
        Return UpdateRouteStop(routeStopItem, True)
    End Function
    Public Function UpdateRouteStop(ByVal routeStopItem As RouteItem, ByVal forceUpdate As Boolean) As UpdateResult
        Dim result As New UpdateResult

        If UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.ManageRoutes) Then Return result

        If Not forceUpdate Then
            'We want to try and avoid overwritting changes that happened
            'after this user started making changes

            result = UpdateResult.CompareSyncVersion("RouteStops", routeStopItem.ID, routeStopItem.SyncVersion)
            If result.Status = UpdateResult.UpdateStatus.SyncVersionsDoNotMatch Then Return result
        End If

        Using connection As SQLiteConnection = GetConnection()
            Using command As New SQLiteCommand("SELECT ID FROM RouteStops WHERE ID = @ID", connection)
                command.Parameters.AddWithValue("@ID", routeStopItem.ID)
                ' ExecuteScalar gives Nothing when no row has the ID, which selects INSERT below.
                Dim rowItem As Object = command.ExecuteScalar

                ' The parameters are not cleared here, so the @ID bound for the check serves both
                ' the UPDATE and the INSERT.
                If Not rowItem Is Nothing Then
                    ' The UPDATE does not set Archived, so saving an archived stop leaves it
                    ' archived. An INSERT always writes Archived = 0.
                    command.CommandText = "UPDATE RouteStops " &
                            "SET RouteID = @RouteID, Identifier = @Identifier, OrderData = @OrderData, ScheduleData = @ScheduleData, CustomerID = @CustomerID, PickupLocationID = @PickupLocationID, DeliveryLocationID = @DeliveryLocationID, ClientChanged = 1 " &
                            "WHERE ID = @ID"
                Else
                    command.CommandText = "INSERT INTO RouteStops (ID, RouteID, Identifier, OrderData, ScheduleData, CustomerID, PickupLocationID, DeliveryLocationID, Archived, ClientChanged) " &
                           "VALUES (@ID, @RouteID, @Identifier, @OrderData, @ScheduleData, @CustomerID, @PickupLocationID, @DeliveryLocationID, 0, 1)"
                End If

                command.Parameters.AddWithValue("@RouteID", routeStopItem.RouteID)
                command.Parameters.AddWithValue("@Identifier", routeStopItem.Identifier)

                ' Customer, Pickup and Delivery are read without null checks. Only the two
                ' locations may be Nothing, and they are stored as NULL.
                command.Parameters.AddWithValue("@CustomerID", routeStopItem.Customer.ID)

                If routeStopItem.Pickup.Location Is Nothing Then
                    command.Parameters.AddWithValue("@PickupLocationID", DBNull.Value)
                Else
                    command.Parameters.AddWithValue("@PickupLocationID", routeStopItem.Pickup.Location.ID)
                End If

                If routeStopItem.Delivery.Location Is Nothing Then
                    command.Parameters.AddWithValue("@DeliveryLocationID", DBNull.Value)
                Else
                    command.Parameters.AddWithValue("@DeliveryLocationID", routeStopItem.Delivery.Location.ID)
                End If

                ' The schedule is serialized to bytes and bound as a Binary parameter.
                ' ScheduleData is the blob GetRouteStop deserializes back into a Schedule.
                Dim scheduleDataParam As New SQLiteParameter("@ScheduleData", DbType.Binary)
                scheduleDataParam.Value = BinarySerializer.Serialization.Serialize(routeStopItem.Schedule)
                command.Parameters.Add(scheduleDataParam)

                Dim orderDataParam As New SQLiteParameter("@OrderData", DbType.Binary)

                ' The stop is copied onto a plain Order, and that order becomes the OrderData blob
                ' that GetRouteStop later copies back onto a RouteItem.
                Dim impliedOrder As New Order

                impliedOrder = routeStopItem.Copy(impliedOrder)
                ' OriginalVersion is cleared on the copy, so it is not stored in the blob.
                impliedOrder.OriginalVersion = Nothing

                orderDataParam.Value = BinarySerializer.Serialization.Serialize(impliedOrder)
                command.Parameters.Add(orderDataParam)

                command.ExecuteNonQuery()
            End Using
        End Using

        Return result
    End Function

    Public Function UpdateOccupiedZone(ByVal CurrentOccupiedZone As OccupiedZone) As UpdateResult
        ' Passing forceUpdate True skips the sync version check.
        Return UpdateOccupiedZone(CurrentOccupiedZone, True)
    End Function
    Public Function UpdateOccupiedZone(ByVal CurrentOccupiedZone As OccupiedZone, ByVal forceUpdate As Boolean) As UpdateResult
        Dim result As New UpdateResult

        If UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.ManageRoutes) Then Return result

        If Not forceUpdate Then
            'We want to try and avoid overwritting changes that happened
            'after this user started making changes

            result = UpdateResult.CompareSyncVersion("RouteItems", CurrentOccupiedZone.ID, CurrentOccupiedZone.SyncVersion)
            If result.Status = UpdateResult.UpdateStatus.SyncVersionsDoNotMatch Then Return result
        End If

        Using connection As SQLiteConnection = GetConnection()
            Using command As New SQLiteCommand("SELECT COUNT(*) FROM RouteItems WHERE ID = @ID", connection)
                command.Parameters.AddWithValue("@ID", CurrentOccupiedZone.ID)

                Dim rowCount As Long = CLng(command.ExecuteScalar)

                ' Clearing here lets every parameter, @ID included, be bound once for whichever
                ' statement is chosen.
                command.Parameters.Clear()

                Dim SQLCommand As String

                If rowCount > 0 Then
                    SQLCommand = "UPDATE RouteItems " &
                            "SET RouteID = @RouteID, ZoneID = @ZoneID, ZoneStartTime = @ZoneStartTime, ZoneEndTime = @ZoneEndTime, Archived = @Archived, ClientChanged = 1 " &
                            "WHERE ID = @ID"
                Else
                    SQLCommand = "INSERT INTO RouteItems (ID, RouteID, RouteItemType, ZoneID, ZoneStartTime, ZoneEndTime, Archived, ClientChanged) " &
                           "VALUES (@ID, @RouteID, @RouteItemType, @ZoneID, @ZoneStartTime, @ZoneEndTime, @Archived, 1)"
                End If

                command.CommandText = SQLCommand

                command.Parameters.AddWithValue("@ID", CurrentOccupiedZone.ID)
                command.Parameters.AddWithValue("@RouteID", CurrentOccupiedZone.RouteID)
                ' Only the INSERT text uses @RouteItemType, so an existing row keeps its type.
                command.Parameters.AddWithValue("@RouteItemType", RouteItemType.OccupiedZone)
                command.Parameters.AddWithValue("@ZoneID", CurrentOccupiedZone.ZoneID)

                ' Start and End are stored as today's date plus the hour and minute, with seconds
                ' dropped, then converted to UTC. LoadOccupiedZones keeps only the local time of
                ' day, so the date mostly serves to carry the time. For example, 08:15:40 saved at
                ' UTC-5 is stored as 13:15 UTC and reads back as 08:15.
                Dim startDate As New Date(Date.Now.Year, Date.Now.Month, Date.Now.Day, CurrentOccupiedZone.Start.Hours, CurrentOccupiedZone.Start.Minutes, 0)
                command.Parameters.AddWithValue("@ZoneStartTime", startDate.ToUniversalTime)

                Dim endDate As New Date(Date.Now.Year, Date.Now.Month, Date.Now.Day, CurrentOccupiedZone.End.Hours, CurrentOccupiedZone.End.Minutes, 0)
                command.Parameters.AddWithValue("@ZoneEndTime", endDate.ToUniversalTime)

                ' Archived is written on both UPDATE and INSERT, so saving a zone can also
                ' un-archive it.
                command.Parameters.AddWithValue("@Archived", CurrentOccupiedZone.Archived)

                command.ExecuteNonQuery()
            End Using
        End Using

        Return result
    End Function

    ''' <summary>
    ''' This method needs DeleteRoutes, but each ArchiveRouteStop call needs ManageRoutes. A user
    ''' with only the first archives the route row while every stop call returns without changing
    ''' anything.
    ''' </summary>
    Public Sub ArchiveRoute(ByVal itemID As Guid)
        If UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.DeleteRoutes) Then Return

        Using connection As SQLiteConnection = GetConnection()
            Using command As New SQLiteCommand("UPDATE Routes SET Archived = 1, Active = 0, ClientChanged = 1 WHERE ID = @ID", connection)
                command.Parameters.AddWithValue("@ID", itemID)
                command.ExecuteNonQuery()

                ' This reuses the same command and its @ID. Every RouteItems and RouteStops row of
                ' the route, including occupied zones, goes to ArchiveRouteStop. Each of those calls opens
                ' its own connection and transaction, outside the update to the route row above.
                command.CommandText = "SELECT ID FROM RouteItems WHERE RouteID = @ID UNION SELECT ID FROM RouteStops WHERE RouteID = @ID"

                Dim routeItemID As Guid

                Using dataReader As SQLiteDataReader = command.ExecuteReader
                    Do While dataReader.Read()
                        routeItemID = dataReader.GetGuid("ID")

                        ' IDs that read as the empty GUID are skipped.
                        If Not routeItemID = Nothing Then ArchiveRouteStop(routeItemID)
                    Loop
                End Using
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' The same ID is applied to four tables in one transaction: the RouteItems row,
    ''' TrackingModifiers by RouteDeliveryID, RouteStopItems by RouteStopID, and the RouteStops row.
    ''' This lets one call handle either a zone ID or a stop ID, since statements that match nothing
    ''' change nothing. If any statement throws, Commit is not reached, and disposing the
    ''' uncommitted transaction rolls back the earlier updates.
    ''' </summary>
    Public Sub ArchiveRouteStop(ByVal ItemID As Guid)
        If UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.ManageRoutes) Then Return

        Using connection As SQLiteConnection = GetConnection()
            Using transaction As SQLiteTransaction = connection.BeginTransaction()
                Using command As New SQLiteCommand("UPDATE RouteItems SET Archived = 1, ClientChanged = 1 WHERE ID = @ID", connection, transaction)
                    command.Parameters.AddWithValue("@ID", ItemID)
                    command.ExecuteNonQuery()

                    command.CommandText = "UPDATE TrackingModifiers SET Archived = 1, ClientChanged = 1 WHERE RouteDeliveryID = @ID"
                    command.ExecuteNonQuery()

                    command.CommandText = "UPDATE RouteStopItems SET Archived = 1, ClientChanged = 1 WHERE RouteStopID = @ID"
                    command.ExecuteNonQuery()

                    command.CommandText = "UPDATE RouteStops SET Archived = 1, ClientChanged = 1 WHERE ID = @ID"
                    command.ExecuteNonQuery()

                    transaction.Commit()
                End Using
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Only the RouteItems row is flagged. Tracking modifiers, stop items and stop rows that share
    ''' the ID are left unchanged, unlike in ArchiveRouteStop.
    ''' </summary>
    Public Sub ArchiveOccupiedZone(ByVal ItemID As Guid)
        If UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.ManageRoutes) Then Return

        Using connection As SQLiteConnection = GetConnection()
            Using command As New SQLiteCommand("UPDATE RouteItems SET Archived = 1, ClientChanged = 1 WHERE ID = @ID", connection)
                command.Parameters.AddWithValue("@ID", ItemID)
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub
End Class
