' Reads and writes status definitions in the StatusList table and each order's status history in
' the OrderStatusChanges table of the client SQLite database, opening a fresh connection for every
' call. The hand-written INSERT and UPDATE statements all set ClientChanged to 1. Archiving sets a
' flag instead of deleting, and the list and order-history reads skip archived rows. ChangeDate is
' converted to UTC when written, and the dates read into Status objects are converted back with
' ToLocalTime. UpdateItem falls back to CreateItem when no row matched, and GetLastStatusChange
' has an overload that takes a connection and transaction so callers can run it inside their own
' transaction.
Partial Public Class Statuses
    Inherits DataAccess

    ''' <summary>
    ''' Maximum text lengths keyed by column name; a new dictionary is built on each read of the
    ''' property, so no caller shares or alters one instance.
    ''' </summary>
    Public Overrides ReadOnly Property ColumnMaxLengths As Collections.Generic.Dictionary(Of String, Integer)
        Get
            Return New Dictionary(Of String, Integer) From {
                {"Description", 1000},
                {"Name", 500}
                }
        End Get
    End Property

    ''' <summary>
    ''' Maps the row with this ID into a new Status. When nothing matches, the loop never runs and a
    ''' default Status is returned instead of Nothing, so a miss is not signalled by a null result.
    ''' </summary>
    Public Function GetItem(ByVal itemID As Guid) As Status
        Dim returnItem As New Status

        Using conn As SQLite.SQLiteConnection = GetConnection()
            Using cmd As New SQLite.SQLiteCommand("SELECT * FROM StatusList WHERE ID = @ID", conn)
                cmd.Parameters.AddWithValue("@ID", itemID)
                Using reader As SQLite.SQLiteDataReader = cmd.ExecuteReader()
                    While reader.Read()
                        With returnItem
                            .ID = reader.GetGuid("ID")
                            .Archived = reader.GetBooleanOrDefault("Archived")
                            ' ToLocalTime treats the stored value as UTC, the same convention
                            ' InsertOrderStatusChange uses when it writes ChangeDate.
                            .Created = reader.GetDateTimeOrDefault("CreationDate").ToLocalTime
                            .Description = reader.GetStringOrDefault("Description")
                            .LastModified = reader.GetDateTimeOrDefault("LastModified").ToLocalTime
                            .LastModifiedBy = reader.GetGuidOrDefault("LastModifiedBy")
                            ' A NULL Level becomes -1 rather than 0, which keeps it distinct from
                            ' a real level of 0.
                            .Level = reader.GetDecimalOrDefault("Level", -1)
                            .Name = reader.GetStringOrDefault("Name")
                            .SyncVersion = reader.GetLongOrDefault("SyncVersion")
                        End With
                    End While
                End Using
            End Using
        End Using
        Return returnItem
    End Function

    ''' <summary>
    ''' Forced overload: forceUpdate is True, so the SyncVersion comparison is skipped and the row
    ''' is always written or created.
    ''' </summary>
    Public Function UpdateItem(ByVal item As Status) As UpdateResult
        Return UpdateItem(item, True)
    End Function

    ''' <summary>
    ''' With forceUpdate False, the stored SyncVersion is compared first and a mismatch returns
    ''' without writing; otherwise the comparison's result is returned after the write. A Nothing
    ''' item returns a fresh UpdateResult and nothing is written.
    ''' </summary>
    Public Function UpdateItem(ByVal item As Status, ByVal forceUpdate As Boolean) As UpdateResult
        Dim result As New UpdateResult
        If item Is Nothing Then Return result
        If Not forceUpdate Then
            result = UpdateResult.CompareSyncVersion("StatusList", item.ID, item.SyncVersion)
            If result.Status = UpdateResult.UpdateStatus.SyncVersionsDoNotMatch Then
                Return result
            End If
        End If

        Using conn As SQLite.SQLiteConnection = GetConnection()
            ' Only Name, Description and Level are changed; Archived, SyncVersion and the date
            ' columns keep their stored values.
            Using cmd As New SQLite.SQLiteCommand("UPDATE StatusList SET Name = @Name, Description = @Description, Level = @Level, ClientChanged = @ClientChanged WHERE ID = @ID", conn)
                cmd.Parameters.AddWithValue("@ID", item.ID)
                cmd.Parameters.AddWithValue("@Name", item.Name)
                cmd.Parameters.AddWithValue("@Description", item.Description)
                cmd.Parameters.AddWithValue("@Level", item.Level)
                cmd.Parameters.AddWithValue("@ClientChanged", True)
                Dim i As Integer = cmd.ExecuteNonQuery()
                ' Zero affected rows means no row has this ID, so the item is inserted instead,
                ' which makes the method an upsert; CreateItem opens a second connection while
                ' this one is still open.
                If i = 0 Then CreateItem(item)
            End Using
        End Using
        Return result
    End Function

    Public Sub ArchiveItem(ByVal itemID As Guid)
        Using conn As SQLite.SQLiteConnection = GetConnection()
            ' Soft delete: the row stays in the table, and GetItemList skips it from then on.
            Using cmd As New SQLite.SQLiteCommand("UPDATE StatusList Set Archived = 1, ClientChanged = 1 WHERE ID = @ID", conn)
                cmd.Parameters.AddWithValue("@ID", itemID)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Public Sub CreateItem(ByVal item As Status)
        Using conn As SQLite.SQLiteConnection = GetConnection()
            ' New rows always start unarchived. The ID comes from the item, so the caller supplies
            ' it, and SyncVersion and the date columns are not set by this statement.
            Using cmd As New SQLite.SQLiteCommand("INSERT INTO StatusList (ID, Name, Description, Level, Archived, ClientChanged) " &
                                                  "VALUES (@ID, @Name, @Description, @Level, 0, @ClientChanged)", conn)
                cmd.Parameters.AddWithValue("@ID", item.ID)
                cmd.Parameters.AddWithValue("@Name", item.Name)
                cmd.Parameters.AddWithValue("@Description", item.Description)
                cmd.Parameters.AddWithValue("@Level", item.Level)
                cmd.Parameters.AddWithValue("@ClientChanged", True)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Returns unarchived statuses sorted by Level and then case-insensitively by Name, optionally
    ''' limited to one level band.
    ''' </summary>
    Public Function GetItemList(Optional ByVal StatusLevel As Status.OrderStatusBase = Status.OrderStatusBase.None) As List(Of Status)
        Dim returnList As New List(Of Status)

        Dim sqlQuery As String
        ' None means no level filter. Archived rows are excluded either way, with NULL treated
        ' as not archived.
        If StatusLevel = Status.OrderStatusBase.None Then
            sqlQuery = "SELECT * FROM StatusList WHERE (Archived = 0 OR Archived IS NULL) ORDER BY Level, Name COLLATE NOCASE"
        Else
            ' The enum's integer value selects a band that includes decimal sub-levels: if
            ' CInt(StatusLevel) were 3, the filter is Level BETWEEN 3 AND 3.99, matching 3, 3.5
            ' and 3.99 but not 4. Because the value is an integer from CInt, it is formatted
            ' straight into the SQL text.
            sqlQuery = String.Format("SELECT * FROM StatusList " &
                                     "WHERE (Level BETWEEN {0} AND {1}.99) AND ((Archived = 0) OR (Archived IS NULL)) " &
                                     "ORDER BY Level, Name COLLATE NOCASE",
                                     CInt(StatusLevel), CInt(StatusLevel))
        End If

        Using conn As SQLite.SQLiteConnection = GetConnection()
            Using cmd As New SQLite.SQLiteCommand(sqlQuery, conn)
                Using reader As SQLite.SQLiteDataReader = cmd.ExecuteReader()
                    While reader.Read()
                        Dim item As New Status
                        With item
                            .ID = reader.GetGuid("ID")
                            .Archived = reader.GetBooleanOrDefault("Archived")
                            .Created = reader.GetDateTimeOrDefault("CreationDate").ToLocalTime
                            .Description = reader.GetStringOrDefault("Description")
                            .LastModified = reader.GetDateTimeOrDefault("LastModified").ToLocalTime
                            .LastModifiedBy = reader.GetGuidOrDefault("LastModifiedBy")
                            .Level = reader.GetDecimalOrDefault("Level", -1)
                            .Name = reader.GetStringOrDefault("Name")
                            .SyncVersion = reader.GetLongOrDefault("SyncVersion")
                            returnList.Add(item)
                        End With
                    End While
                End Using
            End Using
        End Using
        Return returnList
    End Function

    ''' <summary>
    ''' Appends one history row for an order with a new random ID, unarchived and flagged
    ''' ClientChanged; StatusList is not read or changed.
    ''' </summary>
    Public Sub InsertOrderStatusChange(ByVal OrderID As Guid,
                                       ByVal StatusText As String,
                                       ByVal StatusLevel As Integer,
                                       ByVal StatusListID As Guid,
                                       ByVal ChangeDate As Date)
        Using conn As SQLite.SQLiteConnection = GetConnection()
            Using cmd As New SQLite.SQLiteCommand("INSERT INTO OrderStatusChanges (ID, OrderID, StatusLevel, StatusDetailText, StatusListID, ChangeDate, Archived, ClientChanged) " &
                                                  "VALUES (@ID, @OrderID, @StatusLevel, @StatusDetailText, @StatusListID, @ChangeDate, 0, 1)", conn)
                cmd.Parameters.AddWithValue("@ID", Guid.NewGuid)
                cmd.Parameters.AddWithValue("@OrderID", OrderID)
                cmd.Parameters.AddWithValue("@StatusLevel", StatusLevel)
                cmd.Parameters.AddWithValue("@StatusDetailText", StatusText)
                ' Comparing a Guid to Nothing tests it against Guid.Empty, so a change with no
                ' status-list entry stores NULL in StatusListID.
                If StatusListID = Nothing Then
                    cmd.Parameters.AddWithValue("@StatusListID", DBNull.Value)
                Else
                    cmd.Parameters.AddWithValue("@StatusListID", StatusListID)
                End If
                ' A Date whose Kind is Unspecified is treated as local by ToUniversalTime;
                ' GetLastStatusChange converts the stored value back with ToLocalTime.
                cmd.Parameters.AddWithValue("@ChangeDate", ChangeDate.ToUniversalTime)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Fills a DataSet table named OrderStatusChanges with the order's unarchived history;
    ''' UpdateStatusChanges writes back from a table with that same name.
    ''' </summary>
    Public Function GetStatusChanges(ByVal OrderID As Guid) As DataSet
        Dim returnDS As New DataSet
        Using connection As SQLite.SQLiteConnection = GetConnection()
            Using command As New SQLite.SQLiteCommand("SELECT * FROM OrderStatusChanges WHERE (OrderID = @OrderID) AND ((Archived = 0) OR (Archived IS NULL))", connection)
                command.Parameters.AddWithValue("@OrderID", OrderID)
                Using adapter As New SQLite.SQLiteDataAdapter(command)
                    adapter.Fill(returnDS, "OrderStatusChanges")
                End Using
            End Using
        End Using
        Return returnDS
    End Function

    ''' <summary>
    ''' A Nothing DataSet is ignored. Otherwise dsChanges must contain an OrderStatusChanges table
    ''' whose rows carry the columns returned by the SELECT.
    ''' </summary>
    Public Sub UpdateStatusChanges(ByVal OrderID As Guid, ByVal dsChanges As DataSet)
        If dsChanges Is Nothing Then Exit Sub
        Using connection As SQLite.SQLiteConnection = GetConnection()
            Using command As New SQLite.SQLiteCommand("SELECT * FROM OrderStatusChanges WHERE (OrderID = @OrderID) AND ((Archived = 0) OR (Archived IS NULL))", connection)
                command.Parameters.AddWithValue("@OrderID", OrderID)
                Dim ds As New DataSet
                Dim adapter = New SQLite.SQLiteDataAdapter(command)
                adapter.Fill(ds, "OrderStatusChanges")
                ' SQLiteCommandBuilder derives INSERT, UPDATE and DELETE commands from the SELECT,
                ' and adapter.Update applies each row of dsChanges according to its RowState:
                ' Added rows are inserted, Modified rows updated and Deleted rows removed.
                Using builder As New SQLite.SQLiteCommandBuilder(adapter)
                    adapter = builder.DataAdapter
                    adapter.Update(dsChanges, "OrderStatusChanges")
                End Using
                adapter.Dispose()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Convenience overload with its own connection and no transaction; the Using disposes the
    ''' connection after the returned value has been computed.
    ''' </summary>
    Public Function GetLastStatusChange(ByVal orderID As Guid) As Status
        Using connection As SQLite.SQLiteConnection = GetConnection()
            Return GetLastStatusChange(connection, Nothing, orderID)
        End Using
    End Function

    ''' <summary>
    ''' Returns the newest unarchived change of an order as a Status built from the history row.
    ''' Pass Nothing as the transaction when none is active. With no history, the default Status
    ''' created here is returned.
    ''' </summary>
    Public Function GetLastStatusChange(ByRef connection As SQLite.SQLiteConnection, ByRef transaction As SQLite.SQLiteTransaction, ByVal orderID As Guid) As Status
        Dim returnItem As New Status
        Using command As New SQLite.SQLiteCommand("SELECT * FROM OrderStatusChanges WHERE (OrderID = @OrderID) AND ((Archived = 0) OR (Archived IS NULL)) ORDER BY ChangeDate DESC LIMIT 1", connection, transaction)
            command.Parameters.AddWithValue("@OrderID", orderID)
            Using reader As SQLite.SQLiteDataReader = command.ExecuteReader()
                While reader.Read()
                    Dim item As New Status
                    With item
                        ' ID is the referenced StatusList entry, or the history row's own ID when
                        ' StatusListID is NULL, so it does not always identify a StatusList row.
                        .ID = reader.GetGuidOrDefault("StatusListID", reader.GetGuidOrDefault("ID"))
                        .Archived = False
                        .ChangeDate = reader.GetDateTimeOrDefault("ChangeDate").ToLocalTime()
                        .Created = reader.GetDateTimeOrDefault("CreationDate").ToLocalTime()
                        .Description = reader.GetStringOrDefault("StatusDetailText")
                        .LastModified = reader.GetDateTimeOrDefault("LastModified").ToLocalTime()
                        ' Level comes from the StatusLevel saved with the change, not from the
                        ' current StatusList row, so later edits to that status leave the history
                        ' unchanged.
                        .Level = reader.GetDecimalOrDefault("StatusLevel", -1)
                        ' ORDER BY ChangeDate DESC LIMIT 1 yields at most one row, so returning
                        ' from inside the loop gives the latest change.
                        Return item
                    End With
                End While
            End Using
        End Using
        Return returnItem
    End Function

    ''' <summary>
    ''' Shared, so it connects through Connection.GetConnection rather than the instance
    ''' GetConnection. Rows are matched on their own row ID; the text of the unarchived match with
    ''' the latest ChangeDate is kept, and no match gives an empty string.
    ''' </summary>
    Public Shared Function GetLastStatusChangeDetailText(ByVal itemID As Guid) As String
        Dim returnText As String = String.Empty
        Dim StatusDate As Date

        Using conn As SQLite.SQLiteConnection = Connection.GetConnection()
            Using cmd As New SQLite.SQLiteCommand("SELECT * FROM OrderStatusChanges WHERE ID = @ID", conn)
                cmd.Parameters.AddWithValue("@ID", itemID)
                Using reader As SQLite.SQLiteDataReader = cmd.ExecuteReader()
                    While reader.Read()
                        Dim testStatusDate As Date = reader.GetDateTimeOrDefault("ChangeDate")
                        ' StatusDate starts at the default Date, so a row whose ChangeDate is not
                        ' later than that is never taken; an archived row is skipped without
                        ' moving StatusDate, so it cannot block an unarchived one.
                        If testStatusDate > StatusDate Then
                            If reader.GetBooleanOrDefault("Archived") = False Then
                                returnText = reader.GetStringOrDefault("StatusDetailText")
                                StatusDate = testStatusDate
                            End If
                        End If
                    End While
                End Using
            End Using
        End Using
        Return returnText
    End Function


End Class
