Imports DalraBex.DataUtilities
Imports DalraBex.Framework.ClientDataAccess
Imports Xunit
Imports ReportType = DalraBex.DataUtilities.LocalReportStorage.ReportType

''' <summary>
''' Report templates kept in the local report file, published to the company server and
''' synchronised back from it; then the rules of synchronising and the report permissions.
''' </summary>
<Collection(TestDataFile.CollectionName)>
Public Class ReportTemplateTests
    Implements IDisposable

    Private ReadOnly _folder As String
    Private ReadOnly _server As StubServer

    Public Sub New()
        _folder = TestDataFile.Create()
        SignIn("")
        Properties.IsOffline = False
        _server = New StubServer()
        Properties.WS = New DalraBexMS.CompanyAdminService(_server.Url)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _server.Dispose()
        Connection.ClearAllPools()
        IO.Directory.Delete(_folder, True)
    End Sub

    ' Add, rename, update, publish and delete a template; synchronising brings the published
    ' one back.
    <Fact>
    Public Sub ATemplateIsEditedPublishedAndSynchronisedBack()
        LocalReportStorage.AddReport("Order: Waybill", ReportType.Waybill, 3, {1, 2, 3})
        Dim id As Guid = LocalReportStorage.GetReports().Single().Key
        LocalReportStorage.RenameReport(id, "Order: Waybill (ours)")
        LocalReportStorage.UpdateReport(id, "Order: Waybill (ours)", ReportType.Waybill, 4, {4, 5, 6}, Date.UtcNow)

        Dim published = LocalReportStorage.Publish(LocalReportStorage.GetReportData(id))
        LocalReportStorage.DeleteReport(id)
        Dim deleted = LocalReportStorage.GetReports()
        LocalReportStorage.Synchronize()

        Assert.Equal("Order: Waybill (ours)", published.Single(Function(r) r.ID = id).Name)
        Assert.Empty(deleted)
        Dim report As ReportCustomizationDetails = LocalReportStorage.GetAllReportData().Single()
        Assert.Equal((id, "Order: Waybill (ours)", ReportType.Waybill, 4), (report.ID, report.Name, report.ReportType, report.Version))
        Assert.Equal(New Byte() {4, 5, 6}, report.Contents)
    End Sub

    ' A template published later replaces the local one of the same name; one published earlier
    ' than the local change is not fetched.
    <Fact>
    Public Sub SynchronisingTakesOnlyNewerTemplatesAndMatchesThemByName()
        LocalReportStorage.AddReport("Order: Waybill", ReportType.Waybill, 3, {1})
        LocalReportStorage.AddReport("Order: Shipping Label", ReportType.ShippingLabel, 3, {2})
        Dim ids = LocalReportStorage.GetReports().ToDictionary(Function(r) r.Value, Function(r) r.Key)
        Properties.WS.PublishClientReportTemplate(Guid.NewGuid, "Order: Waybill", ReportType.Waybill, 5, Date.UtcNow.AddDays(1), Guid.Empty, {9})
        Properties.WS.PublishClientReportTemplate(Guid.NewGuid, "Order: Shipping Label", ReportType.ShippingLabel, 5, Date.UtcNow.AddDays(-1), Guid.Empty, {8})

        LocalReportStorage.Synchronize()

        Assert.Equal(New Byte() {9}, LocalReportStorage.GetReportData(ids("Order: Waybill")).Contents)
        Assert.Equal(New Byte() {2}, LocalReportStorage.GetReportData(ids("Order: Shipping Label")).Contents)
    End Sub

    <Fact>
    Public Sub NothingIsSynchronisedOfflineOrWhenTurnedOff()
        Properties.WS.PublishClientReportTemplate(Guid.NewGuid, "Order: Waybill", ReportType.Waybill, 5, Date.UtcNow, Guid.Empty, {9})

        Properties.IsOffline = True
        LocalReportStorage.Synchronize()
        Properties.IsOffline = False
        LocalSettings.SaveSetting("StartupSyncReportTemplates", False)
        LocalReportStorage.Synchronize()
        ' Settings are cached by name for the whole process, beyond this data file.
        LocalSettings.SaveSetting("StartupSyncReportTemplates", True)

        Assert.Empty(LocalReportStorage.GetReports())
    End Sub

    ' A report shown before it has a template gets a placeholder row, of the kind its report class names.
    <Fact>
    Public Sub AMissingTemplateIsAddedWithTheKindOfItsReportClass()
        Dim id As Guid = LocalReportStorage.GetOrAddReportTemplateID(GetType(rptInvoice), "Billing: Invoice (Ours)")

        Assert.Equal(id, LocalReportStorage.GetOrAddReportTemplateID(GetType(rptInvoice), "Billing: Invoice (Ours)"))
        Assert.Equal(ReportType.InvoiceStandard, LocalReportStorage.GetReportData(id).ReportType)
        Assert.Equal(ReportType.PriceSetDetails, LocalReportStorage.GetReportType(GetType(rptPriceSetDetails)))
    End Sub

    Private Class rptInvoice
    End Class

    Private Class rptPriceSetDetails
    End Class

    ' Without the report permissions (create 48, edit 49, delete 50, publish 56) nothing changes,
    ' locally or on the server.
    <Fact>
    Public Sub AUserWithoutReportPermissionsIsRefused()
        LocalReportStorage.AddReport("Order: Waybill", ReportType.Waybill, 3, {1})
        Dim id As Guid = LocalReportStorage.GetReports().Single().Key
        SignIn("48,49,50,56")

        LocalReportStorage.AddReport("Order: Worksheet", ReportType.Worksheet, 3, {2})
        LocalReportStorage.RenameReport(id, "Renamed")
        Dim updated As Integer = LocalReportStorage.UpdateReport(id, "Renamed", ReportType.Waybill, 4, {3}, Date.UtcNow)
        LocalReportStorage.DeleteReport(id)
        Dim published = LocalReportStorage.Publish(LocalReportStorage.GetReportData(id))

        Assert.Equal(0, updated)
        Assert.Null(published)
        Assert.Equal({"Order: Waybill"}, LocalReportStorage.GetReports().Values)
        Assert.Equal(New Byte() {1}, LocalReportStorage.GetReportData(id).Contents)
        Assert.Empty(LocalReportStorage.GetPublishDatesUTC())

        ' Allowed to add but not to edit, saving the existing template changes nothing.
        SignIn("49")
        LocalReportStorage.AddOrUpdateReport(id, "Renamed", ReportType.Waybill, 4, {3}, Date.UtcNow)
        Assert.Equal(New Byte() {1}, LocalReportStorage.GetReportData(id).Contents)
    End Sub

End Class
