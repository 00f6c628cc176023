Imports System.Data.SqlServerCe
Imports System.IO
Imports DalraBex.Framework.ClientDataAccess
Imports Xunit

''' <summary>
''' Old-format local data files in a new temporary folder: a company data file and a login file
''' of SQL Server Compact, made through the SqlCe classes, with the tables of the shipped schema
''' typed as SQL Server Compact types. ConnectionPool is pointed at them and the Connection module
''' at the SQLite files they migrate to, which do not exist yet. Tests that use them join one
''' collection, so they never run at the same time (the connection settings are shared).
''' </summary>
Friend Module OldDataFiles

    Public Const CollectionName As String = "Old data files"

    Public Function Create() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)

        ConnectionPool.ConnectionString = "Data Source=" & Path.Combine(folder, "Company.sdf")
        ConnectionPool.SharedLoginConnectionString = "Data Source=" & Path.Combine(folder, "Login.sdf")
        Connection.ConnectionString = "Data Source=" & Path.Combine(folder, "Company.sdfx")
        Connection.LoginConnectionString = "Data Source=" & Path.Combine(folder, "Login.sdfx")
        Connection.SyncLogConnectionString = "Data Source=" & Path.Combine(folder, "SyncLog.sdfx")
        Return folder
    End Function

    ''' <summary>
    ''' Creates the table in the old file and adds the rows, each given as column/value pairs.
    ''' </summary>
    Public Sub AddTable(connectionString As String, tableName As String, ParamArray rows As Object()())
        Dim columns As DataColumnCollection = DataFileMaintenance.GetSchemaDataSet(True).Tables(tableName).Columns

        Using cn As New SqlCeConnection(connectionString)
            cn.Open()
            Using command As New SqlCeCommand(String.Format("CREATE TABLE {0} ({1})", tableName,
                                                            String.Join(", ", columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName & " " & c.DataType.ToSqlDbTypeString()))), cn)
                command.ExecuteNonQuery()
            End Using

            For Each row As Object() In rows
                Using command As New SqlCeCommand("", cn)
                    Dim names As New List(Of String)
                    For i As Integer = 0 To row.Length - 1 Step 2
                        names.Add(CStr(row(i)))
                        command.Parameters.AddWithValue("@" & CStr(row(i)), row(i + 1))
                    Next
                    command.CommandText = String.Format("INSERT INTO {0} ({1}) VALUES (@{2})", tableName, String.Join(", ", names), String.Join(", @", names))
                    command.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

End Module

<CollectionDefinition(OldDataFiles.CollectionName, DisableParallelization:=True)>
Public Class OldDataFilesCollection
End Class
