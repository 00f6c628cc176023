' Loads and saves price modifiers (AccessorialItem) in a local SQLite database, together with
' their links to price sets, their group membership rows and zone-based lookup tables. A read
' builds an AccessorialItem from a Modifiers row, then recurses through GetGroupItems and GetItem
' to fill in group members. That recursion shares one per-instance circular-reference tracker,
' which the top-level caller resets. Zone lookup tables are read through an in-memory list cache
' that only the zone table create, update and archive methods invalidate. Modifier and group
' writes check a user permission first, and every write sets ClientChanged and archives rows
' instead of deleting them.
Imports System.Collections.Concurrent
Imports System.Data.SQLite
Imports Dratelor.BinarySerializer

Partial Public Class Modifiers
  Inherits DataAccess

  ''' <summary>
  ''' One cache entry pairing a zone lookup table with its ID; entries are found by ID with
  ''' List.Find.
  ''' </summary>
  Private Class CachedZoneLookupTable
    Public ID As Guid
    Public Table As AccessorialItem.ZoneBasedLookupTable

    Public Sub New(ByVal TableID As Guid, ByVal TableData As AccessorialItem.ZoneBasedLookupTable)
      ID = TableID
      Table = TableData
    End Sub
  End Class

  ''' <summary>
  ''' This cache has no expiry. CreateZoneBasedLookupTable, UpdateZoneBasedLookupTable and
  ''' ArchiveZoneBasedLookupTable remove the table's entry, so the next read loads it again.
  ''' </summary>
  Private cachedZoneLookupTables As New List(Of CachedZoneLookupTable)
  ''' <summary>
  ''' Guards every read and change of cachedZoneLookupTables; database work happens outside this
  ''' lock.
  ''' </summary>
  Private lockerCachedZoneLookupTables As New Object

  ''' <summary>
  ''' RemoveAll drops every entry with this ID, including duplicates left when two threads missed at
  ''' once, so the next GetZoneLookupTable call reads the row again.
  ''' </summary>
  Private Sub RemoveCachedZoneLookupTable(ByVal tableID As Guid)
    SyncLock lockerCachedZoneLookupTables
      cachedZoneLookupTables.RemoveAll(Function(tbl) tbl.ID = tableID)
    End SyncLock
  End Sub


  ''' <summary>
  ''' A new dictionary is built on each get, so a caller changing the returned one does not affect
  ''' later reads; only Name has a limit here, 50.
  ''' </summary>
  Public Overrides ReadOnly Property ColumnMaxLengths() As System.Collections.Generic.Dictionary(Of System.String, System.Int32)
    Get
      Return New Dictionary(Of String, Integer) From {
        {"Name", 50}
      }
    End Get
  End Property
