Imports System.Data.SQLite
Imports System.IO
Imports DalraBex.Framework.ClientDataAccess
Imports Xunit

''' <summary>
''' A fresh local data file in a temporary folder, made by the product's own data-file code, with
''' a signed-in user who is allowed everything. Tests that use it share one collection, so they
''' never run at the same time.
''' </summary>
Friend Module LocalDataFile

    Public Const CollectionName As String = "Local data file"

    Public Sub Create()
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Connection.ConnectionString = "Data Source=" & Path.Combine(folder, "Company.sdfx")
        Connection.LoginConnectionString = "Data Source=" & Path.Combine(folder, "Login.sdfx")
        DataFileMaintenance.CreateDataFile(DataFileMaintenance.DataFileEngine.SQLite)

        Dim userID As Guid = Guid.NewGuid
        Using cn As SQLiteConnection = Connection.GetConnection()
            Using command As New SQLiteCommand("INSERT INTO Users (ID, FirstName, LastName, Permissions, Archived) VALUES (@ID, 'Test', 'User', '', 0)", cn)
                command.Parameters.AddWithValue("@ID", userID)
                command.ExecuteNonQuery()
            End Using
        End Using
        UserPermissions.CurrentUserID = userID
    End Sub

End Module

<CollectionDefinition(LocalDataFile.CollectionName, DisableParallelization:=True)>
Public Class LocalDataFileCollection
End Class
