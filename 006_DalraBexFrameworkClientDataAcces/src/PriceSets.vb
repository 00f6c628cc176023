' Reads and writes price sets in a local SQLite database, together with their selected zones,
' modifier links and detail rows, and handles archiving, restoring and custom numbers. Reads
' centre on GetPriceSet, which fills a PriceSet from one PriceSets row, loads its zones through a
' cached lookup and loads its modifiers through the Modifiers accessor on the same open
' connection. UpdatePriceSet writes the row and then reconciles zones and modifier links in one
' transaction held under the shared TransactionLocker; it clears the zone cache only after the
' commit. The explicit SQL removes rows by setting Archived = 1 instead of deleting them, marks
' each changed row with ClientChanged = 1, and list queries skip archived rows. Every writing
' method first checks the current user's permission and returns without writing when it is denied.
Option Compare Text

Imports System.Data.SQLite
Imports DalraBex.Framework.CompilerExtensions
Imports Dratelor

Public Class PriceSets
    Inherits DataAccess

    ''' <summary>
    ''' The Type column holds 0 for Customer and 1 for Driver, matching the numbers LoadPriceSets
    ''' binds for each value.
    ''' </summary>
    Public Enum PriceSetType
        Customer
        Driver
    End Enum

#Region " Properties "

    ''' <summary>
    ''' Maps column names to their maximum lengths. A new dictionary is built on each get, so a
    ''' caller that changes the returned dictionary does not change later reads.
    ''' </summary>
    Public Overrides ReadOnly Property ColumnMaxLengths As Dictionary(Of String, Integer)
        Get
            Return New Dictionary(Of String, Integer) From {
                        {"Name", 50},
                        {"Urgency", 50},
                        {"TempGUID", 100}}
        End Get
    End Property

#End Region

#Region " PriceSet "

    'Retrieves a price set and the selected lists from the database.
    Public Function GetPriceSet(priceSetID As Guid) As PriceSet
        ' Uses an empty ignore list and no caching, so every part, including the Schedule, is read
        ' straight from the database.
        Return GetPriceSet(priceSetID, New String() {})
    End Function

    ''' <summary>
    ''' When allowCaching is False this is the same as the two-argument overload. When it is True,
    ''' the result is shared through the cache.
    ''' </summary>
    Public Function GetPriceSet(priceSetID As Guid, propertiesToIgnore() As String, allowCaching As Boolean) As PriceSet
        If allowCaching Then
            ' The cache key is built from the ID and the ignore names joined with no separator,
            ' and the entry is kept with a lifetime of 300. The lambda runs only when no entry
            ' exists for the key.
            Return Cache.GetObjectFromCache(Of PriceSet)(String.Format("PriceSets.{0}.{1}", priceSetID, String.Join(String.Empty, propertiesToIgnore)), 300,
                Function()
                    Return GetPriceSet(priceSetID, propertiesToIgnore)
                End Function)
        Else
            Return GetPriceSet(priceSetID, propertiesToIgnore)
        End If
    End Function

    'Retrieves a price set and the selection lists from the database.
    Public Function GetPriceSet(priceSetID As Guid, propertiesToIgnore() As String) As PriceSet
        ' If no row matches the ID, this empty PriceSet is returned as it is, so the method never
        ' returns Nothing.
        Dim result As New PriceSet

        Using connection As SQLiteConnection = GetConnection()
            Using command = New SQLiteCommand("SELECT * FROM PriceSets WHERE ID = @ID", connection)
                command.Parameters.AddWithValue("@ID", priceSetID)
                Using reader = command.ExecuteReader
                    While reader.Read
                        With result
                            .ID = reader.GetGuid("ID")
                            .AutoNumberID = reader.GetIntegerOrDefault("AutoNumberID")
                            .Archived = reader.GetBooleanOrDefault("Archived")
                            .DispatcherInstructions = reader.GetStringOrDefault("DispatcherInstructions")
                            .CustomerInstructions = reader.GetStringOrDefault("CustomerInstructions")
                            .Description = reader.GetStringOrDefault("Description")
                            ' The stored value is converted to local time, so callers always see
                            ' LastModified in the machine's local zone.
                            .LastModified = reader.GetDateTimeOrDefault("LastModified").ToLocalTime
                            .LastModifiedBy = reader.GetGuidOrDefault("LastModifiedBy")
                            .SyncVersion = reader.GetLongOrDefault("SyncVersion")
                            .Name = reader.GetStringOrDefault("Name")
                            .PriceSetType = reader.GetEnumOrDefault(Of PriceSetTypes.PriceSetType)("Type")
                            .Urgency = reader.GetStringOrDefault("Urgency")
                            ' Zones come through the cached lookup, which opens its own connection
                            ' while this reader is still open.
                            .SelectedZones = LoadPriceSetSelectedZones(.ID)
                            ' Modifiers are read on the same connection, and the ignore list is
                            ' passed on so the Modifiers accessor can skip parts too.
                            .SelectedModifiers = Modifiers.GetItemsAvailableInPriceSet(connection, .ID, propertiesToIgnore)
                            ' A missing CommissionableAmount defaults to 100, and a missing
                            ' DisplayOnCustomerWebPortal defaults to True. Every other missing
                            ' column falls back to its type's default.
                            .Commissionable = reader.GetDoubleOrDefault("CommissionableAmount", 100)
                            .DueDateTimeOffset = reader.GetIntegerOrDefault("DueDateTimeOffset")
                            .UseDistanceBaseIfZoneDoesNotApply = reader.GetBooleanOrDefault("UseDistanceBaseIfZoneDoesNotApply")
                            .DisplayOnCustomerWebPortal = reader.GetBooleanOrDefault("DisplayOnCustomerWebPortal", True)
                            .OrderEntryRequiredFields = reader.GetStringOrDefault("OrderEntryRequiredFields")
                            .OrderEntryPaymentRequired = reader.GetBooleanOrDefault("OrderEntryPaymentRequired")

                            ' Adding "PriceSet.Schedule" to propertiesToIgnore skips deserializing
                            ' the Schedule blob. In that case Schedule is left as the new PriceSet
                            ' made it.
                            If Not propertiesToIgnore.Contains("PriceSet.Schedule") Then
                                .Schedule = reader.GetDeserializedBlobOrDefault(Of PriceSetSchedule)("Schedule")
                                ' When no Schedule blob can be read, a schedule is built from the
                                ' plain DueDateTimeOffset column as a minute offset. For example,
                                ' a DueDateTimeOffset of 90 gives a DueDateOffset of type Minutes
                                ' with InMinutes = 90.
                                If .Schedule Is Nothing Then
                                    .Schedule = New PriceSetSchedule
                                    .Schedule.DueDateOffset.Type = PriceSetSchedule.Offset.OffsetType.Minutes
                                    .Schedule.DueDateOffset.InMinutes = .DueDateTimeOffset
                                End If
                            End If
                        End With
                    End While
                End Using
            End Using
        End Using

        Return result
    End Function

    ''' <summary>
    ''' Returns a DataSet with a single "PriceSetDetails" table that holds only the non-archived
    ''' detail rows of one price set.
    ''' </summary>
    Public Function LoadPriceSetDetails(priceSetID As Guid) As DataSet
        Dim dataSet As New DataSet

        Using connection As SQLiteConnection = GetConnection()
            Using command = New SQLiteCommand("SELECT * FROM PriceSetDetails WHERE (PriceSetID = @ID) AND (Archived = 0 OR Archived IS NULL)", connection)
                command.Parameters.AddWithValue("@ID", priceSetID)
                Using dataAdapter = New SQLiteDataAdapter(command)
                    ' FillSchema runs before Fill, so the table carries the database's column
                    ' types and key information as well as the data.
                    dataAdapter.FillSchema(dataSet, SchemaType.Mapped, "PriceSetDetails")
                    dataAdapter.Fill(dataSet, "PriceSetDetails")
                End Using
            End Using
        End Using

        Return dataSet
    End Function

