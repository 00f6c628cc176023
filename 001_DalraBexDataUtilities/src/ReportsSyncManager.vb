' Copies table rows from the local SQLite client database into a report server database reached
' through OLE DB, and creates or extends that server's tables from the client schema. Sync walks
' Properties.SyncTables page by page: MaxSyncVersion finds how far the server has got,
' GetTableData reads the next page of newer or client-changed rows, and the rows are inserted,
' with failed inserts retried as updates. InitNewDatabase and UpdateDatabase build CREATE TABLE
' and ALTER TABLE text from DataFileMaintenance's schema through SQLNewTable and ConvertType.
' Option Compare Text makes the type-name tests in ConvertType and ConvertTypeToOleDbType
' case-insensitive, so "System.GUID" matches the "System.Guid" that Type.ToString returns.
Option Compare Text

Imports DalraBex.Framework.ClientDataAccess
Imports System.Data.SQLite
Imports System.Collections.Generic
Imports System.Linq
Imports System.Data
Imports System.Data.Common
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports VS_BinarySerializer

Namespace DalraBex.DataUtilities

Public Class ReportsSyncManager

#Region "Events"

    ''' <summary>
    ''' Raised once per table, before that table is processed. Together with
    ''' Properties.ReportsSyncTotalSteps, a listener can report step n of the total.
    ''' </summary>
    Public Event SyncStepProgress()

#End Region

#Region "Public Methods"

    Public Sub Sync()
        Dim reportsDFM As New ReportsDataFileMaintenance

        ' Reset at the start of each run. Only a failure while reading the server's max version or
        ' the client rows sets it again; errors on individual rows during insert or update do not.
        Properties.LastReportsSyncContainsError = False

        'Starting up
        Using con As New OleDbConnection(reportsDFM.ReportServerDatabaseConnectionString)
            ' One step per table, which matches the one SyncStepProgress raised per table below.
            Properties.ReportsSyncTotalSteps = Properties.SyncTables.Count()
            Dim maxRecordsPerPage As Integer = 1000

            For Each tableName As String In Properties.SyncTables
                RaiseEvent SyncStepProgress()
                Dim imported As Integer = 0
                Dim exported As Integer = 0
                Dim data As DataSet
                Dim innerEx As Exception
                Dim pageStartVersion As Long
                ' Each pass fetches one page of up to maxRecordsPerPage rows. The start version is
                ' recomputed from the server on every pass, so rows written in the previous pass
                ' move the starting point forward.
                Do
                    'Fetch data, possibly multiple times
                    Try
                        pageStartVersion = MaxSyncVersion(tableName)
                        data = GetTableData(tableName, pageStartVersion, maxRecordsPerPage)
                    Catch ex As Exception
                        data = New DataSet
                        innerEx = ex
                        Properties.LastReportsSyncContainsError = True
                    End Try

                    If data.Tables.Count > 0 Then

                        'Simulate loading data from the server and marking the rows as Added
                        For Each row As DataRow In data.Tables(0).Rows
                            row.SetAdded()
                        Next

                        'Import data into report service SQL database
                        Using cmdGetDest As New OleDbCommand("SELECT * FROM " & tableName, con)
                            Dim adapter As New OleDbDataAdapter(cmdGetDest)
                            ' A row whose insert fails, for example because its ID already exists
                            ' on the server, gets a row error instead of stopping the batch. Those
                            ' rows are picked up again by the update pass.
                            adapter.ContinueUpdateOnError = True
                            Dim sql As String = "INSERT INTO " & tableName & " ("
                            Dim fields As String = ""
                            Dim values As String = ""

                            For Each dataCol As DataColumn In data.Tables(0).Columns
                                fields &= "[" & dataCol.ColumnName & "], "
                                values &= "@" & dataCol.ColumnName & ", "
                                ' MaxLength is -1 for columns with no length limit and is clamped
                                ' to 0. Integer.MaxValue is capped at 10,000,000 so the parameter
                                ' size stays bounded.
                                Dim nSize As Integer = dataCol.MaxLength
                                If nSize < 0 Then nSize = 0
                                If nSize = Integer.MaxValue Then nSize = 10000000
                                ' OLE DB binds parameters by position, so they are added in the
                                ' same column order used to build the field and value lists. The
                                ' source column name links each parameter to its DataRow value.
                                cmdGetDest.Parameters.Add("@" & dataCol.ColumnName, ConvertTypeToOleDbType(dataCol.DataType), nSize, dataCol.ColumnName)
                            Next
                            ' Removes the trailing ", " left by the loop. For columns ID and Name
                            ' this gives "INSERT INTO T ([ID], [Name]) VALUES (@ID, @Name)".
                            fields = fields.Substring(0, fields.Length - 2)
                            values = values.Substring(0, values.Length - 2)
                            sql &= fields & ") VALUES (" & values & ")"
                            cmdGetDest.CommandText = sql

                            adapter.InsertCommand = cmdGetDest
                            imported += adapter.Update(data.Tables(0))

                            'Make dataset think we have loaded this data from the db
                            For Each row As DataRow In data.Tables(0).Rows
                                ' AcceptChanges turns successfully inserted rows back to
                                ' Unchanged, so the update pass skips them. Only rows that errored
                                ' are switched to Modified and sent through UpdateCommand.
                                row.AcceptChanges()
                                'flag any rows that errored in server
                                If row.HasErrors Then row.SetModified()
                            Next

                            'Export changes
                            Dim cmd As New OleDbCommand("", con)
                            sql = "UPDATE " & tableName & " SET "
                            For Each dataCol As DataColumn In data.Tables(0).Columns
                                sql &= dataCol.ColumnName & " = @" & dataCol.ColumnName & ", "

                                Dim nSize As Integer = dataCol.MaxLength
                                If nSize < 0 Then nSize = 0
                                If nSize = Integer.MaxValue Then nSize = 10000000
                                cmd.Parameters.Add("@" & dataCol.ColumnName, ConvertTypeToOleDbType(dataCol.DataType), nSize, dataCol.ColumnName)
                            Next
                            sql = sql.Substring(0, sql.Length - 2)
                            ' The server row is overwritten only when its own ClientChanged flag
                            ' is 0 or NULL, so rows flagged there are left untouched.
                            sql &= " WHERE (ID = @ID) AND ((ClientChanged = 0) OR (ClientChanged IS NULL))"
                            ' @ID is added after every column parameter because positional binding
                            ' needs it to match the WHERE clause, which comes last in the text.
                            cmd.Parameters.Add("@ID", ConvertTypeToOleDbType(data.Tables(0).Columns("ID").DataType), 0, "ID")

                            cmd.CommandText = sql

                            adapter.UpdateCommand = cmd
                            exported += adapter.Update(data.Tables(0))
                            cmdGetDest.Parameters.Clear()
                            adapter.Dispose()
                            cmd.Dispose()

                        End Using

                        ' Another page is fetched only when this one was full and its last
                        ' SyncVersion moved past the start. For example, 1000 rows ending at 5400
                        ' with a start of 4000 continues. A full page of client-changed rows at or
                        ' below the start ends the loop instead of fetching the same rows forever.
                        If data.Tables(0).Rows.Count = maxRecordsPerPage AndAlso Convert.ToInt64(data.Tables(0).Rows(data.Tables(0).Rows.Count - 1)("SyncVersion")) > pageStartVersion Then
                            Continue Do
                        Else
                            Exit Do
                        End If
                    Else
                        Exit Do
                    End If
                Loop
                data.Dispose()
            Next 'Table

        End Using
    End Sub