#Region "Item CRUD"

  ''' <summary>
  ''' Opens its own connection and passes True, so the circular-reference tracker starts empty;
  ''' nested loads use the connection overload with False instead.
  ''' </summary>
  Public Function GetItem(ByVal itemID As Guid) As AccessorialItem
    Using connection = GetConnection()
      Return GetItem(connection, itemID, True)
    End Using
  End Function

  Public Function GetItem(ByVal itemID As Guid, ByVal propertiesToIgnore As String()) As AccessorialItem
    Using connection = GetConnection()
      Return GetItem(connection, itemID, True, propertiesToIgnore)
    End Using
  End Function

  ''' <summary>
  ''' Returns a new, blank AccessorialItem rather than Nothing when no row has this ID.
  ''' resetCircularReferenceTracker is only passed on to GetGroupItems, so it matters only for group
  ''' modifiers.
  ''' </summary>
  Public Function GetItem(ByRef connection As SQLiteConnection, ByVal itemID As Guid, ByVal resetCircularReferenceTracker As Boolean, ByVal ParamArray propertiesToIgnore As String()) As AccessorialItem
    Dim item As New AccessorialItem

    Using command As New SQLiteCommand("SELECT * FROM Modifiers WHERE ID = @ID", connection)
      command.Parameters.AddWithValue("@ID", itemID)
      ' This reader stays open while GetGroupItems runs further commands on the same connection
      ' for the group's members.
      Using r = command.ExecuteReader
        While r.Read
          With item
            .ID = r.GetGuid("ID")
            .ApplicableRangeLower = r.GetDoubleOrDefault("Threshold", 0)
            ' A NULL RangeUpper means no upper bound; CreateItem and UpdateItem write
            ' Double.MaxValue back as NULL, so the value survives a round trip.
            .ApplicableRangeUpper = r.GetDoubleOrDefault("RangeUpper", Double.MaxValue)
            .RangeType = r.GetEnumOrDefault(Of AccessorialItem.RangeBehavior)("RangeType", AccessorialItem.RangeBehavior.Discrete)
            .Archived = r.GetBooleanOrDefault("Archived")
            ' BasePrice is not read from this table and always starts at 0 here.
            .BasePrice = 0
            ' Falls back to ApplicableRangeLower, which is why that field is read first; e.g.
            ' Threshold 5 with a NULL CalculatedThreshold gives 5.
            .CalculatedThreshold = r.GetDoubleOrDefault("CalculatedThreshold", .ApplicableRangeLower)
            .Calculation = r.GetEnumOrDefault(Of AccessorialItem.CalculationTypes)("Type")
            .Category = r.GetEnumOrDefault(Of PriceSetTypes.PriceSetType)("Category")
            ' A NULL CommissionableAmount becomes 100, while the two compensation fields use the
            ' helper's own default.
            .Commissionable = r.GetDoubleOrDefault("CommissionableAmount", 100)
            .FlatCompensation = r.GetDoubleOrDefault("FlatCompensation")
            .PercentCompensation = r.GetDoubleOrDefault("PercentCompensation")
            .IncrementalStep = r.GetDoubleOrDefault("IncrementalStep", 1)
            .Input = r.GetEnumOrDefault(Of AccessorialItem.InputField)("WatchValue", AccessorialItem.InputField.None)
            .IsGroup = r.GetBooleanOrDefault("IsGroup")
            ' Converted to local time on read; none of the writes in this class set LastModified.
            .LastModified = r.GetDateTimeOrDefault("LastModified").ToLocalTime
            .LastModifiedBy = r.GetGuidOrDefault("LastModifiedBy")
            .Multiplier = r.GetEnumOrDefault(Of AccessorialItem.InputField)("Multiplier", AccessorialItem.InputField.None)
            .Name = r.GetStringOrDefault("Name")
            ' Falls back to Name, so Name must already be assigned.
            .InternalName = r.GetStringOrDefault("InternalName", .Name)
            .Description = r.GetStringOrDefault("Description")
            .Notes = r.GetStringOrDefault("Notes")
            .SyncVersion = r.GetLongOrDefault("SyncVersion")
            .Type = r.GetEnumOrDefault(Of AccessorialItem.AccessorialTypes)("ControlType")
            .Visibility = r.GetEnumOrDefault(Of AccessorialItem.AccessorialVisibility)("Visibility", AccessorialItem.AccessorialVisibility.Model)
            .Value = r.GetDoubleOrDefault("Value", 0)
            .VehicleTypeLinkValues = r.GetStringOrDefault("VehicleTypeLinkValues")
            .PackageTypeLinkValues = r.GetStringOrDefault("PackageTypeLinkValues")

            'Check for ValueTiers presence, before trying to parse it. 
            Try
              ' A missing or malformed ValueTiers string leaves an empty tier array instead of
              ' failing the whole load.
              .Tiers = AccessorialItem.Tier.ParseArray(r.GetStringOrDefault("ValueTiers"))
            Catch
              .Tiers = {}
            End Try

            ' GetGroupItems calls back into GetItem for each member with reset False, so the
            ' tracker built up by the first call carries through the whole tree.
            If (.IsGroup) Then
              .GroupItems = GetGroupItems(connection, .ID, resetCircularReferenceTracker)
            End If

            ' Passing "AccessorialItem.ZoneLookupTable" in propertiesToIgnore skips all three zone
            ' fields, which then keep the AccessorialItem defaults.
            If Not propertiesToIgnore.Contains("AccessorialItem.ZoneLookupTable") Then
              .ZoneLookupTableID = r.GetGuidOrDefault("ZoneLookupTableID")
              ' An empty ID means no table; otherwise the table comes from the cache or from one
              ' query on a separate connection.
              .ZoneLookupTable = If(.ZoneLookupTableID <> Nothing, GetZoneLookupTable(.ZoneLookupTableID), Nothing)
              .ZoneLookupTableDefaultValue = r.GetValueOrDefault(Of Decimal?)("ZoneLookupTableDefaultValue")
            End If
          End With
        End While
      End Using
    End Using
    Return item
  End Function

  ''' <summary>
  ''' linkID is a ModifiersPriceSetsLink row ID, not a modifier ID. The modifier is loaded in full,
  ''' then the link's own settings overwrite it. A missing link row, or one with no ModifierID,
  ''' yields a blank item.
  ''' </summary>
  Public Function GetModifierLinkItem(ByVal linkID As Guid) As AccessorialItem
    Dim item As New AccessorialItem
    Using connection = GetConnection()
      Using command As New SQLiteCommand("SELECT * FROM ModifiersPriceSetsLink WHERE ID = @ID", connection)
        command.Parameters.AddWithValue("@ID", linkID)
        Using reader = command.ExecuteReader
          While reader.Read
            Dim ID = reader.GetGuidOrDefault("ModifierID")
            If ID <> Nothing Then
              ' Loaded on a second connection while this reader is still open.
              item = GetItem(ID)
              With item
                ' From here on Archived reflects the link row, replacing the modifier's own flag.
                .Archived = reader.GetBooleanOrDefault("Archived")
                .BasePriceForFlatPercentage = reader.GetStringOrDefault("BasePriceForFlatPercentage")
                .CalculationIndex = reader.GetIntegerOrDefault("CalculationIndex")
                .Required = reader.GetBooleanOrDefault("IsRequired")
                .Selected = reader.GetBooleanOrDefault("SelectedByDefault")
              End With
              Return item
            End If
          End While
        End Using
      End Using
    End Using
    Return item
  End Function


  ''' <summary>
  ''' Checks the cache first, then the database. If no active row matches, the empty table created
  ''' here is returned and cached like any other result.
  ''' </summary>
  Public Function GetZoneLookupTable(ByVal itemID As Guid) As AccessorialItem.ZoneBasedLookupTable
    Dim table As New AccessorialItem.ZoneBasedLookupTable

    Dim cachedTable As CachedZoneLookupTable
    ' The lock is held only for the lookup, not for the query below.
    SyncLock lockerCachedZoneLookupTables
      cachedTable = cachedZoneLookupTables.Find(Function(tbl) tbl.ID = itemID)
    End SyncLock

    If cachedTable IsNot Nothing Then
      Return cachedTable.Table
    End If

    Using connection = GetConnection()
      ' Archived tables are filtered out, so after ArchiveZoneBasedLookupTable this ID reads as
      ' the empty table.
      Using command As New SQLiteCommand("SELECT TableData FROM ZoneLookupTables WHERE (ID = @ID) AND ((Archived = 0) OR (Archived IS NULL))", connection)
        command.Parameters.AddWithValue("@ID", itemID)
        Using reader = command.ExecuteReader()
          If reader.Read Then
            ' TableData holds a ZoneBasedLookupTable serialized by CreateZoneBasedLookupTable or
            ' UpdateZoneBasedLookupTable.
            table = reader.GetDeserializedBlobOrDefault(Of AccessorialItem.ZoneBasedLookupTable)("TableData")
          End If
        End Using
        ' A miss is cached too, so an ID with no active row returns the empty table without
        ' querying again until that table is created. The lock covers only the list, so two threads can both miss
        ' and both add; Find then returns the first entry.
        SyncLock lockerCachedZoneLookupTables
          cachedZoneLookupTables.Add(New CachedZoneLookupTable(itemID, table))
        End SyncLock
      End Using
    End Using

    Return table
  End Function

  ''' <summary>
  ''' Maps each active table ID to its name, with rows read in case-insensitive name order.
  ''' Dictionary.Add throws if the same ID comes back twice.
  ''' </summary>
  Public Function GetZoneLookupTableList() As Dictionary(Of Guid, String)
    Dim list As New Dictionary(Of Guid, String)
    Using connection = GetConnection()
      Using command As New SQLiteCommand("SELECT ID, Name FROM ZoneLookupTables WHERE (Archived = 0 OR Archived IS NULL) ORDER BY Name COLLATE NOCASE", connection)
        Using reader = command.ExecuteReader
          While reader.Read
            list.Add(reader.GetGuid("ID"), reader.GetStringOrDefault("Name"))
          End While
        End Using
      End Using
    End Using
    Return list
  End Function
  ''' <summary>
  ''' Holds one link row's fields so the reader can be closed before any modifier is loaded on the
  ''' same connection.
  ''' </summary>
  Private Class LinkedModifier
    Public ID As Guid
    Public LinkID As Guid
    Public IsRequired As Boolean
    Public SelectedByDefault As Boolean
    Public BasePriceForFlatPercentage As String
    Public CalculationIndex As Integer
    Public Archived As Boolean
  End Class

  Public Function GetItemsAvailableInPriceSet(ByVal priceSetID As Guid) As List(Of AccessorialItem)
    Using connection = GetConnection()
      Return GetItemsAvailableInPriceSet(connection, priceSetID)
    End Using
  End Function

  Public Function GetItemsAvailableInPriceSet(ByVal priceSetID As Guid, ByVal propertiesToIgnore As String()) As List(Of AccessorialItem)
    Using connection = GetConnection()
      Return GetItemsAvailableInPriceSet(connection, priceSetID, propertiesToIgnore)
    End Using
  End Function

  ''' <summary>
  ''' Returns each active modifier that has an active link to the price set, once per modifier, with
  ''' that link's settings copied onto it and the list sorted by Name.
  ''' </summary>
  Public Function GetItemsAvailableInPriceSet(ByRef connection As SQLiteConnection, ByVal priceSetID As Guid, ByVal ParamArray propertiesToIgnore As String()) As List(Of AccessorialItem)
    Dim linkedModifiers = New List(Of LinkedModifier)
    Dim applicableItems = New List(Of AccessorialItem)

    Using command As New SQLiteCommand("", connection)
      ' For each modifier name the newest link comes first. The Exists check below keeps only the
      ' first row per ModifierID, so when several active links join one modifier to this price
      ' set, the most recently modified link wins.
      command.CommandText = "SELECT ModifiersPriceSetsLink.ModifierID, ModifiersPriceSetsLink.ID, ModifiersPriceSetsLink.IsRequired, ModifiersPriceSetsLink.SelectedByDefault, ModifiersPriceSetsLink.BasePriceForFlatPercentage, ModifiersPriceSetsLink.CalculationIndex, ModifiersPriceSetsLink.Archived FROM Modifiers INNER JOIN ModifiersPriceSetsLink ON ModifiersPriceSetsLink.ModifierID = Modifiers.ID WHERE (ModifiersPriceSetsLink.PriceSetID = @ID) AND (((ModifiersPriceSetsLink.Archived = 0) OR (ModifiersPriceSetsLink.Archived IS NULL)) AND ((Modifiers.Archived = 0) OR (Modifiers.Archived IS NULL))) ORDER BY Modifiers.Name COLLATE NOCASE, ModifiersPriceSetsLink.LastModified DESC"
      command.Parameters.AddWithValue("@ID", priceSetID)
      Using r = command.ExecuteReader
        While r.Read
          Dim modifierID = r.GetGuidOrDefault("ModifierID")
          If modifierID <> Nothing AndAlso Not linkedModifiers.Exists(Function(x) x.ID = modifierID) Then
            Dim item As New LinkedModifier
            With item
              .ID = modifierID
              .LinkID = r.GetGuidOrDefault("ID")
              .Archived = r.GetBooleanOrDefault("Archived")
              .BasePriceForFlatPercentage = r.GetStringOrDefault("BasePriceForFlatPercentage")
              .CalculationIndex = r.GetIntegerOrDefault("CalculationIndex")
              .IsRequired = r.GetBooleanOrDefault("IsRequired")
              .SelectedByDefault = r.GetBooleanOrDefault("SelectedByDefault")
            End With
            linkedModifiers.Add(item)
          End If
        End While
        ' Closed before the loop, so the reader no longer holds the connection when GetItem runs
        ' its own commands on it.
        r.Close()
      End Using
    End Using

    ' The tracker is cleared before each linked modifier, as in GetModifiers, so each one
    ' starts its own circular-reference count.
    Dim bag = New ConcurrentBag(Of AccessorialItem)
    For Each linked In linkedModifiers
      SyncLock circularReferenceLock
        circularReferenceTracker.Clear()
      End SyncLock
      ' Passes False because the tracker was just cleared. circularReferenceTrackerDoNotification
      ' is not reset here, so a cycle warning already shown is not repeated for later modifiers.
      Dim modifierItem = GetItem(connection, linked.ID, False)
      ' Skips a modifier already in the bag, matched by ID.
      If bag.Any(Function(ai) (ai IsNot Nothing) AndAlso (ai.ID = modifierItem.ID)) Then Continue For
      ' A modifier whose link row had no ID is left out of the result.
      If linked.LinkID <> Nothing Then
        modifierItem.LinkID = linked.LinkID
        modifierItem.Required = linked.IsRequired
        modifierItem.Selected = linked.SelectedByDefault
        modifierItem.BasePriceForFlatPercentage = linked.BasePriceForFlatPercentage
        modifierItem.CalculationIndex = linked.CalculationIndex
        ' Overwrites the modifier row's own Archived value with the link's.
        modifierItem.Archived = linked.Archived
        bag.Add(modifierItem)
      End If
    Next

    ' ConcurrentBag keeps no insertion order, so the Sort below sets the final order.
    ' String.CompareTo uses the current culture, which can order names differently from the SQL
    ' NOCASE order.
    applicableItems.AddRange(bag)
    applicableItems.Sort(Function(x, y) x.Name.CompareTo(y.Name))

    Return applicableItems
  End Function

  ''' <summary>
  ''' A category of None applies no category filter, and an empty types array allows every control
  ''' type. Each matching ID is loaded with a full GetItem on its own connection, group members
  ''' included.
  ''' </summary>
  Public Function GetModifiers(ByVal category As PriceSetTypes.PriceSetType, ByVal ParamArray types() As AccessorialItem.AccessorialTypes) As AccessorialItem()
    Dim items As New List(Of AccessorialItem)
    Using connection = GetConnection()
      Using command As New SQLiteCommand("", connection)
        Dim sqlText As String = ""
        If category <> PriceSetTypes.PriceSetType.None Then
          ' Each optional clause ends in "AND " because the archived clause is always appended
          ' after it.
          sqlText = "(Category = @Category) AND "
          command.Parameters.AddWithValue("@Category", category)
        End If

        'Get only modifiers with specific types:
        If types.Length > 0 Then
          ' Enum values become integers before joining, so only digits and commas reach the SQL
          ' text; e.g. types with values 2 and 5 give "ControlType IN (2,5) AND ".
          Dim typeIDs = (From typ In types Select Convert.ToInt64(typ)).ToArray
          Dim typeIDsString As String = String.Join(",", typeIDs)
          sqlText &= $"ControlType IN ({typeIDsString}) AND " 'Note - this is not a parameterized string, but use two separate variables to force Option Strict check.
        End If

        ' With a category and one type of value 2 this reads "WHERE (Category = @Category) AND
        ' ControlType IN (2) AND (Archived = 0 OR Archived IS NULL)".
        command.CommandText = $"SELECT ID FROM Modifiers WHERE {sqlText}(Archived = 0 OR Archived IS NULL) ORDER BY Name COLLATE NOCASE ASC"

        Using reader = command.ExecuteReader
          Dim id As Guid
          While reader.Read
            id = reader.GetGuidOrDefault("ID")
            If id <> Nothing Then
              ' GetItem(id) resets the circular-reference tracker, so each top-level modifier
              ' starts its own count.
              items.Add(GetItem(id))
            End If
          End While
          reader.Close()
        End Using
      End Using
    End Using
    Return items.ToArray
  End Function

  ''' <summary>
  ''' Does nothing when the permission is denied or item is Nothing. Inserts the item and its direct
  ''' GroupItems as Modifiers rows without walking nested groups and writes no ModifierGroups links
  ''' (UpdateGroupItems does that). Rows go in one by one with no transaction, so an exception
  ''' partway leaves the earlier rows inserted.
  ''' </summary>
  Public Sub CreateItem(ByVal item As AccessorialItem)
    If UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.Prices_CreateModifiers) Then Exit Sub

    If item IsNot Nothing Then
      Dim items As New List(Of AccessorialItem) From {item}
      items.AddRange(item.GroupItems)

      Using connection = GetConnection()
        For Each i In items
          Using command As New SQLiteCommand("INSERT INTO Modifiers (ID, Name, InternalName, Description, Notes, Type, Threshold, RangeUpper, RangeType, CalculatedThreshold, Value, ValueTiers, VehicleTypeLinkValues, PackageTypeLinkValues, ControlType, Visibility, WatchValue, Multiplier, Category, IsGroup, IncrementalStep, CommissionableAmount, FlatCompensation, PercentCompensation, ZoneLookupTableID, ZoneLookupTableDefaultValue, ClientChanged, Archived) VALUES (@ID, @Name, @InternalName, @Description, @Notes, @Type, @Threshold, @RangeUpper, @RangeType, @CalculatedThreshold, @Value, @ValueTiers, @VehicleTypeLinkValues, @PackageTypeLinkValues, @ControlType, @Visibility, @WatchValue, @Multiplier, @Category, @IsGroup, @IncrementalStep, @CommissionableAmount, @FlatCompensation, @PercentCompensation, @ZoneLookupTableID, @ZoneLookupTableDefaultValue, @ClientChanged, @Archived)", connection)
            command.Parameters.AddWithValue("@ID", i.ID)
            command.Parameters.AddWithValue("@Name", i.Name)
            command.Parameters.AddWithValue("@InternalName", i.InternalName)
            command.Parameters.AddWithValue("@Description", i.Description)
            command.Parameters.AddWithValue("@Notes", i.Notes)
            ' Calculation is stored in column Type, while Type is stored in ControlType; GetItem
            ' reads them back with the same crossing.
            command.Parameters.AddWithValue("@Type", i.Calculation)
            command.Parameters.AddWithValue("@Threshold", i.ApplicableRangeLower)
            ' Double.MaxValue means no upper bound and is stored as NULL; GetItem turns NULL back
            ' into Double.MaxValue.
            If i.ApplicableRangeUpper = Double.MaxValue Then
              command.Parameters.AddWithValue("@RangeUpper", DBNull.Value)
            Else
              command.Parameters.AddWithValue("@RangeUpper", i.ApplicableRangeUpper)
            End If
            command.Parameters.AddWithValue("@CalculatedThreshold", i.CalculatedThreshold)
            command.Parameters.AddWithValue("@RangeType", i.RangeType)
            command.Parameters.AddWithValue("@Value", i.Value)
            command.Parameters.AddWithValue("@ValueTiers", i.ToTiersString)
            command.Parameters.AddWithValue("@VehicleTypeLinkValues", i.VehicleTypeLinkValues)
            command.Parameters.AddWithValue("@PackageTypeLinkValues", i.PackageTypeLinkValues)
            command.Parameters.AddWithValue("@ControlType", i.Type)
            command.Parameters.AddWithValue("@Visibility", i.Visibility)
            ' Input is stored in the WatchValue column.
            command.Parameters.AddWithValue("@WatchValue", i.Input)
            ' Multiplier and Category are passed as Integer; the other enum properties are passed
            ' as enum values.
            command.Parameters.AddWithValue("@Multiplier", CInt(i.Multiplier))
            command.Parameters.AddWithValue("@Category", CInt(i.Category))
            command.Parameters.AddWithValue("@IsGroup", i.IsGroup)
            command.Parameters.AddWithValue("@IncrementalStep", i.IncrementalStep)
            command.Parameters.AddWithValue("@CommissionableAmount", i.Commissionable)
            command.Parameters.AddWithValue("@FlatCompensation", i.FlatCompensation)
            command.Parameters.AddWithValue("@PercentCompensation", i.PercentCompensation)
            command.Parameters.AddWithValue("@ZoneLookupTableID", i.ZoneLookupTableID)
            If i.ZoneLookupTableDefaultValue Is Nothing Then
              command.Parameters.AddWithValue("@ZoneLookupTableDefaultValue", DBNull.Value)
            Else
              command.Parameters.AddWithValue("@ZoneLookupTableDefaultValue", i.ZoneLookupTableDefaultValue)
            End If
            command.Parameters.AddWithValue("@ClientChanged", True)
            ' New rows always start unarchived, whatever item.Archived holds.
            command.Parameters.AddWithValue("@Archived", False)
            command.ExecuteNonQuery()
          End Using
        Next
      End Using
    End If
  End Sub

  ''' <summary>
  ''' Uses forceUpdate True, so this overload never compares SyncVersion.
  ''' </summary>
  Public Function UpdateItem(ByVal item As AccessorialItem) As UpdateResult
    Return UpdateItem(item, True)
  End Function

  ''' <summary>
  ''' Updates a modifier item. Optionally forces it to update without checking its SyncVersion.
  ''' </summary>
  ''' <param name="item"></param>
  ''' <param name="forceUpdate">Default: True (always update)</param>
  ''' <returns></returns>
  Public Function UpdateItem(ByVal item As AccessorialItem, ByVal forceUpdate As Boolean) As UpdateResult
    Dim updateResult As New UpdateResult
    ' On denial it returns the new UpdateResult just created, without writing anything.
    If UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.Prices_EditModifiers) Then Return updateResult

    'This call is VERY expensive (taxes the server too much with up to a dozen requests); it should be avoided whenever possible.
    'Instead, avoid calling UpdateItem unless specifically requested by the user (e.g.: clicking save button). Other background calls should use the forceUpdate = True instead. 
    If forceUpdate = False Then
      ' Compares item.SyncVersion with the stored row; on a mismatch nothing is written and the
      ' result is returned for the caller to handle.
      updateResult = UpdateResult.CompareSyncVersion("Modifiers", item.ID, item.SyncVersion)
      If updateResult.Status = UpdateResult.UpdateStatus.SyncVersionsDoNotMatch And forceUpdate = False Then
        Return updateResult
      End If
    End If

    Using connection = GetConnection()
      ' Writes every listed column from the item, including Archived; SyncVersion, LastModified
      ' and the ModifierGroups links are not touched.
      Using command As New SQLiteCommand("UPDATE Modifiers SET Name = @Name, InternalName = @InternalName, Description = @Description, Notes = @Notes, Type = @Type, Threshold = @Threshold, RangeUpper = @RangeUpper, RangeType = @RangeType, CalculatedThreshold = @CalculatedThreshold, Value = @Value, ValueTiers = @ValueTiers, VehicleTypeLinkValues = @VehicleTypeLinkValues, PackageTypeLinkValues = @PackageTypeLinkValues, ControlType = @ControlType, Visibility = @Visibility, WatchValue = @WatchValue, Multiplier = @Multiplier, Category = @Category, IsGroup = @IsGroup, IncrementalStep = @IncrementalStep, CommissionableAmount = @CommissionableAmount, FlatCompensation = @FlatCompensation, PercentCompensation = @PercentCompensation, ZoneLookupTableID = @ZoneLookupTableID, ZoneLookupTableDefaultValue = @ZoneLookupTableDefaultValue, ClientChanged = @ClientChanged, Archived = @Archived WHERE ID = @ID", connection)
        command.Parameters.AddWithValue("@ID", item.ID)
        command.Parameters.AddWithValue("@Name", item.Name)
        command.Parameters.AddWithValue("@InternalName", item.InternalName)
        command.Parameters.AddWithValue("@Description", item.Description)
        command.Parameters.AddWithValue("@Notes", item.Notes)
        command.Parameters.AddWithValue("@Type", item.Calculation)
        command.Parameters.AddWithValue("@Threshold", item.ApplicableRangeLower)
        If item.ApplicableRangeUpper = Double.MaxValue Then
          command.Parameters.AddWithValue("@RangeUpper", DBNull.Value)
        Else
          command.Parameters.AddWithValue("@RangeUpper", item.ApplicableRangeUpper)
        End If
        command.Parameters.AddWithValue("@CalculatedThreshold", item.CalculatedThreshold)
        command.Parameters.AddWithValue("@RangeType", item.RangeType)
        command.Parameters.AddWithValue("@Value", item.Value)
        command.Parameters.AddWithValue("@ValueTiers", item.ToTiersString)
        command.Parameters.AddWithValue("@VehicleTypeLinkValues", item.VehicleTypeLinkValues)
        command.Parameters.AddWithValue("@PackageTypeLinkValues", item.PackageTypeLinkValues)
        command.Parameters.AddWithValue("@ControlType", item.Type)
        command.Parameters.AddWithValue("@Visibility", item.Visibility)
        command.Parameters.AddWithValue("@WatchValue", item.Input)
        command.Parameters.AddWithValue("@Multiplier", CInt(item.Multiplier))
        command.Parameters.AddWithValue("@Category", CInt(item.Category))
        command.Parameters.AddWithValue("@IsGroup", item.IsGroup)
        command.Parameters.AddWithValue("@IncrementalStep", item.IncrementalStep)
        command.Parameters.AddWithValue("@CommissionableAmount", item.Commissionable)
        command.Parameters.AddWithValue("@FlatCompensation", item.FlatCompensation)
        command.Parameters.AddWithValue("@PercentCompensation", item.PercentCompensation)
        command.Parameters.AddWithValue("@ZoneLookupTableID", item.ZoneLookupTableID)
        If item.ZoneLookupTableDefaultValue Is Nothing Then
          command.Parameters.AddWithValue("@ZoneLookupTableDefaultValue", DBNull.Value)
        Else
          command.Parameters.AddWithValue("@ZoneLookupTableDefaultValue", item.ZoneLookupTableDefaultValue)
        End If
        command.Parameters.AddWithValue("@ClientChanged", True)
        ' Unlike CreateItem, Archived comes from the item, so saving an archived item keeps it
        ' archived.
        command.Parameters.AddWithValue("@Archived", item.Archived)
        command.ExecuteNonQuery()
      End Using
    End Using
    ' When forced, this is the UpdateResult created at the top, with whatever status its
    ' constructor set.
    Return updateResult
  End Function

  ''' <summary>
  ''' Soft-deletes the modifier and archives the ModifierGroups rows where it is the parent. Rows
  ''' listing it as a member of another group stay active; GetGroupItems then drops it because the
  ''' loaded item is archived.
  ''' </summary>
  Public Sub ArchiveItem(ByVal itemID As Guid)
    If UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.Prices_DeleteModifiers) Then Exit Sub
    Using connection = GetConnection()
      Using command As New SQLiteCommand("UPDATE Modifiers Set Archived = 1, ClientChanged = 1 WHERE ID = @ID", connection)
        command.Parameters.AddWithValue("@ID", itemID)
        command.ExecuteNonQuery()
        ' Reuses the command and its @ID parameter, which now matches ModifierID instead of ID.
        command.CommandText = "UPDATE ModifierGroups Set Archived = 1, ClientChanged = 1 WHERE ModifierID = @ID"
        command.ExecuteNonQuery()
      End Using
    End Using
  End Sub

  ''' <summary>
  ''' itemID is a ModifierGroups row ID, one parent-member link, not a modifier ID.
  ''' </summary>
  Public Sub ArchiveGroupItem(ByVal itemID As Guid)
    Using connection = GetConnection()
      ArchiveGroupItem(connection, itemID)
    End Using
  End Sub

  ''' <summary>
  ''' Writes on the caller's connection, so a reader still open on it does not lock the file.
  ''' </summary>
  Public Sub ArchiveGroupItem(ByRef connection As SQLiteConnection, ByVal itemID As Guid)
    ' The check also applies when GetGroupItems calls this for a self-link; if denied, the link
    ' stays and is simply skipped on each load.
    If UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.Prices_DeleteModifiers) Then Exit Sub

    Using command As New SQLiteCommand("UPDATE ModifierGroups Set Archived = 1, ClientChanged = 1 WHERE ID = @ID", connection)
      command.Parameters.AddWithValue("@ID", itemID)
      command.ExecuteNonQuery()
    End Using
  End Sub

#End Region
#Region "Modifier Groups"
  ''' <summary>
  ''' One lock and tracker serve every GetGroupItems call on this instance, so concurrent loads
  ''' share and clear the same list.
  ''' </summary>
  Private circularReferenceLock As New Object
  ''' <summary>
  ''' Holds every member ID visited since the last reset. Entries are never removed when a branch
  ''' returns, so it counts visits across the whole load, not just the current path.
  ''' </summary>
  Private circularReferenceTracker As New List(Of Guid)
  ''' <summary>
  ''' Set to False once the cycle message has been shown, so it appears at most once per reset.
  ''' </summary>
  Private circularReferenceTrackerDoNotification As Boolean = True
  ''' <summary>
  ''' When True a detected cycle throws out of the whole load; when False the offending member is
  ''' skipped and loading goes on.
  ''' </summary>
  Public CircularReferenceTrackerThrowException As Boolean = True

  Public Function GetGroupItems(ByVal itemID As Guid) As List(Of AccessorialItem)
    Using connection = GetConnection()
      Return GetGroupItems(connection, itemID, True)
    End Using
  End Function

  ''' <summary>
  ''' Returns only active, unarchived members in the order the query returns rows;
  ''' resetCircularReferenceTracker True also re-enables the cycle message.
  ''' </summary>
  Public Function GetGroupItems(ByRef connection As SQLiteConnection, ByVal itemID As Guid, ByVal resetCircularReferenceTracker As Boolean) As List(Of AccessorialItem)
    Dim items As New List(Of AccessorialItem)

    If resetCircularReferenceTracker Then
      SyncLock circularReferenceLock
        circularReferenceTracker.Clear()
      End SyncLock
      circularReferenceTrackerDoNotification = True
    End If

    Using command As New SQLiteCommand("SELECT * FROM ModifierGroups WHERE ModifierID = @ID", connection)
      command.Parameters.AddWithValue("@ID", itemID)
      Using r = command.ExecuteReader
        While r.Read

          'Skip archived items
          If r.GetBooleanOrDefault("Archived") Then Continue While

          Dim subItemID = r.GetGuidOrDefault("GroupItemID")

          If subItemID = Nothing Then
            'Possible archived parent with no subitems remaining. Ignore it; skip to the next row.
            Continue While
          ElseIf subItemID = itemID Then
            'Circular reference to itself. Archive the link in the database, then skip to the next row. 
            ArchiveGroupItem(connection, r.GetGuidOrDefault("ID"))
            Continue While
          End If

          'Detect circular references:
          SyncLock circularReferenceLock
            ' For A containing B and B containing A, loading A adds B, A, B, A and so on. The
            ' check trips on the visit made when 21 copies of B are already in the list.
            If circularReferenceTracker.Contains(subItemID) Then
              'Check how many times the circular reference is in the current tracker stack (20 times is the max we tolerate):
              Dim count As Integer = 0
              For Each cRefID In circularReferenceTracker
                If cRefID = subItemID Then count += 1
              Next

              If count > 20 Then
                'Circular reference detected! Notify the user and stop trying to go any deeper into current subgroup.
                Dim name As String = GetItemName(connection, itemID)
                If circularReferenceTrackerDoNotification = True Then
                  MsgBox("A circular reference was detected in the following price modifier:" & vbCrLf & vbCrLf &
                         name & vbCrLf & vbCrLf &
                         "This can occur when price modifier groups are placed within each other. To ensure accurate pricing, remove the circular reference from the price modifier group.",
                         MsgBoxStyle.Critical, "DalraBex")
                  circularReferenceTrackerDoNotification = False
                End If

                If CircularReferenceTrackerThrowException = True Then
                  ' Thrown while the lock is held; SyncLock releases it as the exception leaves,
                  ' and the exception passes up through every nested GetItem and GetGroupItems to
                  ' the first caller.
                  Throw New Exception("A circular reference was detected in price modifier group: " & name)
                Else
                  Continue While
                End If
              End If
            End If
            ' Added before recursing, so deeper levels see this member in the count.
            circularReferenceTracker.Add(subItemID)
          End SyncLock

          ' False keeps the tracker running through the member's own groups.
          Dim subItem = GetItem(connection, subItemID, False)
          If subItem IsNot Nothing Then
            ' GetItem returns a blank item rather than Nothing for a missing ID, so such a member
            ' gets through; archived members are dropped here.
            If Not subItem.Archived Then items.Add(subItem)
          End If
        End While
      End Using
    End Using
    Return items
  End Function

  ''' <summary>
  ''' Returns String.Empty when no row matches; if several match, the last one read wins.
  ''' </summary>
  Public Function GetItemName(ByRef connection As SQLiteConnection, ByVal itemID As Guid) As String
    Dim name As String = String.Empty
    Using command As New SQLiteCommand("SELECT Name FROM Modifiers WHERE (ID = @ID)", connection)
      command.Parameters.AddWithValue("@ID", itemID)
      Using reader = command.ExecuteReader
        While reader.Read
          name = reader.GetStringOrDefault("Name")
        End While
        reader.Close()
      End Using
    End Using
    Return name
  End Function

  ''' <summary>
  ''' Makes groupItems exactly the active member set of parentID: every existing link is archived,
  ''' then one row per item is revived or inserted. All of it runs in one transaction, so if a step
  ''' throws the transaction is disposed without Commit and nothing is kept. List order is not
  ''' stored, and a repeated item revives the same row.
  ''' </summary>
  Public Sub UpdateGroupItems(ByVal parentID As Guid, ByVal groupItems As List(Of AccessorialItem))
    If UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.Prices_EditModifiers) Then Exit Sub

    Using connection = GetConnection()
      Using transaction = connection.BeginTransaction
        Using command As New SQLiteCommand("UPDATE ModifierGroups SET Archived = 1, ClientChanged = 1 WHERE (ModifierID = @ModifierID)", connection, transaction)
          command.Parameters.AddWithValue("@ModifierID", parentID)
          command.ExecuteNonQuery()
          command.Parameters.Clear()
          For Each item In groupItems
            command.CommandText = "SELECT ID FROM ModifierGroups WHERE (ModifierID = @ModifierID) AND (GroupItemID = @GroupItemID)"
            command.Parameters.AddWithValue("@GroupItemID", item.ID)
            command.Parameters.AddWithValue("@ModifierID", parentID)
            ' ExecuteScalar returns Nothing when no link row exists for this parent and member.
            Dim idExists = command.ExecuteScalar
            If idExists IsNot Nothing Then
              command.CommandText = "UPDATE ModifierGroups SET Archived = 0, ClientChanged = 1 WHERE (ModifierID = @ModifierID) AND (GroupItemID = @GroupItemID)"
            Else
              command.CommandText = "INSERT INTO ModifierGroups (ID, ModifierID, GroupItemID, Archived, ClientChanged) VALUES (@ID, @ModifierID, @GroupItemID, 0, 1)"
              ' New link rows get a fresh GUID.
              command.Parameters.AddWithValue("@ID", Guid.NewGuid)
            End If
            command.ExecuteNonQuery()
            ' Cleared on each pass because the INSERT branch adds @ID, and the next item would
            ' otherwise add @ModifierID and @GroupItemID a second time.
            command.Parameters.Clear()
          Next
          transaction.Commit()
        End Using
      End Using
    End Using
  End Sub

  ''' <summary>
  ''' Zone table writes have no permission check. A Nothing table is stored as NULL TableData,
  ''' anything else as the serialized bytes.
  ''' </summary>
  Public Sub CreateZoneBasedLookupTable(ByVal id As Guid, ByVal name As String, ByVal item As AccessorialItem.ZoneBasedLookupTable)
    Using connection = GetConnection()
      Using command As New SQLiteCommand("INSERT INTO ZoneLookupTables (ID, Name, TableData, ClientChanged, Archived) VALUES (@ID, @Name, @TableData, 1, 0)", connection)
        command.Parameters.AddWithValue("@ID", id)
        command.Parameters.AddWithValue("@Name", name)
        If item Is Nothing Then
          command.Parameters.AddWithValue("@TableData", DBNull.Value)
        Else
          Dim data As New SQLiteParameter("@TableData", DbType.Binary)
          data.Value = Serialization.Serialize(item)
          command.Parameters.Add(data)
        End If
        command.ExecuteNonQuery()
        ' Needed because a read before creation may have cached the empty table for this ID.
        RemoveCachedZoneLookupTable(id)
      End Using
    End Using
  End Sub

  ''' <summary>
  ''' Replaces Name and TableData only; Archived is left alone, so updating an archived table does
  ''' not make it readable again.
  ''' </summary>
  Public Sub UpdateZoneBasedLookupTable(ByVal id As Guid, ByVal name As String, ByVal item As AccessorialItem.ZoneBasedLookupTable)
    Using connection = GetConnection()
      Using command As New SQLiteCommand("UPDATE ZoneLookupTables SET Name = @Name, TableData = @TableData, ClientChanged = 1 WHERE ID = @ID", connection)
        command.Parameters.AddWithValue("@ID", id)
        command.Parameters.AddWithValue("@Name", name)
        If item Is Nothing Then
          command.Parameters.AddWithValue("@TableData", DBNull.Value)
        Else
          Dim data As New SQLiteParameter("@TableData", DbType.Binary)
          data.Value = Serialization.Serialize(item)
          command.Parameters.Add(data)
        End If
        command.ExecuteNonQuery()
        RemoveCachedZoneLookupTable(id)
      End Using
    End Using
  End Sub


  ''' <summary>
  ''' After this, the next read of the ID returns the empty table and caches it, because the read
  ''' query skips archived rows.
  ''' </summary>
  Public Sub ArchiveZoneBasedLookupTable(ByVal itemID As Guid)
    Using connection = GetConnection()
      Using command As New SQLiteCommand("UPDATE ZoneLookupTables Set Archived = 1, ClientChanged = 1 WHERE ID = @ID", connection)
        command.Parameters.AddWithValue("@ID", itemID)
        command.ExecuteNonQuery()
        RemoveCachedZoneLookupTable(itemID)
      End Using
    End Using
  End Sub

  ''' <summary>
  ''' Finds active price sets that have an active link to the modifier; each is loaded again through
  ''' PriceSets.GetPriceSet using only the ID column. A price set joined by several active link rows
  ''' appears once per row.
  ''' </summary>
  Public Function PriceSetsUsingModifier(ByVal modifierID As Guid) As List(Of PriceSet)
    Dim priceSets As New List(Of PriceSet)
    Using connection = GetConnection()
      Using command As New SQLiteCommand("SELECT PriceSets.ID, PriceSets.Name, PriceSets.Urgency FROM ModifiersPriceSetsLink INNER JOIN PriceSets ON ModifiersPriceSetsLink.PriceSetID = PriceSets.ID WHERE (ModifiersPriceSetsLink.Archived = 0 OR ModifiersPriceSetsLink.Archived IS NULL) AND (PriceSets.Archived = 0 OR PriceSets.Archived IS NULL) AND (ModifiersPriceSetsLink.ModifierID = @ID)", connection)
        command.Parameters.AddWithValue("@ID", modifierID)
        Using reader = command.ExecuteReader
          While reader.Read
            priceSets.Add(Me.PriceSets.GetPriceSet(reader.GetGuidOrDefault("ID")))
          End While
        End Using
      End Using
    End Using
    Return priceSets
  End Function