#End Region

#Region " Zones Selected "

    ''' <summary>
    ''' The zone list for each price set is cached under its own key with a lifetime of 60.
    ''' UpdatePriceSet removes that key after it commits.
    ''' </summary>
    Public Function LoadPriceSetSelectedZones(priceSetID As Guid) As List(Of Zone)
        Return Cache.GetObjectFromCache(Of List(Of Zone))(String.Format("PriceSets.LoadPriceSetSelectedZones.{0}", priceSetID), 60,
            Function()
                ' The connection opened here lives only as long as the database read that runs on
                ' a cache miss.
                Using connection As SQLiteConnection = GetConnection()
                    Return LoadPriceSetSelectedZonesFromDatabase(connection, priceSetID)
                End Using
            End Function)
    End Function

    ''' <summary>
    ''' Returns the zones of a price set from non-archived link rows, ordered by location name
    ''' without regard to case, with the newest link first among equal names. Because it takes a
    ''' connection, it can run inside a caller's transaction.
    ''' </summary>
    Public Function LoadPriceSetSelectedZonesFromDatabase(ByRef connection As SQLiteConnection, priceSetID As Guid) As List(Of Zone)
        Dim selectedZones As New List(Of Zone)
        Using command As New SQLiteCommand("SELECT PriceSetSelectedZones.ZoneID As ZoneID" _
                            & " FROM PriceSetSelectedZones LEFT JOIN PriceSetLocations" _
                            & " ON PriceSetSelectedZones.ZoneID = PriceSetLocations.ID" _
                            & " WHERE PriceSetID = @PriceSetID AND (PriceSetSelectedZones.Archived = 0 OR PriceSetSelectedZones.Archived IS NULL)" _
                            & " ORDER BY PriceSetLocations.Name COLLATE NOCASE ASC, PriceSetSelectedZones.LastModified DESC", connection)
            command.Parameters.Add("@PriceSetID", Data.DbType.Guid).Value = priceSetID
            Using reader = command.ExecuteReader
                While reader.Read
                    Dim zoneID As Guid
                    zoneID = reader.GetGuidOrDefault(0)
                    ' Rows with an empty or NULL ZoneID are skipped. A zone linked more than once
                    ' is added only on its first row, so in the ordering above the most recently
                    ' modified link wins.
                    If zoneID <> Nothing AndAlso Not selectedZones.Any(Function(x) x.ID = zoneID) Then
                        ' Each Zone object comes from the Zones accessor by ID, not from the
                        ' joined PriceSetLocations columns.
                        selectedZones.Add(Me.Zones.GetItem(zoneID))
                    End If
                End While
            End Using
        End Using

        Return selectedZones
    End Function

#End Region

#Region " Modifiers Available "

    ''' <summary>
    ''' Returns every non-archived price set of the given type, ordered by name without regard to
    ''' case. Each price set is loaded in full through GetPriceSet, which runs a further query for
    ''' each ID.
    ''' </summary>
    Public Function LoadPriceSets(type As PriceSetType) As List(Of PriceSet)
        Dim results As New List(Of PriceSet)
        Dim item As PriceSet

        Using connection = GetConnection()
            Using command = New SQLiteCommand("SELECT ID FROM PriceSets WHERE (Type = @Type) AND (Archived = 0 OR Archived IS NULL) ORDER BY Name COLLATE NOCASE", connection)
                ' Driver is bound as 1, and Customer or any other value is bound as 0.
                Select Case type
                    Case PriceSetType.Driver
                        command.Parameters.AddWithValue("@Type", 1)
                    Case Else
                        command.Parameters.AddWithValue("@Type", 0)
                End Select
                Using reader = command.ExecuteReader
                    While reader.Read
                        Dim id = reader.GetGuid("ID")
                        item = GetPriceSet(id)
                        If Not item Is Nothing Then
                            results.Add(item)
                        End If
                    End While
                End Using
            End Using
        End Using

        Return results
    End Function

