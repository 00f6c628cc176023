' Reads and writes location records in the Destinations table of a SQLite database, along with
' their customer links in DestinationsCustomersLink and their branch assignments. Every public
' method opens its own connection through GetConnection. Writes run inside a transaction and first
' check a UserPermissions gate; a denied check returns quietly without changing anything. Deletion
' is soft: the Archived flag is set, and the list queries treat Archived = 0 or NULL as active. A
' customer is tied to a location in one of two ways, either as the location's AddedBy value or as
' a row in the link table, and the GetLinked/UpdateLinked methods combine both.
Option Compare Text

Imports System.Data.SQLite
Imports DalraBex.Framework.CompilerExtensions

Partial Public Class Locations
    Inherits DataAccess

    ''' <summary>
    ''' Builds a new dictionary on every read that maps column names to their maximum lengths.
    ''' Dictionary keys use the default case-sensitive string comparer, and Option Compare Text does
    ''' not change that, so lookups must match these spellings exactly.
    ''' </summary>
    Public Overrides ReadOnly Property ColumnMaxLengths As System.Collections.Generic.Dictionary(Of String, Integer)
        Get
            Return New Dictionary(Of String, Integer) From {
                {"CompanyName", 50},
                {"ContactName", 50},
                {"Address1", 50},
                {"Address2", 50},
                {"City", 50},
                {"State", 50},
                {"PostalCode", 50},
                {"Phone", 50},
                {"Fax", 50},
                {"Email", 500},
                {"Category", 200},
                {"Country", 50},
                {"LatLong", 100},
                {"Availability", 1000}
                }
        End Get
    End Property

    ''' <summary>
    ''' Returns the availability windows for a new location. It parses the
    ''' DefaultLocationAvailability company setting when that setting has text, and otherwise
    ''' returns a built-in default.
    ''' </summary>
    Public Shared Function GetDefaultAvailability() As DestinationHoursOfAvailability()
        ' String.Empty is the default when the setting is missing, so both a missing and an empty
        ' setting fall through to the hard-coded schedule.
        Dim str As String = CompanySettings.LoadSetting(Of String)("DefaultLocationAvailability", String.Empty)
        If Not String.IsNullOrEmpty(str) Then Return DestinationHoursOfAvailabilityHelper.Parse(str)
        ' Fallback schedule of a single window, Monday to Friday, 9:00 to 17:00
        ' (TimeSpan.FromHours(9.0) and FromHours(17.0)).
        Return New DestinationHoursOfAvailability() {
            New DestinationHoursOfAvailability() With {
                .StartDay = DayOfWeek.Monday,
                .EndDay = DayOfWeek.Friday,
                .StartTime = TimeSpan.FromHours(9.0),
                .EndTime = TimeSpan.FromHours(17.0)}}
    End Function


    ''' <summary>
    ''' Loads one location by ID. If no row matches, the caller gets a freshly constructed
    ''' Destination with default field values rather than Nothing, so callers cannot detect a
    ''' missing record by a null check.
    ''' </summary>
    Public Function GetItem(ByVal itemID As Guid) As Destination
        Dim item As New Destination

        Using cn As SQLite.SQLiteConnection = GetConnection()

            Using cmd As New SQLiteCommand("SELECT * FROM Destinations WHERE ID = @ID", cn)
                cmd.Parameters.AddWithValue("@ID", itemID)
                Using rs As SQLiteDataReader = cmd.ExecuteReader
                    While rs.Read
                        ' ID has to be assigned before the branch lookup on the next line, because
                        ' that lookup receives the item itself.
                        item.ID = rs.GetGuid("ID")
                        ' The branch lookup runs on the same connection while this reader is still
                        ' open.
                        item.Branches = Branches.GetAssignedBranches(cn, item).ToBranchString
                        item.ContactName = rs.GetStringOrDefault("ContactName")
                        item.CompanyName = rs.GetStringOrDefault("CompanyName")
                        item.Address1 = rs.GetStringOrDefault("Address1")
                        item.Address2 = rs.GetStringOrDefault("Address2")
                        item.City = rs.GetStringOrDefault("City")
                        item.State = rs.GetStringOrDefault("State")
                        item.PostalCode = rs.GetStringOrDefault("PostalCode")
                        item.Country = rs.GetStringOrDefault("Country")
                        item.Comments = rs.GetStringOrDefault("Comments")
                        item.Email = rs.GetStringOrDefault("Email")
                        item.Phone = rs.GetStringOrDefault("Phone")
                        item.AccessCode = rs.GetStringOrDefault("AccessCode")
                        item.AddedBy = rs.GetGuidOrDefault("AddedBy")
                        item.Category = rs.GetStringOrDefault("Category")
                        item.LatLong = rs.GetStringOrDefault("LatLong")
                        item.StopDuration = rs.GetIntegerOrDefault("StopDuration")
                        ' Values are stored in UTC (UpdateItem and CreateItem write them through
                        ' ToUniversalTimeForSQLParameter) and are converted to local time here for
                        ' the caller.
                        item.LastModified = rs.GetDateTimeOrDefault("LastModified").ToLocalTime
                        item.LastModifiedBy = rs.GetGuidOrDefault("LastModifiedBy")
                        item.SyncVersion = rs.GetLongOrDefault("SyncVersion")
                        item.Archived = rs.GetBooleanOrDefault("Archived")
                        ' The stored Availability text is turned back into windows by the same
                        ' helper that GetDefaultAvailability uses for the setting string.
                        item.HoursOfAvailability = DestinationHoursOfAvailabilityHelper.Parse(rs.GetStringOrDefault("Availability"))
                        ' A NULL or empty Zone leaves item.Zone untouched.
                        Dim ZoneID As Guid = rs.GetGuidOrDefault("Zone")
                        If ZoneID <> Guid.Empty Then
                            ' An archived zone is not loaded; the item gets a new, unpopulated
                            ' Zone object in its place.
                            If Not Me.Zones.IsZoneArchived(rs.GetGuidOrDefault("Zone")) Then
                                item.Zone = Me.Zones.GetItem(ZoneID)
                            Else
                                item.Zone = New Zone()
                            End If
                        End If
                    End While
                End Using
            End Using
        End Using

        Return item
    End Function

    ''' <summary>
    ''' The one-argument overload always forces the write, skipping the sync-version comparison.
    ''' </summary>
    Public Function UpdateItem(ByVal item As Destination) As UpdateResult
        Return UpdateItem(item, True)
    End Function

    ''' <summary>
    ''' Writes every editable column of an existing location and then replaces its branch
    ''' assignments, all in one transaction. When forceUpdate is False, the write happens only if
    ''' the item's SyncVersion still matches the stored row. The return value carries the comparison
    ''' status when one was made.
    ''' </summary>
    Public Function UpdateItem(ByVal item As Destination, ByVal forceUpdate As Boolean) As UpdateResult
        Dim return_result As New UpdateResult
        Dim strSQL As String = "UPDATE Destinations SET ContactName = @ContactName, CompanyName = @CompanyName, Address1 = @Address1, Address2 = @Address2, City = @City, " & _
        "State = @State, PostalCode = @PostalCode, Country = @Country, Comments = @Comments, Zone = @Zone, " & _
        "Email = @Email, Phone = @Phone, AccessCode = @AccessCode, AddedBy = @AddedBy, Category = @Category, LatLong = @LatLong, " & _
        "StopDuration = @StopDuration, Availability = @Availability, LastModified = @LastModified, Archived = @Archived, ClientChanged = @ClientChanged " & _
        "WHERE ID = @ID"

        ' Making sure the MCO prevents creating an archived record .. This use to be in the UI but I needed somthing everthing calls
        ' And with a reply message it might be better to make a helper function for this... for now this is easiest
        If UserPermissions.IsPermissionDenied(Nothing, DalraBex.Framework.User.PermissionType.EditLocations) Then Return return_result
        ' A Nothing item returns the default UpdateResult without touching the database, the same
        ' as a denied permission.
        If item Is Nothing Then Return return_result

        If Not forceUpdate Then
            ' The comparison result becomes the return value, so a successful non-forced update
            ' reports whatever status CompareSyncVersion produced.
            return_result = UpdateResult.CompareSyncVersion("Destinations", item.ID, item.SyncVersion)
            If return_result.Status = UpdateResult.UpdateStatus.SyncVersionsDoNotMatch Then Return return_result
        End If

        Using cn As SQLite.SQLiteConnection = GetConnection()

            ' The column update and the branch reassignment share this transaction. If an
            ' exception is thrown before Commit, disposing the uncommitted transaction rolls both
            ' back.
            Using ts = cn.BeginTransaction

                Using cmd As New SQLiteCommand("", cn, ts)

                    cmd.CommandText = strSQL

                    cmd.Parameters.AddWithValue("@ID", item.ID)
                    cmd.Parameters.AddWithValue("@ContactName", item.ContactName)
                    cmd.Parameters.AddWithValue("@CompanyName", item.CompanyName)
                    cmd.Parameters.AddWithValue("@Address1", item.Address1)
                    cmd.Parameters.AddWithValue("@Address2", item.Address2)
                    cmd.Parameters.AddWithValue("@City", item.City)
                    cmd.Parameters.AddWithValue("@State", item.State)
                    cmd.Parameters.AddWithValue("@PostalCode", item.PostalCode)
                    cmd.Parameters.AddWithValue("@Country", item.Country)
                    cmd.Parameters.AddWithValue("@Comments", item.Comments)
                    cmd.Parameters.AddWithValue("@AccessCode", item.AccessCode)
                    ' A location without a zone is stored with a NULL Zone, which GetItem reads
                    ' back as no zone.
                    If item.Zone Is Nothing Then
                        cmd.Parameters.AddWithValue("@Zone", DBNull.Value)
                    Else
                        cmd.Parameters.AddWithValue("@Zone", item.Zone.ID)
                    End If
                    cmd.Parameters.AddWithValue("@Email", item.Email)
                    cmd.Parameters.AddWithValue("@Phone", item.Phone)
                    cmd.Parameters.AddWithValue("@AddedBy", item.AddedBy)
                    cmd.Parameters.AddWithValue("@Category", item.Category)
                    ' In VB, comparing a string with "= Nothing" is true for both Nothing and "",
                    ' so either value is written as an empty string and never as NULL.
                    If item.LatLong = Nothing Then
                        cmd.Parameters.AddWithValue("@LatLong", "")
                    Else
                        cmd.Parameters.AddWithValue("@LatLong", item.LatLong)
                    End If
                    ' A zero StopDuration is stored as NULL, so zero and "not set" cannot be told
                    ' apart once written.
                    If item.StopDuration = 0 Then
                        cmd.Parameters.AddWithValue("@StopDuration", DBNull.Value)
                    Else
                        cmd.Parameters.AddWithValue("@StopDuration", item.StopDuration)
                    End If
                    cmd.Parameters.AddWithValue("@Availability", item.ToAvailabilityString)
                    ' Converted to UTC on write; GetItem converts it back with ToLocalTime.
                    cmd.Parameters.AddWithValue("@LastModified", item.LastModified.ToUniversalTimeForSQLParameter)
                    cmd.Parameters.AddWithValue("@Archived", item.Archived)
                    ' ClientChanged is set to 1 on every write path in this class, marking the row
                    ' as changed on this client.
                    cmd.Parameters.AddWithValue("@ClientChanged", True)

                    cmd.ExecuteNonQuery()

                    ' Branch rows are rewritten inside the same transaction so they commit or roll
                    ' back together with the location row.
                    Branches.AssignBranches(cn, item, item.Branches, ts)

                    ts.Commit()

                End Using

            End Using

        End Using
        Return return_result
    End Function

    ''' <summary>
    ''' Finds an active location whose company name, contact name and first address line all match,
    ''' ignoring case. It returns the first matching ID, or Guid.Empty when none matches. SQLite's
    ''' NOCASE collation folds only ASCII letters, so accented letters must still match exactly.
    ''' </summary>
    Public Function ExistingRecordID(ByVal CompanyName As String, ByVal ContactName As String, ByVal AddressLine1 As String) As Guid

        Dim strSQL As String = "SELECT ID FROM Destinations WHERE ((Archived = 0) OR (Archived IS NULL)) AND " & _
            "(CompanyName = @CompanyName COLLATE NOCASE) AND (ContactName = @ContactName COLLATE NOCASE) AND (Address1 = @Address1 COLLATE NOCASE)"

        Using cn As SQLite.SQLiteConnection = GetConnection()

            Using cmd As New SQLiteCommand(strSQL, cn)

                cmd.Parameters.AddWithValue("@CompanyName", CompanyName)
                cmd.Parameters.AddWithValue("@ContactName", ContactName)
                cmd.Parameters.AddWithValue("@Address1", AddressLine1)

                Using rs As SQLiteDataReader = cmd.ExecuteReader
                    If rs.Read Then
                        ' Only the first row is read, so if several active locations share the
                        ' same three values, the row SQLite happens to return first wins.
                        Return rs.GetGuid("ID")
                    End If
                End Using

            End Using
        End Using

        Return Guid.Empty
    End Function

    ''' <summary>
    ''' Soft-deletes a location. It archives the Destinations row and every customer link that
    ''' points to it, then removes its branch assignments, all in one transaction.
    ''' </summary>
    Public Sub ArchiveItem(ByVal itemID As Guid)

        If UserPermissions.IsPermissionDenied(Nothing, DalraBex.Framework.User.PermissionType.DeleteLocation) Then Return

        Using cn As SQLite.SQLiteConnection = GetConnection()
            Using ts As SQLiteTransaction = cn.BeginTransaction

                Using cmd As New SQLiteCommand("UPDATE Destinations SET Archived = 1, ClientChanged = 1 WHERE ID = @ID", cn, ts)
                    cmd.Parameters.AddWithValue("@ID", itemID)
                    cmd.ExecuteNonQuery()

                    ' The same command is reused, so the @ID parameter already added carries over
                    ' to this statement.
                    cmd.CommandText = "UPDATE DestinationsCustomersLink SET Archived = 1, ClientChanged = 1 WHERE DestinationID = @ID"
                    cmd.ExecuteNonQuery()

                    ' Branch assignments are removed outright rather than archived, so RestoreItem
                    ' does not bring them back.
                    Branches.UnassignBranches(cn, Branch.RecordType.Location, itemID, ts)

                    ts.Commit()
                End Using
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Reverses ArchiveItem for the location row. It only un-archives customer links whose
    ''' LastModified lies within five minutes either side of the location's own LastModified.
    ''' </summary>
    Public Sub RestoreItem(ByVal itemID As Guid)

        If UserPermissions.IsPermissionDenied(Nothing, DalraBex.Framework.User.PermissionType.EditLocations) Then Return


        ' The timestamp is read through a separate connection before this method opens its own.
        Dim DeletedLastModified As DateTime = LastModified(itemID)

        Using cn As SQLite.SQLiteConnection = GetConnection()
            Using ts As SQLiteTransaction = cn.BeginTransaction

                Using cmd As New SQLiteCommand("UPDATE Destinations SET Archived = 0, ClientChanged = 1 WHERE ID = @ID", cn, ts)
                    cmd.Parameters.AddWithValue("@ID", itemID)
                    cmd.ExecuteNonQuery()

                    cmd.CommandText = "UPDATE DestinationsCustomersLink SET Archived = 0, ClientChanged = 1 " & _
                        "WHERE (DestinationID = @ID) AND (LastModified BETWEEN @StartDate AND @EndDate)"
                    ' Window example: if the stored LastModified is 10:00, links last modified
                    ' between 9:55 and 10:05 inclusive are restored, and links outside that range
                    ' stay archived.
                    cmd.Parameters.AddWithValue("@StartDate", DeletedLastModified.AddMinutes(-5))
                    cmd.Parameters.AddWithValue("@EndDate", DeletedLastModified.AddMinutes(5))

                    cmd.ExecuteNonQuery()
                    ts.Commit()
                End Using
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Returns the LastModified value of the location's row, skipping NULLs. It returns
    ''' DateTime.MinValue when the row is missing or its value is NULL.
    ''' </summary>
    Private Function LastModified(ByVal itemID As Guid) As DateTime
        Using cn As SQLite.SQLiteConnection = GetConnection()
            Using cmd As New SQLiteCommand("SELECT LastModified FROM Destinations WHERE ID = @ID", cn)
                cmd.Parameters.AddWithValue("@ID", itemID)

                Using rs = cmd.ExecuteReader
                    While rs.Read
                        If Not rs.IsDBNull(0) Then
                            Return rs.GetDateTime(0)
                        End If
                    End While
                End Using
            End Using
        End Using
        Return DateTime.MinValue
    End Function

    ''' <summary>
    ''' Inserts a new location using the ID already set on the item, so the caller must assign a
    ''' unique ID first. Applies the same NULL and empty-string rules for Zone, LatLong and
    ''' StopDuration as UpdateItem.
    ''' </summary>
    Public Sub CreateItem(ByVal item As Destination)

        If UserPermissions.IsPermissionDenied(Nothing, DalraBex.Framework.User.PermissionType.CreateLocation) Then Return

        Using cn As SQLite.SQLiteConnection = GetConnection()
            Using ts As SQLiteTransaction = cn.BeginTransaction
                Using cmd As New SQLiteCommand("INSERT INTO Destinations (ID, ContactName, CompanyName, Address1, Address2, City, State, " & _
                    "PostalCode, Country, Comments, Zone, Email, Phone, AddedBy, Category, StopDuration, " & _
                    "Availability, LatLong, LastModified, Archived, ClientChanged) " & _
                    "VALUES (@ID, @ContactName, @CompanyName, @Address1, @Address2, @City, @State, " & _
                    "@PostalCode, @Country, @Comments, @Zone, @Email, @Phone, @AddedBy, @Category, @StopDuration, " & _
                    "@Availability, @LatLong, @LastModified, @Archived, @ClientChanged)", cn, ts)
                    cmd.Parameters.AddWithValue("@ID", item.ID)
                    cmd.Parameters.AddWithValue("@ContactName", item.ContactName)
                    cmd.Parameters.AddWithValue("@CompanyName", item.CompanyName)
                    cmd.Parameters.AddWithValue("@Address1", item.Address1)
                    cmd.Parameters.AddWithValue("@Address2", item.Address2)
                    cmd.Parameters.AddWithValue("@City", item.City)
                    cmd.Parameters.AddWithValue("@State", item.State)
                    cmd.Parameters.AddWithValue("@PostalCode", item.PostalCode)
                    cmd.Parameters.AddWithValue("@Country", item.Country)
                    cmd.Parameters.AddWithValue("@Comments", item.Comments)
                    If item.LatLong = Nothing Then
                        cmd.Parameters.AddWithValue("@LatLong", "")
                    Else
                        cmd.Parameters.AddWithValue("@LatLong", item.LatLong)
                    End If
                    If item.Zone Is Nothing Then
                        cmd.Parameters.AddWithValue("@Zone", DBNull.Value)
                    Else
                        cmd.Parameters.AddWithValue("@Zone", item.Zone.ID)
                    End If
                    cmd.Parameters.AddWithValue("@Email", item.Email)
                    cmd.Parameters.AddWithValue("@Phone", item.Phone)
                    cmd.Parameters.AddWithValue("@AddedBy", item.AddedBy)
                    cmd.Parameters.AddWithValue("@Category", item.Category)
                    If item.StopDuration = 0 Then
                        cmd.Parameters.AddWithValue("@StopDuration", DBNull.Value)
                    Else
                        cmd.Parameters.AddWithValue("@StopDuration", item.StopDuration)
                    End If
                    cmd.Parameters.AddWithValue("@Availability", item.ToAvailabilityString)
                    cmd.Parameters.AddWithValue("@LastModified", item.LastModified.ToUniversalTimeForSQLParameter)
                    cmd.Parameters.AddWithValue("@Archived", item.Archived)
                    cmd.Parameters.AddWithValue("@ClientChanged", True)

                    ' The branch assignment below runs only after the location row exists.
                    cmd.ExecuteNonQuery()

                    Branches.AssignBranches(cn, item, item.Branches, Nothing)
                    ts.Commit()
                End Using
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Creates a location from a customer's address details with a newly generated ID. It leaves
    ''' out StopDuration, Availability and LatLong, and writes a NULL zone.
    ''' </summary>
    Public Sub CreateItemFromCustomer(ByVal item As Customer)

        If UserPermissions.IsPermissionDenied(Nothing, DalraBex.Framework.User.PermissionType.CreateLocation) Then Return

        Using cn As SQLite.SQLiteConnection = GetConnection()
            Using ts As SQLiteTransaction = cn.BeginTransaction
                Using cmd As New SQLiteCommand("INSERT INTO Destinations (ID, ContactName, CompanyName, Address1, Address2, City, State, " & _
                    "PostalCode, Country, Comments, Zone, Email, Phone, AddedBy, Category, LastModified, Archived, " & _
                    "ClientChanged) " & _
                    "VALUES (@ID, @ContactName, @CompanyName, @Address1, @Address2, @City, @State, " & _
                    "@PostalCode, @Country, @Comments, @Zone, @Email, @Phone, @AddedBy, @Category, @LastModified, @Archived, " & _
                    "@ClientChanged)", cn, ts)

                    Dim NewLocationID As Guid = Guid.NewGuid
                    cmd.Parameters.AddWithValue("@ID", NewLocationID)
                    cmd.Parameters.AddWithValue("@ContactName", item.Name)
                    cmd.Parameters.AddWithValue("@CompanyName", item.Company)
                    cmd.Parameters.AddWithValue("@Address1", item.Address1)
                    cmd.Parameters.AddWithValue("@Address2", item.Address2)
                    cmd.Parameters.AddWithValue("@City", item.City)
                    cmd.Parameters.AddWithValue("@State", item.State)
                    cmd.Parameters.AddWithValue("@PostalCode", item.PostalCode)
                    cmd.Parameters.AddWithValue("@Country", item.Country)
                    cmd.Parameters.AddWithValue("@Comments", item.Comments)
                    cmd.Parameters.AddWithValue("@Zone", DBNull.Value)
                    cmd.Parameters.AddWithValue("@Email", item.Email)
                    cmd.Parameters.AddWithValue("@Phone", item.Phone)
                    ' The customer's own ID goes into AddedBy, which makes this customer the
                    ' location's owner. GetLinkedCustomerIDs and the link-maintenance methods read
                    ' this column as a customer link.
                    cmd.Parameters.AddWithValue("@AddedBy", item.ID)
                    cmd.Parameters.AddWithValue("@Category", item.DestinationCategories)
                    ' The value is already UTC, so it is written directly, with no local-time
                    ' conversion as in CreateItem.
                    cmd.Parameters.AddWithValue("@LastModified", DateTime.UtcNow)
                    cmd.Parameters.AddWithValue("@Archived", item.Archived)
                    cmd.Parameters.AddWithValue("@ClientChanged", True)

                    cmd.ExecuteNonQuery()

                    ' This overload takes the record type and the new ID, because no Destination
                    ' object exists for the inserted row.
                    Branches.AssignBranches(cn, Branch.RecordType.Location, NewLocationID, item.Branches, ts)

                    ts.Commit()
                End Using
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Returns the customers linked to a location, drawn from both active link-table rows and the
    ''' location's AddedBy owner. Duplicates among link rows are kept, but the owner is added only
    ''' if not already present.
    ''' </summary>
    Public Function GetLinkedCustomerIDs(ByVal itemID As Guid) As List(Of Guid)
        Dim return_res As New List(Of Guid)
        Dim curCustomerID As Guid
        Using cn As SQLite.SQLiteConnection = GetConnection()
            Using cmd As New SQLiteCommand("SELECT CustomerID FROM DestinationsCustomersLink WHERE " & _
                                           "(DestinationID = @DestinationID) AND (Archived = 0 OR Archived IS NULL)", cn)
                cmd.Parameters.AddWithValue("@DestinationID", itemID)

                Using rs As SQLiteDataReader = cmd.ExecuteReader
                    While rs.Read
                        curCustomerID = rs.GetGuidOrDefault("CustomerID")
                        If curCustomerID <> Guid.Empty Then return_res.Add(curCustomerID)
                    End While
                End Using

                ' The command is reused, keeping the @DestinationID parameter. The owner is
                ' reported only while the location itself is not archived.
                cmd.CommandText = "SELECT AddedBy FROM Destinations WHERE " & _
                                       "(ID = @DestinationID) AND (Archived = 0 OR Archived IS NULL)"
                Using rs As SQLiteDataReader = cmd.ExecuteReader
                    While rs.Read
                        curCustomerID = rs.GetGuidOrDefault("AddedBy")
                        If curCustomerID <> Guid.Empty Then
                            If Not return_res.Contains(curCustomerID) Then return_res.Add(curCustomerID)
                        End If
                    End While
                End Using

            End Using
        End Using
        Return return_res
    End Function

    ''' <summary>
    ''' Makes the set of customers linked to a location match customerIDs. It links or re-activates
    ''' every requested customer, then unlinks whichever previously linked customers were not
    ''' requested.
    ''' </summary>
    Public Sub UpdateLinkedCustomerIDs(ByVal locationID As Guid, ByVal customerIDs As List(Of Guid))
        If UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.EditCustomerLocationAssignment, User.PermissionType.EditLocations) Then Return

        'Step 1:  get the current list of linked customers.
        Dim ToRemove As List(Of Guid) = GetLinkedCustomerIDs(locationID)

        'Step 2: loop over each item in customerIDs... if is is not in the current list of linked customers in the database
        '        then we need to add records to the DestinationsCustomersLink table..  else clear the archived flag on their table item

        For Each currentID As Guid In customerIDs
            ' Each call uses its own connection and transaction. If an exception occurs partway
            ' through the loop, the pairs already processed stay committed.
            UpdateLinkedLocationsAndCustomers(currentID, locationID)
            ' Example: currently linked {A, B}, requested {B, C}. B and C are linked, both are
            ' taken out of ToRemove, leaving {A}, which the next loop unlinks.
            ToRemove.Remove(currentID)
        Next

        ''Step 3: Loop over any items that remain in the current list of linked customers in the database After we have removed each index that was
        ''        found in the customer id list.
        For Each currentID As Guid In ToRemove
            RemoveLinkedLocationsAndCustomers(currentID, locationID)
        Next
    End Sub

    ''' <summary>
    ''' Mirror of GetLinkedCustomerIDs for a customer. It returns locations linked through active
    ''' link rows plus active locations whose AddedBy equals the customer, without adding a location
    ''' ID twice from the second query.
    ''' </summary>
    Public Function GetLinkedDestinationIDs(ByVal CustomerID As Guid) As List(Of Guid)
        Dim return_res As New List(Of Guid)
        Dim curLocationID As Guid
        Using cn As SQLite.SQLiteConnection = GetConnection()
            Using cmd As New SQLiteCommand("SELECT DestinationID FROM DestinationsCustomersLink WHERE " & _
                                           "(CustomerID = @CustomerID) AND (Archived = 0 OR Archived IS NULL)", cn)
                cmd.Parameters.AddWithValue("@CustomerID", CustomerID)
                Using rs As SQLiteDataReader = cmd.ExecuteReader
                    While rs.Read
                        curLocationID = rs.GetGuidOrDefault("DestinationID")
                        If curLocationID <> Guid.Empty Then return_res.Add(curLocationID)
                    End While
                End Using

                ' The @CustomerID parameter is reused here to find locations this customer owns
                ' through AddedBy.
                cmd.CommandText = "SELECT ID FROM Destinations WHERE " & _
                                    "(AddedBy = @CustomerID) AND (Archived = 0 OR Archived IS NULL)"
                Using rs As SQLiteDataReader = cmd.ExecuteReader
                    While rs.Read
                        Dim LinkedDestination As Guid = rs.GetGuid("ID")
                        If Not return_res.Contains(LinkedDestination) Then return_res.Add(LinkedDestination)
                    End While
                End Using

            End Using
        End Using
        Return return_res
    End Function


    ''' <summary>
    ''' Mirror of UpdateLinkedCustomerIDs from the customer side. Every requested location is linked
    ''' or re-activated, and previously linked locations not in locationIDs are unlinked.
    ''' </summary>
    Public Sub UpdateLinkedDestinationIDs(ByVal customerID As Guid, ByVal locationIDs As List(Of Guid))
        If UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.EditLocations, User.PermissionType.EditCustomerLocationAssignment) Then Return

        'Step 1:  get the current list of linked locations.
        Dim ToRemove As List(Of Guid) = GetLinkedDestinationIDs(customerID)

        'Step 2: loop over each item in locationIDs... if is is not in the current list of linked locations in the database
        '        then we need to add records to the DestinationsCustomersLink table..  else clear the archived flag on their table item

        For Each currentID As Guid In locationIDs
            ' The argument order is (customer, location), which is the reverse of the loop
            ' variable's role in UpdateLinkedCustomerIDs.
            UpdateLinkedLocationsAndCustomers(customerID, currentID)
            ToRemove.Remove(currentID)
        Next

        ''Step 3: Loop over any items that remain in the current list of linked locations in the database After we have removed each index that was
        ''        found in the location id list.
        For Each currentID As Guid In ToRemove
            RemoveLinkedLocationsAndCustomers(customerID, currentID)
        Next
    End Sub

    ''' <summary>
    ''' Ensures one customer-location pair is active, checking three cases in order. If the customer
    ''' owns the location through AddedBy, the location is un-archived. Otherwise an existing link
    ''' row is un-archived. If there is no link row, a new one is inserted. Each case commits and
    ''' stops.
    ''' </summary>
    Private Sub UpdateLinkedLocationsAndCustomers(ByVal customerID As Guid, ByVal locationID As Guid)
        Using cn As SQLite.SQLiteConnection = GetConnection()
            Using ts = cn.BeginTransaction
                Using cmd As New SQLiteCommand("SELECT Archived FROM Destinations WHERE (AddedBy = @CustomerID) AND (ID = @DestinationID)", cn, ts)

                    Dim RecordFound As Boolean
                    cmd.Parameters.AddWithValue("@CustomerID", customerID)
                    cmd.Parameters.AddWithValue("@DestinationID", locationID)

                    'Step 1: determine if the record is already in the Destinations table.
                    Using rs = cmd.ExecuteReader
                        ' RecordFound is True here when the location's AddedBy equals customerID.
                        If rs.Read Then RecordFound = True
                        ' The reader is closed before the same command is given new SQL and
                        ' executed again.
                        rs.Close()
                    End Using

                    ' Note that this path un-archives the whole location, not just a link.
                    If RecordFound = True Then
                        'If the record exists in the Destinations table (because AddedBy field actually contains the CustomerID), then ensure that 
                        'the Archived field of the Destinations record is set to 0 and terminate the routine.
                        cmd.CommandText = "UPDATE Destinations SET Archived = 0, ClientChanged = 1 WHERE (ID = @DestinationID)"
                        cmd.ExecuteNonQuery()
                        ts.Commit()
                        Exit Sub
                    End If

                    'Step 2: determine if the record is already in DestinationsCustomersLink table
                    cmd.CommandText = "SELECT DestinationID FROM DestinationsCustomersLink WHERE (CustomerID = @CustomerID) AND (DestinationID = @DestinationID)"
                    ' RecordFound can only be False at this point, because a True result from step
                    ' 1 has already exited.
                    Using rs = cmd.ExecuteReader
                        If rs.Read Then RecordFound = True
                        rs.Close()
                    End Using
                    If RecordFound = True Then
                        cmd.CommandText = "UPDATE DestinationsCustomersLink SET Archived = 0, ClientChanged = 1 WHERE (CustomerID = @CustomerID) AND (DestinationID = @DestinationID)"
                        cmd.ExecuteNonQuery()
                        ts.Commit()
                        Exit Sub
                    End If

                    ' The @CustomerID and @DestinationID parameters carry over; only @ID is new
                    ' for the insert.
                    cmd.CommandText = "INSERT INTO DestinationsCustomersLink (ID, DestinationID, CustomerID, Archived, ClientChanged) " & _
                        "VALUES (@ID, @DestinationID, @CustomerID, 0, 1)"
                    cmd.Parameters.AddWithValue("@ID", Guid.NewGuid)
                    cmd.ExecuteNonQuery()
                    ts.Commit()
                End Using
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Deactivates one customer-location pair, using the same case order as
    ''' UpdateLinkedLocationsAndCustomers. An owner is detached by clearing AddedBy, and a link row
    ''' is archived. If neither exists, the transaction commits with no change.
    ''' </summary>
    Private Sub RemoveLinkedLocationsAndCustomers(ByVal customerID As Guid, ByVal locationID As Guid)

        Using cn As SQLite.SQLiteConnection = GetConnection()
            Using ts = cn.BeginTransaction
                Using cmd As New SQLiteCommand("SELECT Archived FROM Destinations WHERE (AddedBy = @CustomerID) AND (ID = @DestinationID)", cn, ts)

                    Dim NeedToUpdate As Boolean
                    cmd.Parameters.AddWithValue("@CustomerID", customerID)
                    cmd.Parameters.AddWithValue("@DestinationID", locationID)

                    'Step 1: determine if the record is already in the Destinations table.
                    Using rs = cmd.ExecuteReader
                        ' Once AddedBy has been cleared, a later re-link of the same pair skips
                        ' this owner case and goes through the link-table path instead.
                        If rs.Read Then NeedToUpdate = True
                        rs.Close()
                    End Using

                    If NeedToUpdate = True Then
                        'If the record exists in the Destinations table (because AddedBy field actually contains the CustomerID), then set the
                        'AddedBy field to DBNull.Value.  If we archived the record, then it will prevent the record from being output to 
                        'the mobile device.
                        cmd.CommandText = "UPDATE Destinations SET AddedBy = @AddedBy, ClientChanged = 1 WHERE (ID = @DestinationID)"
                        ' The new @AddedBy parameter is added alongside the parameters left over
                        ' from the SELECT.
                        cmd.Parameters.AddWithValue("@AddedBy", DBNull.Value)
                        cmd.ExecuteNonQuery()
                        ts.Commit()
                        Exit Sub
                    End If

                    'Step 2: determine if the record is already in DestinationsCustomersLink table
                    cmd.CommandText = "SELECT DestinationID FROM DestinationsCustomersLink WHERE (CustomerID = @CustomerID) AND (DestinationID = @DestinationID)"
                    Using rs = cmd.ExecuteReader
                        If rs.Read Then NeedToUpdate = True
                        rs.Close()
                    End Using
                    ' Every link row matching the pair is archived, including any duplicates.
                    If NeedToUpdate = True Then
                        'If the record exists in the DestinationsCustomersLink table, archive the link
                        cmd.CommandText = "UPDATE DestinationsCustomersLink SET Archived = 1, ClientChanged = 1 WHERE (CustomerID = @CustomerID) AND (DestinationID = @DestinationID)"
                        cmd.ExecuteNonQuery()
                    End If
                    ts.Commit()

                End Using
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Returns the IDs of active locations (Archived 0 or NULL) assigned to the given zone, or an
    ''' empty list when there are none.
    ''' </summary>
    Public Function LocationsUsingZone(ByVal zoneID As Guid) As List(Of Guid)

        Dim res As New List(Of Guid)

        Using cn As SQLite.SQLiteConnection = GetConnection()
            Using cmd As New SQLiteCommand("SELECT ID FROM Destinations WHERE (Zone = @Zone) AND (Archived = 0 OR Archived IS NULL)", cn)
                cmd.Parameters.AddWithValue("@Zone", zoneID)
                Using rs As SQLiteDataReader = cmd.ExecuteReader
                    While rs.Read
                        res.Add(rs.GetGuid("ID"))
                    End While
                End Using
            End Using
        End Using

        Return res
    End Function

End Class
