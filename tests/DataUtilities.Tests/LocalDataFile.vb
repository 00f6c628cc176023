Imports DalraBex.Framework.ClientDataAccess

''' <summary>
''' A fresh local data file (see TestDataFile) with a signed-in user who is allowed everything.
''' Tests that use it join TestDataFile's collection, so they never run at the same time.
''' </summary>
Friend Module LocalDataFile

    Public Sub Create()
        TestDataFile.Create()
        Dim userID As Guid = Guid.NewGuid
        TestDataFile.Execute("INSERT INTO Users (ID, FirstName, LastName, Permissions, Archived) VALUES (@p0, 'Test', 'User', '', 0)", userID)
        UserPermissions.CurrentUserID = userID
    End Sub

End Module
