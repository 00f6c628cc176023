' Reads and writes vehicle records and their maintenance data in a local SQLite database. Vehicles
' handles vehicle rows, their branch assignments, pictures and per-vehicle maintenance link rows,
' while VehicleMaintenanceItems handles the maintenance definitions those link rows point to.
' Loading a list goes GetAll to GetItem for each ID, then GetMaintenanceItems, then a definition
' lookup for each link row. Each of these steps opens its own connection. Every write sets
' ClientChanged to true and converts dates to UTC, and reads convert them back with ToLocalTime.
' Archiving only sets the Archived flag, and the list queries filter out flagged rows.
Imports System.Data.SQLite
Imports System.Drawing
Imports System.IO
Imports DalraBex.Framework.CompilerExtensions

''' <summary>
''' Data access for vehicle rows. Each public method opens and disposes its own connection, so the
''' methods have no shared state and no required call order beyond what the database holds.
''' </summary>
Public Class Vehicles
    Inherits DataAccess

#Region " Methods "
    ''' <summary>
    ''' A new dictionary is built on every read, mapping a column name to its maximum character
    ''' count. Each listed text column gets 50. Comments, Branches and numeric columns have no
    ''' entry.
    ''' </summary>
    Public Overrides ReadOnly Property ColumnMaxLengths() As System.Collections.Generic.Dictionary(Of String, Integer)
        Get
            Return New Dictionary(Of String, Integer) From {
                {"Capabilities", 50},
                {"Capacity", 50},
                {"FleetIDNumber", 50},
                {"LicensePlateNumber", 50},
                {"Make", 50},
                {"Model", 50},
                {"OwnedBy", 50},
                {"VIN", 50}
            }
        End Get
    End Property

    ''' <summary>
    ''' Rows whose Archived is 0 or NULL count as active, so a row never flagged is listed. Only IDs
    ''' are selected here. Each vehicle is then fully loaded through GetItem, including its picture
    ''' and maintenance history, so N vehicles cost N+1 queries plus the per-vehicle child queries.
    ''' </summary>
    Public Function GetAll() As List(Of Vehicle)
        Dim result As New List(Of Vehicle)
        Using connection As SQLiteConnection = GetConnection()
            Using command As New SQLiteCommand("SELECT ID FROM Vehicles WHERE (Archived = 0 OR Archived IS NULL)", connection)
                Using reader As SQLiteDataReader = command.ExecuteReader()
                    While reader.Read()
                        Dim itemID As Guid = reader.GetGuid("ID")
                        Dim item As Vehicle = Me.GetItem(itemID)
                        If Not item Is Nothing Then result.Add(item)
                    End While
                End Using
            End Using
        End Using
        Return result
    End Function
    ''' <summary>
    ''' Passes an empty ignore list, so the picture and the maintenance history are always loaded.
    ''' </summary>
    Public Function GetItem(ByVal itemID As Guid) As Vehicle
        Return GetItem(itemID, New String() {})
    End Function
    ''' <summary>
    ''' If no row matches, the freshly constructed Vehicle is returned untouched by the reader
    ''' rather than Nothing. Callers must tell a miss from a hit by inspecting the result. Entries
    ''' in propertiesToIgnore skip costly parts of the load.
    ''' </summary>
    Public Function GetItem(ByVal itemID As Guid, ByVal propertiesToIgnore() As String) As Vehicle
        Dim result As New Vehicle
        Using connection As SQLiteConnection = GetConnection()
            Using command As New SQLiteCommand("SELECT * FROM Vehicles WHERE ID = @ID", connection)
                command.Parameters.AddWithValue("@ID", itemID)
                Using reader As SQLiteDataReader = command.ExecuteReader()
                    While reader.Read()
                        With result
                            .ID = reader.GetGuid("ID")
                            .Archived = reader.GetBooleanOrDefault("Archived")
                            ' ID must already be set on the line above, because the branch lookup
                            ' receives the result object itself. The lookup runs on the same
                            ' connection while this reader is still open.
                            .Branches = Branches.GetAssignedBranches(connection, result).ToBranchString()
                            .Capabilities = reader.GetStringOrDefault("Capabilities")
                            .Capacity = reader.GetStringOrDefault("Capacity")
                            .Comments = reader.GetStringOrDefault("Comments")
                            ' Writes store UTC (see UpdateItem and CreateItem), so dates are
                            ' turned back into local time on the way out.
                            .CreationDate = reader.GetDateTimeOrDefault("CreationDate").ToLocalTime()
                            .FleetIDNumber = reader.GetStringOrDefault("FleetIDNumber")
                            .IsCompanyVehicle = reader.GetBooleanOrDefault("IsCompanyVehicle")
                            .LastModified = reader.GetDateTimeOrDefault("LastModified").ToLocalTime()
                            .LastModifiedBy = reader.GetGuidOrDefault("LastModifiedBy")
                            .LicensePlateNumber = reader.GetStringOrDefault("LicensePlateNumber")
                            .Make = reader.GetStringOrDefault("Make")
                            .Model = reader.GetStringOrDefault("Model")
                            .Odometer = reader.GetIntegerOrDefault("Odometer")
                            .OwnedBy = reader.GetStringOrDefault("OwnedBy")
                            .SyncVersion = reader.GetLongOrDefault("SyncVersion")
                            .VIN = reader.GetStringOrDefault("VIN")
                            .Year = reader.GetIntegerOrDefault("Year")
                            'link collections
                            Dim vehicleTypeID As Guid = reader.GetGuidOrDefault("Type")
                            ' In VB, comparing a Guid to Nothing compares it to Guid.Empty. An
                            ' empty type ID leaves VehicleType unset, which mirrors UpdateItem
                            ' writing DBNull when VehicleType is Nothing.
                            If vehicleTypeID <> Nothing Then .VehicleType = Me.VehicleTypes.GetItem(vehicleTypeID)

                            'binary data
                            If Not propertiesToIgnore.Contains("Vehicle.Picture") Then
                                .Picture = reader.GetImageOrDefault("Picture")
                            End If

                            'child collections
                            If Not propertiesToIgnore.Contains("Vehicle.Maintenance") Then
                                ' Uses the ID read from the row. This opens another connection
                                ' and, for every link row, a further definition lookup, so callers
                                ' that only need vehicle fields pass "Vehicle.Maintenance" to skip
                                ' it.
                                .MaintenanceHistory = Me.GetMaintenanceItems(result.ID)
                            End If
                        End With
                    End While
                End Using
            End Using
        End Using
        Return result
    End Function
    ''' <summary>
    ''' Shared overload for callers without a Vehicles instance. It takes its connection from
    ''' ClientDataAccess.Connection and disposes it after the lookup.
    ''' </summary>
    Public Shared Function GetFleetIDNumber(ByVal vehicleID As Guid) As String
        Using connection As SQLiteConnection = ClientDataAccess.Connection.GetConnection()
            Return GetFleetIDNumber(connection, vehicleID)
        End Using
    End Function
    ''' <summary>
    ''' The connection belongs to the caller and is not closed here. The Return inside the loop
    ''' yields the first matching row's value, and String.Empty is returned when no vehicle has this
    ''' ID.
    ''' </summary>
    Public Shared Function GetFleetIDNumber(ByRef connection As SQLiteConnection, ByVal vehicleID As Guid) As String
        Using command As New SQLiteCommand("SELECT FleetIDNumber FROM Vehicles WHERE ID = @ID", connection)
            command.Parameters.AddWithValue("@ID", vehicleID)
            Using reader As SQLiteDataReader = command.ExecuteReader()
                While reader.Read()
                    Return reader.GetStringOrDefault("FleetIDNumber")
                End While
            End Using
        End Using
        Return String.Empty
    End Function
    ''' <summary>
    ''' Builds the history by joining link rows to their definitions in code. Name, MileageInterval,
    ''' DateInterval and WhicheverComesFirst come from the definition, while Notes and the
    ''' last-performed date and mileage come from the link row. Archived is fixed to False because
    ''' the query already excludes archived links.
    ''' </summary>
    Public Function GetMaintenanceItems(ByVal vehicleID As Guid) As List(Of VehicleMaintenanceHistory)
        Dim Result As New List(Of VehicleMaintenanceHistory)
        Using connection As SQLiteConnection = GetConnection()
            Using command As New SQLiteCommand("SELECT * FROM VehicleMaintenanceLink WHERE (VehicleID = @ID) AND (Archived = 0 OR Archived IS NULL)", connection)
                command.Parameters.AddWithValue("@ID", vehicleID)
                Using reader As SQLiteDataReader = command.ExecuteReader()
                    While reader.Read
                        Dim MaintenanceItemID As Guid = reader.GetGuidOrDefault("MaintenanceDefinitionID")
                        ' VehicleMaintenanceItems.GetItem returns a blank object on a miss, so a
                        ' missing definition gives whatever a new VehicleMaintenance holds, not an
                        ' exception. Each link row costs one extra connection and query.
                        Dim definition = Me.VehicleMaintenanceItems.GetItem(MaintenanceItemID)
                        Result.Add(
                            New VehicleMaintenanceHistory With {
                                  .ID = reader.GetGuid("ID"),
                                  .MaintenanceItemID = MaintenanceItemID,
                                  .Name = definition.Name,
                                  .Notes = reader.GetStringOrDefault("Notes"),
                                  .MileageInterval = definition.MileageInterval,
                                  .DateInterval = definition.DateInterval,
                                  .WhicheverComesFirst = definition.WhicheverComesFirst,
                                  .Archived = False,
                                  .DateLastPerformed = reader.GetDateTimeOrDefault("DateLastPerformed").ToLocalTime,
                                  .MileageLastPerformed = reader.GetIntegerOrDefault("MileageLastPerformed")
                              }
                                       )
                    End While
                End Using
            End Using
        End Using
        Return Result
    End Function
    ''' <summary>
    ''' Defaults forceUpdate to True, which skips the sync version check, so the caller's values
    ''' overwrite whatever is stored.
    ''' </summary>
    Public Function UpdateItem(ByVal item As Vehicle) As UpdateResult
        Return UpdateItem(item, True)
    End Function
    ''' <summary>
    ''' Checks the permission, then optionally the sync version. It then updates the vehicle row and
    ''' its branches in one transaction, and afterwards saves the maintenance history separately.
    ''' </summary>
    Public Function UpdateItem(ByVal item As Vehicle, ByVal forceUpdate As Boolean) As UpdateResult
        Dim result As New UpdateResult()
        'Check Permission
        If UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.SetVehicle) Then Return result
        If item Is Nothing Then Return result
        If Not forceUpdate Then
            ' Only when forceUpdate is False. A mismatch returns the comparison result without
            ' writing. Otherwise that same result object is what the method returns at the end.
            result = UpdateResult.CompareSyncVersion("Vehicles", item.ID, item.SyncVersion)
            If result.Status = UpdateResult.UpdateStatus.SyncVersionsDoNotMatch Then Return result
        End If
        Using connection As SQLiteConnection = GetConnection()
            ' Groups the row update and the branch reassignment, so both are committed together or
            ' neither is.
            Using transaction As SQLiteTransaction = connection.BeginTransaction
                Using command As New SQLiteCommand(String.Empty, connection, transaction)
                    ' SyncVersion and CreationDate are not in the SET list, so an update leaves
                    ' them as stored. ClientChanged is set to mark the row as changed on this
                    ' client.
                    command.CommandText = "UPDATE Vehicles " & _
                                    "SET " & _
                                        "Type = @Type, " & _
                                        "Picture = @Picture, " & _
                                        "Capacity = @Capacity, " & _
                                        "FleetIDNumber = @FleetIDNumber, " & _
                                        "Odometer = @Odometer, " & _
                                        "VIN = @VIN, " & _
                                        "LicensePlateNumber = @LicensePlateNumber, " & _
                                        "Comments = @Comments, " & _
                                        "Make = @Make, " & _
                                        "Model = @Model, " & _
                                        "Year = @Year, " & _
                                        "OwnedBy = @OwnedBy, " & _
                                        "IsCompanyVehicle = @IsCompanyVehicle, " & _
                                        "Capabilities = @Capabilities, " & _
                                        "LastModified = @LastModified, " & _
                                        "ClientChanged = @ClientChanged " & _
                                    "WHERE ID = @ID"
                    command.Parameters.AddWithValue("@ID", item.ID)
                    If item.VehicleType Is Nothing Then
                        command.Parameters.AddWithValue("@Type", DBNull.Value)
                    Else
                        command.Parameters.AddWithValue("@Type", item.VehicleType.ID)
                    End If
                    command.Parameters.AddWithValue("@Capacity", item.Capacity)
                    command.Parameters.AddWithValue("@FleetIDNumber", item.FleetIDNumber)
                    command.Parameters.AddWithValue("@Odometer", item.Odometer)
                    command.Parameters.AddWithValue("@VIN", item.VIN)
                    command.Parameters.AddWithValue("@LicensePlateNumber", item.LicensePlateNumber)
                    command.Parameters.AddWithValue("@Comments", item.Comments)
                    command.Parameters.AddWithValue("@Make", item.Make)
                    command.Parameters.AddWithValue("@Model", item.Model)
                    ' Year is bound as its string text, the same as in CreateItem.
                    command.Parameters.AddWithValue("@Year", item.Year.ToString())
                    command.Parameters.AddWithValue("@OwnedBy", item.OwnedBy)
                    command.Parameters.AddWithValue("@IsCompanyVehicle", item.IsCompanyVehicle)
                    command.Parameters.AddWithValue("@Capabilities", item.Capabilities)
                    command.Parameters.AddWithValue("@LastModified", item.LastModified.ToUniversalTimeForSQLParameter())
                    command.Parameters.AddWithValue("@ClientChanged", True)
                    ' The parameter is typed Binary explicitly, so both the byte array and DBNull
                    ' bind as a blob column value.
                    Dim PictureParam As SQLiteParameter = New SQLiteParameter("@Picture", DbType.Binary)
                    If item.Picture Is Nothing Then
                        PictureParam.Value = DBNull.Value
                    Else
                        Using stream As New MemoryStream
                            ' The image is re-encoded as PNG whatever its source format. ToArray
                            ' copies the bytes out before the stream is disposed.
                            item.Picture.Save(stream, Imaging.ImageFormat.Png)
                            PictureParam.Value = stream.ToArray()
                        End Using
                    End If
                    command.Parameters.Add(PictureParam)
                    command.ExecuteNonQuery()
                    ' Runs inside the open transaction, so a failure here rolls back the vehicle
                    ' row update as well.
                    Branches.AssignBranches(connection, item, item.Branches, transaction)
                    transaction.Commit()
                End Using
            End Using
        End Using
        'Maintenance Items
        UpdateMaintenanceItems(item.MaintenanceHistory)
        ' The maintenance items are saved after the commit above, on their own connection and
        ' transaction. A failure there leaves the vehicle changes already committed, and a null
        ' history is skipped inside UpdateMaintenanceItems.
        Return result
    End Function
    ''' <summary>
    ''' Upserts each entry: it first tries an UPDATE by ID, and if no row changed it INSERTs a new
    ''' link row with that same ID.
    ''' </summary>
    Public Sub UpdateMaintenanceItems(ByVal maintenanceItems As List(Of VehicleMaintenanceHistory))
        If maintenanceItems Is Nothing Then Exit Sub
        Using connection As SQLiteConnection = GetConnection()
            ' One transaction covers the whole list. An exception before Commit disposes the
            ' uncommitted transaction, which rolls back every entry. An empty list commits an
            ' empty transaction.
            Using transaction As SQLiteTransaction = connection.BeginTransaction
                Using command As New SQLiteCommand(String.Empty, connection, transaction)
                    For Each element In maintenanceItems
                        ' CommandText is reassigned on every pass because the insert branch below
                        ' replaces it.
                        command.CommandText = "UPDATE VehicleMaintenanceLink " & _
                                                "SET " & _
                                                    "MileageLastPerformed = @MileageLastPerformed, " & _
                                                    "DateLastPerformed = @DateLastPerformed, " & _
                                                    "Notes = @Notes, " & _
                                                    "Archived = @Archived, " & _
                                                    "ClientChanged = @ClientChanged " & _
                                                "WHERE ID = @ID"
                        command.Parameters.AddWithValue("@ID", element.ID)
                        command.Parameters.AddWithValue("@MileageLastPerformed", element.MileageLastPerformed)
                        command.Parameters.AddWithValue("@DateLastPerformed", element.DateLastPerformed.ToUniversalTimeForSQLParameter())
                        command.Parameters.AddWithValue("@Notes", element.Notes)
                        command.Parameters.AddWithValue("@Archived", element.Archived)
                        command.Parameters.AddWithValue("@ClientChanged", True)
                        ' ExecuteNonQuery returns the number of affected rows. Zero means no link
                        ' row has this ID yet, so the entry is treated as new.
                        If command.ExecuteNonQuery = 0 Then
                            'if update failed then insert the record
                            command.CommandText = "INSERT INTO VehicleMaintenanceLink " & _
                                                    "(ID, VehicleID, MaintenanceDefinitionID, MileageLastPerformed, DateLastPerformed, Notes, Archived, CreationDate, ClientChanged) " & _
                                                    "VALUES (@ID, @VehicleID, @MaintenanceDefinitionID, @MileageLastPerformed, @DateLastPerformed, @Notes, @Archived, @CreationDate, @ClientChanged)"
                            ' The update's parameters are dropped first, because the insert needs
                            ' extra names such as @VehicleID and @CreationDate bound freshly.
                            command.Parameters.Clear()
                            command.Parameters.AddWithValue("@ID", element.ID)
                            ' VehicleID and MaintenanceDefinitionID are written only on insert.
                            ' The update branch never changes which vehicle or definition an
                            ' existing link belongs to.
                            command.Parameters.AddWithValue("@VehicleID", element.VehicleID)
                            command.Parameters.AddWithValue("@MaintenanceDefinitionID", element.MaintenanceItemID)
                            command.Parameters.AddWithValue("@MileageLastPerformed", element.MileageLastPerformed)
                            command.Parameters.AddWithValue("@DateLastPerformed", element.DateLastPerformed.ToUniversalTimeForSQLParameter())
                            command.Parameters.AddWithValue("@Notes", element.Notes)
                            command.Parameters.AddWithValue("@Archived", element.Archived)
                            command.Parameters.AddWithValue("@CreationDate", DateTime.UtcNow)
                            command.Parameters.AddWithValue("@ClientChanged", True)
                            command.ExecuteNonQuery()
                        End If
                        ' Clearing here lets the next entry add its parameters without clashing
                        ' with names already bound on the reused command.
                        command.Parameters.Clear()
                    Next
                    transaction.Commit()
                End Using
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Soft delete: the row stays but Archived becomes 1, so GetAll no longer lists it. Its branch
    ''' assignments are removed in the same transaction, while its maintenance link rows are left
    ''' untouched. A denied permission exits without any signal to the caller.
    ''' </summary>
    Public Sub ArchiveItem(ByVal itemID As Guid)
        'Check Permission
        If UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.EraseVehicle) Then Exit Sub
        Using connection As SQLiteConnection = GetConnection()
            Using transaction As SQLiteTransaction = connection.BeginTransaction
                Using command As New SQLiteCommand("UPDATE Vehicles Set Archived = 1, ClientChanged = 1 WHERE ID = @ID", connection, transaction)
                    command.Parameters.AddWithValue("@ID", itemID)
                    command.ExecuteNonQuery()
                    Branches.UnassignBranches(connection, Branch.RecordType.Vehicle, itemID, transaction)
                    transaction.Commit()
                End Using
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Binds the same fields as UpdateItem plus CreationDate, inside one transaction with the
    ''' branch assignment. A denied permission exits silently, and nothing is returned to show
    ''' success.
    ''' </summary>
    Public Sub CreateItem(ByVal item As Vehicle)
        'Check Permission
        If UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.CreateVehicle) Then Exit Sub
        Using connection As SQLiteConnection = GetConnection()
            Using transaction As SQLiteTransaction = connection.BeginTransaction
                ' Archived is not in the column list, so it takes the column's default. GetAll's
                ' filter counts a NULL Archived as active.
                Using command As New SQLiteCommand("INSERT INTO Vehicles " & _
                                                    "(ID, Type, Picture, Capacity, FleetIDNumber, Odometer, VIN, LicensePlateNumber, Comments, Make, Model, Year, OwnedBy, IsCompanyVehicle, Capabilities, " & _
                                                    "LastModified, CreationDate, ClientChanged) " & _
                                                    "VALUES (@ID, @Type, @Picture, @Capacity, @FleetIDNumber, @Odometer, @VIN, @LicensePlateNumber, @Comments, @Make, @Model, @Year, @OwnedBy, @IsCompanyVehicle, @Capabilities, " & _
                                                    "@LastModified, @CreationDate, @ClientChanged)", connection, transaction)
                    command.Parameters.AddWithValue("@ID", item.ID)
                    If item.VehicleType Is Nothing Then
                        command.Parameters.AddWithValue("@Type", DBNull.Value)
                    Else
                        command.Parameters.AddWithValue("@Type", item.VehicleType.ID)
                    End If
                    command.Parameters.AddWithValue("@Capacity", item.Capacity)
                    command.Parameters.AddWithValue("@FleetIDNumber", item.FleetIDNumber)
                    command.Parameters.AddWithValue("@Odometer", item.Odometer)
                    command.Parameters.AddWithValue("@VIN", item.VIN)
                    command.Parameters.AddWithValue("@LicensePlateNumber", item.LicensePlateNumber)
                    command.Parameters.AddWithValue("@Comments", item.Comments)
                    command.Parameters.AddWithValue("@Make", item.Make)
                    command.Parameters.AddWithValue("@Model", item.Model)
                    command.Parameters.AddWithValue("@Year", item.Year.ToString())
                    command.Parameters.AddWithValue("@OwnedBy", item.OwnedBy)
                    command.Parameters.AddWithValue("@IsCompanyVehicle", item.IsCompanyVehicle)
                    command.Parameters.AddWithValue("@Capabilities", item.Capabilities)
                    command.Parameters.AddWithValue("@LastModified", item.LastModified.ToUniversalTimeForSQLParameter())
                    ' Set once from the current UTC time at insert. UpdateItem never rewrites it.
                    command.Parameters.AddWithValue("@CreationDate", DateTime.UtcNow)
                    command.Parameters.AddWithValue("@ClientChanged", True)
                    Dim PictureParam As SQLiteParameter = New SQLiteParameter("@Picture", DbType.Binary)
                    If item.Picture Is Nothing Then
                        PictureParam.Value = DBNull.Value
                    Else
                        Using stream As New MemoryStream
                            item.Picture.Save(stream, Imaging.ImageFormat.Png)
                            PictureParam.Value = stream.ToArray()
                        End Using
                    End If
                    command.Parameters.Add(PictureParam)
                    command.ExecuteNonQuery()
                    ' Assigned inside the same transaction, so a failed branch assignment also
                    ' undoes the inserted vehicle row.
                    Branches.AssignBranches(connection, item, item.Branches, transaction)
                    transaction.Commit()
                End Using
            End Using
        End Using
    End Sub
#End Region

End Class

''' <summary>
''' Data access for maintenance definitions, which are shared by vehicles and referenced from
''' VehicleMaintenanceLink rows by ID. Each write here is a single statement run without an explicit
''' transaction.
''' </summary>
Public Class VehicleMaintenanceItems
    Inherits DataAccess

