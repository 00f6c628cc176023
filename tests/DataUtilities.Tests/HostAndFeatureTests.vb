Imports DalraBex.DataUtilities
Imports Xunit

''' <summary>
''' U1 host start and U11 purchased-feature check.
''' </summary>
Public Class HostAndFeatureTests

    Private Class TestHost
        Implements Host.IDataUtilities
    End Class

    <Fact>
    Public Sub U1_InitializeKeepsTheHost()
        Dim host As Host.IDataUtilities = New TestHost
        Dim library As Client.IDataUtilities = New HostInterface

        library.Initialize(host)

        Assert.Same(host, Properties.HostApplication)
    End Sub

    <Fact>
    Public Sub U11_OnlyPurchasedFeaturesAreAvailable()
        Dim before As PurchasedFeatures = Features.AvailableFeatures
        Try
            Features.AvailableFeatures = PurchasedFeatures.Billing Or PurchasedFeatures.Extensions

            Assert.True(Features.Available(PurchasedFeatures.Billing))
            Assert.True(Features.Available(PurchasedFeatures.Billing Or PurchasedFeatures.Extensions))
            Assert.False(Features.Available(PurchasedFeatures.Branching))
            Assert.False(Features.Available(PurchasedFeatures.Billing Or PurchasedFeatures.Branching))
            Assert.Equal("Customer billing, invoices, and payments", Features.FeatureDisplayName(PurchasedFeatures.Billing))
        Finally
            Features.AvailableFeatures = before
        End Try
    End Sub

    <Fact>
    Public Sub U11_NoneIsNeverAvailableAndEverythingOpensAll()
        Dim before As PurchasedFeatures = Features.AvailableFeatures
        Try
            Features.AvailableFeatures = PurchasedFeatures.None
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