#End Region

#Region " UpdatePriceSet "

    ''' <summary>
    ''' Forces the write, so the sync version check is skipped.
    ''' </summary>
    Public Function UpdatePriceSet(priceSet As PriceSet, autoNumberID As Integer) As UpdateResult
        Return UpdatePriceSet(priceSet, autoNumberID, True)
    End Function


    ''' <summary>
    ''' Updating properties into PriceSets table.
    ''' </summary>
    ''' <param name="priceSet">Updated values are populated into the PriceSet object (class).</param>
    ''' <param name="autoNumberID">Assigned custom number.</param>
    ''' <returns>UpdateResult</returns>
    Public Function UpdatePriceSet(priceSet As PriceSet, autoNumberID As Integer, forceUpdate As Boolean) As UpdateResult

        ' When permission is denied, or when forceUpdate is True, the caller gets this freshly
        ' made UpdateResult rather than one from the sync version check.
        Dim result As New UpdateResult
        If UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.EditPriceLists) Then
            Return result
        End If

        ' When the write is not forced, the stored SyncVersion is compared with the caller's copy,
        ' and a mismatch returns that result before anything is written.
        If Not forceUpdate Then
            result = UpdateResult.CompareSyncVersion("PriceSets", priceSet.ID, priceSet.SyncVersion)
            If result.Status = UpdateResult.UpdateStatus.SyncVersionsDoNotMatch And forceUpdate = False Then
                Return result
            End If
        End If

        ' Holding the shared TransactionLocker means other writers in this process that lock on it
        ' wait until this whole row, zone and modifier update has committed.
        SyncLock Connection.TransactionLocker
            Using connection As SQLiteConnection = GetConnection()
                Using transaction As SQLiteTransaction = connection.BeginTransaction()
                    Dim sql As String
                    'Determine whether to update or insert into the price sets table.
                    Using command As New SQLiteCommand("SELECT COUNT(*) FROM PriceSets WHERE ID = @ID", connection, transaction)
                        command.Parameters.AddWithValue("@ID", priceSet.ID)
                        ' SQLite returns COUNT(*) as a 64-bit integer, so it is cast directly to
                        ' Long. A count above zero chooses UPDATE, and zero chooses INSERT.
                        Dim rowCount As Long = DirectCast(command.ExecuteScalar, Long)
                        If rowCount > 0 Then
                            sql = "UPDATE PriceSets SET AutoNumberID = @AutoNumberID, Name = @Name, Urgency = @Urgency, DispatcherInstructions = @DispatcherInstructions, CustomerInstructions = @CustomerInstructions, Description = @Description, OrderEntryRequiredFields = @OrderEntryRequiredFields, OrderEntryPaymentRequired = @OrderEntryPaymentRequired, Type = @Type, DueDateTimeOffset = @DueDateTimeOffset, CommissionableAmount = @CommissionableAmount, UseDistanceBaseIfZoneDoesNotApply = @UseDistanceBaseIfZoneDoesNotApply, DisplayOnCustomerWebPortal = @DisplayOnCustomerWebPortal, Schedule = @Schedule, ClientChanged = 1 WHERE ID = @ID"
                        Else
                            ' New rows start with Archived = 0. An UPDATE leaves Archived as it
                            ' is, so saving an archived price set does not restore it.
                            sql = "INSERT INTO PriceSets (ID, AutoNumberID, Name, Urgency, DispatcherInstructions, CustomerInstructions, Description, OrderEntryRequiredFields, OrderEntryPaymentRequired, Type, DueDateTimeOffset, CommissionableAmount, UseDistanceBaseIfZoneDoesNotApply, DisplayOnCustomerWebPortal, Schedule, Archived, ClientChanged) VALUES (@ID, @AutoNumberID, @Name, @Urgency, @DispatcherInstructions, @CustomerInstructions, @Description, @OrderEntryRequiredFields, @OrderEntryPaymentRequired, @Type, @DueDateTimeOffset, @CommissionableAmount, @UseDistanceBaseIfZoneDoesNotApply, @DisplayOnCustomerWebPortal, @Schedule, 0, 1)"
                        End If

                        ' The command from the existence check is reused: its parameters are
                        ' cleared and its text replaced, so it stays on the same transaction.
                        command.Parameters.Clear()
                        command.CommandText = sql
                        command.Parameters.AddWithValue("@ID", priceSet.ID)
                        ' An autoNumberID of -1 stores NULL, meaning the price set has no custom
                        ' number. Any other value is stored unchanged.
                        If autoNumberID = -1 Then
                            command.Parameters.AddWithValue("@AutoNumberID", DBNull.Value)
                        Else
                            command.Parameters.AddWithValue("@AutoNumberID", autoNumberID)
                        End If
                        command.Parameters.AddWithValue("@Name", priceSet.Name)
                        command.Parameters.AddWithValue("@Urgency", priceSet.Urgency)
                        command.Parameters.AddWithValue("@DispatcherInstructions", priceSet.DispatcherInstructions)
                        command.Parameters.AddWithValue("@CustomerInstructions", priceSet.CustomerInstructions)
                        command.Parameters.AddWithValue("@Description", priceSet.Description)
                        command.Parameters.AddWithValue("@OrderEntryRequiredFields", priceSet.OrderEntryRequiredFields)
                        command.Parameters.AddWithValue("@OrderEntryPaymentRequired", priceSet.OrderEntryPaymentRequired)
                        command.Parameters.AddWithValue("@Type", priceSet.PriceSetType)
                        command.Parameters.AddWithValue("@DueDateTimeOffset", priceSet.DueDateTimeOffset)
                        command.Parameters.AddWithValue("@CommissionableAmount", priceSet.Commissionable)
                        command.Parameters.AddWithValue("@UseDistanceBaseIfZoneDoesNotApply", priceSet.UseDistanceBaseIfZoneDoesNotApply)
                        command.Parameters.AddWithValue("@DisplayOnCustomerWebPortal", priceSet.DisplayOnCustomerWebPortal)
                        Dim p As New SQLiteParameter("@Schedule", Data.DbType.Binary)
                        ' The Schedule is stored as a binary blob from BinarySerializer.
                        ' GetPriceSet reads it back with GetDeserializedBlobOrDefault.
                        p.Value = BinarySerializer.Serialization.Serialize(priceSet.Schedule)
                        command.Parameters.Add(p)
                        command.ExecuteNonQuery()

                        'Update zones, If any zones were removed, lets archive them

                        command.Parameters.Clear()

                        ' The old zone list is read on this connection inside the open
                        ' transaction, bypassing the cache, so it reflects what is currently
                        ' stored. It holds only non-archived links.
                        Dim oldZonesList = LoadPriceSetSelectedZonesFromDatabase(connection, priceSet.ID)

                        ' @ID and @ZoneID are added once here and only their values change in the
                        ' loops below. @PriceSetID stays fixed for the whole zone pass.
                        command.Parameters.Add("@ID", Data.DbType.Guid)
                        command.Parameters.Add("@ZoneID", Data.DbType.Guid)
                        command.Parameters.Add("@PriceSetID", Data.DbType.Guid).Value = priceSet.ID

                        ' Zones that were stored but are missing from the new selection are
                        ' archived. The comparison is done by ZoneComparer.
                        For Each removedZone In oldZonesList.Except(priceSet.SelectedZones, New ZoneComparer)
                            command.Parameters("@ZoneID").Value = removedZone.ID
                            command.CommandText = "UPDATE PriceSetSelectedZones SET Archived = 1, ClientChanged = 1 WHERE (ZoneID = @ZoneID) AND (PriceSetID = @PriceSetID)"
                            command.ExecuteNonQuery()
                        Next

                        ' For example, with old zones {A, B} and new zones {B, C}, A is archived
                        ' above, B takes the existing-zone branch, and C is either un-archived or
                        ' inserted.
                        For Each selectedZone In priceSet.SelectedZones
                            command.Parameters("@ZoneID").Value = selectedZone.ID
                            ' A zone that is already active updates only archived rows for the
                            ' same zone and price set. This re-activates any archived duplicate
                            ' links and leaves the active row's ClientChanged as it is.
                            If oldZonesList.Exists(Function(existingZone) existingZone.ID = selectedZone.ID) Then '1 is update only modify existing zones that were not removed from the list. (Add back)
                                command.CommandText = "UPDATE PriceSetSelectedZones SET Archived = 0, ClientChanged = 1 WHERE (ZoneID = @ZoneID) AND (PriceSetID = @PriceSetID) AND (Archived = 1)"
                                command.ExecuteNonQuery()
                                Continue For
                            End If
                            ' A zone that is not in the active list may still have an archived
                            ' link row. Un-archiving that row reuses it instead of adding another.
                            command.CommandText = "UPDATE PriceSetSelectedZones SET Archived = 0, ClientChanged = 1 WHERE (ZoneID = @ZoneID) AND (PriceSetID = @PriceSetID)" '2 add a new zone line
                            Dim rowsUpdated As Integer = command.ExecuteNonQuery()
                            ' Only when no row exists for the zone and price set is a new link
                            ' inserted, with a freshly generated ID.
                            If rowsUpdated = 0 Then
                                command.CommandText = "INSERT INTO PriceSetSelectedZones (ID, PriceSetID, ZoneID, ClientChanged, Archived) VALUES (@ID, @PriceSetID, @ZoneID, 1, 0)"
                                command.Parameters("@ID").Value = Guid.NewGuid
                                command.ExecuteNonQuery()
                            End If
                        Next

                        'Modifiers - Insert and Update
                        command.Parameters.Clear()
                        ' Existing modifier links are read with no ignored properties, on this
                        ' connection and transaction, so the LinkID match below sees every stored
                        ' link.
                        Dim existingModifiers = Me.Modifiers.GetItemsAvailableInPriceSet(connection, priceSet.ID, New String() {})
                        For Each modifier In priceSet.SelectedModifiers

                            Dim linkID = modifier.LinkID
                            ' A LinkID that is already stored means update. Any other LinkID,
                            ' including an empty one, is replaced with a new GUID on the caller's
                            ' modifier object and inserted.
                            If existingModifiers.Exists(Function(a) a.LinkID = linkID) Then
                                ' Archived comes from the modifier itself, so a link is archived
                                ' or restored through its flag. Links missing from
                                ' SelectedModifiers are not touched here.
                                sql = "UPDATE ModifiersPriceSetsLink SET PriceSetID = @PriceSetID, ModifierID = @ModifierID, SelectedByDefault = @SelectedByDefault, IsRequired = @IsRequired, BasePriceForFlatPercentage = @BasePriceForFlatPercentage, CalculationIndex = @CalculationIndex, Archived = @Archived, ClientChanged = 1 WHERE ID = @ID"
                            Else
                                modifier.LinkID = Guid.NewGuid
                                sql = "INSERT INTO ModifiersPriceSetsLink (ID, PriceSetID, ModifierID, SelectedByDefault, IsRequired, BasePriceForFlatPercentage, CalculationIndex, ClientChanged, Archived) VALUES (@ID, @PriceSetID, @ModifierID, @SelectedByDefault, @IsRequired, @BasePriceForFlatPercentage, @CalculationIndex, 1, @Archived)"
                            End If

                            command.CommandText = sql
                            command.Parameters.Clear()
                            command.Parameters.AddWithValue("@ID", modifier.LinkID)
                            command.Parameters.AddWithValue("@PriceSetID", priceSet.ID)
                            command.Parameters.AddWithValue("@ModifierID", modifier.ID)
                            command.Parameters.AddWithValue("@SelectedByDefault", modifier.Selected)
                            command.Parameters.AddWithValue("@IsRequired", modifier.Required)
                            ' A BasePriceForFlatPercentage equal to Nothing, the default for its
                            ' type, is stored as NULL instead of as that value.
                            If modifier.BasePriceForFlatPercentage = Nothing Then
                                command.Parameters.AddWithValue("@BasePriceForFlatPercentage", DBNull.Value)
                            Else
                                command.Parameters.AddWithValue("@BasePriceForFlatPercentage", modifier.BasePriceForFlatPercentage)
                            End If

                            command.Parameters.AddWithValue("@CalculationIndex", modifier.CalculationIndex)
                            command.Parameters.AddWithValue("@Archived", modifier.Archived)
                            command.ExecuteNonQuery()
                        Next
                        transaction.Commit()
                        ' The zone cache entry is removed only after the commit, so the next
                        ' LoadPriceSetSelectedZones reads the committed zones.
                        Cache.RemoveItem(String.Format("PriceSets.LoadPriceSetSelectedZones.{0}", priceSet.ID))
                    End Using
                End Using
            End Using
        End SyncLock

        Return result
    End Function

    ''' <summary>
    ''' Upserts a single modifier link in its own transaction, choosing the row by LinkID or, when
    ''' LinkID is empty, by the price set and modifier pair.
    ''' </summary>
    Public Sub UpdateModifiersPriceSetsLink(modifier As AccessorialItem, priceSetID As Guid)
        If UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.EditPriceLists) Then
            Exit Sub
        End If

        Dim sql As String = ""
        ' For an empty LinkID a new GUID is put on the caller's object first. The UPDATE then
        ' matches on PriceSetID and ModifierID, and the new GUID is used only if the INSERT below
        ' runs.
        If modifier.LinkID = Nothing Then
            modifier.LinkID = Guid.NewGuid
            sql = "UPDATE ModifiersPriceSetsLink SET PriceSetID = @PriceSetID, ModifierID = @ModifierID, SelectedByDefault = @SelectedByDefault, IsRequired = @IsRequired, BasePriceForFlatPercentage = @BasePriceForFlatPercentage, CalculationIndex = @CalculationIndex, Archived = @Archived, ClientChanged = 1 WHERE (PriceSetID = @PriceSetID) AND (ModifierID = @ModifierID)"
        Else
            sql = "UPDATE ModifiersPriceSetsLink SET PriceSetID = @PriceSetID, ModifierID = @ModifierID, SelectedByDefault = @SelectedByDefault, IsRequired = @IsRequired, BasePriceForFlatPercentage = @BasePriceForFlatPercentage, CalculationIndex = @CalculationIndex, Archived = @Archived, ClientChanged = 1 WHERE ID = @ID"
        End If

        Using connection As SQLiteConnection = GetConnection()
            Using transaction As SQLiteTransaction = connection.BeginTransaction()
                Using command = New SQLiteCommand(sql, connection, transaction)
                    command.Parameters.AddWithValue("@ID", modifier.LinkID)
                    command.Parameters.AddWithValue("@PriceSetID", priceSetID)
                    command.Parameters.AddWithValue("@ModifierID", modifier.ID)
                    command.Parameters.AddWithValue("@SelectedByDefault", modifier.Selected)
                    command.Parameters.AddWithValue("@IsRequired", modifier.Required)
                    If modifier.BasePriceForFlatPercentage = Nothing Then
                        command.Parameters.AddWithValue("@BasePriceForFlatPercentage", DBNull.Value)
                    Else
                        command.Parameters.AddWithValue("@BasePriceForFlatPercentage", modifier.BasePriceForFlatPercentage)
                    End If
                    command.Parameters.AddWithValue("@CalculationIndex", modifier.CalculationIndex)
                    command.Parameters.AddWithValue("@Archived", modifier.Archived)
                    Dim rowsModified As Integer = command.ExecuteNonQuery()
                    ' When the UPDATE touches no row, the same parameters feed an INSERT, so the
                    ' call creates the link if it does not exist. For example, a new modifier with
                    ' an empty LinkID and no stored link ends with one inserted row whose ID is
                    ' the new GUID.
                    If rowsModified = 0 Then
                        command.CommandText = "INSERT INTO ModifiersPriceSetsLink (ID, PriceSetID, ModifierID, SelectedByDefault, IsRequired, BasePriceForFlatPercentage, CalculationIndex, ClientChanged, Archived) VALUES (@ID, @PriceSetID, @ModifierID, @SelectedByDefault, @IsRequired, @BasePriceForFlatPercentage, @CalculationIndex, 1, @Archived)"
                        command.ExecuteNonQuery()
                    End If
                    transaction.Commit()
                End Using
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Sends the changes recorded in the DataSet's "PriceSetDetails" table back to the database.
    ''' Each row's state decides whether it is inserted, updated or deleted. A DataSet of Nothing
    ''' does nothing.
    ''' </summary>
    Public Sub UpdatePriceSetDetails(id As Guid, priceSet As DataSet)
        If UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.EditPriceLists) Then
            Exit Sub
        End If

        If priceSet Is Nothing Then
            Exit Sub
        End If

        Using connection As SQLiteConnection = GetConnection()
            ' This SELECT gives the command builder the table and columns it needs to generate the
            ' insert, update and delete statements. Unlike LoadPriceSetDetails, it does not filter
            ' out archived rows.
            Using command As New SQLiteCommand("SELECT * FROM PriceSetDetails WHERE PriceSetID = @ID", connection)
                command.Parameters.AddWithValue("@ID", id)
                Dim dataAdapter As New SQLiteDataAdapter(command)
                Using sqlCommandBuilder = New SQLiteCommandBuilder(dataAdapter)
                    With sqlCommandBuilder.DataAdapter
                        ' With ContinueUpdateOnError, a row that fails to save gets an error
                        ' recorded on it and the remaining rows are still sent, so Update does not
                        ' throw for that row.
                        .ContinueUpdateOnError = True
                        .Update(priceSet, "PriceSetDetails")
                    End With
                End Using
                dataAdapter.Dispose()
            End Using
        End Using
    End Sub