#Region " Methods "
    Public Overrides ReadOnly Property ColumnMaxLengths() As System.Collections.Generic.Dictionary(Of String, Integer)
        Get
            ' Only Name has a length limit, at 50 characters.
            Return New Dictionary(Of String, Integer) From {{"Name", 50}}
        End Get
    End Property

    ''' <summary>
    ''' Returns the new, untouched VehicleMaintenance when no row matches.
    ''' Vehicles.GetMaintenanceItems relies on that non-null result when it copies Name and the
    ''' intervals. Archived rows are still returned.
    ''' </summary>
    Public Function GetItem(ByVal itemID As Guid) As VehicleMaintenance
        Dim result As New VehicleMaintenance
        Using connection As SQLiteConnection = GetConnection()
            Using command As New SQLiteCommand("SELECT * FROM VehicleMaintenance WHERE ID = @ID", connection)
                command.Parameters.AddWithValue("@ID", itemID)
                Using reader As SQLiteDataReader = command.ExecuteReader()
                    While reader.Read()
                        With result
                            .ID = reader.GetGuid("ID")
                            .Archived = reader.GetBooleanOrDefault("Archived")
                            .DateInterval = reader.GetIntegerOrDefault("DateInterval")
                            .LastModified = reader.GetDateTimeOrDefault("LastModified").ToLocalTime()
                            .LastModifiedBy = reader.GetGuidOrDefault("LastModifiedBy")
                            .MileageInterval = reader.GetIntegerOrDefault("MileageInterval")
                            .Name = reader.GetStringOrDefault("Name")
                            .SyncVersion = reader.GetLongOrDefault("SyncVersion")
                            .WhicheverComesFirst = reader.GetBooleanOrDefault("WhicheverComesFirst")
                        End With
                    End While
                End Using
            End Using
        End Using
        Return result
    End Function
    Public Function UpdateItem(ByVal item As VehicleMaintenance) As UpdateResult
        Return UpdateItem(item, True)
    End Function
    ''' <summary>
    ''' The sync version is always compared here, even when forcing. A mismatch stops the write only
    ''' when forceUpdate is False. A forced write over a mismatch still returns the
    ''' SyncVersionsDoNotMatch result, even though the row was updated.
    ''' </summary>
    Public Function UpdateItem(ByVal item As VehicleMaintenance, ByVal forceUpdate As Boolean) As UpdateResult
        Dim result As New UpdateResult()
        If item Is Nothing Then Return result
        result = UpdateResult.CompareSyncVersion("VehicleMaintenance", item.ID, item.SyncVersion)
        If result.Status = UpdateResult.UpdateStatus.SyncVersionsDoNotMatch And Not forceUpdate Then
            Return result
        Else
            Using connection As SQLiteConnection = GetConnection()
                Using command As New SQLiteCommand(String.Empty, connection)
                    ' Archived is taken from the item, so this update can also clear an earlier
                    ' archive. SyncVersion is not written.
                    command.CommandText = "UPDATE VehicleMaintenance " & _
                                            "SET " & _
                                                "Name = @Name, " & _
                                                "MileageInterval = @MileageInterval, " & _
                                                "DateInterval = @DateInterval, " & _
                                                "WhicheverComesFirst = @WhicheverComesFirst, " & _
                                                "Archived = @Archived, " & _
                                                "LastModified = @LastModified, " & _
                                                "ClientChanged = @ClientChanged " & _
                                            "WHERE ID = @ID"
                    command.Parameters.AddWithValue("@ID", item.ID)
                    command.Parameters.AddWithValue("@Name", item.Name)
                    command.Parameters.AddWithValue("@MileageInterval", item.MileageInterval)
                    command.Parameters.AddWithValue("@DateInterval", item.DateInterval)
                    command.Parameters.AddWithValue("@WhicheverComesFirst", item.WhicheverComesFirst)
                    command.Parameters.AddWithValue("@LastModified", item.LastModified.ToUniversalTimeForSQLParameter())
                    command.Parameters.AddWithValue("@Archived", item.Archived)
                    command.Parameters.AddWithValue("@ClientChanged", True)
                    command.ExecuteNonQuery()
                End Using
            End Using
            Return result
        End If
    End Function
    ''' <summary>
    ''' Soft delete through the Archived flag. Link rows that reference this definition are not
    ''' changed, and GetItem still loads it for them.
    ''' </summary>
    Public Sub ArchiveItem(ByVal itemID As Guid)
        Using connection As SQLiteConnection = GetConnection()
            Using command As New SQLiteCommand("UPDATE VehicleMaintenance Set Archived = 1, ClientChanged = 1 WHERE ID = @ID", connection)
                command.Parameters.AddWithValue("@ID", itemID)
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Archived is inserted as the literal 0, so item.Archived is ignored on create. The table gets
    ''' no CreationDate from this insert.
    ''' </summary>
    Public Sub CreateItem(ByVal item As VehicleMaintenance)
        Using connection As SQLiteConnection = GetConnection()
            Using command As New SQLiteCommand("INSERT INTO VehicleMaintenance " & _
                                                    "(ID, Name, MileageInterval, DateInterval, WhicheverComesFirst, Archived, " & _
                                                    "LastModified, ClientChanged) " & _
                                                    "VALUES (@ID, @Name, @MileageInterval, @DateInterval, @WhicheverComesFirst, 0, " & _
                                                    "@LastModified, @ClientChanged)", connection)
                command.Parameters.AddWithValue("@ID", item.ID)
                command.Parameters.AddWithValue("@Name", item.Name)
                command.Parameters.AddWithValue("@MileageInterval", item.MileageInterval)
                command.Parameters.AddWithValue("@DateInterval", item.DateInterval)
                command.Parameters.AddWithValue("@WhicheverComesFirst", item.WhicheverComesFirst)
                command.Parameters.AddWithValue("@LastModified", item.LastModified.ToUniversalTimeForSQLParameter())
                command.Parameters.AddWithValue("@ClientChanged", True)
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub
#End Region

End Class