#End Region

#Region "Private Methods"

    Private Shared Function GetTableData(ByVal tableName As String, ByVal syncVersion As Long, ByVal maxRecords As Integer) As DataSet
        Dim data As New DataSet()
        Using sourceCon As SQLiteConnection = Framework.ClientDataAccess.Connection.GetConnection()
            ' Returns rows newer than the server's maximum plus every row flagged ClientChanged =
            ' 1, whatever its version. ORDER BY SyncVersion makes the last row of a page its
            ' highest version, which the paging test in Sync relies on.
            Using cmdGetSrc As New SQLiteCommand(String.Format("SELECT * FROM {0} WHERE (SyncVersion > @SyncVersion) OR (ClientChanged = 1) ORDER BY SyncVersion LIMIT {1}", tableName, maxRecords), sourceCon)

                cmdGetSrc.Parameters.AddWithValue("@SyncVersion", syncVersion)
                Using adapter As New SQLiteDataAdapter(cmdGetSrc)
                    ' The schema is loaded first so the filled table carries the column types and
                    ' MaxLength values that Sync uses to build its parameters.
                    data = DataFileMaintenance.GetTableSchema(CType(adapter, DbDataAdapter), tableName)
                    ' Fill table
                    adapter.Fill(data, tableName)
                End Using
            End Using
        End Using
        Return data
    End Function

    Private Shared Function MaxSyncVersion(ByVal tableName As String) As Long
        Dim result As Long
        Dim reportsDFM As New ReportsDataFileMaintenance

        Using con As New OleDbConnection(reportsDFM.ReportServerDatabaseConnectionString)
            Using cmdGetMaxVersion As New OleDbCommand(String.Format("SELECT MAX(SyncVersion) FROM {0}", tableName), con)
                con.Open()
                ' MAX over an empty table returns DBNull, whose text is empty and fails TryParse.
                ' In that case the result is 0, so every client row with a positive version is
                ' fetched.
                If Not Long.TryParse(cmdGetMaxVersion.ExecuteScalar.ToString, result) Then result = 0
                con.Close()
            End Using
        End Using

        Return result
    End Function

