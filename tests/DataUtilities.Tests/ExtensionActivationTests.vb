Imports DalraBex.DataUtilities
Imports Xunit

''' <summary>
''' U10 extension activation: a licence check that goes to the extension directory (the company
''' server stand-in, which never grants an activation) and falls back to the local cache when the
''' directory cannot be reached.
''' </summary>
<Collection(TestDataFile.CollectionName)>
Public Class ExtensionActivationTests

    ''' <summary>
    ''' The directory proxy reads its address from the application setting of the library's
    ''' My.Settings; a test points that setting at its own server.
    ''' </summary>
    Private Shared WriteOnly Property ExtensionDirectoryUrl As String
        Set(value As String)
            Dim settingsType As Type = GetType(ExtensionPermissions).Assembly.GetType("My.MySettings")
            Dim settings = DirectCast(settingsType.GetProperty("Default").GetValue(Nothing), Configuration.ApplicationSettingsBase)
            settings("DalraBex_DataUtilities_DalraBexExtensionDirectory_Extensions") = value & "DalraBexExtensionDirectory/Extensions.asmx"
        End Set
    End Property

    <Fact>
    Public Sub U10_ActivationIsRefusedAndTheRefusalIsCached()
        LocalDataFile.Create()
        Dim productCode As Guid = Guid.NewGuid
        Dim cacheConsulted As Boolean
        ' A signed-in client has its ID from the server.
        DalraBexMS.CompanyAdminService.ClientID = Guid.NewGuid.ToString

        Using server As New StubServer()
            ExtensionDirectoryUrl = server.Url

            Assert.False(ExtensionPermissions.ActivateExtension(productCode, cacheConsulted))
            Assert.False(cacheConsulted)
        End Using

        ' The directory is gone: the answer now comes from the cache, and is still a refusal.
        Assert.False(ExtensionPermissions.ActivateExtension(productCode, cacheConsulted))
        Assert.True(cacheConsulted)
        Assert.Empty(ExtensionPermissions.GetActivatedExtensions(New List(Of Guid) From {productCode}))
    End Sub

End Class
