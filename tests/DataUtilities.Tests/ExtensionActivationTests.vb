Imports DalraBex.DataUtilities
Imports Xunit

''' <summary>
''' U10 extension activation: a licence check that goes to the extension directory (the company
''' server stand-in, which never grants an activation) and falls back to the local cache when the
''' directory cannot be reached.
''' </summary>
<Collection(LocalDataFile.CollectionName)>
Public Class ExtensionActivationTests

    <Fact>
    Public Sub U10_ActivationIsRefusedAndTheRefusalIsCached()
        LocalDataFile.Create()
        Dim productCode As Guid = Guid.NewGuid
        Dim cacheConsulted As Boolean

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
