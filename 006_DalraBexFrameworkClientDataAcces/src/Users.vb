' Reads and writes user rows, user sessions and compensation totals in SQLite, each method opening
' its own connection through the DataAccess base or the shared Connection helper. GetItem turns a
' row into a User, decrypting the password, resolving branches through Branches and folding a
' signed comma list into PermissionsList; UpdateItem and CreateItem reverse that encoding and set
' ClientChanged. GetCompensation prices one user's orders and sessions into a User.Compensation,
' and GetTotalCompensationForAll runs it for many users in parallel, collecting into the instance
' field parallelAllUserCompensation under a lock. Option Compare Text makes the string = and <>
' operators here ignore case.
Option Compare Text

Imports System.Data.SQLite
Imports System.Drawing
Imports DalraBex.Framework
Imports DalraBex.Framework.CompilerExtensions

Partial Public Class Users
    Inherits DataAccess

    ''' <summary>
    ''' A fresh dictionary is built on every read, so a caller may change the returned map without
    ''' affecting later reads. Each entry caps the text length of one Users column; columns with no
    ''' entry, such as Address1 or City, get no cap from this map.
    ''' </summary>
    Public Overrides ReadOnly Property ColumnMaxLengths() As System.Collections.Generic.Dictionary(Of String, Integer)
        Get
            Dim maxLengths As New Dictionary(Of String, Integer)
            maxLengths.Add("Comments", 2000)
            maxLengths.Add("CompanyName", 50)
            maxLengths.Add("DriverLastPosition", 50)
            maxLengths.Add("EIN", 50)
            maxLengths.Add("Email", 50)
            maxLengths.Add("FirstName", 50)
            maxLengths.Add("LastName", 50)
            maxLengths.Add("MobileNumber", 50)
            maxLengths.Add("MobileOptions", 500)
            maxLengths.Add("Password", 50)
            maxLengths.Add("Permissions", 500)
            maxLengths.Add("SMSNumber", 50)
            maxLengths.Add("SSN", 50)
            maxLengths.Add("TimeZone", 50)
            maxLengths.Add("UserName", 50)
            Return maxLengths
        End Get
    End Property

    ''' <summary>
    ''' Loads every column including the picture, since the ignore list passed on is empty.
    ''' </summary>
    Public Function GetItem(ByVal itemID As Guid) As User
        Return GetItem(itemID, New String() {})
    End Function

    ''' <summary>
    ''' Fills a new User from the Users row with this ID. When no row matches, the loop body never
    ''' runs and the returned User keeps its constructor defaults rather than being Nothing.
    ''' propertiesToIgnore is only checked for the exact entry User.Picture, which skips decoding
    ''' the image blob, as LoadUsers does for lists.
    ''' </summary>
    Public Function GetItem(ByVal itemID As Guid, ByVal propertiesToIgnore() As String) As User
        Dim item As New User

        ' The same connection is reused for branch lookups while the reader is still open, so the
        ' Branches helpers run on this connection inside the read loop.
        Using connection As SQLiteConnection = GetConnection()
            Using command As New SQLiteCommand("SELECT * FROM Users WHERE ID = @ID", connection)
                command.Parameters.AddWithValue("@ID", itemID)
                Using reader As SQLiteDataReader = command.ExecuteReader
                    Do While reader.Read
                        ' Dates read below are stored in UTC and turned local with ToLocalTime;
                        ' UpdateItem and CreateItem convert them back with
                        ' ToUniversalTimeForSQLParameter, so both directions must change together.
                        item.ID = reader.GetGuid("ID")
                        item.Address1 = reader.GetStringOrDefault("Address1")
                        item.Address2 = reader.GetStringOrDefault("Address2")
                        item.AllowSMSUpdates = reader.GetBooleanOrDefault("AllowSMSUpdates")
                        item.Archived = reader.GetBooleanOrDefault("Archived")
                        ' Branches comes from the assignment records handled by Branches, not from
                        ' a column of this row; UpdateItem and CreateItem write it back through
                        ' Branches.AssignBranches.
                        item.Branches = Branches.GetAssignedBranches(connection, item).ToBranchString
                        item.City = reader.GetStringOrDefault("City")
                        item.Comments = reader.GetStringOrDefault("Comments")
                        item.CompanyName = reader.GetStringOrDefault("CompanyName")
                        item.Country = reader.GetStringOrDefault("Country")
                        item.CreationDate = reader.GetDateTimeOrDefault("CreationDate").ToLocalTime
                        item.DispatcherHourlyRate = reader.GetDecimalOrDefault("DispatcherHourlyRate")
                        item.DispatcherPackageRate = reader.GetDecimalOrDefault("DispatcherPackageRate")
                        item.DriverHourlyRate = reader.GetDecimalOrDefault("DriverHourlyRate")
                        item.DriverLastLocation = reader.GetGuidOrDefault("DriverLastLocation")
                        item.DriverLastSync = reader.GetDateTimeOrDefault("DriverLastSync").ToLocalTime
                        item.DriverPackageRate = reader.GetDecimalOrDefault("DriverPackageRate")
                        item.EIN = reader.GetStringOrDefault("EIN")
                        item.Email = reader.GetStringOrDefault("Email")
                        item.FirstName = reader.GetStringOrDefault("FirstName")
                        item.GrossCommissionRate = reader.GetDecimalOrDefault("GrossCommissionRate")
                        item.HiredDate = reader.GetDateTimeOrDefault("HiredDate").ToLocalTime
                        item.IsAdministrator = reader.GetBooleanOrDefault("IsAdministrator")
                        item.IsCompany = reader.GetBooleanOrDefault("IsCompany")
                        item.IsDispatcher = reader.GetBooleanOrDefault("IsDispatcher")
                        item.IsDriver = reader.GetBooleanOrDefault("IsDriver")
                        item.IsEmployee = reader.GetBooleanOrDefault("IsEmployee")
                        item.IsSubcontractor = reader.GetBooleanOrDefault("IsSubcontractor")
                        item.LastModified = reader.GetDateTimeOrDefault("LastModified").ToLocalTime
                        item.LastModifiedBy = reader.GetGuidOrDefault("LastModifiedBy")
                        item.LastName = reader.GetStringOrDefault("LastName")
                        item.LimitedUserAccount = reader.GetBooleanOrDefault("LimitedUserAccount")
                        item.LoggedInAsDispatcher = reader.GetBooleanOrDefault("LoggedInAsDispatcher")
                        item.LoggedInAsDriver = reader.GetBooleanOrDefault("LoggedInAsDriver")
                        item.MileageRate = reader.GetDecimalOrDefault("MileageRate")
                        item.MobileNumber = reader.GetStringOrDefault("MobileNumber")
                        item.MobileOptions = reader.GetStringOrDefault("MobileOptions")
                        ' The stored value is AES-encrypted with the same key string that
                        ' UpdateItem and CreateItem pass to Crypto.EncryptAES; changing the key in
                        ' one place and not the others leaves stored passwords unreadable here.
                        item.Password = reader.GetEncryptedStringOrDefault("Password", "YOUR_ENCRYPTION_KEY", Crypto.EncryptionMethod.AES)
                        item.PostalCode = reader.GetStringOrDefault("PostalCode")
                        item.PriceSet = reader.GetGuidOrDefault("PriceSet")
                        item.SMSNumber = reader.GetStringOrDefault("SMSNumber")
                        item.SSN = reader.GetStringOrDefault("SSN")
                        item.State = reader.GetStringOrDefault("State")
                        item.SyncVersion = reader.GetLongOrDefault("SyncVersion")
                        item.TimeZone = reader.GetStringOrDefault("TimeZone")
                        item.UserName = reader.GetStringOrDefault("UserName")

                        'Populate the AuthorizedBranches property
                        Dim viewableBranches As New List(Of Branch)
                        ' ViewableBranches holds a list of branch IDs in one text column. Each ID
                        ' is looked up and only branches that exist and are not archived are kept;
                        ' with the null-conditional a missing branch yields Nothing, which the If
                        ' treats as false, so it is skipped instead of throwing.
                        Dim viewableBranchIDs As List(Of Guid) = reader.GetStringOrDefault("ViewableBranches").ToGuidList
                        For Each ID In viewableBranchIDs
                            Dim viewableBranch As Branch = Branches.GetBranch(connection, ID)
                            If viewableBranch?.Archived = False Then
                                viewableBranches.Add(viewableBranch)
                            End If
                        Next
                        ' The kept branches are turned back into a string, so AuthorizedBranches
                        ' is a filtered copy of the stored column, and UpdateItem writes this
                        ' filtered string back, which drops archived or missing branch IDs on the
                        ' next save.
                        item.AuthorizedBranches = viewableBranches.ToBranchString
                        If item.AuthorizedBranches.Count = 0 Then item.AuthorizedBranches = String.Empty

                        'Get the image if it has not been excluded
                        If Not propertiesToIgnore.Contains("User.Picture") Then
                            ' Skipping the image avoids decoding a blob when a caller only needs
                            ' the other fields.
                            item.Picture = reader.GetImageOrDefault("Picture")
                        End If

                        'Permissions portion
                        item.Permissions = reader.GetStringOrDefault("Permissions")

                        ' Permissions is a comma list of signed integers: a positive number marks
                        ' that permission type denied and its negative marks it allowed, matching
                        ' what UpdateItem writes and what PermissionTypeAllowed tests. A key whose
                        ' number appears in neither sign keeps whatever default PermissionsList
                        ' already held.
                        If item.Permissions.IsNotNullOrEmpty Then
                            Dim PermissionsList() As String = item.Permissions.Split(CChar(","))
                            'Step through by key so we can use the default
                            For Each key As User.PermissionType In New List(Of User.PermissionType)(item.PermissionsList.Keys)
                                ' Worked example for key 7: a stored "7" alone sets it False; "-7"
                                ' sets it True; when both appear the first test changes nothing
                                ' and the next line sets True, so allowed wins; with neither it
                                ' keeps its default. The keys are copied into a new list so the
                                ' loop does not enumerate the live key collection while values are
                                ' assigned.
                                If PermissionsList.Contains(Convert.ToInt32(key).ToString) = True Then
                                    If PermissionsList.Contains((Convert.ToInt32(key) * -1).ToString) = False Then item.PermissionsList(key) = False
                                End If
                                If PermissionsList.Contains((Convert.ToInt32(key) * -1).ToString) = True Then item.PermissionsList(key) = True
                            Next
                        End If

                    Loop
                    reader.Close()
                End Using

            End Using
        End Using

        Return item
    End Function

    ''' <summary>
    ''' Finds the ID of the non-archived user with this user name, where NULL Archived counts as not
    ''' archived. When no row matches, the function reaches its end without a Return, so Visual
    ''' Basic gives the default Guid, Guid.Empty. The name comparison runs in SQLite, so Option
    ''' Compare Text has no effect on it.
    ''' </summary>
    Public Shared Function GetID(ByVal username As String) As Guid
        ' Shared, so the connection comes from Connection.GetConnection rather than the instance
        ' GetConnection.
        Using userConnection As SQLiteConnection = Connection.GetConnection()
            Using command As New SQLiteCommand("SELECT ID FROM Users WHERE UserName = @UserName AND (Archived = 0 OR Archived IS NULL)", userConnection)
                command.Parameters.AddWithValue("@UserName", username)
                Using reader As SQLiteDataReader = command.ExecuteReader
                    If reader.Read Then
                        Return reader.GetGuidOrDefault("ID")
                    End If
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Saves without checking SyncVersion, overwriting whatever is stored.
    ''' </summary>
    Public Function UpdateItem(ByVal item As User) As UpdateResult
        Return UpdateItem(item, True)
    End Function

    ''' <summary>
    ''' Writes the User back to its row and reassigns its branches in one transaction. The
    ''' permission check and the null check both return a fresh UpdateResult with nothing saved, so
    ''' callers must inspect the result. With forceUpdate False the stored SyncVersion is compared
    ''' first and a mismatch stops the save.
    ''' </summary>
    Public Function UpdateItem(ByVal item As User, ByVal forceUpdate As Boolean) As UpdateResult
        Dim successfulUpdate As New UpdateResult
        If UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.EditUsers) Then Return successfulUpdate
        If item Is Nothing Then Return successfulUpdate

        If forceUpdate = False Then
            ' successfulUpdate is replaced by the comparison result, which is also what gets
            ' returned after the save when the versions match.
            successfulUpdate = UpdateResult.CompareSyncVersion("Users", item.ID, item.SyncVersion)
            If successfulUpdate.Status = UpdateResult.UpdateStatus.SyncVersionsDoNotMatch Then Return successfulUpdate
        End If

        ' DriverLastLocation, DriverLastSync, LastModifiedBy and SyncVersion are not in this SET
        ' list, so values held in the User for them are never written back by this method.
        Dim query As String = "UPDATE Users SET FirstName = @FirstName, LastName = @LastName, UserName = @UserName, Password = @Password, Email = @Email, Picture = @Picture, Address1 = @Address1, Address2 = @Address2, City = @City, State = @State, PostalCode = @PostalCode, Country = @Country, IsSubcontractor = @IsSubcontractor, IsEmployee = @IsEmployee, IsCompany = @IsCompany, CompanyName = @CompanyName, HiredDate = @HiredDate, SSN = @SSN, EIN = @EIN, LoggedInAsDispatcher = @LoggedInAsDispatcher, LoggedInAsDriver = @LoggedInAsDriver, MobileNumber = @MobileNumber, SMSNumber = @SMSNumber, IsDriver = @IsDriver, IsDispatcher = @IsDispatcher, IsAdministrator = @IsAdministrator, LimitedUserAccount = @LimitedUserAccount, AllowSMSUpdates = @AllowSMSUpdates, DispatcherHourlyRate = @DispatcherHourlyRate, DispatcherPackageRate = @DispatcherPackageRate, DriverHourlyRate = @DriverHourlyRate, MileageRate = @MileageRate, DriverPackageRate = @DriverPackageRate, GrossCommissionRate = @GrossCommissionRate, PriceSet = @PriceSet, TimeZone = @TimeZone, Comments = @Comments, MobileOptions = @MobileOptions, Permissions = @Permissions, ViewableBranches = @ViewableBranches, Archived = @Archived, LastModified = @LastModified, CreationDate = @CreationDate, ClientChanged = @ClientChanged WHERE ID = @ID"

        Using localConnection As SQLiteConnection = GetConnection()
            ' The row update and the branch reassignment both run under this transaction; if
            ' either throws before Commit, disposing the uncommitted transaction rolls the row
            ' change back.
            Using transaction As SQLiteTransaction = localConnection.BeginTransaction
                Using command As New SQLiteCommand(query, localConnection, transaction)
                    command.Parameters.AddWithValue("@ID", item.ID)
                    command.Parameters.AddWithValue("@FirstName", item.FirstName)
                    command.Parameters.AddWithValue("@LastName", item.LastName)
                    command.Parameters.AddWithValue("@UserName", item.UserName)
                    ' A new ciphertext is written on every save, even when the password did not
                    ' change, using the key that GetItem decrypts with.
                    Dim encryptedPassword As String = Crypto.EncryptAES(item.Password, "YOUR_ENCRYPTION_KEY")
                    command.Parameters.AddWithValue("@Password", encryptedPassword)
                    command.Parameters.AddWithValue("@Email", item.Email)

                    ' The picture is bound as a binary parameter: Nothing becomes SQL NULL,
                    ' otherwise the image is re-encoded as PNG bytes whatever its source format,
                    ' and GetItem and GetPicture decode those bytes.
                    Dim pictureParameter As New SQLite.SQLiteParameter("@Picture", System.Data.DbType.Binary)
                    If item.Picture Is Nothing Then
                        pictureParameter.Value = DBNull.Value
                    Else
                        Using stream As New IO.MemoryStream
                            item.Picture.Save(stream, Imaging.ImageFormat.Png)
                            pictureParameter.Value = stream.ToArray()
                        End Using
                    End If
                    command.Parameters.Add(pictureParameter)

                    command.Parameters.AddWithValue("@IsSubcontractor", item.IsSubcontractor)
                    command.Parameters.AddWithValue("@IsEmployee", item.IsEmployee)
                    command.Parameters.AddWithValue("@IsCompany", item.IsCompany)
                    command.Parameters.AddWithValue("@CompanyName", item.CompanyName)
                    command.Parameters.AddWithValue("@Address1", item.Address1)
                    command.Parameters.AddWithValue("@Address2", item.Address2)
                    command.Parameters.AddWithValue("@City", item.City)
                    command.Parameters.AddWithValue("@State", item.State)
                    command.Parameters.AddWithValue("@PostalCode", item.PostalCode)
                    command.Parameters.AddWithValue("@Country", item.Country)
                    ' Local DateTime values are converted to UTC for storage, mirroring the
                    ' ToLocalTime calls in GetItem.
                    command.Parameters.AddWithValue("@HiredDate", item.HiredDate.ToUniversalTimeForSQLParameter)
                    command.Parameters.AddWithValue("@SSN", item.SSN)
                    command.Parameters.AddWithValue("@EIN", item.EIN)
                    command.Parameters.AddWithValue("@LoggedInAsDispatcher", item.LoggedInAsDispatcher)
                    command.Parameters.AddWithValue("@LoggedInAsDriver", item.LoggedInAsDriver)
                    command.Parameters.AddWithValue("@MobileNumber", item.MobileNumber)
                    command.Parameters.AddWithValue("@SMSNumber", item.SMSNumber)
                    command.Parameters.AddWithValue("@IsDriver", item.IsDriver)
                    command.Parameters.AddWithValue("@IsDispatcher", item.IsDispatcher)
                    command.Parameters.AddWithValue("@IsAdministrator", item.IsAdministrator)
                    command.Parameters.AddWithValue("@LimitedUserAccount", item.LimitedUserAccount)
                    command.Parameters.AddWithValue("@AllowSMSUpdates", item.AllowSMSUpdates)
                    command.Parameters.AddWithValue("@DispatcherHourlyRate", item.DispatcherHourlyRate)
                    command.Parameters.AddWithValue("@DispatcherPackageRate", item.DispatcherPackageRate)
                    command.Parameters.AddWithValue("@DriverHourlyRate", item.DriverHourlyRate)
                    command.Parameters.AddWithValue("@MileageRate", item.MileageRate)
                    command.Parameters.AddWithValue("@DriverPackageRate", item.DriverPackageRate)
                    command.Parameters.AddWithValue("@GrossCommissionRate", item.GrossCommissionRate)
                    command.Parameters.AddWithValue("@PriceSet", item.PriceSet)
                    command.Parameters.AddWithValue("@TimeZone", item.TimeZone)
                    command.Parameters.AddWithValue("@Comments", item.Comments)
                    command.Parameters.AddWithValue("@MobileOptions", item.MobileOptions)

                    ' Serialises PermissionsList into the signed comma list GetItem parses: a True
                    ' value is written as the negated enum number and a False one as the positive
                    ' number. Example: entries 3 True and 5 False become "-3,5". Every key in the
                    ' dictionary is written, in its enumeration order.
                    command.Parameters.AddWithValue("@Permissions", String.Join(",", (From kvp As KeyValuePair(Of User.PermissionType, Boolean) In item.PermissionsList
                                                                                      Select If(kvp.Value = True, (Convert.ToInt32(kvp.Key) * -1).ToString, Convert.ToInt32(kvp.Key).ToString)).ToArray))

                    ' AuthorizedBranches is stored under the ViewableBranches column name.
                    command.Parameters.AddWithValue("@ViewableBranches", item.AuthorizedBranches)
                    command.Parameters.AddWithValue("@Archived", item.Archived)
                    command.Parameters.AddWithValue("@LastModified", item.LastModified.ToUniversalTimeForSQLParameter)
                    command.Parameters.AddWithValue("@CreationDate", item.CreationDate.ToUniversalTimeForSQLParameter)
                    ' ClientChanged marks the row as changed on this side; ArchiveItem,
                    ' RestoreItem and the session methods set the same flag.
                    command.Parameters.AddWithValue("@ClientChanged", True)

                    command.ExecuteNonQuery()
                    ' Branches.AssignBranches receives the same connection and transaction, so the
                    ' branch records commit or roll back together with the row.
                    Branches.AssignBranches(localConnection, item, item.Branches, transaction)
                    transaction.Commit()
                End Using
            End Using
        End Using

        Return successfulUpdate
    End Function

    ''' <summary>
    ''' Soft-deletes the user by setting Archived and removes its branch assignments in one
    ''' transaction; the row stays, so GetItem can still load it.
    ''' </summary>
    Public Sub ArchiveItem(ByVal itemID As Guid)
        If UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.ArchiveUsers) Then Exit Sub
        Using connection As SQLiteConnection = GetConnection()
            Using transaction As SQLiteTransaction = connection.BeginTransaction
                Using command As New SQLiteCommand("UPDATE Users SET Archived = 1, ClientChanged = 1 WHERE ID = @ID", connection, transaction)
                    command.Parameters.AddWithValue("@ID", itemID)
                    command.ExecuteNonQuery()
                    ' Because assignments are removed here, a user brought back by RestoreItem has
                    ' no branches until they are assigned again, for example through UpdateItem.
                    Branches.UnassignBranches(connection, Branch.RecordType.User, itemID, transaction)
                    transaction.Commit()
                End Using
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Clears Archived without a transaction and without touching branch assignments. It is gated
    ''' on EditUsers, not ArchiveUsers, so a caller allowed to edit but not archive can still
    ''' restore.
    ''' </summary>
    Public Sub RestoreItem(ByVal itemID As Guid)
        If UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.EditUsers) Then Exit Sub
        Using connection As SQLiteConnection = GetConnection()
            Using command As New SQLiteCommand("UPDATE Users SET Archived = 0, ClientChanged = 1 WHERE (ID = @ID)", connection)
                command.Parameters.AddWithValue("@ID", itemID)
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Inserts a full Users row and assigns branches inside one transaction after checking
    ''' AddUsers; a denied caller gets no signal since this is a Sub. item.ID must already be set by
    ''' the caller, as nothing here generates it.
    ''' </summary>
    Public Sub CreateItem(ByVal item As User)
        If UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.AddUsers) Then Exit Sub
        Using connection As SQLiteConnection = GetConnection()
            Using transaction As SQLiteTransaction = connection.BeginTransaction
                Using command As New SQLiteCommand("INSERT INTO Users (ID, FirstName, LastName, UserName, Password, Email, Picture, IsSubcontractor, IsEmployee, IsCompany, CompanyName, HiredDate, SSN, EIN, LoggedInAsDispatcher, Address1, Address2, City, State, PostalCode, Country, LoggedInAsDriver, MobileNumber, SMSNumber, DriverLastLocation, DriverLastSync, IsDriver, IsDispatcher, IsAdministrator, LimitedUserAccount, AllowSMSUpdates, DispatcherHourlyRate, DispatcherPackageRate, DriverHourlyRate, MileageRate, DriverPackageRate, GrossCommissionRate, PriceSet, TimeZone, Comments, MobileOptions, Permissions, ViewableBranches, Archived, LastModified, CreationDate, ClientChanged) VALUES (@ID, @FirstName, @LastName, @UserName, @Password, @Email, @Picture, @IsSubcontractor, @IsEmployee, @IsCompany, @CompanyName, @HiredDate, @SSN, @EIN, @LoggedInAsDispatcher, @Address1, @Address2, @City, @State, @PostalCode, @Country, @LoggedInAsDriver, @MobileNumber, @SMSNumber, @DriverLastLocation, @DriverLastSync, @IsDriver, @IsDispatcher, @IsAdministrator, @LimitedUserAccount, @AllowSMSUpdates, @DispatcherHourlyRate, @DispatcherPackageRate, @DriverHourlyRate, @MileageRate, @DriverPackageRate, @GrossCommissionRate, @PriceSet, @TimeZone, @Comments, @MobileOptions, @Permissions, @ViewableBranches, @Archived, @LastModified, @CreationDate, @ClientChanged)", connection, transaction)
                    command.Parameters.AddWithValue("@ID", item.ID)
                    command.Parameters.AddWithValue("@FirstName", item.FirstName)
                    command.Parameters.AddWithValue("@LastName", item.LastName)
                    command.Parameters.AddWithValue("@UserName", item.UserName)
                    Dim encryptedPassword As String = Crypto.EncryptAES(item.Password, "YOUR_ENCRYPTION_KEY")
                    command.Parameters.AddWithValue("@Password", encryptedPassword)
                    command.Parameters.AddWithValue("@Email", item.Email)

                    Dim pictureParameter As New SQLite.SQLiteParameter("@Picture", System.Data.DbType.Binary)
                    If item.Picture Is Nothing Then
                        pictureParameter.Value = DBNull.Value
                    Else
                        Using stream As New IO.MemoryStream
                            item.Picture.Save(stream, Imaging.ImageFormat.Png)
                            pictureParameter.Value = stream.ToArray()
                        End Using
                    End If
                    command.Parameters.Add(pictureParameter)

                    command.Parameters.AddWithValue("@IsSubcontractor", item.IsSubcontractor)
                    command.Parameters.AddWithValue("@IsEmployee", item.IsEmployee)
                    command.Parameters.AddWithValue("@IsCompany", item.IsCompany)
                    command.Parameters.AddWithValue("@CompanyName", item.CompanyName)
                    command.Parameters.AddWithValue("@Address1", item.Address1)
                    command.Parameters.AddWithValue("@Address2", item.Address2)
                    command.Parameters.AddWithValue("@City", item.City)
                    command.Parameters.AddWithValue("@State", item.State)
                    command.Parameters.AddWithValue("@PostalCode", item.PostalCode)
                    command.Parameters.AddWithValue("@Country", item.Country)
                    command.Parameters.AddWithValue("@HiredDate", item.HiredDate.ToUniversalTimeForSQLParameter)
                    command.Parameters.AddWithValue("@SSN", item.SSN)
                    command.Parameters.AddWithValue("@EIN", item.EIN)
                    command.Parameters.AddWithValue("@LoggedInAsDispatcher", item.LoggedInAsDispatcher)
                    command.Parameters.AddWithValue("@LoggedInAsDriver", item.LoggedInAsDriver)
                    command.Parameters.AddWithValue("@MobileNumber", item.MobileNumber)
                    command.Parameters.AddWithValue("@SMSNumber", item.SMSNumber)
                    ' A new user starts with no last driver location or sync time, and UpdateItem
                    ' never writes these columns either.
                    command.Parameters.AddWithValue("@DriverLastLocation", DBNull.Value)
                    command.Parameters.AddWithValue("@DriverLastSync", DBNull.Value)
                    command.Parameters.AddWithValue("@IsDriver", item.IsDriver)
                    command.Parameters.AddWithValue("@IsDispatcher", item.IsDispatcher)
                    command.Parameters.AddWithValue("@IsAdministrator", item.IsAdministrator)
                    command.Parameters.AddWithValue("@LimitedUserAccount", item.LimitedUserAccount)
                    command.Parameters.AddWithValue("@AllowSMSUpdates", item.AllowSMSUpdates)
                    command.Parameters.AddWithValue("@DispatcherHourlyRate", item.DispatcherHourlyRate)
                    command.Parameters.AddWithValue("@DispatcherPackageRate", item.DispatcherPackageRate)
                    command.Parameters.AddWithValue("@DriverHourlyRate", item.DriverHourlyRate)
                    command.Parameters.AddWithValue("@MileageRate", item.MileageRate)
                    command.Parameters.AddWithValue("@DriverPackageRate", item.DriverPackageRate)
                    command.Parameters.AddWithValue("@GrossCommissionRate", item.GrossCommissionRate)
                    command.Parameters.AddWithValue("@PriceSet", item.PriceSet)
                    ' In Visual Basic a Nothing string compares equal to "", so both Nothing and
                    ' "" store an empty string here; UpdateItem has no such guard and binds
                    ' TimeZone as it is.
                    command.Parameters.AddWithValue("@TimeZone", IIf(item.TimeZone = Nothing, "", item.TimeZone).ToString)
                    command.Parameters.AddWithValue("@Comments", item.Comments)
                    command.Parameters.AddWithValue("@MobileOptions", item.MobileOptions)

                    ' Same signed encoding as in UpdateItem; both copies must change together with
                    ' the parser in GetItem.
                    command.Parameters.AddWithValue("@Permissions", String.Join(",", (From kvp As KeyValuePair(Of User.PermissionType, Boolean) In item.PermissionsList
                                                                                      Select If(kvp.Value = True, (Convert.ToInt32(kvp.Key) * -1).ToString, Convert.ToInt32(kvp.Key).ToString)).ToArray))

                    command.Parameters.AddWithValue("@ViewableBranches", item.AuthorizedBranches)
                    command.Parameters.AddWithValue("@Archived", item.Archived)
                    command.Parameters.AddWithValue("@LastModified", item.LastModified.ToUniversalTimeForSQLParameter)
                    command.Parameters.AddWithValue("@CreationDate", item.CreationDate.ToUniversalTimeForSQLParameter)
                    command.Parameters.AddWithValue("@ClientChanged", True)
                    command.ExecuteNonQuery()
                    Branches.AssignBranches(connection, item, item.Branches, transaction)
                    transaction.Commit()
                End Using
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Returns True when another non-archived user already has this name, compared without case
    ''' through COLLATE NOCASE. existingID excludes the user being edited, so keeping its own name
    ''' does not count; for a new user pass an ID no row has. Archived users never block a name.
    ''' </summary>
    Public Function UserNameExists(ByVal userName As String, ByVal existingID As Guid) As Boolean
        Using connection As SQLiteConnection = GetConnection()
            Using command As New SQLiteCommand("SELECT UserName FROM Users WHERE (UserName = @UserName COLLATE NOCASE) AND (ID <> @ID) AND (Archived = 0 OR Archived IS NULL)", connection)
                command.Parameters.AddWithValue("@UserName", userName)
                command.Parameters.AddWithValue("@ID", existingID)
                Using reader As SQLiteDataReader = command.ExecuteReader
                    Return reader.Read
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Looks up the price set with this exact name among rows whose Type is 1; Guid.Empty comes
    ''' back when none matches, and with several matches the first row read wins.
    ''' </summary>
    Public Function PriceSetIDFromName(ByVal name As String) As Guid
        Using connection As SQLiteConnection = GetConnection()
            Using command As New SQLiteCommand("SELECT ID FROM PriceSets WHERE (Name = @Name) AND (Type = 1)", connection)
                command.Parameters.AddWithValue("@Name", name)
                Using reader As SQLiteDataReader = command.ExecuteReader
                    If reader.Read Then
                        Return reader.GetGuid("ID")
                    End If
                End Using
            End Using
        End Using
        Return Guid.Empty
    End Function

    ''' <summary>
    ''' The name is built in SQL, and TRIM removes the joining space when one part is empty, so
    ''' FirstName "Ann" with an empty LastName gives "Ann". In SQLite, || with a NULL operand yields
    ''' NULL, so a NULL part leaves GetStringOrDefault to supply its default. An unknown ID returns
    ''' String.Empty.
    ''' </summary>
    Public Shared Function GetFullName(ByVal itemID As Guid) As String
        Using userConnection As SQLiteConnection = Connection.GetConnection()
            Using command As New SQLiteCommand("SELECT TRIM(FirstName || ' ' || LastName) AS FullName FROM Users WHERE ID = @ID", userConnection)
                command.Parameters.AddWithValue("@ID", itemID)
                Using reader As SQLiteDataReader = command.ExecuteReader
                    Do While reader.Read
                        Return reader.GetStringOrDefault("FullName")
                    Loop
                End Using
            End Using
        End Using
        Return String.Empty
    End Function

    ''' <summary>
    ''' Returns non-archived users ordered by last, first and user name without case. With
    ''' includeInactive False, limited accounts are also left out, keeping rows whose
    ''' LimitedUserAccount is 0 or NULL. Each row is loaded fully through GetItem, minus the
    ''' picture, on a separate connection, so n users cost n extra queries plus their branch
    ''' lookups.
    ''' </summary>
    Public Function LoadUsers(ByVal includeInactive As Boolean) As List(Of User)
        Dim list As New List(Of User)
        Using connection = GetConnection()
            Using command As New SQLiteCommand(String.Format("SELECT ID FROM Users WHERE {0}((Archived = 0) OR (Archived IS NULL)) ORDER BY LastName COLLATE NOCASE, FirstName COLLATE NOCASE, UserName COLLATE NOCASE", If(includeInactive, "", "((LimitedUserAccount = 0) OR (LimitedUserAccount IS NULL)) AND ")), connection)
                Using reader As SQLiteDataReader = command.ExecuteReader()
                    Do While reader.Read
                        ' An exception while loading one user is swallowed and that user is left
                        ' out, so the list can be shorter than the number of matching rows without
                        ' any error reaching the caller.
                        Try
                            list.Add(GetItem(reader.GetGuid("ID"), New String() {"User.Picture"}))
                        Catch
                        End Try
                    Loop
                End Using
            End Using
        End Using
        Return list
    End Function

    ''' <summary>
    ''' Counts users that are neither limited nor archived, treating NULL in either column as 0.
    ''' </summary>
    Public Function ActiveUserCount() As Long
        Using connection As SQLiteConnection = GetConnection()
            Using command As New SQLiteCommand("SELECT COUNT(*) FROM Users WHERE ((LimitedUserAccount = 0) OR (LimitedUserAccount IS NULL)) AND ((Archived = 0) OR (Archived IS NULL))", connection)
                ' COUNT(*) comes back from System.Data.SQLite as a 64-bit integer, which is why
                ' DirectCast to Long succeeds.
                Return DirectCast(command.ExecuteScalar(), Long)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Unlike ActiveUserCount, LimitedUserAccount must be exactly 0, so a user whose flag is NULL
    ''' is not counted. Example: three unarchived rows with flags 0, NULL and 1 give 2 active users
    ''' but 1 billable user.
    ''' </summary>
    Public Function BillableUserCount() As Long
        Using connection As SQLiteConnection = GetConnection()
            Using command As New SQLiteCommand("SELECT COUNT(*) FROM Users WHERE (LimitedUserAccount = 0) AND ((Archived = 0) OR (Archived IS NULL))", connection)
                Return DirectCast(command.ExecuteScalar(), Long)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Returns ID, driver flag and names of driver users, sorted in memory by CompareUsersByName
    ''' rather than in SQL. Archived must be exactly 0 here, so drivers whose Archived is NULL are
    ''' left out, unlike most other queries in this class.
    ''' </summary>
    Public Function LoadDriverDataLite() As List(Of LiteUser)
        Dim list As New List(Of LiteUser)
        Using connection = GetConnection()
            Using command As New SQLiteCommand("SELECT ID, LoggedInAsDriver, FirstName, LastName FROM Users WHERE (IsDriver = 1) AND (Archived = 0)", connection)
                Using reader As SQLiteDataReader = command.ExecuteReader()
                    Do While reader.Read
                        Dim liteUser As LiteUser
                        liteUser = New LiteUser()
                        liteUser.ID = reader.GetGuid("ID")
                        liteUser.LoggedInAsDriver = reader.GetBooleanOrDefault("LoggedInAsDriver")
                        liteUser.FirstName = reader.GetStringOrDefault("FirstName")
                        liteUser.LastName = reader.GetStringOrDefault("LastName")
                        list.Add(liteUser)
                    Loop
                End Using
            End Using
        End Using

        list.Sort(AddressOf CompareUsersByName)

        Return list
    End Function

    ''' <summary>
    ''' Same fields as LoadDriverDataLite but for every non-archived user, NULL counting as not
    ''' archived, ordered by first name in SQL with no in-memory sort.
    ''' </summary>
    Public Function LoadUserDataLite() As List(Of LiteUser)
        Dim list As New List(Of LiteUser)
        Using connection = GetConnection()
            Using command As New SQLiteCommand("SELECT ID, LoggedInAsDriver, FirstName, LastName FROM Users WHERE ((Archived = 0) OR (Archived IS NULL)) ORDER BY FirstName COLLATE NOCASE", connection)
                Using reader As SQLiteDataReader = command.ExecuteReader()
                    Do While reader.Read
                        Dim liteUser As LiteUser
                        liteUser = New LiteUser()
                        liteUser.ID = reader.GetGuid("ID")
                        liteUser.LoggedInAsDriver = reader.GetBooleanOrDefault("LoggedInAsDriver")
                        liteUser.FirstName = reader.GetStringOrDefault("FirstName")
                        liteUser.LastName = reader.GetStringOrDefault("LastName")
                        list.Add(liteUser)
                    Loop
                End Using
            End Using
        End Using
        Return list
    End Function

    ''' <summary>
    ''' Comparison for List.Sort over the LiteUser ToString text. A Nothing name sorts before any
    ''' other name and two Nothings are equal; otherwise String.CompareTo orders them by the current
    ''' culture, which Option Compare Text does not affect.
    ''' </summary>
    Private Shared Function CompareUsersByName(ByVal UserX As LiteUser, ByVal UserY As LiteUser) As Integer
        Dim UserXName As String = UserX.ToString
        Dim UserYName As String = UserY.ToString

        If UserXName Is Nothing Then
            If UserYName Is Nothing Then
                ' If UserX is Nothing And UserY is nothing they're
                ' equal.
                Return 0
            Else
                ' If UserX is Nothing and UserY is something, UserY
                ' is "greater".
                Return -1
            End If
        Else
            ' If UserX is not Nothing...
            '
            If UserYName Is Nothing Then
                ' ...and UserY is Nothing, UserX is "greater".
                Return 1
            Else
                ' ...and UserY is not Nothing, compare the Names.
                Return UserXName.CompareTo(UserYName)
            End If
        End If
    End Function

    ''' <summary>
    ''' Checks the permission for UserPermissions.CurrentUserID.
    ''' </summary>
    Friend Function PermissionTypeAllowed(ByVal permissionType As Integer) As Boolean
        Return PermissionTypeAllowed(UserPermissions.CurrentUserID, permissionType)
    End Function

    ''' <summary>
    ''' Answers from the cache when an entry exists for this user and permission number; otherwise
    ''' the lambda reads the Permissions column and its answer is stored with 120 as the cache
    ''' duration argument. A change saved through UpdateItem is not seen here until
    ''' ResetPermissionCache removes the matching keys or the cached entry is gone.
    ''' </summary>
    Friend Function PermissionTypeAllowed(ByVal userID As Guid, ByVal permissionType As Integer) As Boolean
        'Reads the user's permissions from the database (cached) and determines if the permission is allowed
        Return Cache.GetObjectFromCache(Of Boolean)(String.Format("Users.PermissionTypeAllowed.{0}.{1}", userID, permissionType), 120, _
                                               Function()
                                                   Using connection = GetConnection()
                                                       Using command As New SQLiteCommand("SELECT Permissions FROM Users WHERE ID = @ID", connection)
                                                           ' An empty userID falls back to the CurrentUserID
                                                           ' stored in the AppDomain, and if that is also empty
                                                           ' the permission is refused. The cache key was
                                                           ' already formed from the incoming value, so it
                                                           ' still holds the empty Guid.
                                                           If userID = Nothing Then
                                                               userID = AppDomain.CurrentDomain.GetData("CurrentUserID")
                                                           End If
                                                           If userID = Nothing Then Return False
                                                           command.Parameters.AddWithValue("@ID", userID)
                                                           Using reader As SQLiteDataReader = command.ExecuteReader()
                                                               Do While reader.Read
                                                                   If reader.IsDBNull(0) Then Return True 'This is "permitted" as despite the error it is acceptable
                                                                   ' The column is the signed list UpdateItem writes,
                                                                   ' and only the positive form of the number means
                                                                   ' denied: for permissionType 4, "-4,7" allows and
                                                                   ' "4,7" denies. If no row matches, the loop never
                                                                   ' runs and the lambda reaches its end, returning the
                                                                   ' Boolean default False.
                                                                   Dim Permissions() As String = reader.GetString(0).Split(CChar(","))
                                                                   If Permissions.Contains(permissionType.ToString) Then Return False
                                                                   Return True
                                                               Loop
                                                           End Using
                                                       End Using
                                                   End Using
                                               End Function)
    End Function

    ''' <summary>
    ''' Removes cached PermissionTypeAllowed answers for the user and each listed permission number;
    ''' the key format must stay identical to the one built in PermissionTypeAllowed or nothing will
    ''' be removed.
    ''' </summary>
    Public Sub ResetPermissionCache(ByVal userID As Guid, ByVal ParamArray permissionTypes() As Integer)
        For Each PermissionType In permissionTypes
            Cache.RemoveItem(String.Format("Users.PermissionTypeAllowed.{0}.{1}", userID, PermissionType))
        Next
    End Sub

    ''' <summary>
    ''' Lists IDs of non-archived Tracking orders whose current assigned driver is this user and
    ''' whose Status is below 3; empty GUIDs read from the column are dropped.
    ''' </summary>
    Public Function CurrentAssignments(ByVal userID As Guid) As List(Of Guid)
        Dim list As New List(Of Guid)
        Using connection As SQLiteConnection = GetConnection()
            Using command As New SQLiteCommand("SELECT ID FROM Tracking WHERE (CurrentAssignedDriverID = @CurrentAssignedDriverID) AND (Status < 3) AND (Archived = 0 OR Archived IS NULL)", connection)
                command.Parameters.AddWithValue("@CurrentAssignedDriverID", userID)
                Using reader As SQLiteDataReader = command.ExecuteReader()
                    Do While reader.Read
                        Dim ID As Guid = reader.GetGuid("ID")
                        If ID <> Nothing Then
                            list.Add(ID)
                        End If
                    Loop
                End Using
            End Using
        End Using
        Return list
    End Function

    ''' <summary>
    ''' Returns the stored picture of a non-archived user as a Bitmap; an unknown ID, an archived
    ''' user or a NULL column, which ExecuteScalar gives as DBNull rather than bytes, all return
    ''' Nothing.
    ''' </summary>
    Public Function GetPicture(ByVal userID As Guid) As Image
        Using connection As SQLiteConnection = GetConnection()
            Using command As New SQLiteCommand("SELECT Picture FROM Users WHERE ID = @ID AND ((Archived = 0) OR (Archived IS NULL))", connection)
                command.Parameters.AddWithValue("@ID", userID)
                Dim userPicture As Object = command.ExecuteScalar()
                If TypeOf userPicture Is Byte() Then
                    ' The stream stays open for the bitmap's life, as Bitmap requires.
                    Return New Bitmap(New System.IO.MemoryStream(CType(userPicture, Byte())))
                End If
            End Using
        End Using
        Return Nothing
    End Function

    ''' <summary>
    ''' Result of GetTotalCompensationForAll: one UserItemized per user holding that user's
    ''' GrandTotal, with TotalCompensation as their sum.
    ''' </summary>
    Public Class CompensationForAllWithDetail
        Public TotalCompensation As Decimal
        Public Users As List(Of UserItemized)
        Public Sub New()
            Users = New List(Of UserItemized)
        End Sub
        ''' <summary>
        ''' Pairs a user ID with the compensation total computed for that user.
        ''' </summary>
        Public Class UserItemized
            Public UserID As Guid
            Public Compensation As Decimal
            Public Sub New(ByVal User As Guid, ByVal CompensationForUser As Decimal)
                UserID = User
                Compensation = CompensationForUser
            End Sub
        End Class
    End Class
    ''' <summary>
    ''' Totals pay for one user over a date range, as dispatcher and as driver. Orders are found in
    ''' Tracking by the date column chosen through DateType and each is priced by
    ''' Orders.GetUserCompensation; session hours come from UserSessions and are priced with the
    ''' user's hourly rates here. Amounts accumulate into one User.Compensation, and the Total and
    ''' GrandTotal fields are only summed after each role's passes, so the order of the steps below
    ''' matters.
    ''' </summary>
    Public Function GetCompensation(ByVal user As User, ByVal startDate As DateTime, ByVal endDate As DateTime, ByVal useFullDays As Boolean, ByVal IncludeFullOrderDetails As Boolean, ByVal OnlyCompleted As Boolean, ByVal DateType As Enumerations.Reports.OrderDateTypes, ByVal propertiesToIgnore As String()) As User.Compensation
        Dim returnValue As New User.Compensation
        ' The column name is spliced into the SQL text, since parameters cannot stand for
        ' identifiers; every query below uses it both for the range filter and the ORDER BY.
        Dim strDateType As String = Enumerations.Reports.OrderDateFieldName(DateType)
        ' OnlyCompleted narrows orders to Status 3 or 5; otherwise statuses 0, 1, 2, 3 and 5
        ' count, so any order with another status, such as 4, is never included.
        Dim CompletedValue As String = If(OnlyCompleted = True, "Status IN (3, 5)", "Status IN (0, 1, 2, 3, 5)")
        ' With useFullDays the range widens to whole local days: a start at 15:30 becomes 00:00 of
        ' that day and an end at 09:00 becomes 23:59:59.999 of its day. Both bounds are then
        ' converted to UTC to match stored order and session times.
        startDate = If(useFullDays = False, startDate.ToUniversalTime, startDate.Date.ToUniversalTime)
        endDate = If(useFullDays = False, endDate.ToUniversalTime, endDate.Date.AddDays(1).AddMilliseconds(-1).ToUniversalTime)
        ' Session times are compared in local time, so the range is also kept in local time.
        Dim localStartDate As DateTime = startDate.ToLocalTime
        ' These local copies are used for clamping session times after those are turned local,
        ' while the UTC bounds go to the SQL parameters.
        Dim localEndDate As DateTime = endDate.ToLocalTime

        ' The rates are copied into the result so a report can show what the totals were priced
        ' at; the pricing below still reads rates from user directly.
        returnValue.DispatcherTimeRate = user.DispatcherHourlyRate
        returnValue.DispatcherOrdersRate = user.DispatcherPackageRate
        returnValue.DriverTimeRate = user.DriverHourlyRate
        returnValue.DriverOrdersRate = user.DriverPackageRate
        returnValue.DriverDistanceRate = user.MileageRate

        Using connection As SQLiteConnection = GetConnection()
            Using command As New SQLiteCommand With {.Connection = connection}
                ' The mileage method setting is cached under its own key with 30 as the duration
                ' argument; a missing or non-numeric setting parses to 0, which turns off
                ' session-based mileage below.
                Dim mileageCalculationMethod As Integer = Cache.GetObjectFromCache(Of Integer)("CompanySettings.DriverMileageCalculationMethod", 30, Function() As Integer
                                                                                                                                                           Dim returnint As Integer
                                                                                                                                                           Integer.TryParse(CompanySettings.LoadSetting("DriverMileageCalculationMethod"), returnint)
                                                                                                                                                           Return returnint
                                                                                                                                                       End Function)
                'Get orders where the user has misc compensation in connection with an order, but was not dispatched by that user
                command.CommandText = "SELECT Tracking.ID FROM Tracking INNER JOIN OrdersUsersMiscCompensation ON Tracking.ID = OrdersUsersMiscCompensation.OrderID WHERE (OrdersUsersMiscCompensation.UserID = @UserID) AND (DispatchedBy <> @UserID) AND ((OrdersUsersMiscCompensation.Archived = 0) OR (OrdersUsersMiscCompensation.Archived IS NULL)) AND (" & strDateType & " BETWEEN @StartDate AND @EndDate) AND " & CompletedValue & " AND ((Tracking.Archived = 0) OR (Tracking.Archived IS NULL)) ORDER BY " & strDateType
                ' These parameters are added once and reused by every later CommandText on this
                ' command, so each query must keep the names @StartDate, @EndDate and @UserID.
                command.Parameters.AddWithValue("@StartDate", startDate)
                command.Parameters.AddWithValue("@EndDate", endDate)
                command.Parameters.AddWithValue("@UserID", user.ID)
                Dim ProcessedOrders As New List(Of Guid)
                Using Orders As SQLiteDataReader = command.ExecuteReader
                    Do While Orders.Read
                        Dim OrderID As Guid = Orders.GetGuid("ID")
                        'Multiple rows may be returned for this user, but we only need to process one pass through
                        If ProcessedOrders.Contains(OrderID) = False Then
                            ' ProcessedOrders skips repeated IDs because the join yields one row
                            ' per misc compensation entry, so an order with three entries is
                            ' priced once, not three times. This pass runs for every user, but its
                            ' DispatcherTime and DispatcherMisc only reach DispatcherTotal and
                            ' GrandTotal inside the IsDispatcher block.
                            ProcessedOrders.Add(OrderID)
                            ' Me.Orders is the sibling data access object; IncludeFullOrderDetails
                            ' and propertiesToIgnore are passed straight through.
                            Dim orderCompensation As User.Compensation = Me.Orders.GetUserCompensation(OrderID, user.ID, IncludeFullOrderDetails, False, propertiesToIgnore)
                            If IncludeFullOrderDetails = True Then returnValue.DispatcherOrderDetails.AddRange(orderCompensation.DispatcherOrderDetails)
                            returnValue.DispatcherTime += orderCompensation.DispatcherTime
                            returnValue.DispatcherMisc += orderCompensation.DispatcherMisc
                            orderCompensation = Nothing
                        End If
                    Loop
                End Using
                'Begin Dispatcher Processing
                If user.IsDispatcher = True Then

                    'Get a list of the orders that need to be evaluated
                    command.CommandText = "SELECT ID FROM Tracking WHERE (" & strDateType & " BETWEEN @StartDate AND @EndDate) AND (DispatchedBy = @UserID) AND " & CompletedValue & " AND ((Archived = 0) OR (Archived IS NULL)) ORDER BY " & strDateType

                    'Create the orders here and then dispose them at the end of the loop
                    'Protected against multiple entries, so no need to detect already handled orders
                    'No longer uses group collections, reads directly from the database, multiple entries are duplicates
                    Using Data As SQLiteDataReader = command.ExecuteReader
                        Do While Data.Read
                            Dim orderCompensation As User.Compensation = Me.Orders.GetUserCompensation(Data.GetGuid("ID"), user.ID, IncludeFullOrderDetails, False, propertiesToIgnore)
                            If IncludeFullOrderDetails = True Then returnValue.DispatcherOrderDetails.AddRange(orderCompensation.DispatcherOrderDetails)
                            returnValue.DispatcherTime += orderCompensation.DispatcherTime
                            returnValue.DispatcherOrders += orderCompensation.DispatcherOrders
                            returnValue.DispatcherMisc += orderCompensation.DispatcherMisc
                            returnValue.DispatcherOrdersTotal += orderCompensation.DispatcherOrdersTotal
                            orderCompensation = Nothing
                        Loop
                    End Using
                    ' Order totals and misc are folded into DispatcherTotal and GrandTotal now;
                    ' the priced session time is added to both separately further down, after all
                    ' dispatcher hours are known.
                    returnValue.DispatcherTotal += returnValue.DispatcherOrdersTotal
                    returnValue.DispatcherTotal += returnValue.DispatcherMisc
                    returnValue.GrandTotal += returnValue.DispatcherTotal

                    'Get the user sessions where the user was logged in as a dispatcher
                    command.CommandText = "SELECT LogInType, LogIn, LogOut FROM UserSessions WHERE ((LogIn BETWEEN @StartDate AND @EndDate) OR (LogOut BETWEEN @StartDate AND @EndDate)) AND (LogInType = 1) AND (UserID = @UserID) AND ((Archived = 0) OR (Archived IS NULL))"
                    ' Dispatcher sessions are LogInType 1 and match when either end falls in the
                    ' range, so a session beginning before the range and ending after it is not
                    ' found.
                    Using Data As SQLiteDataReader = command.ExecuteReader
                        Do While Data.Read
                            'Session times are stored UTC and must be converted to local
                            Dim logIn As DateTime = Data.GetDateTimeOrDefault("LogIn")
                            Dim logOut As DateTime = Data.GetDateTimeOrDefault("LogOut")

                            'Sometimes a incorrect session is created with a zero date - this will ensure that it is not included in the calculation
                            If logIn = Nothing OrElse logOut = Nothing Then Continue Do

                            ' Times are turned local only after the zero-date check, so a stored
                            ' empty date is not shifted away from Nothing before it is tested.
                            logIn = logIn.ToLocalTime
                            logOut = logOut.ToLocalTime

                            ' Clamping counts only the part inside the range. Example: a session
                            ' from 08:00 to 10:20 local, with the range starting at 09:00, counts
                            ' 09:00 to 10:20, 1.3333 hours, which N2 formatting rounds to 1.33
                            ' before it becomes a Decimal.
                            If localStartDate > logIn Then logIn = localStartDate
                            If localEndDate < logOut Then logOut = localEndDate
                            returnValue.DispatcherTime += Convert.ToDecimal((logOut - logIn).TotalHours.ToString("N2"))
                        Loop
                    End Using
                    ' This prices all DispatcherTime, including hours added by the order passes
                    ' above, also when there is no session. Example: 1.5 order hours plus 2.25
                    ' session hours at a rate of 20 gives 75.
                    returnValue.DispatcherTimeTotal = returnValue.DispatcherTime * user.DispatcherHourlyRate
                    returnValue.DispatcherTotal += returnValue.DispatcherTimeTotal
                    returnValue.GrandTotal += returnValue.DispatcherTimeTotal
                End If

                'Begin driver code
                If user.IsDriver = True Then
                    'Retrieve the driver sessions for the user so we can total the time for the period specified.
                    command.CommandText = "SELECT LogInType, LogIn, LogOut, StartMileage, EndMileage FROM UserSessions WHERE ((LogIn BETWEEN @StartDate AND @EndDate) OR (LogOut BETWEEN @StartDate AND @EndDate)) AND (LogInType = 2) AND (UserID = @UserID) AND ((Archived = 0) OR (Archived IS NULL))"
                    Using Data As SQLiteDataReader = command.ExecuteReader
                        ' A new UserSession is created for each warning, so every warning in the
                        ' list is a separate object.
                        Dim invalidSession As UserSession
                        Do While Data.Read
                            'Session times are stored UTC and must be converted to local
                            Dim logIn As DateTime = Data.GetDateTimeOrDefault("LogIn")
                            Dim logOut As DateTime = Data.GetDateTimeOrDefault("LogOut")

                            'Sometimes a incorrect session is created with a zero date - this will ensure that it is not included in the calculation
                            If logIn = Nothing OrElse logOut = Nothing Then Continue Do

                            logIn = logIn.ToLocalTime
                            logOut = logOut.ToLocalTime
                            Dim sessionStartMileage As Double = Data.GetDoubleOrDefault("StartMileage")
                            ' Mileage is read as Double here, while GetSessions reads the same
                            ' columns as integers. With mileage method 1, a session adds its
                            ' odometer difference to DriverDistance only when the end reading is
                            ' above the start: 12,340 to 12,395 adds 55, and a zero or reversed
                            ' reading adds nothing.
                            Dim sessionEndMileage As Double = Data.GetDoubleOrDefault("EndMileage")
                            'Warn the user if the payroll gets calculated against part of a session.
                            'Also redefine start and end to ensure no more than the day requested is calculated
                            If localStartDate > logIn Then
                                ' A session crossing the range start is reported here and one
                                ' crossing the end by the next test, so a session overhanging both
                                ' ends adds two identical warnings. Each warning keeps the
                                ' unclamped local times and the session's mileage.
                                invalidSession = New UserSession() With {.UserID = user.ID, .LogInTime = logIn, .LogOutTime = logOut,
                                                                         .StartMileage = sessionStartMileage, .EndMileage = sessionEndMileage}
                                returnValue.SessionCalculationWarnings.Add(invalidSession)
                            End If
                            If localEndDate < logOut Then
                                invalidSession = New UserSession() With {.UserID = user.ID, .LogInTime = logIn, .LogOutTime = logOut,
                                                                         .StartMileage = sessionStartMileage, .EndMileage = sessionEndMileage}
                                returnValue.SessionCalculationWarnings.Add(invalidSession)
                            End If

                            ' Clamping happens after the warnings so they show the whole session,
                            ' while the hours counted below cover only the part inside the range.
                            If localStartDate > logIn Then logIn = localStartDate
                            If localEndDate < logOut Then logOut = localEndDate

                            returnValue.DriverTime += Convert.ToDecimal((logOut - logIn).TotalHours.ToString("N2"))
                            ' DriverTimeTotal is reassigned, not added to, on each session, so
                            ' after the loop it equals the running DriverTime times
                            ' DriverHourlyRate. Example: sessions of 3.25 and 4.5 hours at a rate
                            ' of 18 give 7.75 * 18 = 139.5. Hours added to DriverTime by the order
                            ' passes below are not multiplied in; only the orders' own
                            ' DriverTimeTotal values are added.
                            returnValue.DriverTimeTotal = returnValue.DriverTime * user.DriverHourlyRate

                            'Get the mileage for the driver when they were logged in (if enabled)
                            If mileageCalculationMethod = 1 AndAlso sessionEndMileage > sessionStartMileage Then returnValue.DriverDistance += Convert.ToDecimal(sessionEndMileage - sessionStartMileage)
                        Loop
                    End Using

                    'Get orders where the user has misc compensation in connection with an order, but was not picked up or dropped off by the user.
                    command.CommandText = "SELECT Tracking.ID FROM Tracking INNER JOIN OrdersUsersMiscCompensation ON Tracking.ID = OrdersUsersMiscCompensation.OrderID WHERE (OrdersUsersMiscCompensation.UserID = @UserID) AND ((PickedUpByDriverID <> @UserID) AND (DroppedOffByDriverID <> @UserID)) AND ((OrdersUsersMiscCompensation.Archived = 0) OR (OrdersUsersMiscCompensation.Archived IS NULL)) AND (" & strDateType & " BETWEEN @StartDate AND @EndDate) AND " & CompletedValue & " AND ((Tracking.Archived = 0) OR (Tracking.Archived IS NULL)) ORDER BY " & strDateType
                    ' The list is cleared so orders already seen in the dispatcher misc pass are
                    ' still considered for the driver misc pass.
                    ProcessedOrders.Clear()
                    Using Data As SQLiteDataReader = command.ExecuteReader
                        Do While Data.Read
                            Dim OrderID As Guid = Data.GetGuid("ID")
                            'Multiple rows may be returned for this user
                            If ProcessedOrders.Contains(OrderID) = False Then
                                ' As in the dispatcher pass, an order with several misc rows is
                                ' priced once, and only its DriverTime and DriverMisc are taken.
                                ProcessedOrders.Add(OrderID)
                                Dim orderCompensation As User.Compensation = Me.Orders.GetUserCompensation(OrderID, user.ID, IncludeFullOrderDetails, False, propertiesToIgnore)
                                If IncludeFullOrderDetails = True Then returnValue.DriverOrderDetails.AddRange(orderCompensation.DriverOrderDetails)
                                returnValue.DriverTime += orderCompensation.DriverTime
                                returnValue.DriverMisc += orderCompensation.DriverMisc
                                orderCompensation = Nothing
                            End If
                        Loop
                    End Using

                    'Get the orders where the user picked up or dropped off the order
                    'If (default to assigned driver is set) then get assigned driver orders where the pick up or delivery is not complete
                    Dim defaultToAssignedDriver As String = String.Empty
                    ' When the company setting is on, orders still assigned to this user that lack
                    ' a pickup or drop-off driver also count, so they are credited before both
                    ' legs are recorded.
                    If CompanySettings.LoadSetting("DefaultToAssignedDriverForCompensation", False) = True Then defaultToAssignedDriver = " OR (CurrentAssignedDriverID = @UserID AND (PickedUpByDriverID IS NULL OR DroppedOffByDriverID IS NULL))"
                    ' The LEFT JOINs to Destinations add no selected columns; this pass has no
                    ' ProcessedOrders check, so each row the query returns is priced.
                    command.CommandText = "SELECT Tracking.ID FROM Tracking LEFT JOIN Destinations AS CollectionLocation ON Tracking.dFrom = CollectionLocation.ID LEFT JOIN Destinations AS DeliveryLocation ON Tracking.dTo = DeliveryLocation.ID WHERE (" & strDateType & " BETWEEN @StartDate AND @EndDate) AND ((PickedUpByDriverID = @UserID) OR (DroppedOffByDriverID = @UserID)" & defaultToAssignedDriver & ") AND " & CompletedValue & " AND ((Tracking.Archived = 0) OR (Tracking.Archived IS NULL)) ORDER BY " & strDateType
                    Using Data As SQLiteDataReader = command.ExecuteReader
                        Do While Data.Read
                            ' This pass takes every driver field from the order, including time,
                            ' distance, commission, flat, percent and price set amounts; the role
                            ' totals are built after the loop.
                            Dim orderCompensation As User.Compensation = Me.Orders.GetUserCompensation(Data.GetGuid("ID"), user.ID, IncludeFullOrderDetails, False, propertiesToIgnore)
                            If IncludeFullOrderDetails = True Then returnValue.DriverOrderDetails.AddRange(orderCompensation.DriverOrderDetails)
                            returnValue.DriverTime += orderCompensation.DriverTime
                            returnValue.DriverTimeTotal += orderCompensation.DriverTimeTotal
                            returnValue.DriverMisc += orderCompensation.DriverMisc
                            returnValue.DriverOrders += orderCompensation.DriverOrders
                            returnValue.DriverOrdersTotal += orderCompensation.DriverOrdersTotal
                            returnValue.DriverDistance += orderCompensation.DriverDistance
                            returnValue.DriverDistanceTotal += orderCompensation.DriverDistanceTotal
                            returnValue.DriverCommission += orderCompensation.DriverCommission
                            returnValue.DriverFlatCompensation += orderCompensation.DriverFlatCompensation
                            returnValue.DriverPercentCompensation += orderCompensation.DriverPercentCompensation
                            returnValue.DriverPriceSet += orderCompensation.DriverPriceSet
                            orderCompensation = Nothing
                        Loop
                    End Using


                    ' With mileage method 1, DriverDistanceTotal is replaced by all DriverDistance
                    ' times MileageRate, discarding the per-order DriverDistanceTotal summed
                    ' above. Example: 55 session miles plus 10 order miles at 0.5 give 32.5. With
                    ' any other method the per-order sum is kept.
                    If mileageCalculationMethod = 1 Then returnValue.DriverDistanceTotal = returnValue.DriverDistance * user.MileageRate
                    ' Each driver amount is added to both DriverTotal and GrandTotal, so
                    ' GrandTotal ends as DispatcherTotal plus DriverTotal for a user with both
                    ' roles.
                    returnValue.DriverTotal += returnValue.DriverTimeTotal
                    returnValue.GrandTotal += returnValue.DriverTimeTotal
                    returnValue.DriverTotal += returnValue.DriverOrdersTotal
                    returnValue.GrandTotal += returnValue.DriverOrdersTotal
                    returnValue.DriverTotal += returnValue.DriverDistanceTotal
                    returnValue.GrandTotal += returnValue.DriverDistanceTotal
                    returnValue.DriverTotal += returnValue.DriverCommission
                    returnValue.GrandTotal += returnValue.DriverCommission
                    returnValue.DriverTotal += returnValue.DriverFlatCompensation
                    returnValue.GrandTotal += returnValue.DriverFlatCompensation
                    returnValue.DriverTotal += returnValue.DriverPercentCompensation
                    returnValue.GrandTotal += returnValue.DriverPercentCompensation
                    returnValue.DriverTotal += returnValue.DriverPriceSet
                    returnValue.GrandTotal += returnValue.DriverPriceSet
                    returnValue.DriverTotal += returnValue.DriverMisc
                    returnValue.GrandTotal += returnValue.DriverMisc
                End If
                ' The Double copy is taken after every addition; moving this line earlier would
                ' leave out later amounts.
                returnValue.GrandTotalAsDouble = Convert.ToDouble(returnValue.GrandTotal)
            End Using
        End Using
        Return returnValue
    End Function

    ''' <summary>
    ''' Computes each user's GrandTotal in parallel and returns them with their sum. Order details
    ''' are not requested, OnlyCompleted is False, and pictures and user-defined order fields are
    ''' skipped to reduce the work per order.
    ''' </summary>
    Public Function GetTotalCompensationForAll(ByVal userlist As List(Of User), ByVal startDate As DateTime, ByVal endDate As DateTime, ByVal useFullDays As Boolean, ByVal DateType As Enumerations.Reports.OrderDateTypes) As CompensationForAllWithDetail
        Dim GrandTotal As Decimal = 0
        Dim UserCompensationParameterList As New List(Of UserCompensationParameters)
        For Each listUser In userlist
            UserCompensationParameterList.Add(New UserCompensationParameters With {.DateType = DateType, .EndDate = endDate, .StartDate = startDate, .UseFullDays = useFullDays, .User = listUser})
        Next
        ' The instance field is replaced before the parallel loop starts; each worker call appends
        ' to its Users list under lockerUserTotalCompensation.
        parallelAllUserCompensation = New CompensationForAllWithDetail
        'Populate the user total compensation values 
        Dim paroptions As New System.Threading.Tasks.ParallelOptions With {.MaxDegreeOfParallelism = 4}
        ' ForEach returns only after every item has run, so the sum below sees all entries; Users
        ' ends up in completion order, not in the order of userlist. An exception in any worker
        ' comes out of this call as an AggregateException.
        System.Threading.Tasks.Parallel.ForEach(Of UserCompensationParameters)(UserCompensationParameterList, paroptions, AddressOf DoUserTotalCompensationCalculation)

        'Calculate the total of all the compensation for each user (this is Parallel safe since we are just totaling from a nonfluctuating variable)
        For Each uic As CompensationForAllWithDetail.UserItemized In parallelAllUserCompensation.Users
            GrandTotal += uic.Compensation
        Next
        parallelAllUserCompensation.TotalCompensation = GrandTotal

        Return parallelAllUserCompensation
    End Function

    ''' <summary>
    ''' Bundles the arguments of one GetCompensation call so Parallel.ForEach can pass them as a
    ''' single item.
    ''' </summary>
    Private Class UserCompensationParameters
        Public User As User
        Public StartDate As DateTime
        Public EndDate As DateTime
        Public UseFullDays As Boolean
        Public DateType As Enumerations.Reports.OrderDateTypes
    End Class

    ''' <summary>
    ''' Holds the result being built by GetTotalCompensationForAll; reassigned at the start of each
    ''' call.
    ''' </summary>
    Private parallelAllUserCompensation As CompensationForAllWithDetail = New CompensationForAllWithDetail

    ''' <summary>
    ''' Opens its own connection and delegates to the overload below.
    ''' </summary>
    Public Shared Function GetPartnerAccountID(ByVal userID As Guid) As Guid
        Using partnerConnection As SQLiteConnection = Connection.GetConnection()
            Return GetPartnerAccountID(partnerConnection, userID)
        End Using
    End Function

    ''' <summary>
    ''' Uses the caller's connection and leaves it open. The query selects UserID by UserID, so the
    ''' result is the same ID back when a non-archived PartnerAccounts row exists, and Nothing,
    ''' which for a Guid is Guid.Empty, otherwise.
    ''' </summary>
    Public Shared Function GetPartnerAccountID(ByRef connection As SQLiteConnection, ByVal userID As Guid) As Guid
        Using command As New SQLiteCommand("SELECT UserID FROM PartnerAccounts WHERE UserID = @UserID AND (Archived = 0 OR Archived IS NULL)", connection)
            command.Parameters.AddWithValue("@UserID", userID)
            Using reader As SQLiteDataReader = command.ExecuteReader
                If reader.Read Then Return reader.GetGuidOrDefault("UserID")
            End Using
        End Using
        Return Nothing
    End Function

    'Returns whether the user is active (not a limited account and not archived).
    Public Function IsUserActive(ByVal userId As Guid) As Boolean
        ' LimitedUserAccount must be exactly 0, as in BillableUserCount, so a NULL flag counts as
        ' not active here.
        Using connection As SQLiteConnection = GetConnection()
            Using command As SQLiteCommand = New SQLiteCommand("SELECT COUNT(*) FROM Users WHERE ID = @ID AND LimitedUserAccount = 0 AND ((Archived = 0) OR (Archived IS NULL))", connection)
                command.Parameters.AddWithValue("@ID", userId)
                Using data As SQLiteDataReader = command.ExecuteReader
                    Return data.Read AndAlso data.GetInt64(0) > 0
                End Using
            End Using
        End Using
    End Function
    ''' <summary>
    ''' Lock object guarding appends to parallelAllUserCompensation.Users, since List(Of T) does not
    ''' support concurrent adds.
    ''' </summary>
    Private lockerUserTotalCompensation As Object = New Object
    ''' <summary>
    ''' Worker for Parallel.ForEach: the pricing runs outside the lock so up to four users compute
    ''' at once, and only the list append is serialised. The Boolean result is discarded by ForEach.
    ''' </summary>
    Private Function DoUserTotalCompensationCalculation(ByVal itm As UserCompensationParameters) As Boolean
        Dim userTotalValue As Decimal = GetCompensation(itm.User, itm.StartDate, itm.EndDate, itm.UseFullDays, False, False, itm.DateType, {"User.Picture", "Order.UserDefinedFields"}).GrandTotal
        SyncLock lockerUserTotalCompensation
            Me.parallelAllUserCompensation.Users.Add(New CompensationForAllWithDetail.UserItemized(itm.User.ID, userTotalValue))
        End SyncLock
        Return True
    End Function

    ''' <summary>
    ''' Inserts a session row and returns the number of rows affected, 1 on success. CreationDate is
    ''' taken from LastModified, and both times are stored in UTC.
    ''' </summary>
    Public Function CreateItem(ByVal item As UserSession) As Integer
        Dim effectedRows As Integer = 0
        Using connection = GetConnection()
            Using command As New SQLiteCommand("INSERT INTO UserSessions (ID, LogInType, LogIn, LogOut, UserID, VehicleID, StartMileage, EndMileage, LastModified, LastModifiedBy, CreationDate, ClientChanged, Archived) VALUES (@ID, @LogInType, @LogIn, @LogOut, @UserID, @VehicleID, @StartMileage, @EndMileage, @LastModified, @LastModifiedBy, @CreationDate, @ClientChanged, @Archived)", connection)
                command.Parameters.AddWithValue("@ID", item.ID)
                command.Parameters.AddWithValue("@LogInType", item.LogInType)
                command.Parameters.AddWithValue("@LogIn", item.LogInTime.ToUniversalTimeForSQLParameter)
                command.Parameters.AddWithValue("@LogOut", item.LogOutTime.ToUniversalTimeForSQLParameter)
                command.Parameters.AddWithValue("@UserID", item.UserID)
                command.Parameters.AddWithValue("@VehicleID", item.VehicleID)
                command.Parameters.AddWithValue("@StartMileage", item.StartMileage)
                command.Parameters.AddWithValue("@EndMileage", item.EndMileage)
                command.Parameters.AddWithValue("@LastModifiedBy", item.LastModifiedBy)
                command.Parameters.AddWithValue("@Archived", 0) 'Not using this, using LogInType to determine if the session should be archived
                command.Parameters.AddWithValue("@LastModified", item.LastModified.ToUniversalTimeForSQLParameter)
                command.Parameters.AddWithValue("@CreationDate", item.LastModified.ToUniversalTimeForSQLParameter)
                command.Parameters.AddWithValue("@ClientChanged", True)
                effectedRows = command.ExecuteNonQuery()
            End Using
        End Using
        Return effectedRows
    End Function

    ''' <summary>
    ''' Returns every non-archived session of the user in no set order, with local times. A NULL
    ''' mileage reads as the integer default.
    ''' </summary>
    Public Function GetSessions(ByVal userID As Guid) As List(Of UserSession)
        Dim list As New List(Of UserSession)
        Using connection = GetConnection()
            Using command As New SQLiteCommand("SELECT * FROM UserSessions WHERE UserID = @UserID AND (Archived = 0 OR Archived IS NULL)", connection)
                command.Parameters.AddWithValue("@UserID", userID)
                Using reader As SQLiteDataReader = command.ExecuteReader
                    Do While reader.Read
                        Dim session As New UserSession
                        session.ID = reader.GetGuid("ID")
                        session.EndMileage = reader.GetIntegerOrDefault("EndMileage")
                        session.LastModified = reader.GetDateTimeOrDefault("LastModified").ToLocalTime
                        session.LastModifiedBy = reader.GetGuidOrDefault("LastModifiedBy")
                        session.LogInTime = reader.GetDateTimeOrDefault("LogIn").ToLocalTime
                        session.LogInType = reader.GetIntegerOrDefault("LogInType")
                        session.LogOutTime = reader.GetDateTimeOrDefault("LogOut").ToLocalTime
                        session.StartMileage = reader.GetIntegerOrDefault("StartMileage")
                        session.SyncVersion = reader.GetLongOrDefault("SyncVersion")
                        session.UserID = reader.GetGuidOrDefault("UserID")
                        session.VehicleID = reader.GetGuidOrDefault("VehicleID")
                        ' The fleet number is looked up with a separate query per row on the
                        ' connection the reader is still using.
                        session.VehicleFleetID = Vehicles.GetFleetIDNumber(connection, session.VehicleID)
                        list.Add(session)
                    Loop
                End Using
            End Using
        End Using
        Return list
    End Function

    ''' <summary>
    ''' Only sessions lying wholly inside the range are returned: LogIn at or after startDate and
    ''' LogOut at or before endDate. An open session has NULL LogOut, so it never matches. The
    ''' bounds are bound as given, without the UTC conversion GetSessionsAsDataset applies.
    ''' </summary>
    Public Function GetSessions(ByVal userID As Guid, ByVal startDate As DateTime, ByVal endDate As DateTime) As List(Of UserSession)
        Dim list As New List(Of UserSession)
        Using connection = GetConnection()
            Using command As New SQLiteCommand("SELECT * FROM UserSessions WHERE UserID = @UserID AND (Archived = 0 OR Archived IS NULL) AND LogIn >= @LogIn AND LogOut <= @LogOut", connection)
                command.Parameters.AddWithValue("@UserID", userID)
                command.Parameters.AddWithValue("@LogIn", startDate)
                command.Parameters.AddWithValue("@LogOut", endDate)
                Using reader As SQLiteDataReader = command.ExecuteReader
                    Do While reader.Read
                        Dim session As New UserSession
                        session.ID = reader.GetGuid("ID")
                        session.EndMileage = reader.GetIntegerOrDefault("EndMileage")
                        session.LastModified = reader.GetDateTimeOrDefault("LastModified").ToLocalTime
                        session.LastModifiedBy = reader.GetGuidOrDefault("LastModifiedBy")
                        session.LogInTime = reader.GetDateTimeOrDefault("LogIn").ToLocalTime
                        session.LogInType = reader.GetIntegerOrDefault("LogInType")
                        session.LogOutTime = reader.GetDateTimeOrDefault("LogOut").ToLocalTime
                        session.StartMileage = reader.GetIntegerOrDefault("StartMileage")
                        session.SyncVersion = reader.GetLongOrDefault("SyncVersion")
                        session.UserID = reader.GetGuidOrDefault("UserID")
                        session.VehicleID = reader.GetGuidOrDefault("VehicleID")
                        session.VehicleFleetID = Vehicles.GetFleetIDNumber(connection, session.VehicleID)
                        list.Add(session)
                    Loop
                End Using
            End Using
        End Using
        Return list
    End Function

    ''' <summary>
    ''' Returns a blank UserSession when the ID is unknown, and unlike GetSessions it does not
    ''' filter out archived rows.
    ''' </summary>
    Public Function GetSession(ByVal itemID As Guid) As UserSession
        Dim session As New UserSession
        Using connection = GetConnection()
            Using command As New SQLiteCommand("SELECT * FROM UserSessions WHERE ID = @ID", connection)
                command.Parameters.AddWithValue("@ID", itemID)
                Using reader As SQLiteDataReader = command.ExecuteReader
                    Do While reader.Read
                        session.ID = reader.GetGuid("ID")
                        session.EndMileage = reader.GetIntegerOrDefault("EndMileage")
                        session.LastModified = reader.GetDateTimeOrDefault("LastModified").ToLocalTime
                        session.LastModifiedBy = reader.GetGuidOrDefault("LastModifiedBy")
                        session.LogInTime = reader.GetDateTimeOrDefault("LogIn").ToLocalTime
                        session.LogInType = reader.GetIntegerOrDefault("LogInType")
                        session.LogOutTime = reader.GetDateTimeOrDefault("LogOut").ToLocalTime
                        session.StartMileage = reader.GetIntegerOrDefault("StartMileage")
                        session.SyncVersion = reader.GetLongOrDefault("SyncVersion")
                        session.UserID = reader.GetGuidOrDefault("UserID")
                        session.VehicleID = reader.GetGuidOrDefault("VehicleID")
                        session.VehicleFleetID = Vehicles.GetFleetIDNumber(connection, session.VehicleID)
                    Loop
                End Using
            End Using
        End Using
        Return session
    End Function

    ''' <summary>
    ''' Finds the newest open session, one with NULL LogOut, whose LogIn is within the last 24 hours
    ''' of the UTC clock, and returns Nothing when there is none; older open sessions are ignored.
    ''' </summary>
    Public Shared Function GetCurrentSession(ByVal userID As Guid) As UserSession
        Using sessionConnection = Connection.GetConnection()
            Using command As New SQLiteCommand("SELECT * FROM UserSessions WHERE UserID = @UserID AND (Archived = 0 OR Archived IS NULL) AND LogIn >= @LogIn AND LogOut IS NULL ORDER BY CreationDate DESC LIMIT 1", sessionConnection)
                command.Parameters.AddWithValue("@UserID", userID)
                command.Parameters.AddWithValue("@LogIn", DateTime.UtcNow.AddDays(-1))
                Using reader As SQLiteDataReader = command.ExecuteReader
                    If reader.Read Then
                        Dim session As New UserSession
                        session.ID = reader.GetGuid("ID")
                        session.EndMileage = reader.GetIntegerOrDefault("EndMileage")
                        session.LastModified = reader.GetDateTimeOrDefault("LastModified").ToLocalTime
                        session.LastModifiedBy = reader.GetGuidOrDefault("LastModifiedBy")
                        session.LogInTime = reader.GetDateTimeOrDefault("LogIn").ToLocalTime
                        session.LogInType = reader.GetIntegerOrDefault("LogInType")
                        session.LogOutTime = reader.GetDateTimeOrDefault("LogOut").ToLocalTime
                        session.StartMileage = reader.GetIntegerOrDefault("StartMileage")
                        session.SyncVersion = reader.GetLongOrDefault("SyncVersion")
                        session.UserID = reader.GetGuidOrDefault("UserID")
                        session.VehicleID = reader.GetGuidOrDefault("VehicleID")
                        session.VehicleFleetID = Vehicles.GetFleetIDNumber(sessionConnection, session.VehicleID)
                        Return session
                    End If
                End Using
            End Using
        End Using
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the user's sessions touching the day range as a DataSet table named UserSessions,
    ''' newest created first. LogIn and LogOut keep their stored UTC values, with no local
    ''' conversion here.
    ''' </summary>
    Public Function GetSessionsAsDataset(ByVal userID As Guid, ByVal startDate As DateTime, ByVal endDate As DateTime) As DataSet
        startDate = startDate.Date
        ' The end becomes the last millisecond of its day, so an end of 14:10 covers up to
        ' 23:59:59.999 of that day.
        endDate = New Date(endDate.Year, endDate.Month, endDate.Day, 23, 59, 59, 999)

        'Convert the range to universal time
        startDate = startDate.ToUniversalTime
        endDate = endDate.ToUniversalTime
        Dim ds As New DataSet
        Using connection As SQLiteConnection = GetConnection()
            Using command As New SQLiteCommand("SELECT UserSessions.ID, UserSessions.LogInType, UserSessions.LogIn, UserSessions.LogOut, UserSessions.StartMileage, UserSessions.EndMileage, Vehicles.FleetIDNumber AS VehicleName FROM UserSessions LEFT OUTER JOIN Vehicles ON UserSessions.VehicleID = Vehicles.ID WHERE (UserSessions.UserID = @UserID) AND ((UserSessions.Login BETWEEN @StartDate AND @EndDate) OR (UserSessions.Logout BETWEEN @StartDate AND @EndDate)) AND (UserSessions.Archived = 0 OR UserSessions.Archived IS NULL) ORDER BY UserSessions.CreationDate DESC", connection)
                command.Parameters.AddWithValue("@UserID", userID)
                command.Parameters.AddWithValue("@StartDate", startDate)
                command.Parameters.AddWithValue("@EndDate", endDate)
                Using adapter = New SQLite.SQLiteDataAdapter(command)
                    ' FillSchema loads column types and key information into the table before Fill
                    ' adds the rows.
                    adapter.FillSchema(ds, SchemaType.Mapped, "UserSessions")
                    adapter.Fill(ds, "UserSessions")
                End Using
            End Using
        End Using
        Return ds
    End Function

    ''' <summary>
    ''' Returns the vehicle of the user's latest driver session by LogIn, LogInType 2; with no such
    ''' session a blank Vehicle is returned, not Nothing.
    ''' </summary>
    Public Function GetLastVehicle(ByVal userID As Guid) As Vehicle
        Dim vehicle As New Vehicle
        Using connection = GetConnection()
            Using command As New SQLiteCommand("SELECT VehicleID FROM UserSessions WHERE UserID = @UserID AND (Archived = 0 OR Archived IS NULL) AND LogInType = 2 ORDER BY LogIn DESC LIMIT 1", connection)
                command.Parameters.AddWithValue("@UserID", userID)
                Using reader As SQLiteDataReader = command.ExecuteReader
                    If reader.Read Then
                        Return Me.Vehicles.GetItem(reader.GetGuidOrDefault("VehicleID"))
                    End If
                End Using
            End Using
        End Using
        Return vehicle
    End Function

    ''' <summary>
    ''' Saves without checking SyncVersion.
    ''' </summary>
    Public Function UpdateSession(ByVal session As UserSession) As UpdateResult
        Return UpdateSession(session, True)
    End Function

    ''' <summary>
    ''' Updates the session row, optionally after a SyncVersion check like UpdateItem. UserID,
    ''' LastModified and LastModifiedBy are not written here.
    ''' </summary>
    Public Function UpdateSession(ByVal session As UserSession, ByVal forceUpdate As Boolean) As UpdateResult
        Dim successfulupdate As New UpdateResult
        If forceUpdate = False Then
            successfulupdate = UpdateResult.CompareSyncVersion("UserSessions", session.ID, session.SyncVersion)
            If successfulupdate.Status = UpdateResult.UpdateStatus.SyncVersionsDoNotMatch Then Return successfulupdate
        End If

        Using connection = GetConnection()
            ' ClientChanged is set to 1 in the SQL text rather than bound as a parameter.
            Using command As New SQLiteCommand("UPDATE UserSessions SET LogInType = @LogInType, LogIn = @LogIn, LogOut = @LogOut, VehicleID = @VehicleID, StartMileage = @StartMileage, EndMileage = @EndMileage, ClientChanged = 1 WHERE ID = @ID", connection)
                command.Parameters.AddWithValue("@ID", session.ID)
                command.Parameters.AddWithValue("@LogInType", session.LogInType)
                command.Parameters.AddWithValue("@LogIn", session.LogInTime.ToUniversalTimeForSQLParameter)
                command.Parameters.AddWithValue("@LogOut", session.LogOutTime.ToUniversalTimeForSQLParameter)
                command.Parameters.AddWithValue("@VehicleID", session.VehicleID)
                ' For a numeric mileage, comparing with Nothing tests for zero, so a reading of 0
                ' is stored as NULL: StartMileage 0 with EndMileage 120 saves a NULL start.
                If session.StartMileage = Nothing Then
                    command.Parameters.AddWithValue("@StartMileage", DBNull.Value)
                Else
                    command.Parameters.AddWithValue("@StartMileage", session.StartMileage)
                End If
                If session.EndMileage = Nothing Then
                    command.Parameters.AddWithValue("@EndMileage", DBNull.Value)
                Else
                    command.Parameters.AddWithValue("@EndMileage", session.EndMileage)
                End If
                command.ExecuteNonQuery()
            End Using
        End Using
        Return successfulupdate
    End Function

    ''' <summary>
    ''' Soft-deletes one session: archived rows drop out of GetSessions, GetCurrentSession and the
    ''' compensation queries, while GetSession still returns them.
    ''' </summary>
    Public Sub ArchiveSession(ByVal sessionID As Guid)
        Using connection = GetConnection()
            Using command As New SQLiteCommand("UPDATE UserSessions SET Archived = 1, ClientChanged = 1 WHERE ID = @ID", connection)
                command.Parameters.AddWithValue("@ID", sessionID)
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub
End Class
