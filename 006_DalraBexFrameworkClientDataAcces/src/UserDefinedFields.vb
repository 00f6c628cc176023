' Stores each record's custom field values in the UserFields table, and the field definitions for
' each record type in UserFieldsSetup, both in the client SQLite database. A setup row holds, for
' each generic column such as String3, a String3Active flag and a String3Label text;
' GetColumnSetup turns these pairs into UserDefinedField descriptors, and GetItems combines each
' descriptor with the value read from the record's UserFields row. Before writing, the code makes
' sure the target row exists, because the per-column UPDATEs change nothing otherwise, and
' UpdateItem writes only values that differ from what is stored. Column names are placed into SQL
' through QuoteIdentifier, and Option Compare Text makes this file's = and <> string comparisons
' case-insensitive.
Option Compare Text

Imports System.Data.SqlTypes
Partial Public Class UserDefinedFields
    Inherits DataAccess

    ''' <summary>
    ''' Value columns String1 to String20 allow 128 characters; every Label column of the String,
    ''' DateTime, Bool and Decimal families allows 64. The DateTime, Bool and Decimal value columns
    ''' have no entry.
    ''' </summary>
    Public Overrides ReadOnly Property ColumnMaxLengths As Collections.Generic.Dictionary(Of String, Integer)
        Get
            Return New Dictionary(Of String, Integer) From {
                {"String1", 128},
                {"String2", 128},
                {"String3", 128},
                {"String4", 128},
                {"String5", 128},
                {"String6", 128},
                {"String7", 128},
                {"String8", 128},
                {"String9", 128},
                {"String10", 128},
                {"String11", 128},
                {"String12", 128},
                {"String13", 128},
                {"String14", 128},
                {"String15", 128},
                {"String16", 128},
                {"String17", 128},
                {"String18", 128},
                {"String19", 128},
                {"String20", 128},
                {"String1Label", 64},
                {"String2Label", 64},
                {"String3Label", 64},
                {"String4Label", 64},
                {"String5Label", 64},
                {"String6Label", 64},
                {"String7Label", 64},
                {"String8Label", 64},
                {"String9Label", 64},
                {"String10Label", 64},
                {"String11Label", 64},
                {"String12Label", 64},
                {"String13Label", 64},
                {"String14Label", 64},
                {"String15Label", 64},
                {"String16Label", 64},
                {"String17Label", 64},
                {"String18Label", 64},
                {"String19Label", 64},
                {"String20Label", 64},
                {"DateTime1Label", 64},
                {"DateTime2Label", 64},
                {"DateTime3Label", 64},
                {"DateTime4Label", 64},
                {"DateTime5Label", 64},
                {"DateTime6Label", 64},
                {"DateTime7Label", 64},
                {"DateTime8Label", 64},
                {"DateTime9Label", 64},
                {"DateTime10Label", 64},
                {"Bool1Label", 64},
                {"Bool2Label", 64},
                {"Bool3Label", 64},
                {"Bool4Label", 64},
                {"Bool5Label", 64},
                {"Decimal1Label", 64},
                {"Decimal2Label", 64},
                {"Decimal3Label", 64},
                {"Decimal4Label", 64},
                {"Decimal5Label", 64},
                {"Decimal6Label", 64},
                {"Decimal7Label", 64},
                {"Decimal8Label", 64},
                {"Decimal9Label", 64},
                {"Decimal10Label", 64}
                }
        End Get
    End Property

#Region "Setup Table"
    ''' <summary>
    ''' All unarchived setup rows are read and filtered by RecordType in code. Each column whose
    ''' name ends in Active yields one descriptor: for example, Decimal2Active set to 1 gives
    ''' DatabaseColumnName Decimal2, IsActive True and the text of Decimal2Label.
    ''' </summary>
    Public Function GetColumnSetup(ByVal recordType As UserDefinedField.RecordTypes, ByVal onlyActiveFields As Boolean) As List(Of UserDefinedField)
        Dim returnList As New List(Of UserDefinedField)
        Using connection As SQLite.SQLiteConnection = GetConnection()
            Using command As New SQLite.SQLiteCommand("SELECT * FROM UserFieldsSetup WHERE (Archived IS NULL OR Archived = 0)", connection)
                Using reader As SQLite.SQLiteDataReader = command.ExecuteReader
                    While reader.Read
                        If recordType = reader.GetEnumOrDefault(Of UserDefinedField.RecordTypes)("RecordType") Then
                            For i As Integer = 0 To reader.FieldCount - 1
                                Dim colName As String = reader.GetName(i)
                                ' EndsWith is a .NET method, so Option Compare Text does not apply
                                ' here; the match is case-sensitive.
                                If colName.EndsWith("Active") Then
                                    Dim colIsActive As Boolean = reader.GetBooleanOrDefault(i)
                                    ' With onlyActiveFields False, every Active column is
                                    ' returned; with True, only columns whose flag is set.
                                    If Not onlyActiveFields OrElse (onlyActiveFields AndAlso colIsActive) Then
                                        With returnList
                                            .Add(New UserDefinedField With {
                                                .DatabaseColumnName = colName.Replace("Active", ""),
                                                .IsActive = colIsActive,
                                                .Label = reader.GetStringOrDefault(colName.Replace("Active", "Label"))
                                                })
                                        End With
                                    End If
                                End If
                            Next
                        End If
                    End While
                End Using
            End Using
        End Using
        Return returnList
    End Function

    ''' <summary>
    ''' The setup row is ensured first, because each per-column UPDATE matches on RecordType and
    ''' would otherwise change nothing. After the column updates, the row is flagged ClientChanged
    ''' once. Each update opens its own connection, and no transaction spans them.
    ''' </summary>
    Public Sub SaveColumnSetup(ByVal recordType As UserDefinedField.RecordTypes, ByVal list As List(Of UserDefinedField))
        VerifySetupRowExists(recordType)
        For Each item As UserDefinedField In list
            SaveColumnSetup(item, recordType)
        Next
        Using connection As SQLite.SQLiteConnection = GetConnection()
            Using command As New SQLite.SQLiteCommand("UPDATE UserFieldsSetup SET ClientChanged = 1 WHERE RecordType = @RecordType AND (Archived = 0 OR Archived IS NULL)", connection)
                command.Parameters.AddWithValue("@RecordType", recordType)
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Writes one descriptor's Active flag and Label into the unarchived setup row of the record
    ''' type. Column names are quoted, and values are bound as parameters.
    ''' </summary>
    Private Sub SaveColumnSetup(ByVal item As UserDefinedField, ByVal recordType As UserDefinedField.RecordTypes)
        If item.IsActive And item.Label.Trim.Length = 0 Then ' only on reason to skip a column is if the column is active, but no label is set to save the value into
            Exit Sub
        End If
        Using connection As SQLite.SQLiteConnection = GetConnection()
            Using command As New SQLite.SQLiteCommand(String.Format("UPDATE UserFieldsSetup SET {0} = @ColumnActive, {1} = @ColumnLabel WHERE RecordType = @RecordType AND (Archived = 0 OR Archived IS NULL)", QuoteIdentifier(item.DatabaseColumnName & "Active"), QuoteIdentifier(item.DatabaseColumnName & "Label")), connection)
                command.Parameters.AddWithValue("@RecordType", recordType)
                command.Parameters.AddWithValue("@ColumnActive", item.IsActive)
                command.Parameters.AddWithValue("@ColumnLabel", item.Label)
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Inserts an unarchived setup row for the record type when none exists; only ID, RecordType
    ''' and Archived are given in the INSERT.
    ''' </summary>
    Private Sub VerifySetupRowExists(ByVal recordType As UserDefinedField.RecordTypes)
        Dim rowExists As Boolean
        Using conn As SQLite.SQLiteConnection = GetConnection()
            Using cmd As New SQLite.SQLiteCommand("SELECT ID FROM UserFieldsSetup WHERE RecordType = @RecordType AND (Archived = 0 OR Archived IS NULL)", conn)
                cmd.Parameters.AddWithValue("@RecordType", recordType)
                Using reader As SQLite.SQLiteDataReader = cmd.ExecuteReader()
                    While reader.Read()
                        rowExists = True
                    End While
                    reader.Close()
                End Using
                If Not rowExists Then
                    ' The command object is reused after its reader is disposed, so @RecordType
                    ' stays bound from the SELECT and only @ID and @Archived are added.
                    cmd.CommandText = "INSERT INTO UserFieldsSetup (ID, RecordType, Archived) VALUES (@ID, @RecordType, @Archived)"
                    cmd.Parameters.AddWithValue("@ID", Guid.NewGuid)
                    cmd.Parameters.AddWithValue("@Archived", False)
                    cmd.ExecuteNonQuery()
                End If
            End Using
        End Using
    End Sub
#End Region

#Region "UserFields Table"
    ''' <summary>
    ''' Reads each setup column's value with a separate GetItem call, using one connection per
    ''' column. The name, active flag and label are then copied from the setup descriptor, because
    ''' GetItem leaves the name unset when the record has no row.
    ''' </summary>
    Public Function GetItems(ByVal recordID As Guid, ByVal recordType As UserDefinedField.RecordTypes, ByVal onlyActiveFields As Boolean) As List(Of UserDefinedField)
        Dim returnList As New List(Of UserDefinedField)
        Dim columns As New List(Of UserDefinedField)
        columns = GetColumnSetup(recordType, onlyActiveFields)
        For Each column As UserDefinedField In columns
            Dim userField As UserDefinedField = GetItem(recordID, column.DatabaseColumnName, recordType)
            userField.DatabaseColumnName = column.DatabaseColumnName
            userField.IsActive = column.IsActive
            userField.Label = column.Label
            returnList.Add(userField)
        Next
        Return returnList
    End Function

    ''' <summary>
    ''' Shared, so it connects through ClientDataAccess.Connection instead of the instance
    ''' GetConnection.
    ''' </summary>
    Public Shared Function GetItem(ByVal recordID As Guid, ByVal columnName As String, ByVal recordType As UserDefinedField.RecordTypes) As UserDefinedField
        Using connection As SQLite.SQLiteConnection = ClientDataAccess.Connection.GetConnection()
            Return GetItem(connection, recordID, columnName, recordType)
        End Using
    End Function

    ''' <summary>
    ''' Rows are fetched by RecordID and filtered by RecordType in code. The column prefix picks the
    ''' typed reader: Decimal4 fills ValueAsDouble, and DateTime2 fills ValueAsDate in local time.
    ''' When no row matches, a default item with no column name is returned.
    ''' </summary>
    Public Shared Function GetItem(ByRef connection As SQLite.SQLiteConnection, ByVal recordID As Guid, ByVal columnName As String, ByVal recordType As UserDefinedField.RecordTypes) As UserDefinedField
        Dim returnItem As New UserDefinedField
        Using command As New SQLite.SQLiteCommand("SELECT * FROM UserFields WHERE RecordID = @ID", connection)
            command.Parameters.AddWithValue("@ID", recordID)
            Using reader As SQLite.SQLiteDataReader = command.ExecuteReader
                While reader.Read
                    If recordType = reader.GetEnumOrDefault(Of UserDefinedField.RecordTypes)("RecordType") Then
                        returnItem.DatabaseColumnName = columnName
                        If columnName.StartsWith("String") Then
                            returnItem.ValueAsString = reader.GetStringOrDefault(columnName)
                        ElseIf columnName.StartsWith("Bool") Then
                            returnItem.ValueAsBoolean = reader.GetBooleanOrDefault(columnName)
                        ElseIf columnName.StartsWith("Decimal") Then
                            returnItem.ValueAsDouble = reader.GetDoubleOrDefault(columnName)
                        ElseIf columnName.StartsWith("DateTime") Then
                            returnItem.ValueAsDate = reader.GetDateTimeOrDefault(columnName).ToLocalTime
                        End If
                    End If
                End While
            End Using
        End Using
        Return returnItem
    End Function

    ''' <summary>
    ''' Nothing happens for a Nothing or empty list. The stored values of all setup columns, active
    ''' or not, are loaded, and only fields that differ from them are written.
    ''' </summary>
    Public Sub UpdateItem(ByVal recordID As Guid, ByVal recordType As UserDefinedField.RecordTypes, ByVal list As List(Of UserDefinedField))
        If list Is Nothing Then Exit Sub
        If list.Count = 0 Then Exit Sub
        Dim oldList As List(Of UserDefinedField) = GetItems(recordID, recordType, False)
        ' A field counts as changed when any of its four typed values differs from the stored
        ' field with the same column name. Each DatabaseColumnName must exist among the setup
        ' columns, because First throws InvalidOperationException when nothing matches. Under
        ' Option Compare Text, abc and ABC compare equal, so a change in letter case alone is not
        ' saved.
        Dim changeList = (From udf As UserDefinedField In list
                Where udf.ValueAsBoolean <> oldList.Where(Function(udf2 As UserDefinedField) udf2.DatabaseColumnName = udf.DatabaseColumnName).First.ValueAsBoolean Or _
                udf.ValueAsDate <> oldList.Where(Function(udf2 As UserDefinedField) udf2.DatabaseColumnName = udf.DatabaseColumnName).First.ValueAsDate Or _
                udf.ValueAsDouble <> oldList.Where(Function(udf2 As UserDefinedField) udf2.DatabaseColumnName = udf.DatabaseColumnName).First.ValueAsDouble Or _
                udf.ValueAsString <> oldList.Where(Function(udf2 As UserDefinedField) udf2.DatabaseColumnName = udf.DatabaseColumnName).First.ValueAsString)
        ' The query is deferred, so Count and the For Each each run it; both see the same result
        ' because oldList is an already built list. The UserFields row is ensured before the
        ' UPDATEs, which would otherwise affect no rows.
        If changeList.Count > 0 Then
            VerifyRowExists(recordID, recordType)
            For Each item As UserDefinedField In changeList
                UpdateItem(recordID, item, recordType)
            Next
        End If
    End Sub

    Private Sub UpdateItem(ByVal recordID As Guid, ByVal item As UserDefinedField, ByVal recordType As UserDefinedField.RecordTypes)
        If item.IsActive And item.Label.Trim.Length = 0 Then ' only on reason to skip a column is if the column is active, but no label is set to save the value into
            Exit Sub
        End If
        Using connection As SQLite.SQLiteConnection = GetConnection()
            Using command As New SQLite.SQLiteCommand(String.Format("UPDATE UserFields SET {0} = @ColumnValue, ClientChanged = 1 WHERE (RecordType = @RecordType) AND (RecordID = @RecordID)", QuoteIdentifier(item.DatabaseColumnName)), connection)
                command.Parameters.AddWithValue("@RecordType", recordType)
                command.Parameters.AddWithValue("@RecordID", recordID)
                If item.DatabaseColumnName.StartsWith("String") Then
                    ' Convert Empty Strings to NULL in Database
                    If item.ValueAsString = Nothing Then
                        command.Parameters.AddWithValue("@ColumnValue", DBNull.Value)
                    Else
                        command.Parameters.AddWithValue("@ColumnValue", item.ValueAsString)
                    End If
                End If
                ' Decimal columns receive the Double value, which GetItem reads back with
                ' GetDoubleOrDefault.
                If item.DatabaseColumnName.StartsWith("Decimal") Then command.Parameters.AddWithValue("@ColumnValue", item.ValueAsDouble)
                If item.DatabaseColumnName.StartsWith("Bool") Then command.Parameters.AddWithValue("@ColumnValue", item.ValueAsBoolean)
                If item.DatabaseColumnName.StartsWith("DateTime") Then
                    ' Dates earlier than SqlDateTime.MinValue, including an unset default Date,
                    ' are stored as NULL. All other dates are stored in UTC, and GetItem converts
                    ' them back with ToLocalTime.
                    If item.ValueAsDate < SqlDateTime.MinValue.Value Then
                        command.Parameters.AddWithValue("@ColumnValue", DBNull.Value)
                    Else
                        command.Parameters.AddWithValue("@ColumnValue", item.ValueAsDate.ToUniversalTime())
                    End If
                End If
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Private Sub VerifyRowExists(ByVal recordID As Guid, ByVal recordType As UserDefinedField.RecordTypes)
        Dim rowExists As Boolean
        Using connection As SQLite.SQLiteConnection = GetConnection()
            Using command As New SQLite.SQLiteCommand("SELECT ID FROM UserFields WHERE (RecordType = @RecordType) AND (RecordID = @RecordID)", connection)
                command.Parameters.AddWithValue("@RecordType", CInt(recordType))
                command.Parameters.AddWithValue("@RecordID", recordID)
                Using reader As SQLite.SQLiteDataReader = command.ExecuteReader()
                    While reader.Read
                        rowExists = True
                    End While
                    reader.Close()
                End Using
                If Not rowExists Then
                    command.CommandText = "INSERT INTO UserFields (ID, RecordType, RecordID, Archived) VALUES (@ID, @RecordType, @RecordID, @Archived)"
                    command.Parameters.AddWithValue("@ID", Guid.NewGuid)
                    command.Parameters.AddWithValue("@Archived", False)
                    command.ExecuteNonQuery()
                End If
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Archives one UserFields row by its own row ID, not by record ID, and flags it ClientChanged.
    ''' </summary>
    Public Sub ArchiveItem(ByVal itemID As Guid)
        Using conn As SQLite.SQLiteConnection = GetConnection()
            Using cmd As New SQLite.SQLiteCommand("UPDATE UserFields Set Archived = 1, ClientChanged = 1 WHERE ID = @ID", conn)
                cmd.Parameters.AddWithValue("@ID", itemID)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub
#End Region

    ''' <summary>
    ''' Wraps a name in double quotes so it can be used as an SQL identifier, doubling any quote
    ''' inside it: String3 becomes "String3", and a"b becomes "a""b".
    ''' </summary>
    Private Shared Function QuoteIdentifier(ByVal name As String) As String
        Return """" & Replace(name, """", """""") & """"
    End Function

End Class
