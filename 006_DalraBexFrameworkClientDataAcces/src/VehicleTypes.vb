Imports System.Collections.Generic
Imports System.Data.SQLite
Imports DalraBex.Database.Local.BusinessObjects
Imports DalraBex.Framework.CompilerExtensions
Imports DalraBex.Framework.DataReaderExtensions

''' <summary>
''' Reads and writes the VehicleType table in the local SQLite database with the same pattern as
''' PackageTypes: one connection per call from GetConnection, released by nested Using blocks.
''' </summary>
Public Class VehicleTypes
    Inherits DataAccess

    ''' <summary>
    ''' A new dictionary is returned on every read, so callers cannot change the stored limits; only
    ''' TypeName is limited, to 50.
    ''' </summary>
    Public Overrides ReadOnly Property ColumnMaxLengths As Dictionary(Of String, Integer)
        Get
            Dim lengths As New Dictionary(Of String, Integer)
            lengths.Add("TypeName", 50)
            Return lengths
        End Get
    End Property

    ''' <summary>
    ''' Never returns Nothing: with no matching row the caller gets a new VehicleType with default
    ''' values, and with several matches the last row read overwrites the earlier ones.
    ''' </summary>
    Public Function GetItem(ByVal itemID As Guid) As VehicleType
        Dim item As New VehicleType
        Using sqlConnection As SQLiteConnection = GetConnection()
            Using sqlText As SQLiteCommand = New SQLiteCommand("SELECT * FROM VehicleType WHERE ID = @ID", sqlConnection)
                sqlText.Parameters.AddWithValue("@ID", itemID)
                Using sqlReader As SQLiteDataReader = sqlText.ExecuteReader()
                    While sqlReader.Read()
                        ' An unreadable ID falls back to Guid.Empty so the remaining columns are
                        ' still loaded.
                        Try
                            item.ID = sqlReader.GetGuid("ID")
                        Catch
                            item.ID = Guid.Empty
                        End Try
                        item.Name = sqlReader.GetStringOrDefault("TypeName")
                        ' The stored value is universal time, as written by
                        ' ToUniversalTimeForSQLParameter, so ToLocalTime turns 08:00 read as UTC
                        ' into 03:00 on a machine at UTC-5.
                        item.LastModified = sqlReader.GetDateTimeOrDefault("LastModified").ToLocalTime()
                        item.SyncVersion = sqlReader.GetLongOrDefault("SyncVersion")
                        item.Archived = sqlReader.GetBooleanOrDefault("Archived")
                        item.LastModifiedBy = sqlReader.GetGuidOrDefault("LastModifiedBy")
                    End While
                    sqlReader.Close()
                End Using
            End Using
        End Using
        Return item
    End Function

    ''' <summary>
    ''' Only rows with Archived 0 or NULL are returned, ordered by TypeName case-insensitively; with
    ''' no such rows the list is empty rather than Nothing.
    ''' </summary>
    Public Function GetList() As List(Of VehicleType)
        Dim list As New List(Of VehicleType)
        Using sqlConnection As SQLiteConnection = GetConnection()
            Using sqlText As SQLiteCommand = New SQLiteCommand("SELECT * FROM VehicleType WHERE (Archived = 0 OR Archived IS NULL) ORDER BY TypeName COLLATE NOCASE", sqlConnection)
                Using sqlReader As SQLiteDataReader = sqlText.ExecuteReader()
                    While sqlReader.Read()
                        Dim item As New VehicleType
                        Try
                            item.ID = sqlReader.GetGuid("ID")
                        Catch
                            item.ID = Guid.Empty
                        End Try
                        item.Name = sqlReader.GetStringOrDefault("TypeName")
                        item.LastModified = sqlReader.GetDateTimeOrDefault("LastModified").ToLocalTime()
                        item.SyncVersion = sqlReader.GetLongOrDefault("SyncVersion")
                        item.Archived = sqlReader.GetBooleanOrDefault("Archived")
                        item.LastModifiedBy = sqlReader.GetGuidOrDefault("LastModifiedBy")
                        list.Add(item)
                    End While
                    sqlReader.Close()
                End Using
            End Using
        End Using
        Return list
    End Function

    ''' <summary>
    ''' Defaults forceUpdate to True, so no sync version comparison is made before writing.
    ''' </summary>
    Public Function UpdateItem(ByVal item As VehicleType) As UpdateResult
        Return UpdateItem(item, True)
    End Function

    ''' <summary>
    ''' Updates TypeName, Archived and LastModified for this ID and sets ClientChanged; SyncVersion
    ''' and LastModifiedBy are left untouched, and ExecuteNonQuery's row count is ignored.
    ''' </summary>
    Public Function UpdateItem(ByVal item As VehicleType, ByVal forceUpdate As Boolean) As UpdateResult
        Dim result As New UpdateResult
        ' A Nothing item gets a new UpdateResult back and no query runs.
        If item Is Nothing Then Return result
        ' Only when forceUpdate is False is the item's SyncVersion compared with the stored one; a
        ' mismatch returns early without writing.
        If Not forceUpdate Then
            result = UpdateResult.CompareSyncVersion("VehicleType", item.ID, item.SyncVersion)
            If result.Status = UpdateResult.UpdateStatus.SyncVersionsDoNotMatch Then
                '  The sync version in the database does not match the sync version of this item.
                '  It was likely updated by another user since we last retrieved it.
                Return result
            End If
        End If
        Using sqlConnection As SQLiteConnection = GetConnection()
            Using sqlText As SQLiteCommand = _
                New SQLiteCommand( _
                    "UPDATE VehicleType SET " & _
                    "TypeName = @TypeName, " & _
                    "Archived = @Archived, " & _
                    "LastModified = @LastModified, " & _
                    "ClientChanged = @ClientChanged " & _
                    "WHERE ID = @ID", _
                    sqlConnection)
                sqlText.Parameters.AddWithValue("@ID", item.ID)
                sqlText.Parameters.AddWithValue("@TypeName", item.Name)
                ' Converted to universal time for storage, matching the ToLocalTime done when
                ' reading.
                sqlText.Parameters.AddWithValue("@LastModified", item.LastModified.ToUniversalTimeForSQLParameter)
                sqlText.Parameters.AddWithValue("@Archived", item.Archived)
                sqlText.Parameters.AddWithValue("@ClientChanged", True)
                sqlText.ExecuteNonQuery()
            End Using
        End Using
        Return result
    End Function

    ''' <summary>
    ''' Marks the row archived instead of deleting it, so GetList hides it but GetItem can still
    ''' read it; an unknown ID changes no rows and raises no error.
    ''' </summary>
    Public Sub ArchiveItem(ByVal itemID As Guid)
        Using sqlConnection As SQLiteConnection = GetConnection()
            Using sqlText As SQLiteCommand = _
                New SQLiteCommand( _
                    "UPDATE VehicleType " & _
                    "Set Archived = 1, ClientChanged = 1 " & _
                    "WHERE ID = @ID", _
                    sqlConnection)
                sqlText.Parameters.AddWithValue("@ID", itemID)
                sqlText.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Inserts with Archived fixed at 0, ignoring item.Archived; SyncVersion and LastModifiedBy are
    ''' not in the column list, so the table supplies them.
    ''' </summary>
    Public Sub CreateItem(ByVal item As VehicleType)
        Using sqlConnection As SQLiteConnection = GetConnection()
            Using sqlText As SQLiteCommand = _
                New SQLiteCommand( _
                    "INSERT INTO VehicleType (ID, TypeName, Archived, LastModified, ClientChanged) " & _
                    "VALUES (@ID, @TypeName, 0, @LastModified, @ClientChanged)", _
                    sqlConnection)
                sqlText.Parameters.AddWithValue("@ID", item.ID)
                sqlText.Parameters.AddWithValue("@TypeName", item.Name)
                sqlText.Parameters.AddWithValue("@LastModified", item.LastModified.ToUniversalTimeForSQLParameter)
                sqlText.Parameters.AddWithValue("@ClientChanged", True)
                sqlText.ExecuteNonQuery()
            End Using
        End Using
    End Sub

End Class
