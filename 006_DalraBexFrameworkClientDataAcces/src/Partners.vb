' Reads and writes partner accounts in the local SQLite PartnerAccounts table and links each
' account to a user record. Read methods share one pattern: open a connection, run a parameterized
' query, and map each row with BuildPartnershipAccountFromDataReader. The authorization key is
' encrypted with the class's fixed method and key before it is stored or searched, and decrypted
' when it is read. UpdateAccount writes an account: it tries an UPDATE first and falls back to an
' INSERT, and on that path it first creates or adjusts the linked user. Deletion is a soft
' archive, and the list and user lookups skip archived rows.
Imports System.Data.SQLite
Imports System.Text
Imports DalraBex.Framework.CompilerExtensions

Public Class Partners
    Inherits DataAccess

    ''' <summary>
    ''' Picks the branch used in GetAuthorizationKey and GetAuthorizationKeyBytes and the format the
    ''' row readers decrypt with. Stored values, lookups and conversions all depend on this method
    ''' and the key below staying the same.
    ''' </summary>
    Private Const AUTHORIZATION_ENCRYPTION_METHOD As Crypto.EncryptionMethod = Crypto.EncryptionMethod.AES_Base64
    Private Const AUTHORIZATION_ENCRYPTION_KEY As String = "<ENCRYPTION_KEY>"

    ''' <summary>
    ''' Archives the row instead of deleting it, and flags it as changed on the client.
    ''' </summary>
    Friend Const SQL_DELETE As String = "UPDATE PartnerAccounts SET Archived = 1, ClientChanged = 1 WHERE ID = @ID"
    Friend Const SQL_INSERT As String = "INSERT INTO PartnerAccounts (ID, Name, CompanyID, UserID, AuthorizationKey, Archived, LastModified, ClientChanged) VALUES (@ID, @Name, @CompanyID, @UserID, @AuthorizationKey, @Archived, @LastModified, @ClientChanged)"
    Friend Const SQL_UPDATE As String = "UPDATE PartnerAccounts SET Name = @Name, CompanyID = @CompanyID, UserID = @UserID, AuthorizationKey = @AuthorizationKey, Archived = @Archived, LastModified = @LastModified, ClientChanged = @ClientChanged WHERE ID = @ID"
    ''' <summary>
    ''' Does not filter on Archived, so GetAccount also returns archived accounts.
    ''' </summary>
    Friend Const SQL_SELECT As String = "SELECT * FROM PartnerAccounts WHERE ID = @ID"
    Friend Const SQL_SELECT_FIND As String = "SELECT * FROM PartnerAccounts WHERE CompanyID = @CompanyID AND AuthorizationKey = @AuthorizationKey"
    ''' <summary>
    ''' Non-archived accounts only, with a NULL Archived counted as active, sorted by name ignoring
    ''' case.
    ''' </summary>
    Friend Const SQL_SELECT_LIST As String = "SELECT * FROM PartnerAccounts WHERE (Archived = 0 OR Archived IS NULL) ORDER BY Name COLLATE NOCASE"
    Friend Const SQL_SELECT_USER As String = "SELECT * FROM PartnerAccounts WHERE UserID = @UserID AND (Archived = 0 OR Archived IS NULL)"

    Public Overrides ReadOnly Property ColumnMaxLengths As Dictionary(Of String, Integer)
        Get
            ' Builds a new dictionary on every read: Name and CompanyID are limited to 50
            ' characters and the encrypted AuthorizationKey to 500.
            Return New Dictionary(Of String, Integer) From {{"Name", 50}, {"CompanyID", 50}, {"AuthorizationKey", 500}}
        End Get
    End Property

    ''' <summary>
    ''' Returns the account with this ID whether or not it is archived. Returns Nothing for
    ''' Guid.Empty or when no row matches.
    ''' </summary>
    Public Shared Function GetAccount(id As Guid) As PartnershipAccount
        If id = Nothing Then
            Return Nothing
        End If

        Using conn = Connection.GetConnection()
            Using cmd As New SQLite.SQLiteCommand(SQL_SELECT, conn)
                cmd.Parameters.AddWithValue("@ID", id)

                Using dataReader As SQLiteDataReader = cmd.ExecuteReader
                    If dataReader.Read() Then
                        Return BuildPartnershipAccountFromDataReader(dataReader)
                    End If
                End Using
            End Using
        End Using

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the first non-archived account linked to the user, or Nothing for Guid.Empty or when
    ''' there is no match.
    ''' </summary>
    Public Shared Function GetAccountFromUser(userID As Guid) As PartnershipAccount
        If userID = Nothing Then
            Return Nothing
        End If

        Using conn = Connection.GetConnection()
            Using cmd As New SQLite.SQLiteCommand(SQL_SELECT_USER, conn)
                cmd.Parameters.AddWithValue("@UserID", userID)

                Using dataReader As SQLiteDataReader = cmd.ExecuteReader
                    If dataReader.Read() Then
                        Return BuildPartnershipAccountFromDataReader(dataReader)
                    End If
                End Using
            End Using
        End Using

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns an empty list, never Nothing, when there are no active accounts.
    ''' </summary>
    Public Shared Function GetAccountList() As List(Of PartnershipAccount)
        Dim accounts As New List(Of PartnershipAccount)

        Using conn = Connection.GetConnection()
            Using cmd As New SQLite.SQLiteCommand(SQL_SELECT_LIST, conn)

                Using dataReader As SQLiteDataReader = cmd.ExecuteReader
                    While dataReader.Read()
                        accounts.Add(BuildPartnershipAccountFromDataReader(dataReader))
                    End While
                End Using
            End Using
        End Using

        Return accounts
    End Function

    ''' <summary>
    ''' Compares ciphertext rather than plain text. The supplied key is encrypted the same way
    ''' UpdateAccount stores it, so a row matches only when that encryption yields exactly the
    ''' stored text. Archived rows are not excluded.
    ''' </summary>
    Public Shared Function FindAccount(companyID As String, authorizationKey As Security.SecureString) As PartnershipAccount
        If companyID.IsNullOrWhiteSpace OrElse authorizationKey Is Nothing Then
            Return Nothing
        End If

        Using conn = Connection.GetConnection()
            Using cmd As New SQLite.SQLiteCommand(SQL_SELECT_FIND, conn)
                cmd.Parameters.AddWithValue("@CompanyID", companyID)
                cmd.Parameters.AddWithValue("@AuthorizationKey", Crypto.EncryptToBase64String(authorizationKey.ToPlainTextString, AUTHORIZATION_ENCRYPTION_KEY))

                Using dataReader As SQLiteDataReader = cmd.ExecuteReader
                    If dataReader.Read() Then
                        Return BuildPartnershipAccountFromDataReader(dataReader)
                    End If
                End Using
            End Using
        End Using

        Return Nothing
    End Function

    ''' <summary>
    ''' True when at least one non-archived account is linked to the user. It runs the same query as
    ''' GetAccountFromUser but does not build the object.
    ''' </summary>
    Public Shared Function IsPartnerUser(userID As Guid) As Boolean
        If userID = Nothing Then
            Return False
        End If

        Using conn = Connection.GetConnection()
            Using cmd As New SQLite.SQLiteCommand(SQL_SELECT_USER, conn)
                cmd.Parameters.AddWithValue("@UserID", userID)

                Using dataReader As SQLiteDataReader = cmd.ExecuteReader
                    Return dataReader.Read
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Upsert. Returns 1 when the UPDATE changed a row, otherwise the INSERT's row count. The
    ''' INSERT reuses the same command and parameters, because both statements use the same
    ''' parameter names. Example: for a new partner with addNewUser True, the UPDATE returns 0, a
    ''' user is created with ID = partner.UserID, and the INSERT then returns 1. The user record is
    ''' written before the partner row is inserted.
    ''' </summary>
    Public Shared Function UpdateAccount(partner As PartnershipAccount, addNewUser As Boolean) As Integer
        Using conn = Connection.GetConnection()
            Using cmd As New SQLite.SQLiteCommand(SQL_UPDATE, conn)
                cmd.Parameters.AddWithValue("@ID", partner.ID)
                cmd.Parameters.AddWithValue("@Name", partner.Name)
                cmd.Parameters.AddWithValue("@CompanyID", partner.CompanyID)
                cmd.Parameters.AddWithValue("@UserID", partner.UserID)
                cmd.Parameters.AddWithValue("@AuthorizationKey", Crypto.EncryptToBase64String(partner.AuthorizationKey.ToPlainTextString, AUTHORIZATION_ENCRYPTION_KEY))
                cmd.Parameters.AddWithValue("@LastModified", partner.LastModified.ToUniversalTimeForSQLParameter)
                cmd.Parameters.AddWithValue("@Archived", partner.Archived)
                ' Every save through this method marks the row as changed on the client, whatever
                ' the caller set.
                cmd.Parameters.AddWithValue("@ClientChanged", True)

                Dim result As Integer = cmd.ExecuteNonQuery()

                ' Zero rows updated means no row has this ID yet, so the linked user must exist
                ' before the account row is added.
                If result = 0 Then
                    If addNewUser Then
                        Dim usersDA As New Users
                        Dim newUser As New User With {.ID = partner.UserID}

                        newUser.CompanyName = $"{partner.Name} ({partner.CompanyID})"
                        newUser.FirstName = partner.Name
                        newUser.LastName = "(Partner Account)"
                        newUser.LimitedUserAccount = False
                        newUser.IsAdministrator = False
                        newUser.IsDispatcher = False
                        newUser.IsDriver = True
                        newUser.IsSubcontractor = False
                        newUser.IsCompany = True
                        newUser.IsEmployee = False
                        newUser.PartnerID = partner.ID
                        ' Truncate(50) is applied to CompanyID, a dash and a 36-character GUID. A
                        ' 4-character CompanyID gives 41 characters, and a 20-character one gives
                        ' 57 before truncation.
                        newUser.UserName = $"{partner.CompanyID}-{Guid.NewGuid}".Truncate(50)
                        ' Two GUIDs make 72 characters before Truncate(50). No caller reads this
                        ' random password back here.
                        newUser.Password = $"{Guid.NewGuid}{Guid.NewGuid}".Truncate(50)

                        usersDA.CreateItem(newUser)
                    Else
                        PrepareExistingUserRecord(partner)
                    End If

                    cmd.CommandText = SQL_INSERT
                    result = cmd.ExecuteNonQuery()
                Else
                    PrepareExistingUserRecord(partner)
                    ' Reports 1 even if the UPDATE matched more than one row.
                    result = 1
                End If

                Return result
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Turns the partner's existing user into a partner user. Blank names are filled in and
    ''' non-blank ones are kept. The role flags are always overwritten to the same values that
    ''' UpdateAccount gives a new user. A fresh random user name and password are assigned on every
    ''' call, so each update of an existing account replaces them.
    ''' </summary>
    Private Shared Sub PrepareExistingUserRecord(partner As PartnershipAccount)
        Dim usersDA As New Users
        Dim existingUser As User = usersDA.GetItem(partner.UserID)

        With existingUser
            If .CompanyName.IsNullOrWhiteSpace Then .CompanyName = $"{partner.Name} ({partner.CompanyID})"
            If .FirstName.IsNullOrWhiteSpace Then .FirstName = partner.Name
            If .LastName.IsNullOrWhiteSpace Then .LastName = "(Partner Account)"
            .LimitedUserAccount = False
            .IsAdministrator = False
            .IsDispatcher = False
            .IsDriver = True
            .IsSubcontractor = False
            .IsCompany = True
            .IsEmployee = False
            .PartnerID = partner.ID
            .UserName = $"{partner.CompanyID}-{Guid.NewGuid}".Truncate(50)
            .Password = $"{Guid.NewGuid}{Guid.NewGuid}".Truncate(50)
        End With

        usersDA.UpdateItem(existingUser)
    End Sub

    ''' <summary>
    ''' Returns the number of rows affected, which is 0 when no account has this ID.
    ''' </summary>
    Public Shared Function ArchiveAccount(id As Guid) As Integer
        Using conn = Connection.GetConnection()
            Using cmd As New SQLite.SQLiteCommand(SQL_DELETE, conn)
                cmd.Parameters.AddWithValue("@ID", id)

                Return cmd.ExecuteNonQuery()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Inverse of GetAuthorizationKeyBytes. The bytes are the UTF-8 text of the ciphertext, not raw
    ''' cipher bytes. With the current constant, only the AES_Base64 branch runs. An unknown method
    ''' throws NotSupportedException.
    ''' </summary>
    Public Shared Function GetAuthorizationKey(bytes As Byte()) As Security.SecureString
        If bytes Is Nothing Then
            Throw New ArgumentNullException(NameOf(bytes))
        End If

        Select Case AUTHORIZATION_ENCRYPTION_METHOD
            Case Crypto.EncryptionMethod.AES_Byte
                Return Crypto.DecryptAES(Encoding.UTF8.GetString(bytes), AUTHORIZATION_ENCRYPTION_KEY).ToSecureString

            Case Crypto.EncryptionMethod.AES_Base64
                Return Crypto.DecryptFromBase64String(Encoding.UTF8.GetString(bytes), AUTHORIZATION_ENCRYPTION_KEY).ToSecureString

            Case Else
                Throw New NotSupportedException
        End Select
    End Function

    ''' <summary>
    ''' Takes a Partner, not a PartnershipAccount, and returns the encrypted key as UTF-8 bytes of
    ''' its text form, ready for GetAuthorizationKey.
    ''' </summary>
    Public Shared Function GetAuthorizationKeyBytes(partner As Partner) As Byte()
        If partner Is Nothing Then
            Throw New ArgumentNullException(NameOf(partner))
        End If

        Select Case AUTHORIZATION_ENCRYPTION_METHOD
            Case Crypto.EncryptionMethod.AES_Byte
                Return Encoding.UTF8.GetBytes(Crypto.EncryptAES(partner.AuthorizationKey.ToPlainTextString, AUTHORIZATION_ENCRYPTION_KEY))

            Case Crypto.EncryptionMethod.AES_Base64
                Return Encoding.UTF8.GetBytes(Crypto.EncryptToBase64String(partner.AuthorizationKey.ToPlainTextString, AUTHORIZATION_ENCRYPTION_KEY))

            Case Else
                Throw New NotSupportedException
        End Select
    End Function

    ''' <summary>
    ''' Every column is optional. A column missing from the row's table gives Guid.Empty, False or
    ''' Nothing instead of an error, so partial result sets can be mapped.
    ''' </summary>
    Public Shared Function BuildPartnershipKeyFromDataRow(ByRef dataRow As DataRow) As PartnershipKey
        If dataRow Is Nothing Then
            Throw New ArgumentNullException(NameOf(dataRow))
        End If

        Return New PartnershipKey With {
            .ID = If(dataRow.Table.Columns.Contains("ID"), dataRow.GetGuidOrDefault("ID"), Guid.Empty),
            .IsEnabled = If(dataRow.Table.Columns.Contains("Enabled"), dataRow.GetBooleanOrDefault("Enabled"), False),
            .AuthorizationKey = If(dataRow.Table.Columns.Contains("AuthorizationKey"), dataRow.GetEncryptedStringOrDefault("AuthorizationKey", AUTHORIZATION_ENCRYPTION_KEY, AUTHORIZATION_ENCRYPTION_METHOD), Nothing).ToSecureString,
            .CompanyID = If(dataRow.Table.Columns.Contains("CompanyID"), dataRow.GetStringOrDefault("CompanyID"), Nothing),
            .CustomerID = If(dataRow.Table.Columns.Contains("CustomerID"), dataRow.GetGuidOrDefault("CustomerID"), Guid.Empty),
            .Name = If(dataRow.Table.Columns.Contains("Name"), dataRow.GetStringOrDefault("Name"), Nothing),
            .Permissions = If(dataRow.Table.Columns.Contains("Permissions"), PartnershipKey.ToPermissionSet(dataRow.GetStringOrDefault("Permissions")), Nothing)
        }
    End Function

    ''' <summary>
    ''' LastModified is stored in UTC (UpdateAccount writes it with ToUniversalTimeForSQLParameter)
    ''' and converted to local time here. SyncVersion and LastModifiedBy are read but are not
    ''' written by UpdateAccount.
    ''' </summary>
    Private Shared Function BuildPartnershipAccountFromDataReader(dataReader As SQLiteDataReader) As PartnershipAccount
        If dataReader Is Nothing Then
            Throw New ArgumentNullException(NameOf(dataReader))
        End If

        Return New PartnershipAccount With {
            .ID = dataReader.GetGuidOrDefault("ID"),
            .Name = dataReader.GetStringOrDefault("Name"),
            .CompanyID = dataReader.GetStringOrDefault("CompanyID"),
            .UserID = dataReader.GetGuidOrDefault("UserID"),
            .AuthorizationKey = dataReader.GetEncryptedStringOrDefault("AuthorizationKey", AUTHORIZATION_ENCRYPTION_KEY, AUTHORIZATION_ENCRYPTION_METHOD).ToSecureString,
            .LastModified = dataReader.GetDateTimeOrDefault("LastModified").ToLocalTime,
            .SyncVersion = dataReader.GetLongOrDefault("SyncVersion"),
            .Archived = dataReader.GetBooleanOrDefault("Archived"),
            .LastModifiedBy = dataReader.GetGuidOrDefault("LastModifiedBy")
        }
    End Function

End Class
