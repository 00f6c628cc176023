Imports DalraBex.DataUtilities
Imports DalraBex.Extensions
Imports Xunit

''' <summary>
''' Each extension is reached from the host view through the host adapter (002), the contract
''' and the add-in adapter (005), as the add-in pipeline joins them.
''' </summary>
Public Class PipelineTests

    ''' <summary>
    ''' Shared by every test in the class and created once, so each test that uses it sees the same
    ''' value.
    ''' </summary>
    Private Shared ReadOnly Id As Guid = Guid.NewGuid()
    Private Shared ReadOnly Records As Guid() = {Guid.NewGuid(), Guid.NewGuid()}
    ''' <summary>
    ''' Only handed to Initialize and compared with what the extension recorded; these tests never
    ''' connect to it.
    ''' </summary>
    Private Const Url As String = "http://localhost/CompanyAdminService.asmx"

    <Fact>
    Public Sub TrackingExtensionIsInitializedGetsSelectedOrdersAndShowsItsButtons()
        Dim ext As New TrackingExtension()
        Dim host = Tracking(ext)

        ' Initialize on the host view reaches the extension's Initialize override, which fills
        ' Seen.
        host.Initialize("Tracker", Id, "Extensions", "Data Source=local.db", Url)
        ' Set on the host view, the orders cross the contract and appear on the extension as
        ' SelectedOrderGuids.
        host.SelectedOrders = Records

        Assert.Equal({"Tracker", Id.ToString(), "Extensions", "Data Source=local.db", Url}, ext.Seen)
        Assert.Equal(Records, ext.SelectedOrderGuids)
        ' Captions come back in the order the extension's constructor added the buttons.
        Assert.Equal({"Track", "Label"}, Captions(host.RibbonButtons))
        Assert.Equal("Tracking", host.RibbonPageGroupCaption)
        Assert.Equal("Open order", host.ContextMenuButton.Caption)
    End Sub

    <Fact>
    Public Sub IndependentExtensionIsInitializedAndShowsItsButtons()
        Dim ext As New IndependentExtension()
        Dim host = Independent(ext)

        host.Initialize("Tools", Id, "Data Source=local.db", Url)

        Assert.Equal({"Tools", Id.ToString(), "Data Source=local.db", Url}, ext.Seen)
        Assert.Equal({"Import"}, Captions(host.Buttons))
        Assert.Equal("Own tools", host.RibbonPageGroupDescription)
    End Sub

    <Fact>
    Public Sub BillingExtensionIsInitializedWithItsUrlAndKeepsInvoicesAndPaymentsApart()
        Dim ext As New BillingExtension()
        Dim host = Billing(ext)

        ' Unlike the other views, billing's Initialize takes the ID as text.
        host.Initialize("Billing", Id.ToString(), "Data Source=local.db", Url)
        host.SelectedInvoices = {Records(0)}
        host.SelectedPayments = {Records(1)}

        Assert.Equal({"Billing", Id.ToString(), "Data Source=local.db", Url}, ext.Seen)
        Assert.True(host.InvoiceExtensionInitialized)
        ' The extension set only the invoice flag, so the payment flag reads False through the
        ' host.
        Assert.False(host.PaymentExtensionInitialized)
        Assert.Equal({Records(0)}, ext.SelectedInvoiceGuids)
        Assert.Equal({Records(1)}, ext.SelectedPaymentGuids)
        Assert.Equal({"Export invoices"}, Captions(host.InvoiceRibbonButtons))
        Assert.Equal({"Export payments"}, Captions(host.PaymentRibbonButtons))
        Assert.Equal("Payments", host.PaymentRibbonPageGroupCaption)
        ' The extension set no invoice context-menu button, so Nothing crosses for it.
        Assert.Null(host.InvoiceContextMenuButton)
        Assert.Equal("Refund", host.PaymentContextMenuButton.Caption)
        Assert.True(host.ShowInvoiceExportColumn)
        Assert.Equal("Exported", host.InvoiceExportColumnName)
    End Sub

    <Fact>
    Public Sub NumberGeneratorsWorkBothWays()
        ' The generator is set on the extension before it is wrapped, so the host reads it through
        ' the chain; its single count makes the tracking and then the account number T1 and then
        ' C2.
        Dim ext As New IndependentExtension() With {.NumberGenerator = New Counter("ext")}
        Dim host = Independent(ext)

        Assert.Equal("ext-T1", host.NumberGenerator.GenerateTrackingNumber())
        Assert.Equal("ext-C2", host.NumberGenerator.GenerateCustomerAccountNumber())

        Dim hostGenerator As New Counter("host")
        ' Set from the host side, this generator becomes what the extension sees; it has its own
        ' count starting at 1, so the next two calls give C1 and then T2.
        host.NumberGenerator = hostGenerator
        Assert.Equal("host-C1", ext.NumberGenerator.GenerateCustomerAccountNumber())
        Assert.Equal("host-T2", ext.NumberGenerator.GenerateTrackingNumber())
        ' The host gets back the very object it set, not an adapter around it.
        Assert.Same(hostGenerator, host.NumberGenerator)
    End Sub

    ' The host hands in server functions backed by 001's ExtensionServerFunctions; what the
    ' extension updates through them is kept by the company server and read back from it.
    <Fact>
    Public Sub ServerFunctionsHandedInByTheHostReachTheCompanyServer()
        ' The instant is UTC so the availability time read back can be compared after
        ' ToUniversalTime.
        Dim user = Records(0), order = Records(1), day = New Date(2024, 3, 5, 9, 30, 0, DateTimeKind.Utc)
        ' The stub server is seeded with one signature row for the order and is disposed at the
        ' end of the Using block.
        Using server As New StubServer($"INSERT INTO OrderSignatures VALUES ('{order}', X'0102');")
            ' Points the shared web service at the stub before any server function is called.
            Properties.WS = New DalraBexMS.CompanyAdminService(server.Url)
            Dim ext As New TrackingExtension()
            Dim host = Tracking(ext)
            ' Both function sets are handed to the host view; the extension then reads them as its
            ' own ServerFunctions and ClientFunctions.
            host.ServerFunctions = New HostServerFunctions()
            host.ClientFunctions = New HostClientFunctions()
            Dim functions = ext.ServerFunctions

            Assert.True(functions.UpdateUserPosition(user, 51.5D, -0.12D, day))
            ' The availability goes as an anonymous object typed as Object, so its members are
            ' read by name on the far side.
            Assert.True(functions.UpdateUserAvailability(New With {.ID = Guid.NewGuid(), .UserID = user, .IsAvailable = False, .CurrentStatus = "On route",
                .LastStatusChange = day, .NextAvailabilityChange = day.AddHours(2), .Latitude = 51.5D, .Longitude = -0.12D}))

            Dim position = functions.GetCurrentUserPosition(user), availability = functions.GetUserAvailability(user)
            ' Latitude and Longitude are read late-bound from the Object result and converted to
            ' Decimal for one tuple comparison.
            Assert.Equal((51.5D, -0.12D), (CDec(position.Latitude), CDec(position.Longitude)))
            Assert.Single(functions.GetUserPositions(user, day.AddDays(-1), day.AddDays(1)))
            Assert.Equal(("On route", False, day.AddHours(2)), (CStr(availability.CurrentStatus), CBool(availability.IsAvailable), CDate(availability.NextAvailabilityChange).ToUniversalTime()))
            ' The seeded bytes 01 02 come back as the single signature {1, 2}.
            Assert.Equal(New Byte() {1, 2}, functions.GetOrderSignatures(order).Single())
            Assert.NotNull(ext.ClientFunctions)
        End Using
    End Sub

    ' The client functions the host hands in forward to 001's ExtensionClientFunctions, which
    ' shows the extension's form over the host's main window and has the main window synchronise.
    <Fact>
    Public Sub ClientFunctionsHandedInByTheHostReachTheMainWindow()
        Dim ext As New IndependentExtension()
        ' Only the client functions are set; the host view is not kept because the test reads them
        ' back from the extension.
        Independent(ext).ClientFunctions = New HostClientFunctions()
        Using main As New MainWindow(), form As New Windows.Forms.Form()
            main.Show()
            ' Gives ExtensionClientFunctions the window that is to own shown forms and receive the
            ' synchronise call.
            ExtensionClientFunctions.MainForm = main

            ext.ClientFunctions.ShowForm(form)
            ext.ClientFunctions.RefreshAndSynchronize()
            ' Processes pending window messages before the asserts read Owner and Syncs.
            Windows.Forms.Application.DoEvents()

            Assert.Same(main, form.Owner)
            Assert.Equal(1, main.Syncs)
        End Using
    End Sub

    ' The extension and its add-in adapter (005) run in an AppDomain of their own, as the pipeline
    ' isolates an extension; the position it reads through the server functions crosses back.
    <Fact>
    Public Sub AnIsolatedExtensionReadsAPositionThroughTheServerFunctions()
        ' Seeds one position for Id at the coordinates the test later expects to read back.
        Using server As New StubServer($"INSERT INTO UserPositions VALUES ('{Id}', 51.5, -0.12, '2024-03-05 09:30:00');")
            Properties.WS = New DalraBexMS.CompanyAdminService(server.Url)
            ' The new domain takes the current domain's setup information, so it loads the same
            ' assemblies from the same base.
            Dim domain = AppDomain.CreateDomain("Extension", Nothing, AppDomain.CurrentDomain.SetupInformation)
            Try
                ' DoCallBack runs the shared method inside the new domain, where it creates the
                ' extension and stores its add-in adapter under "contract".
                domain.DoCallBack(AddressOf StartIsolated)
                ' The host adapter is built in this domain around the contract fetched from the
                ' other one, joining the two sides across the boundary.
                Dim host As New HostAdapters.TrackingViewToContract(domain.GetData("contract"))
                host.ServerFunctions = New HostServerFunctions()
                ' The callback takes no arguments, so the user ID travels through the domain's
                ' data slots.
                domain.SetData("user", Id)
                domain.DoCallBack(AddressOf ReadPositionIsolated)

                Dim position = domain.GetData("position")
                Assert.Equal((51.5D, -0.12D), (CDec(position.Latitude), CDec(position.Longitude)))
            Finally
                ' Unloading in Finally removes the domain even when an assertion fails.
                AppDomain.Unload(domain)
            End Try
        End Using
    End Sub

    ' Set and read inside the extension's domain, which has its own copy of this field.
    Private Shared _isolated As TrackingExtension

    Private Shared Sub StartIsolated()
        _isolated = New TrackingExtension()
        ' The add-in adapter is stored in this domain's data so the test's domain can fetch it by
        ' name.
        AppDomain.CurrentDomain.SetData("contract", New AddInAdapters.TrackingViewToContract(_isolated))
    End Sub

    Private Shared Sub ReadPositionIsolated()
        ' Reads the user ID from domain data, calls through the server functions the host set, and
        ' stores the result for the test's domain to read.
        AppDomain.CurrentDomain.SetData("position", _isolated.ServerFunctions.GetCurrentUserPosition(AppDomain.CurrentDomain.GetData("user")))
    End Sub

End Class
