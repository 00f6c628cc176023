Imports DalraBex.DataUtilities
Imports DalraBex.DataUtilities.PaymentProcessor
Imports DalraBex.Framework.ClientDataAccess
Imports Xunit

''' <summary>
''' Host start and the purchased-feature check.
''' </summary>
<Collection(TestDataFile.CollectionName)>
Public Class HostAndFeatureTests

    Private Class TestHost
        Implements Host.IDataUtilities
    End Class

    ' The host starts the library and hands it the session's local data file; the library's
    ' own settings (here a payment gateway's login, kept encrypted) then go to that file.
    <Fact>
    Public Sub StartedLibraryKeepsItsSettingsInTheDataFileItWasGiven()
        LocalDataFile.Create()
        Dim host As Host.IDataUtilities = New TestHost
        ' Initialize is given the host after LocalDataFile.Create, so the session's data file
        ' already exists when the library starts.
        Call New HostInterface().Initialize(host)
        ' A string that differs from the one before only in letter case replaces it.
        Properties.LocalDataConnectionString = Connection.ConnectionString.ToUpperInvariant()
        Properties.LocalDataConnectionString = Connection.ConnectionString
        ' The assert shows the exact original casing was stored, so the library's settings land in
        ' the file the test made.
        Assert.Equal(Connection.ConnectionString, Properties.LocalDataConnectionString)

        Dim gateway As New Gateway(Gateway.Types.AuthorizeNet, Environments.Server)
        PaymentProcessorUtilities.SaveFieldValue(gateway, Gateway.Fields.MerchantLogin, "merchant-7")

        Assert.Equal("merchant-7", gateway.GetFieldValue(Gateway.Fields.MerchantLogin))
        ' The stored setting must differ from the plain login and still be non-empty; the first
        ' check alone would also pass if nothing had been saved.
        Assert.NotEqual("merchant-7", CompanySettings.LoadSetting("AuthorizeNetMerchantLogin"))
        Assert.NotEmpty(CompanySettings.LoadSetting("AuthorizeNetMerchantLogin"))
    End Sub

    <Fact>
    Public Sub OnlyPurchasedFeaturesAreAvailable()
        ' AvailableFeatures is shared state, so each test saves it and restores it in Finally,
        ' even when an assert fails, to leave other tests unaffected.
        Dim before As PurchasedFeatures = Features.AvailableFeatures
        Try
            Features.AvailableFeatures = PurchasedFeatures.Billing Or PurchasedFeatures.Extensions

            Assert.True(Features.Available(PurchasedFeatures.Billing))
            ' A combined value is available only when every flag in it is purchased: Billing Or
            ' Extensions passes, and Billing Or Branching fails on Branching.
            Assert.True(Features.Available(PurchasedFeatures.Billing Or PurchasedFeatures.Extensions))
            Assert.False(Features.Available(PurchasedFeatures.Branching))
            Assert.False(Features.Available(PurchasedFeatures.Billing Or PurchasedFeatures.Branching))
            Assert.Equal("Customer billing, invoices, and payments", Features.FeatureDisplayName(PurchasedFeatures.Billing))
        Finally
            Features.AvailableFeatures = before
        End Try
    End Sub

    <Fact>
    Public Sub NoneIsNeverAvailableAndEverythingOpensAll()
        Dim before As PurchasedFeatures = Features.AvailableFeatures
        Try
            Features.AvailableFeatures = PurchasedFeatures.None
            ' None is refused both when nothing and when everything is purchased, so asking for no
            ' feature never counts as granted.
            Assert.False(Features.Available(PurchasedFeatures.None))
            Assert.False(Features.Available(PurchasedFeatures.SynchronizedQuickViews))

            Features.AvailableFeatures = PurchasedFeatures.Everything
            Assert.False(Features.Available(PurchasedFeatures.None))
            Assert.True(Features.Available(PurchasedFeatures.SynchronizedQuickViews))
        Finally
            Features.AvailableFeatures = before
        End Try
    End Sub

End Class