#End Region

#Region "Shared Methods"

    Public Shared Sub InitNewDatabase(conString As String)
        Dim sqlServerSchema As DataSet
        Try
            ' If the schema cannot be read, nothing is created and no message is shown.
            sqlServerSchema = DataFileMaintenance.GetSchemaDataSet(False)
        Catch ex As Exception
            Return
        End Try

        Try
            If sqlServerSchema.Tables.Contains("Tracking") Then
                ' The signature image columns are removed from the schema copy before any DDL is
                ' built, so they are never created on the report server.
                If sqlServerSchema.Tables("Tracking").Columns.Contains("PickupSignatureImage") Then sqlServerSchema.Tables("Tracking").Columns.Remove("PickupSignatureImage")
                If sqlServerSchema.Tables("Tracking").Columns.Contains("SignatureImage") Then sqlServerSchema.Tables("Tracking").Columns.Remove("SignatureImage")
            End If
        Catch ex As Exception
            MessageBox.Show("Failed to remove signature columns from the current schema.", Properties.AppName, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

        Using sourceCon As New OleDbConnection(conString)
            Using cmd As New OleDbCommand("", sourceCon)
                Dim editCmd As New OleDbCommand()
                sourceCon.Open()
                ' Each CREATE TABLE runs separately. A failure, such as a table that already
                ' exists, is shown to the user and the remaining tables are still attempted.
                For Each tbl As DataTable In sqlServerSchema.Tables
                    cmd.CommandText = SQLNewTable(tbl)
                    Try
                        cmd.ExecuteNonQuery()
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try
                Next
                sourceCon.Close()
            End Using
        End Using
        sqlServerSchema.Dispose()
    End Sub

    Public Shared Sub UpdateDatabase(conString As String)
        Dim sqlServerSchema As DataSet
        Try
            sqlServerSchema = DataFileMaintenance.GetSchemaDataSet(False)
        Catch ex As Exception
            Return
        End Try

        Try
            If sqlServerSchema.Tables.Contains("Tracking") Then
                If sqlServerSchema.Tables("Tracking").Columns.Contains("PickupSignatureImage") Then sqlServerSchema.Tables("Tracking").Columns.Remove("PickupSignatureImage")
                If sqlServerSchema.Tables("Tracking").Columns.Contains("SignatureImage") Then sqlServerSchema.Tables("Tracking").Columns.Remove("SignatureImage")
            End If
        Catch ex As Exception
            MessageBox.Show("Failed to remove signature columns from the current schema.", Properties.AppName, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

        Using sourceCon As New OleDbConnection(conString)
            Using cmd As New OleDbCommand("", sourceCon)
                Dim editCmd As New OleDbCommand()
                sourceCon.Open()
                For Each tbl As DataTable In sqlServerSchema.Tables
                    Dim sql As String
                    Dim sqlType As String

                    'Does Table exist
                    Dim dtTable As DataTable = sourceCon.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, tbl.TableName, "TABLE"})
                    If dtTable Is Nothing OrElse dtTable.Rows.Count = 0 Then
                        cmd.CommandText = SQLNewTable(tbl)
                        Try
                            cmd.ExecuteNonQuery()
                        Catch ex As Exception
                            MsgBox(ex.Message)
                        End Try
                    End If

                    For Each col As DataColumn In tbl.Columns
                        ' Column metadata is re-read for every column, so a table created just
                        ' above is seen with its columns and they are not added again.
                        dtTable = sourceCon.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, tbl.TableName, Nothing})
                        If dtTable.Select("COLUMN_NAME = '" & col.ColumnName & "'").Length = 0 Then
                            ' Only columns missing on the server are added, with the same type and
                            ' nullability mapping SQLNewTable uses. Existing columns are never
                            ' altered or dropped.
                            sql = "ALTER TABLE " & tbl.TableName & " ADD "
                            sqlType = ConvertType(col.DataType)
                            sql &= "[" & col.ColumnName & "] "
                            If sqlType = "varchar" Then
                                If col.MaxLength = Integer.MaxValue Then
                                    sql &= "text"
                                Else
                                    sql &= "varchar(" & col.MaxLength & ")"
                                End If
                            Else
                                sql &= sqlType
                            End If
                            If col.AllowDBNull Then
                                sql &= " NULL"
                            Else
                                sql &= " NOT NULL"
                            End If
                            cmd.CommandText = sql
                            Try
                                cmd.ExecuteNonQuery()
                            Catch ex As Exception
                                MsgBox(ex.Message)
                            End Try
                        End If
                    Next
                Next
                sourceCon.Close()
            End Using
        End Using
        sqlServerSchema.Dispose()
    End Sub

    ''' <summary>
    ''' Every DataTable passed in must have an ID column, because it is declared as the primary key.
    ''' A ClientChanged bit column is appended to each table. For ID as Int32 non-null and Name as
    ''' nullable String, this gives "CREATE TABLE T ([ID] int NOT NULL, [Name] TEXT NULL,
    ''' ClientChanged bit NULL, primary key(ID))".
    ''' </summary>
    Private Shared Function SQLNewTable(tbl As DataTable) As String
        Dim result As String = "CREATE TABLE " & tbl.TableName & " ("
        Dim sqlType As String
        For Each col As DataColumn In tbl.Columns
            sqlType = ConvertType(col.DataType)
            result &= "[" & col.ColumnName & "] "
            If sqlType = "varchar" Then
                If col.MaxLength = Integer.MaxValue Then
                    result &= "text"
                Else
                    result &= "varchar(" & col.MaxLength & ")"
                End If
            Else
                result &= sqlType
            End If
            If col.AllowDBNull Then
                result &= " NULL"
            Else
                result &= " NOT NULL"
            End If
            result &= ", "
        Next
        result &= "ClientChanged bit NULL, primary key(ID)"
        result &= ")"

        Return result
    End Function

    Private Shared Function ConvertType(ByVal type As System.Type) As String
        ' Type.ToString gives the full type name, for example "System.Int32" or "System.Byte[]".
        ' Any type not listed returns an empty string, which leaves the column with no type in the
        ' generated SQL.
        Dim sDotNetType As String = type.ToString
        If sDotNetType = "System.GUID" Then
            Return "TEXT"
        ElseIf sDotNetType = "System.String" Then
            Return "TEXT"
        ElseIf sDotNetType = "System.Int64" Then
            Return "number"
        ElseIf sDotNetType = "System.Int32" Then
            Return "int"
        ElseIf sDotNetType = "System.Int16" Then
            Return "smallint"
        ElseIf sDotNetType = "System.Byte" Then
            Return "tinyint"
        ElseIf sDotNetType = "System.DateTime" Then
            Return "datetime"
        ElseIf sDotNetType = "System.Decimal" Then
            Return "decimal(18,2)"
        ElseIf sDotNetType = "System.Double" Then
            Return "float"
        ElseIf sDotNetType = "System.Byte[]" Then
            Return "image"
        ElseIf sDotNetType = "System.Boolean" Then
            Return "bit"
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Mirrors ConvertType for command parameters. Any unlisted type falls back to VarChar rather
    ''' than failing.
    ''' </summary>
    Private Shared Function ConvertTypeToOleDbType(ByVal type As System.Type) As OleDbType
        Dim sDotNetType As String = type.ToString
        If sDotNetType = "System.GUID" Then
            Return OleDbType.Guid
        ElseIf sDotNetType = "System.String" Then
            Return OleDbType.VarChar
        ElseIf sDotNetType = "System.Int64" Then
            Return OleDbType.BigInt
        ElseIf sDotNetType = "System.Int32" Then
            Return OleDbType.Integer
        ElseIf sDotNetType = "System.Int16" Then
            Return OleDbType.SmallInt
        ElseIf sDotNetType = "System.Byte" Then
            Return OleDbType.TinyInt
        ElseIf sDotNetType = "System.DateTime" Then
            Return OleDbType.Date
        ElseIf sDotNetType = "System.Decimal" Then
            Return OleDbType.Decimal
        ElseIf sDotNetType = "System.Double" Then
            Return OleDbType.Double
        ElseIf sDotNetType = "System.Byte[]" Then
            Return OleDbType.VarBinary
        ElseIf sDotNetType = "System.Boolean" Then
            Return OleDbType.Boolean
        Else
            Return OleDbType.VarChar
        End If
    End Function

#End Region

End Class

End Namespace