#End Region
  ''' <summary>
  ''' Reverse lookup of the parents whose active ModifierGroups rows list itemID as a member. Each
  ''' parent goes through GetItem with its own connection and a reset tracker; the parent's own
  ''' Archived flag is not filtered, and there is one entry per link row.
  ''' </summary>
  Public Function GroupsUsingModifier(ByVal itemID As Guid) As List(Of AccessorialItem)
    Dim modifiers As New List(Of AccessorialItem)

    Using connection = GetConnection()
      Using command As New SQLiteCommand("SELECT ModifierID FROM ModifierGroups WHERE (GroupItemID = @ID) AND (Archived = 0 OR Archived IS NULL)", connection)
        command.Parameters.AddWithValue("@ID", itemID)
        Using reader = command.ExecuteReader()
          Dim modID As Guid
          While reader.Read
            modID = reader.GetGuidOrDefault("ModifierID")
            If modID <> Nothing Then
              Dim modifier = GetItem(modID)
              If modifier IsNot Nothing Then modifiers.Add(modifier)
            End If
          End While
        End Using
      End Using
    End Using

    Return modifiers
  End Function

  ''' <summary>
  ''' Any serializer exception becomes a Nothing return, so callers must test for Nothing rather
  ''' than catch.
  ''' </summary>
  Public Function Serialize(ByVal item As AccessorialItem) As Byte()
    Try
      Return Serialization.Serialize(item)
    Catch
      Return Nothing
    End Try
  End Function

  ''' <summary>
  ''' Bad or Nothing input gives Nothing instead of an exception.
  ''' </summary>
  Public Function Deserialize(ByVal data As Byte()) As AccessorialItem
    Try
      Return Serialization.Deserialize(data)
    Catch
      Return Nothing
    End Try
  End Function
End Class
