Imports System.ComponentModel
Imports System.Data.SQLite
Imports System.Net
Imports System.Windows.Forms
Imports DalraBex.Framework.ClientDataAccess

Namespace DalraBex.DataUtilities

''' <summary>
''' The sync engine behind SyncManager. It brings the local data file and the company server to
''' the same rows, table by table: local rows marked ClientChanged go up first, then the rows
''' changed on the server since the highest SyncVersion seen come down.
''' </summary>
Public Class Synchronizer

#Region "Nested types"

    Public Enum SyncType
        None
        Upload
        Download
    End Enum

    ''' <summary>
    ''' The local changes still waiting to be sent, one entry per table that has any.
    ''' </summary>
    Public Class ItemsChanged

        Public ReadOnly Property Items As New List(Of TableChanged)

        Public Class TableChanged

            Public Sub New(name As String, count As Integer)
                _Name = name
                _Count = count
            End Sub

            Public ReadOnly Property Name As String

            Public ReadOnly Property Count As Integer

        End Class

    End Class

#End Region

#Region "Private class variables"

    ' Rows per request when no usable Properties.SyncPacketSize is set
    Private Const DEFAULT_PACKET_SIZE As Integer = 500

    ' Rows listed per table when comparing a table with the server
    Private Const MAX_VERIFICATION_RECORDS As Integer = 100000

    ' Name of the table of refused rows in the data set UpdateTableData returns
    Private Const CONFLICTS_TABLE As String = "Conflicts"

    Private ReadOnly _owner As Form
    Private ReadOnly _clientID As Guid
    Private ReadOnly _url As String
    Private ReadOnly _credentials As ICredentials
    Private _syncErrors As New List(Of Exception)

#End Region

#Region "Events"

    Public Event ArchiveDateChanged As EventHandler
    Public Event DataPurged(ByVal tablesPurged() As String)
    Public Event DataTableVerified As EventHandler
    Public Event DataTableVerifying As EventHandler
    Public Event SchemaUpdateProgressChanged As ProgressChangedEventHandler
    Public Event SyncCompleted As EventHandler
    Public Event SyncProgressChanged As ProgressChangedEventHandler
    Public Event VerificationStarted As CancelEventHandler
    Public Event VerificationProgressChanged As ProgressChangedEventHandler
    Public Event VerificationCompleted As AsyncCompletedEventHandler

#End Region

    ''' <summary>
    ''' The owner form, when given, receives the events of VerifyTablesAsync on its own thread.
    ''' clientID names this client when the server is told that its data changed.
    ''' </summary>
    Public Sub New(ByVal owner As Form, ByVal clientID As Guid, ByVal url As String, ByVal credentials As ICredentials)
        _owner = owner
        _clientID = clientID
        _url = url
        _credentials = credentials
    End Sub

#Region "Class Properties"

    ''' <summary>
    ''' The errors of the last Synchronize call; empty when it succeeded.
    ''' </summary>
    Public ReadOnly Property SyncErrors As List(Of Exception)
        Get
            Return _syncErrors
        End Get
    End Property

    Public ReadOnly Property SyncProgress As Integer

    Public ReadOnly Property SyncProgressTotal As Integer

    Public ReadOnly Property CurrentSyncType As SyncType

    ''' <summary>
    ''' True while the tables are being compared with the server.
    ''' </summary>
    Public ReadOnly Property SyncCurrentTypeVerification As Boolean

#End Region

