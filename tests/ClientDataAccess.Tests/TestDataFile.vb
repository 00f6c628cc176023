Imports System.Data.SQLite
Imports System.IO
Imports DalraBex.Framework.ClientDataAccess
Imports Xunit

''' <summary>
''' Gives a test a fresh local data file: a new temporary folder holding the company data file
''' and the login file, made by DataFileMaintenance from the shipped schema, with the Connection
''' module pointed at them. Tests that use it join one collection, so they never run at the same
''' time (the Connection module and the settings cache are shared).
''' </summary>
Friend Module TestDataFile

    Public Const CollectionName As String = "Test data file"

    ''' <summary>
    ''' Returns the folder that holds the new files.
    ''' </summary>
    Public Function Create() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)

        Connection.ConnectionString = GetConnectionString(Path.Combine(folder, "Company.sdfx"))
        Connection.LoginConnectionString = GetConnectionString(Path.Combine(folder, "Login.sdfx"))
        Connection.SyncLogConnectionString = GetConnectionString(Path.Combine(folder, "SyncLog.sdfx"))
        DataFileMaintenance.CreateDataFile(DataFileMaintenance.DataFileEngine.SQLite)
        DataFileMaintenance.CreateLoginDataFile(DataFileMaintenance.DataFileEngine.SQLite)

        Return folder
    End Function

    ''' <summary>
    ''' Runs one statement on the data file; values go in as @p0, @p1...
    ''' </summary>
    Public Sub Execute(sql As String, ParamArray values As Object())
        Using cn As SQLiteConnection = Connection.GetConnection()
            Using command As New SQLiteCommand(sql, cn)
                For index As Integer = 0 To values.Length - 1
                    command.Parameters.AddWithValue("@p" & index, values(index))
                Next
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Built as the program builds its SQLite connection strings (see LocalReportStorage): with
    ''' write-ahead logging one connection can write while another is still reading.
    ''' </summary>
    Private Function GetConnectionString(ByVal filePath As String) As String
        Return New SQLiteConnectionStringBuilder With {
            .DataSource = filePath,
            .DateTimeFormat = SQLiteDateFormats.Ticks,
            .JournalMode = SQLiteJournalModeEnum.Wal,
            .Pooling = True,
            .SyncMode = SynchronizationModes.Full
        }.ToString()
    End Function

End Module

<CollectionDefinition(TestDataFile.CollectionName, DisableParallelization:=True)>
Public Class TestDataFileCollection
End Class