#End Region

#Region " Archive "

    ''' <summary>
    ''' Archives a price set and, in the same transaction, its modifier links, zone links and detail
    ''' rows. It also clears the price set from every user that references it. This method needs the
    ''' DeletePriceLists permission rather than EditPriceLists.
    ''' </summary>
    Public Sub ArchivePriceSet(itemID As Guid)

        If UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.DeletePriceLists) Then
            Exit Sub
        End If

        Using connection As SQLiteConnection = GetConnection()
            Using transaction As SQLiteTransaction = connection.BeginTransaction()
                Using command As SQLiteCommand = New SQLiteCommand("UPDATE PriceSets Set Archived = 1, ClientChanged = 1 WHERE ID = @ID", connection, transaction)

                    ' The single @ID parameter is kept while the command text changes, so each
                    ' statement below runs against the same price set.
                    command.Parameters.AddWithValue("@ID", itemID)
                    command.ExecuteNonQuery()

                    command.CommandText = "UPDATE ModifiersPriceSetsLink Set Archived = 1, ClientChanged = 1 WHERE PriceSetID = @ID"
                    command.ExecuteNonQuery()


                    command.CommandText = "UPDATE PriceSetSelectedZones Set Archived = 1, ClientChanged = 1 WHERE PriceSetID = @ID"
                    command.ExecuteNonQuery()

                    command.CommandText = "UPDATE PriceSetDetails Set Archived = 1, ClientChanged = 1 WHERE PriceSetID = @ID"
                    command.ExecuteNonQuery()

                    ' Users that pointed at this price set are set to NULL and marked
                    ' ClientChanged, so no active user keeps an archived price set.
                    command.CommandText = "UPDATE Users Set PriceSet = NULL, ClientChanged = 1 WHERE PriceSet = @ID"
                    command.ExecuteNonQuery()

                    transaction.Commit()
                End Using
            End Using
        End Using

    End Sub

#End Region

#Region " Restore "

    ''' <summary>
    ''' Un-archives a price set. Its child rows are restored only if their LastModified lies within
    ''' five minutes either side of the price set's LastModified.
    ''' </summary>
    Public Sub RestoreItem(itemID As Guid)

        If UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.EditPriceLists) Then
            Exit Sub
        End If

        ' LastModified is read before the transaction starts, on a separate connection, so the
        ' window is based on the value stored before this restore.
        Dim parentLastModified As DateTime = Me.LastModified(itemID)
        Using connection As SQLiteConnection = GetConnection()
            Using transaction As SQLiteTransaction = connection.BeginTransaction()
                Using command As SQLiteCommand = New SQLiteCommand("UPDATE PriceSets SET Archived = 0, ClientChanged = 1 WHERE (ID = @ID)", connection, transaction)
                    command.Parameters.AddWithValue("@ID", itemID)
                    ' For example, a parent LastModified of 10:00 gives a window from 09:55 to
                    ' 10:05. When no date is found, both bounds stay at the default DateTime
                    ' value.
                    command.Parameters.AddWithValue("@StartDate", If(parentLastModified <> Nothing, parentLastModified.AddMinutes(-5), parentLastModified))
                    command.Parameters.AddWithValue("@EndDate", If(parentLastModified <> Nothing, parentLastModified.AddMinutes(5), parentLastModified))
                    command.ExecuteNonQuery()

                    ' Because the command is reused, @ID, @StartDate and @EndDate bound above also
                    ' apply to this statement and the two after it.
                    command.CommandText = "UPDATE ModifiersPriceSetsLink Set Archived = 0, ClientChanged = 1 WHERE (PriceSetID = @ID) AND (LastModified BETWEEN @StartDate AND @EndDate)"
                    command.ExecuteNonQuery()

                    command.CommandText = "UPDATE PriceSetSelectedZones Set Archived = 0, ClientChanged = 1 WHERE (PriceSetID = @ID) AND (LastModified BETWEEN @StartDate AND @EndDate)"
                    command.ExecuteNonQuery()

                    command.CommandText = "UPDATE PriceSetDetails Set Archived = 0, ClientChanged = 1 WHERE (PriceSetID = @ID) AND (LastModified BETWEEN @StartDate AND @EndDate)"
                    command.ExecuteNonQuery()

                    transaction.Commit()
                End Using
            End Using
        End Using

    End Sub

#End Region

#Region " LastModified "

    ''' <summary>
    ''' Returns the first non-NULL LastModified for the ID. It returns the default DateTime when no
    ''' row exists or the value is NULL, and RestoreItem treats that default as "no date".
    ''' </summary>
    Private Function LastModified(ByVal itemID As Guid) As DateTime
        Dim result As Date
        Using connection As SQLiteConnection = GetConnection()
            Using command As New SQLiteCommand("SELECT LastModified FROM PriceSets WHERE ID = @ID", connection)
                command.Parameters.AddWithValue("@ID", itemID)
                Using reader = command.ExecuteReader
                    While reader.Read
                        If Not reader.IsDBNull(0) Then
                            result = reader.GetDateTime(0)
                            Exit While
                        End If
                    End While
                End Using
            End Using
        End Using
        Return result
    End Function

#End Region

    ''' <summary>
    ''' Returns the ID of the first non-archived price set with exactly this name. It returns
    ''' Guid.Empty for a Nothing or empty name, or when nothing matches.
    ''' </summary>
    Public Function ExistingRecordID(PriceSetName As String) As Guid
        Dim result As Guid

        If Not String.IsNullOrEmpty(PriceSetName) Then
            Using connection As SQLiteConnection = GetConnection()
                Using command As New SQLiteCommand("SELECT ID FROM PriceSets WHERE ((Archived = 0) OR (Archived IS NULL)) AND (Name = @Name)", connection)
                    command.Parameters.AddWithValue("@Name", PriceSetName)
                    Using reader = command.ExecuteReader
                        If reader.Read Then
                            result = reader.GetGuid("ID")
                        End If
                    End Using
                End Using
            End Using
        End If

        Return result
    End Function

    ''' <summary>
    ''' Returns Nothing only when no row exists for the ID. When a row exists, a NULL AutoNumberID
    ''' gives whatever default GetIntegerOrDefault supplies, not Nothing.
    ''' </summary>
    Public Function AutoNumberID(ByVal itemID As Guid) As Integer?
        Dim result As Integer?
        Using connection As SQLiteConnection = GetConnection()
            Using command As New SQLiteCommand("SELECT AutoNumberID FROM PriceSets WHERE ID = @ID", connection)
                command.Parameters.AddWithValue("@ID", itemID)
                Using reader = command.ExecuteReader
                    While reader.Read
                        result = reader.GetIntegerOrDefault("AutoNumberID")
                        Exit While
                    End While
                End Using
            End Using
        End Using
        Return result
    End Function

    ''' <summary>
    ''' Checks whether any other non-archived price set already uses this custom number, leaving out
    ''' the price set being edited.
    ''' </summary>
    Public Function IsAutoNumberIDUnique(priceSetID As Guid, ByVal autoNumberID As Integer) As Boolean
        Using connection As SQLiteConnection = GetConnection()
            Using command As New SQLiteCommand("SELECT ID FROM PriceSets WHERE AutoNumberID = @AutoNumberID AND ID <> @ID AND ((Archived = 0) OR (Archived IS NULL))", connection)
                command.Parameters.AddWithValue("@AutoNumberID", autoNumberID)
                command.Parameters.AddWithValue("@ID", priceSetID)
                ' ExecuteScalar returns the first column of the first row, or Nothing when no row
                ' matches. For example, number 5 held only by this same priceSetID gives Nothing,
                ' so the method returns True.
                Dim result As Object = command.ExecuteScalar
                Return result Is Nothing 'If the result is nothing then there aren't any others that use the ID.
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Customers.PriceSets is a comma-separated list of custom numbers. The old entry is replaced
    ''' by the new one. For example, "3,7" with old 7 and new 12 becomes "3,12".
    ''' </summary>
    Public Sub UpdateAutoNumberIDForAllCustomers(oldAutoNumberID As Integer, newAutoNumberID As Integer)
        If UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.EditCustomers) Then
            Exit Sub
        End If

        ' Matching is done on whole comma-separated entries, so with old 3 the entry "13" does not
        ' match. An entry with surrounding spaces, such as " 3", does not match either.
        Dim oldText As String = oldAutoNumberID.ToString()
        Dim newText As String = newAutoNumberID.ToString()
        'go through the customers creating a custom string that'll be updated on the customer
        Dim updateCustomers As New Dictionary(Of Guid, String) 'parse all the customers and build the pricesets string for each.
        ' All active customers are read and their new lists built first. The reader's connection
        ' is closed before any update begins in a separate transaction.
        Using connection As SQLiteConnection = GetConnection()
            Using command As New SQLiteCommand("SELECT ID, PriceSets FROM Customers WHERE ((Archived = 0) OR (Archived IS NULL))", connection)
                Using reader = command.ExecuteReader
                    While (reader.Read)
                        Dim priceListsText As String = reader.GetStringOrDefault("PriceSets")
                        If priceListsText.IsNotNullOrEmpty Then
                            Dim priceListsArray As String() = priceListsText.Split(","c)
                            For Each autoNumberText As String In priceListsArray
                                ' The first matching entry triggers the rewrite, which replaces
                                ' every entry equal to the old number. For example, "7,17,7" with
                                ' old 7 and new 12 becomes "12,17,12".
                                If autoNumberText = oldText Then
                                    ' Each customer ID is added at most once, because the loop
                                    ' exits after the first match and the query returns each
                                    ' customer once.
                                    updateCustomers.Add(reader.GetGuid("ID"), String.Join(",", priceListsArray.Select(Function(x) If(x = oldText, newText, x))))
                                    Exit For
                                End If
                            Next
                        End If
                    End While
                End Using
            End Using
        End Using
        Using connection As SQLiteConnection = GetConnection()
            Using transaction As SQLiteTransaction = connection.BeginTransaction
                Using command As New SQLiteCommand("UPDATE Customers SET PriceSets = @PriceSets, ClientChanged = 1 WHERE ID = @ID", connection, transaction)
                    ' The parameters are created once with fixed types, and only their values
                    ' change for each customer in the loop.
                    command.Parameters.Add("@PriceSets", Data.DbType.String, 500)
                    command.Parameters.Add("@ID", Data.DbType.Guid)
                    For Each update As KeyValuePair(Of Guid, String) In updateCustomers
                        command.Parameters("@ID").Value = update.Key
                        command.Parameters("@PriceSets").Value = update.Value
                        command.ExecuteNonQuery()
                    Next
                    ' All customer rewrites are committed together, so a failure part way through
                    ' leaves every customer's list unchanged.
                    transaction.Commit()
                End Using
            End Using
        End Using
    End Sub

End Class
