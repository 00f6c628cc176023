Imports System.Data.SQLite
Imports DalraBex.DataUtilities
Imports Xunit

''' <summary>
''' Extension activation: a licence check that goes to the extension directory (the company
''' server stand-in, which never grants an activation) and falls back to the local cache when the
''' directory cannot be reached; and the install log, which goes to the same directory.
''' </summary>
<Collection(TestDataFile.CollectionName)>
Public Class ExtensionActivationTests

    Private Const DirectorySetting As String = "DalraBex_DataUtilities_DalraBexExtensionDirectory_Extensions"

    <Fact>
    Public Sub ActivationIsRefusedAndTheRefusalIsCached()
        LocalDataFile.Create()
        Dim productCode As Guid = Guid.NewGuid
        Dim cacheConsulted As Boolean
        ' A signed-in client has its ID from the server.
        DalraBexMS.CompanyAdminService.ClientID = Guid.NewGuid.ToString

        Using server As New StubServer()
            server.Serve(DirectorySetting, "DalraBexExtensionDirectory/Extensions.asmx")

            Assert.False(ExtensionPermissions.ActivateExtension(productCode, cacheConsulted))
            Assert.False(cacheConsulted)
        End Using

        ' The directory is gone: the answer now comes from the cache, and is still a refusal.
        Assert.False(ExtensionPermissions.ActivateExtension(productCode, cacheConsulted))
        Assert.True(cacheConsulted)
        Assert.Empty(ExtensionPermissions.GetActivatedExtensions(New List(Of Guid) From {productCode}))
    End Sub

    <Fact>
    Public Sub InstallIsLoggedWithTheDirectory()
        Dim productCode As Guid = Guid.NewGuid
        Using server As New StubServer()
            server.Serve(DirectorySetting, "DalraBexExtensionDirectory/Extensions.asmx")

            Call New ExtensionInstallLog().LogInstallAsync("ACME", "ann", productCode, "Route Planner", "1.2", "Dratelor", Guid.NewGuid, Guid.NewGuid, "DESK-1")

            Dim logged As Object = Nothing
            Using store As New SQLiteConnection("Data Source=" & server.StoreFile)
                store.Open()
                For attempt As Integer = 1 To 100
                    logged = New SQLiteCommand("SELECT ExtensionName || ' ' || ExtensionVersion FROM ExtensionInstallLog WHERE ExtensionProductCode = '" & productCode.ToString() & "'", store).ExecuteScalar()
                    If logged IsNot Nothing Then Exit For
                    Threading.Thread.Sleep(100)
                Next
            End Using
            Assert.Equal("Route Planner 1.2", logged)
        End Using
    End Sub

End Class
