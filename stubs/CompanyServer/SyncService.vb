' Stands in for the sync methods of the company's CompanyAdminService: the server side of the
' Synchronizer of DalraBex.DataUtilities. Each sync table is kept in the store with a SyncVersion
' that takes the next value of one counter on every accepted change; a table, and a column the
' clients send, is created the first time it arrives.
Imports System.Data.SQLite

Namespace CompanyServer

    Public Class SyncService
        Inherits SoapService

        ''' <summary>
        ''' Name of the table of refused rows in the data set UpdateTableData returns.
        ''' </summary>
        Private Const ConflictsTable As String = "Conflicts"

        Public Overrides ReadOnly Property [Namespace] As String
            Get
                Return "http://tempuri.org/Delivery_System/CompanyAdminService"
            End Get
        End Property

        Public Overrides Sub CreateTables()
            Execute("CREATE TABLE IF NOT EXISTS SyncVersionCounter (Value bigint NOT NULL)")
            Execute("INSERT INTO SyncVersionCounter (Value) SELECT 0 WHERE NOT EXISTS (SELECT * FROM SyncVersionCounter)")
            Execute("CREATE TABLE IF NOT EXISTS ServerDataChangeEvents (ClientID uniqueidentifier NULL, Raised datetime NOT NULL)")
        End Sub

        ''' <summary>
        ''' Takes "Table,SyncVersion" items and returns the tables holding rows above that version.
        ''' </summary>
        Public Function TablesToSync(tableSyncVersionList As String()) As String()
            Dim result As New List(Of String)
            For Each item As String In If(tableSyncVersionList, {})
                Dim parts() As String = item.Split(","c)
                If IsSyncTable(parts(0)) AndAlso CLng(Scalar(String.Format("SELECT IFNULL(MAX(SyncVersion), 0) FROM {0}", Quote(parts(0))))) > CLng(parts(1)) Then
                    result.Add(parts(0))
                End If
            Next
            Return result.ToArray()
        End Function

        ''' <summary>
        ''' Up to maxRecords rows above syncVersion in SyncVersion order. The page ends before the
        ''' first row created after maxCreationDate, which a later sync fetches.
        ''' </summary>
        Public Function GetTableData(tableName As String, syncVersion As Long, maxRecords As Integer, maxCreationDate As Date, clientVersion As Integer) As DataSet
            Dim result As New DataSet()
            If Not IsSyncTable(tableName) Then
                result.Tables.Add(New DataTable(tableName))
                Return result
            End If

            Dim rows As DataTable = Table(tableName, String.Format("SELECT * FROM {0} WHERE SyncVersion > @p0 ORDER BY SyncVersion LIMIT @p1", Quote(tableName)), syncVersion, maxRecords)
            If rows.Columns.Contains("CreationDate") Then
                Dim cut As Integer = rows.Rows.Cast(Of DataRow).ToList().FindIndex(Function(r) Not IsDBNull(r("CreationDate")) AndAlso CDate(r("CreationDate")) > maxCreationDate)
                If cut >= 0 Then
                    For i As Integer = rows.Rows.Count - 1 To cut Step -1
                        rows.Rows.RemoveAt(i)
                    Next
                End If
            End If
            result.Tables.Add(rows)
            Return result
        End Function

        ''' <summary>
        ''' Stores the clients' changed rows. A row is refused when the server's copy has another
        ''' SyncVersion than the one the client started from, unless both were last modified by the
        ''' same user or forceUpdate is set (the rule of the client's UpdateResult). Returns every
        ''' sent row as the server now holds it, and the refused ones in a "Conflicts" table.
        ''' </summary>
        Public Function UpdateTableData(clientData As DataSet, forceUpdate As Boolean) As DataSet
            Dim result As New DataSet()
            Dim conflicts As New DataTable(ConflictsTable)
            conflicts.Columns.Add("TableName", GetType(String))
            conflicts.Columns.Add("ID", GetType(Guid))

            Using transaction As SQLiteTransaction = Connection.BeginTransaction()
                For Each rows As DataTable In clientData.Tables
                    Dim name As String = Quote(rows.TableName)
                    Dim columns As List(Of String) = PrepareTable(rows)
                    Dim ids As New List(Of Guid)

                    For Each row As DataRow In rows.Rows
                        Dim id As New Guid(row("ID").ToString())
                        Dim stored As DataTable = Table(rows.TableName, String.Format("SELECT * FROM {0} WHERE ID = @p0", name), id)
                        ids.Add(id)

                        If stored.Rows.Count > 0 AndAlso Not forceUpdate Then
                            Dim storedVersion As Long = If(IsDBNull(stored.Rows(0)("SyncVersion")), 0L, CLng(stored.Rows(0)("SyncVersion")))
                            Dim clientVersion As Long = If(IsDBNull(row("SyncVersion")), 0L, CLng(row("SyncVersion")))
                            If storedVersion <> clientVersion AndAlso Not SameModifier(stored.Rows(0), row) Then
                                conflicts.Rows.Add(rows.TableName, id)
                                Continue For
                            End If
                        End If

                        ' Columns the client did not send keep their stored values.
                        Execute("UPDATE SyncVersionCounter SET Value = Value + 1")
                        Dim values As List(Of Object) = columns.Select(Function(c) row(c)).ToList()
                        values.Add(Scalar("SELECT Value FROM SyncVersionCounter"))
                        values.Add(id)
                        If stored.Rows.Count > 0 Then
                            Execute(String.Format("UPDATE {0} SET {1}, SyncVersion = @p{2} WHERE ID = @p{3}", name,
                                String.Join(", ", columns.Select(Function(c, i) Quote(c) & " = @p" & i)), columns.Count, columns.Count + 1), values.ToArray())
                        Else
                            Execute(String.Format("INSERT INTO {0} ({1}, SyncVersion) VALUES ({2})", name,
                                String.Join(", ", columns.Select(Function(c) Quote(c))),
                                String.Join(", ", Enumerable.Range(0, columns.Count + 1).Select(Function(i) "@p" & i))), values.Take(columns.Count + 1).ToArray())
                        End If
                        ' The time of the change, by which the clients' RestoreItem finds the children archived with a row.
                        If stored.Columns.Contains("LastModified") Then
                            Execute(String.Format("UPDATE {0} SET LastModified = @p0 WHERE ID = @p1", name), Date.UtcNow, id)
                        End If
                    Next

                    result.Tables.Add(Table(rows.TableName, String.Format("SELECT * FROM {0} WHERE ID IN (SELECT value FROM json_each(@p0))", name), IdList(ids)))
                Next
                transaction.Commit()
            End Using

            result.Tables.Add(conflicts)
            Return result
        End Function

        ''' <summary>
        ''' "ID:SyncVersion" of the table's rows, ";"-separated in SyncVersion order, limited to
        ''' rows last modified on or after lastModifiedDate when it is set.
        ''' </summary>
        Public Function GetTableMarkers(tableName As String, lastModifiedDate As Date, maxRecords As Integer) As String
            If Not IsSyncTable(tableName) Then Return String.Empty
            Dim sql As String = String.Format("SELECT ID, SyncVersion FROM {0}", Quote(tableName))
            If lastModifiedDate > Date.MinValue Then sql &= " WHERE LastModified IS NULL OR LastModified >= @p1"
            Dim rows As DataTable = Table(tableName, sql & " ORDER BY SyncVersion LIMIT @p0", maxRecords, lastModifiedDate)
            Return String.Join(";", rows.Rows.Cast(Of DataRow).Select(Function(r) r("ID").ToString() & ":" & r("SyncVersion").ToString()))
        End Function

        ''' <summary>
        ''' The sync tables of the store, empty, with their columns.
        ''' </summary>
        Public Function CurrentSchema(clientVersion As Integer) As DataSet
            Dim result As New DataSet()
            For Each name As String In Table("Tables", "SELECT name FROM sqlite_master WHERE type = 'table' ORDER BY name").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0)))
                If IsSyncTable(name) Then result.Tables.Add(Table(name, String.Format("SELECT * FROM {0} LIMIT 0", Quote(name))))
            Next
            Return result
        End Function

        ''' <summary>
        ''' Records that a client sent changes, for the other clients to fetch.
        ''' </summary>
        Public Sub RaiseServerDataChangeEventWithClientID(clientID As Guid)
            Execute("INSERT INTO ServerDataChangeEvents (ClientID, Raised) VALUES (@p0, @p1)", clientID, Date.UtcNow)
        End Sub

        ''' <summary>
        ''' Creates the table, and the columns the client sends that it lacks; returns the sent
        ''' columns to store (all but SyncVersion and ClientChanged).
        ''' </summary>
        Private Function PrepareTable(rows As DataTable) As List(Of String)
            Dim name As String = Quote(rows.TableName)
            Execute(String.Format("CREATE TABLE IF NOT EXISTS {0} (ID uniqueidentifier NOT NULL PRIMARY KEY, SyncVersion bigint NULL)", name))
            Dim existing As List(Of String) = Table("Columns", "SELECT name FROM pragma_table_info(@p0)", rows.TableName).Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToList()
            Dim columns As New List(Of String)
            For Each column As DataColumn In rows.Columns
                If column.ColumnName.Equals("SyncVersion", StringComparison.OrdinalIgnoreCase) OrElse column.ColumnName.Equals("ClientChanged", StringComparison.OrdinalIgnoreCase) Then Continue For
                If Not existing.Contains(column.ColumnName, StringComparer.OrdinalIgnoreCase) Then
                    Execute(String.Format("ALTER TABLE {0} ADD COLUMN {1} {2} NULL", name, Quote(column.ColumnName), SqlTypeName(column.DataType)))
                End If
                columns.Add(column.ColumnName)
            Next
            Return columns
        End Function

        Private Function IsSyncTable(tableName As String) As Boolean
            Return CLng(Scalar("SELECT COUNT(*) FROM pragma_table_info(@p0) WHERE name = 'SyncVersion' COLLATE NOCASE", tableName)) > 0
        End Function

        Private Shared Function SameModifier(stored As DataRow, sent As DataRow) As Boolean
            If Not stored.Table.Columns.Contains("LastModifiedBy") OrElse Not sent.Table.Columns.Contains("LastModifiedBy") Then Return False
            If IsDBNull(stored("LastModifiedBy")) OrElse IsDBNull(sent("LastModifiedBy")) Then Return False
            Return stored("LastModifiedBy").ToString().Equals(sent("LastModifiedBy").ToString(), StringComparison.OrdinalIgnoreCase)
        End Function

        Private Shared Function Quote(name As String) As String
            Return """" & name.Replace("""", """""") & """"
        End Function

        ''' <summary>
        ''' Declared types that the SQLite provider reads back as the same .NET types.
        ''' </summary>
        Private Shared Function SqlTypeName(type As Type) As String
            Select Case type
                Case GetType(Guid) : Return "uniqueidentifier"
                Case GetType(Boolean) : Return "bit"
                Case GetType(Date) : Return "datetime"
                Case GetType(Short), GetType(Integer), GetType(Byte) : Return "int"
                Case GetType(Long) : Return "bigint"
                Case GetType(Decimal) : Return "numeric"
                Case GetType(Double) : Return "float"
                Case GetType(Single) : Return "real"
                Case GetType(Byte()) : Return "image"
                Case Else : Return "nvarchar"
            End Select
        End Function

    End Class

End Namespace