#Region "Synchronization"

    ''' <summary>
    ''' Runs one sync and returns its log. Errors are kept in SyncErrors; a server that cannot be
    ''' reached ends the sync, an error on one table skips that table only. While offline, or with
    ''' safe sync on, local changes are not sent and stay marked.
    ''' </summary>
    Public Function Synchronize() As String
        Dim log As New Text.StringBuilder
        Dim sent As Integer = 0
        Dim received As Integer = 0

        _syncErrors = New List(Of Exception)
        _SyncProgress = 0
        _SyncProgressTotal = 0

        If Properties.IsOffline Then
            log.AppendLine("Offline: the data file was not synchronized.")
        Else
            Properties.IsSynchronizing = True
            Try
                Using service As DalraBexMS.CompanyAdminService = CreateService()
                    UpdateLocalSchema(service, log)

                    Dim tables As List(Of String) = GetLocalSyncTables()
                    _SyncProgressTotal = tables.Count * 2
                    ' Taken before sending: the versions the server gives the rows sent here must
                    ' not hide rows other clients sent in between.
                    Dim tableSyncVersions() As String = tables.Select(Function(t) t & "," & MaxSyncVersion(t)).ToArray()

                    ' Local changes go up first, so that a conflict is settled before the
                    ' server's rows come down.
                    _CurrentSyncType = SyncType.Upload
                    If SyncManager.SafeSyncEnabled Then
                        log.AppendLine("Safe sync: local changes were not sent.")
                        _SyncProgress += tables.Count
                    Else
                        For Each tableName As String In tables
                            Try
                                sent += SendChanges(service, tableName, log)
                            Catch ex As WebException
                                Throw
                            Catch ex As Exception
                                _syncErrors.Add(New Exception(tableName & ": " & ex.Message, ex))
                            End Try
                            ReportProgress(tableName)
                        Next
                    End If

                    _CurrentSyncType = SyncType.Download
                    Dim archiveDate As Date = DataFileMaintenance.CompanyArchiveDate
                    Dim changedTables As New HashSet(Of String)(If(service.TablesToSync(tableSyncVersions), New String() {}), StringComparer.OrdinalIgnoreCase)
                    For Each tableName As String In tables
                        If changedTables.Contains(tableName) Then
                            Try
                                received += ReceiveChanges(service, tableName, log)
                            Catch ex As WebException
                                Throw
                            Catch ex As Exception
                                _syncErrors.Add(New Exception(tableName & ": " & ex.Message, ex))
                            End Try
                        End If
                        ReportProgress(tableName)
                    Next

                    If DataFileMaintenance.CompanyArchiveDate <> archiveDate Then
                        RemoveArchivedRows(DataFileMaintenance.CompanyArchiveDate, log)
                        RaiseEvent ArchiveDateChanged(Me, EventArgs.Empty)
                    End If

                    ' Other clients learn from the server that there is something to fetch.
                    If sent > 0 Then
                        service.RaiseServerDataChangeEventWithClientID(_clientID)
                    End If
                End Using
            Catch ex As Exception
                _syncErrors.Add(ex)
                log.AppendLine("Sync stopped: " & ex.Message)
            Finally
                _CurrentSyncType = SyncType.None
                Properties.IsSynchronizing = False
            End Try

            Properties.LastSyncStats = String.Format("{0} sent, {1} received, {2} errors", sent, received, _syncErrors.Count)
            log.AppendLine(Properties.LastSyncStats)
        End If

        RaiseEvent SyncCompleted(Me, EventArgs.Empty)
        Return log.ToString
    End Function

    ''' <summary>
    ''' Sends the rows marked ClientChanged. The server answers with each row as it now holds it:
    ''' an accepted row with its new SyncVersion, a refused one (changed on the server since this
    ''' client got it, see UpdateResult) with the server's values, which replace the local edit.
    ''' Either way the row is no longer marked.
    ''' </summary>
    Private Function SendChanges(service As DalraBexMS.CompanyAdminService, tableName As String, log As Text.StringBuilder) As Integer
        Dim changes As New DataTable(tableName)
        Dim refused As Integer = 0

        Using cn As SQLiteConnection = Connection.GetConnection
            Using adapter As New SQLiteDataAdapter(String.Format("SELECT * FROM ""{0}"" WHERE ClientChanged = 1", tableName), cn)
                adapter.Fill(changes)
            End Using
        End Using

        For first As Integer = 0 To changes.Rows.Count - 1 Step PacketSize
            Dim packet As DataTable = changes.Clone
            For i As Integer = first To Math.Min(first + PacketSize, changes.Rows.Count) - 1
                packet.ImportRow(changes.Rows(i))
            Next

            Using clientData As New DataSet
                clientData.Tables.Add(packet)
                DataSetDateTimeMode.SetDateTimeMode(clientData, DataSetDateTime.Unspecified)

                Using result As DataSet = service.UpdateTableData(clientData, False)
                    ApplyServerRows(result.Tables(tableName), True)
                    If result.Tables.Contains(CONFLICTS_TABLE) Then
                        refused += result.Tables(CONFLICTS_TABLE).Rows.Count
                    End If
                End Using
            End Using
        Next

        If changes.Rows.Count > refused Then
            log.AppendLine(String.Format("{0}: {1} sent", tableName, changes.Rows.Count - refused))
        End If
        If refused > 0 Then
            log.AppendLine(String.Format("{0}: {1} refused, the server's version was kept", tableName, refused))
            _syncErrors.Add(New Exception(String.Format("{0}: {1} change(s) refused. {2}", tableName, refused, UpdateResult.FailedUpdateMessage)))
        End If

        Return changes.Rows.Count - refused
    End Function

    ''' <summary>
    ''' Fetches, page by page in SyncVersion order, the rows changed on the server above the highest
    ''' SyncVersion seen, and keeps that version in Properties.MaxSyncVersions.
    ''' </summary>
    Private Function ReceiveChanges(service As DalraBexMS.CompanyAdminService, tableName As String, log As Text.StringBuilder) As Integer
        Dim received As Integer = 0
        ' Rows created on the server after this point are left for the next sync.
        Dim syncStarted As Date = Date.UtcNow

        Do
            Using data As DataSet = service.GetTableData(tableName, MaxSyncVersion(tableName), PacketSize, syncStarted, SchemaVersion.ClientSchemaUpdateVersion)
                Dim rows As DataTable = If(data Is Nothing OrElse Not data.Tables.Contains(tableName), Nothing, data.Tables(tableName))
                If rows Is Nothing OrElse rows.Rows.Count = 0 Then
                    Exit Do
                End If

                ApplyServerRows(rows, False)
                received += rows.Rows.Count
                Properties.MaxSyncVersions(tableName) = rows.Rows.Cast(Of DataRow).Max(Function(r) CLng(r("SyncVersion")))

                If rows.Rows.Count < PacketSize Then
                    Exit Do
                End If
            End Using
        Loop

        If received > 0 Then
            log.AppendLine(String.Format("{0}: {1} received", tableName, received))
        End If
        Return received
    End Function

    ''' <summary>
    ''' Writes the server's rows into the local table, unmarked. A row marked ClientChanged is
    ''' overwritten only when overwriteChanged is set (the answer to sending that row); otherwise
    ''' it keeps the local edit until it has been sent.
    ''' </summary>
    Private Shared Sub ApplyServerRows(rows As DataTable, overwriteChanged As Boolean)
        If rows Is Nothing OrElse rows.Rows.Count = 0 Then
            Return
        End If

        Using cn As SQLiteConnection = Connection.GetConnection
            Using tr As SQLiteTransaction = cn.BeginTransaction
                Using cm As New SQLiteCommand(cn)
                    cm.Transaction = tr
                    Dim localColumns As List(Of String) = GetLocalColumns(cm, rows.TableName)
                    Dim columns As List(Of String) = rows.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).
                        Where(Function(c) localColumns.Contains(c, StringComparer.OrdinalIgnoreCase) AndAlso
                                          Not c.Equals("ClientChanged", StringComparison.OrdinalIgnoreCase)).ToList

                    Dim updateSql As String = String.Format("UPDATE ""{0}"" SET {1}, ClientChanged = 0 WHERE ID = @p{2}{3}", rows.TableName,
                        String.Join(", ", columns.Select(Function(c, i) String.Format("""{0}"" = @p{1}", c, i))),
                        columns.FindIndex(Function(c) c.Equals("ID", StringComparison.OrdinalIgnoreCase)),
                        If(overwriteChanged, "", " AND (ClientChanged IS NULL OR ClientChanged = 0)"))
                    Dim insertSql As String = String.Format("INSERT OR IGNORE INTO ""{0}"" ({1}, ClientChanged) VALUES ({2}, 0)", rows.TableName,
                        String.Join(", ", columns.Select(Function(c) """" & c & """")),
                        String.Join(", ", columns.Select(Function(c, i) "@p" & i)))

                    For Each row As DataRow In rows.Rows
                        cm.Parameters.Clear()
                        For i As Integer = 0 To columns.Count - 1
                            cm.Parameters.AddWithValue("@p" & i, row(columns(i)))
                        Next
                        cm.CommandText = updateSql
                        If cm.ExecuteNonQuery() = 0 Then
                            cm.CommandText = insertSql
                            cm.ExecuteNonQuery()
                        End If
                    Next
                End Using
                tr.Commit()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Brings the local tables to the server's schema: columns the server has and the local table
    ''' lacks are created, with SchemaUpdateProgressChanged raised per table.
    ''' </summary>
    Private Sub UpdateLocalSchema(service As DalraBexMS.CompanyAdminService, log As Text.StringBuilder)
        Using schema As DataSet = service.CurrentSchema(SchemaVersion.ClientSchemaUpdateVersion)
            If schema Is Nothing Then
                Return
            End If

            Properties.SchemaUpdateProgress = 0
            Properties.SchemaUpdateProgressTotal = schema.Tables.Count

            Using cn As SQLiteConnection = Connection.GetConnection
                Using cm As New SQLiteCommand(cn)
                    For Each table As DataTable In schema.Tables
                        Dim localColumns As List(Of String) = GetLocalColumns(cm, table.TableName)
                        If localColumns.Count > 0 Then
                            For Each column As DataColumn In table.Columns
                                If Not localColumns.Contains(column.ColumnName, StringComparer.OrdinalIgnoreCase) Then
                                    DataFileMaintenance.CreateColumn(cm, table.TableName, column.ColumnName, column.DataType)
                                    log.AppendLine(String.Format("{0}: column {1} added", table.TableName, column.ColumnName))
                                End If
                            Next
                        End If

                        Properties.SchemaUpdateProgress += 1
                        RaiseEvent SchemaUpdateProgressChanged(Me, New ProgressChangedEventArgs(Properties.SchemaUpdateProgressPercentage, table.TableName))
                    Next
                End Using
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Removes from the tables that follow the company archive date the rows created before it,
    ''' unless they wait to be sent.
    ''' </summary>
    Private Shared Sub RemoveArchivedRows(archiveDate As Date, log As Text.StringBuilder)
        Using cn As SQLiteConnection = Connection.GetConnection
            Using cm As New SQLiteCommand(cn)
                For Each tableName As String In Properties.ArchiveDateTables
                    If GetLocalColumns(cm, tableName).Contains("CreationDate", StringComparer.OrdinalIgnoreCase) Then
                        cm.CommandText = String.Format("DELETE FROM ""{0}"" WHERE CreationDate < @ArchiveDate AND (ClientChanged IS NULL OR ClientChanged = 0)", tableName)
                        cm.Parameters.AddWithValue("@ArchiveDate", archiveDate)
                        Dim removed As Integer = cm.ExecuteNonQuery()
                        If removed > 0 Then
                            log.AppendLine(String.Format("{0}: {1} rows before the archive date removed", tableName, removed))
                        End If
                    End If
                Next
            End Using
        End Using
    End Sub

    Private Sub ReportProgress(tableName As String)
        _SyncProgress += 1
        RaiseEvent SyncProgressChanged(Me, New ProgressChangedEventArgs(If(_SyncProgressTotal > 0, CInt(_SyncProgress / _SyncProgressTotal * 100), 0), tableName))
    End Sub

#End Region

#Region "Verification"

    ''' <summary>
    ''' Compares each sync table not yet marked as verified with the server, on a background thread.
    ''' Rows the server holds at another SyncVersion, or that are missing here, are fetched by the
    ''' next sync; rows the server no longer holds (purged) are deleted here and reported through
    ''' DataPurged. Each table verified gets its marker in LocalSettings.
    ''' </summary>
    Public Sub VerifyTablesAsync()
        Dim e As New CancelEventArgs
        RaiseEvent VerificationStarted(Me, e)
        If e.Cancel Then
            RaiseEvent VerificationCompleted(Me, New AsyncCompletedEventArgs(Nothing, True, Nothing))
            Return
        End If

        Dim worker As New Threading.Thread(AddressOf VerifyTables) With {.IsBackground = True}
        worker.Start()
    End Sub

    Private Sub VerifyTables()
        Dim failure As Exception = Nothing
        Dim purged As New List(Of String)

        _SyncCurrentTypeVerification = True
        Try
            Using service As DalraBexMS.CompanyAdminService = CreateService()
                Dim tables As List(Of String) = GetLocalSyncTables()
                For i As Integer = 0 To tables.Count - 1
                    Dim tableName As String = tables(i)
                    Dim marker As String = DataFileMaintenance.TABLE_VERIFICATION_MARKER_PREFIX & tableName
                    ' A table stays verified until ResetTableVerificationMarkers removes its marker.
                    If String.IsNullOrEmpty(LocalSettings.LoadSettingFromDatabase(marker)) Then
                        RaiseOnOwner(Sub() RaiseEvent DataTableVerifying(tableName, EventArgs.Empty))
                        If VerifyTable(service, tableName) Then
                            purged.Add(tableName)
                        End If
                        LocalSettings.SaveSetting(marker, Date.UtcNow.ToString("o"))
                        RaiseOnOwner(Sub() RaiseEvent DataTableVerified(tableName, EventArgs.Empty))
                    End If
                    Dim percent As Integer = CInt((i + 1) / tables.Count * 100)
                    RaiseOnOwner(Sub() RaiseEvent VerificationProgressChanged(Me, New ProgressChangedEventArgs(percent, tableName)))
                Next
            End Using
        Catch ex As Exception
            failure = ex
        Finally
            _SyncCurrentTypeVerification = False
        End Try

        If purged.Count > 0 Then
            RaiseOnOwner(Sub() RaiseEvent DataPurged(purged.ToArray))
        End If
        RaiseOnOwner(Sub() RaiseEvent VerificationCompleted(Me, New AsyncCompletedEventArgs(failure, False, Nothing)))
    End Sub

    ''' <summary>
    ''' Compares one table's "ID:SyncVersion" markers with the server's. Returns True when local
    ''' rows were deleted because the server no longer has them.
    ''' </summary>
    Private Shared Function VerifyTable(service As DalraBexMS.CompanyAdminService, tableName As String) As Boolean
        Dim serverRows As New Dictionary(Of Guid, Long)
        Dim markers As String = service.GetTableMarkers(tableName, Date.MinValue, MAX_VERIFICATION_RECORDS)
        For Each marker As String In If(markers, "").Split({";"c}, StringSplitOptions.RemoveEmptyEntries)
            Dim parts() As String = marker.Split(":"c)
            serverRows(New Guid(parts(0))) = CLng(parts(1))
        Next

        Dim lowestMissing As Long = Long.MaxValue
        Dim gone As New List(Of Guid)
        Using cn As SQLiteConnection = Connection.GetConnection
            ' Only rows that came from the server (with a SyncVersion) can have been purged there.
            Using cm As New SQLiteCommand(String.Format("SELECT ID, SyncVersion FROM ""{0}"" WHERE (ClientChanged IS NULL OR ClientChanged = 0) AND SyncVersion > 0", tableName), cn)
                Dim localRows As New Dictionary(Of Guid, Long)
                Using reader As SQLiteDataReader = cm.ExecuteReader
                    While reader.Read
                        localRows(reader.GetGuid(0)) = reader.GetInt64(1)
                    End While
                End Using

                For Each serverRow As KeyValuePair(Of Guid, Long) In serverRows
                    Dim localVersion As Long
                    If Not localRows.TryGetValue(serverRow.Key, localVersion) OrElse localVersion <> serverRow.Value Then
                        lowestMissing = Math.Min(lowestMissing, serverRow.Value)
                    End If
                Next
                ' The server's list is complete only when it stayed below the limit.
                If serverRows.Count < MAX_VERIFICATION_RECORDS Then
                    gone.AddRange(localRows.Keys.Where(Function(id) Not serverRows.ContainsKey(id)))
                End If

                cm.CommandText = String.Format("DELETE FROM ""{0}"" WHERE ID = @ID", tableName)
                For Each id As Guid In gone
                    cm.Parameters.Clear()
                    cm.Parameters.AddWithValue("@ID", id)
                    cm.ExecuteNonQuery()
                Next
            End Using
        End Using

        ' The next sync fetches again from just below the first row found out of step.
        If lowestMissing <> Long.MaxValue AndAlso lowestMissing <= MaxSyncVersion(tableName) Then
            Properties.MaxSyncVersions(tableName) = lowestMissing - 1
        End If

        Return gone.Count > 0
    End Function

    ''' <summary>
    ''' Raises an event on the owner form's thread when there is one, else on this thread.
    ''' </summary>
    Private Sub RaiseOnOwner(raise As MethodInvoker)
        If _owner IsNot Nothing AndAlso _owner.IsHandleCreated AndAlso _owner.InvokeRequired Then
            _owner.Invoke(raise)
        Else
            raise()
        End If
    End Sub

#End Region

#Region "Shared"

    ''' <summary>
    ''' Makes the next sync fetch every table from the start.
    ''' </summary>
    Public Shared Sub ResetMaxSyncVersion()
        For Each tableName As String In Properties.SyncTables
            Properties.MaxSyncVersions(tableName) = 0
        Next
    End Sub

    ''' <summary>
    ''' Counts the rows of a table waiting to be sent; 0 when the local file lacks the table.
    ''' </summary>
    Public Shared Function GetItemsChanged(ByVal cm As SQLiteCommand, ByVal tableName As String) As Long
        If Not GetLocalColumns(cm, tableName).Contains("ClientChanged", StringComparer.OrdinalIgnoreCase) Then
            Return 0
        End If
        cm.CommandText = String.Format("SELECT COUNT(*) FROM ""{0}"" WHERE ClientChanged = 1", tableName)
        Return CLng(cm.ExecuteScalar())
    End Function

    ''' <summary>
    ''' The highest SyncVersion seen for a table: kept in Properties.MaxSyncVersions, read from the
    ''' local rows the first time.
    ''' </summary>
    Private Shared Function MaxSyncVersion(tableName As String) As Long
        If Not Properties.MaxSyncVersions.ContainsKey(tableName) Then
            Using cn As SQLiteConnection = Connection.GetConnection
                Using cm As New SQLiteCommand(String.Format("SELECT IFNULL(MAX(SyncVersion), 0) FROM ""{0}""", tableName), cn)
                    Properties.MaxSyncVersions(tableName) = CLng(cm.ExecuteScalar())
                End Using
            End Using
        End If
        Return Properties.MaxSyncVersions(tableName)
    End Function

    ''' <summary>
    ''' The sync tables the local file holds with the columns a sync needs.
    ''' </summary>
    Private Shared Function GetLocalSyncTables() As List(Of String)
        Using cn As SQLiteConnection = Connection.GetConnection
            Using cm As New SQLiteCommand(cn)
                Return Properties.SyncTables.Where(Function(t)
                                                       Dim columns As List(Of String) = GetLocalColumns(cm, t)
                                                       Return {"ID", "SyncVersion", "ClientChanged"}.All(Function(c) columns.Contains(c, StringComparer.OrdinalIgnoreCase))
                                                   End Function).ToList
            End Using
        End Using
    End Function

    ''' <summary>
    ''' The column names of a local table; empty when there is no such table.
    ''' </summary>
    Private Shared Function GetLocalColumns(cm As SQLiteCommand, tableName As String) As List(Of String)
        Dim columns As New List(Of String)
        cm.CommandText = "SELECT name FROM pragma_table_info(@TableName)"
        cm.Parameters.Clear()
        cm.Parameters.AddWithValue("@TableName", tableName)
        Using reader As SQLiteDataReader = cm.ExecuteReader
            While reader.Read
                columns.Add(reader.GetString(0))
            End While
        End Using
        cm.Parameters.Clear()
        Return columns
    End Function

    Private Shared ReadOnly Property PacketSize As Integer
        Get
            Dim size As Integer
            Return If(Integer.TryParse(Properties.SyncPacketSize, size) AndAlso size > 0, size, DEFAULT_PACKET_SIZE)
        End Get
    End Property

    Private Function CreateService() As DalraBexMS.CompanyAdminService
        Dim service As New DalraBexMS.CompanyAdminService()
        service.Url = _url
        service.Credentials = _credentials
        Return service
    End Function

#End Region

End Class

End Namespace
