Imports DalraBex.Framework.ClientDataAccess
Imports Xunit

''' <summary>
''' A new local data file, its connection and its settings, then the rule they rest on: company
''' settings are added only once the server's have come down.
''' </summary>
<Collection(TestDataFile.CollectionName)>
Public Class DataFileTests

    <Fact>
    Public Sub NewDataFileKeepsLocalLoginAndCompanySettings()
        TestDataFile.Create()
        Assert.True(DataFileMaintenance.TestConnection(DataFileMaintenance.DataFileEngine.SQLite))

        LocalSettings.SaveSetting("EnableSmoothScrolling", "False")
        Assert.False(Settings.EnableSmoothScrolling)
        Assert.Equal("False", LocalSettings.LoadSettingFromDatabase("EnableSmoothScrolling"))
        LocalSettings.SaveSetting("enableSmoothScrolling", "True")
        Assert.Equal("True", LocalSettings.LoadSettingFromDatabase("EnableSmoothScrolling"))

        LocalSettings.SaveSettingForLogin("LastUserName", "jsmith")
        Assert.Equal("jsmith", LocalSettings.LoadSettingForLogin("LastUserName"))

        ' The first sync brings the company's settings down; after that the client adds its own.
        Execute("INSERT INTO CompanySettings (ID, Name, Value, Archived, ClientChanged) VALUES (@p0, @p1, @p2, 0, 0)",
                Guid.NewGuid, "ArchiveDate", "2024-03-01")
        CompanySettings.SaveSetting("MappingService", "Google")
        Assert.Equal("Google", CompanySettings.LoadSetting("MappingService"))
        CompanySettings.SaveSetting("mappingService", "Bing")
        Assert.Equal("Bing", CompanySettings.LoadSetting("MappingService"))
        Assert.Equal(New Date(2024, 3, 1), DataFileMaintenance.CompanyArchiveDate)
    End Sub

    <Fact>
    Public Sub CompanySettings_NewSettingRefusedWhileTableIsEmpty()
        TestDataFile.Create()

        Assert.Throws(Of DataException)(Sub() CompanySettings.SaveSetting("MappingService", "Google"))
    End Sub

End Class
