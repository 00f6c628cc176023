Imports DalraBex.DataUtilities
Imports DalraBex.Extensions
Imports DalraBex.Extensions.SDK

''' <summary>
''' Small extensions written the way an extension author writes them, and the host-side objects
''' a host hands to them. Each extension records in Initialize what the pipeline had set.
''' </summary>
Public Module Fixture

    ''' <summary>
    ''' Wraps the extension in its add-in adapter and that in the host adapter, so a test drives the
    ''' extension only through the host view and the contract between the two adapters, never by
    ''' calling it directly.
    ''' </summary>
    Public Function Tracking(ext As TrackingView) As HostViews.ITrackingView
        Return New HostAdapters.TrackingViewToContract(New AddInAdapters.TrackingViewToContract(ext))
    End Function

    ''' <summary>
    ''' The same two-adapter chain as Tracking, for an independent extension.
    ''' </summary>
    Public Function Independent(ext As IndependentView) As HostViews.IIndependentView
        Return New HostAdapters.IndependentViewToContract(New AddInAdapters.IndependentViewToContract(ext))
    End Function

    ''' <summary>
    ''' The same two-adapter chain for a billing extension, whose view keeps invoice and payment
    ''' members apart.
    ''' </summary>
    Public Function Billing(ext As BillingView) As HostViews.IBillingView
        Return New HostAdapters.BillingViewToContract(New AddInAdapters.BillingViewToContract(ext))
    End Function

    Public Function Captions(buttons As IEnumerable(Of HostViews.IRibbonButton)) As String()
        ' Captions come out in the order the host view yields the buttons, so tests can compare
        ' them with ordered arrays.
        Return buttons.Select(Function(b) b.Caption).ToArray()
    End Function

End Module

''' <summary>
''' One class serves as both ribbon button and context-menu button because a single Caption
''' implements both interfaces.
''' </summary>
Public Class Button
    Implements IRibbonButton, IContextMenuButton

    Public Sub New(caption As String)
        Me.Caption = caption
    End Sub

    Public ReadOnly Property Caption As String Implements IRibbonButton.Caption, IContextMenuButton.Caption
End Class

Public Class TrackingExtension
    Inherits TrackingView
    ''' <summary>
    ''' Stays Nothing until Initialize runs; a test compares it with the values it handed to the
    ''' host view's Initialize.
    ''' </summary>
    Public Seen As String()

    Public Sub New()
        ' Set in the constructor, before any adapter wraps the extension, so the host can read
        ' captions and buttons straight after construction without calling Initialize first.
        RibbonPageGroupCaption = "Tracking"
        Buttons.Add(New Button("Track"))
        Buttons.Add(New Button("Label"))
        ContextMenuButton = New Button("Open order")
    End Sub

    Public Overrides Sub Initialize()
        ' Values are kept in the same order as the host's Initialize arguments; the ID is turned
        ' to text so the array can be a String array.
        Seen = {ExtensionName, ExtensionID.ToString(), ExtensionPath, ConnectionString, WebServiceURL}
    End Sub
End Class

Public Class IndependentExtension
    Inherits IndependentView
    Public Seen As String()

    Public Sub New()
        RibbonPageGroupCaption = "Tools"
        RibbonPageGroupDescription = "Own tools"
        Buttons.Add(New Button("Import"))
    End Sub

    Public Overrides Sub Initialize()
        ' An independent extension is given no path, so only four values are recorded.
        Seen = {ExtensionName, ExtensionID.ToString(), ConnectionString, WebServiceURL}
    End Sub
End Class

Public Class BillingExtension
    Inherits BillingView
    Public Seen As String()

    Public Sub New()
        InvoiceRibbonPageGroupCaption = "Invoices"
        PaymentRibbonPageGroupCaption = "Payments"
        InvoiceButtons.Add(New Button("Export invoices"))
        PaymentButtons.Add(New Button("Export payments"))
        ' No invoice context-menu button is set, so the host view reports Nothing for that one
        ' while the payment one reads "Refund".
        PaymentContextMenuButton = New Button("Refund")
        InvoiceExportColumnName = "Exported"
        ShowInvoiceExportColumn = True
    End Sub

    Public Overrides Sub Initialize()
        ' The billing host hands the ID in as text, so it is recorded as given, without ToString.
        Seen = {ExtensionName, ExtensionID, ConnectionString, WebServiceURL}
        ' Only the invoice flag is set; the payment flag is left untouched, so the host reads one
        ' as True and the other as False.
        InvoiceExtensionInitialized = True
    End Sub
End Class

''' <summary>
''' Counts up from 1, with a prefix for each kind of number.
''' </summary>
Public Class Counter
    Implements SDK.INumberGenerator, HostViews.INumberGenerator
    ''' <summary>
    ''' One count is shared by both methods, so numbers interleave across kinds: a tracking number
    ''' and then an account number give T1 and then C2.
    ''' </summary>
    Private _last As Integer

    ''' <summary>
    ''' The class implements both the SDK and host-view interfaces, so one instance can be handed in
    ''' on either side; the prefix shows in each result which side's generator answered.
    ''' </summary>
    Public Sub New(prefix As String)
        Me.Prefix = prefix
    End Sub

    Public ReadOnly Property Prefix As String

    Public Function GenerateCustomerAccountNumber() As String Implements SDK.INumberGenerator.GenerateCustomerAccountNumber, HostViews.INumberGenerator.GenerateCustomerAccountNumber
        ' The count is raised before formatting, so the first number handed out is 1, not 0.
        _last += 1
        Return Prefix & "-C" & _last
    End Function

    Public Function GenerateTrackingNumber() As String Implements SDK.INumberGenerator.GenerateTrackingNumber, HostViews.INumberGenerator.GenerateTrackingNumber
        _last += 1
        Return Prefix & "-T" & _last
    End Function

    Public Property GenerateCustomerAccountNumberDelegate As SDK.INumberGenerator.GenerateCustomerAccountNumberCallback Implements SDK.INumberGenerator.GenerateCustomerAccountNumberDelegate
    Public Property GenerateTrackingNumberDelegate As SDK.INumberGenerator.GenerateTrackingNumberCallback Implements SDK.INumberGenerator.GenerateTrackingNumberDelegate
End Class

''' <summary>
''' The host's server functions as a calling program hands them in: each call goes to 001's
''' ExtensionServerFunctions, which asks the company server.
''' </summary>
Public Class HostServerFunctions
    Implements HostViews.IServerFunctions

    ''' <summary>
    ''' Each member forwards its arguments unchanged and hands back whatever
    ''' ExtensionServerFunctions returns, so what reaches the extension is the company server's
    ''' answer.
    ''' </summary>
    Public Function GetCurrentUserPosition(userID As Guid) As Object Implements HostViews.IServerFunctions.GetCurrentUserPosition
        Return ExtensionServerFunctions.GetCurrentUserPosition(userID)
    End Function

    Public Function GetUserAvailability(userID As Guid) As Object Implements HostViews.IServerFunctions.GetUserAvailability
        Return ExtensionServerFunctions.GetUserAvailability(userID)
    End Function

    Public Function GetUserPositions(userID As Guid, startDate As Date, endDate As Date) As Object() Implements HostViews.IServerFunctions.GetUserPositions
        Return ExtensionServerFunctions.GetUserPositions(userID, startDate, endDate)
    End Function

    Public Function GetOrderSignatures(orderID As Guid) As Byte()() Implements HostViews.IServerFunctions.GetOrderSignatures
        Return ExtensionServerFunctions.GetOrderSignatures(orderID)
    End Function

    Public Function UpdateUserAvailability(availability As Object) As Boolean Implements HostViews.IServerFunctions.UpdateUserAvailability
        Return ExtensionServerFunctions.UpdateUserAvailability(availability)
    End Function

    Public Function UpdateUserPosition(userID As Guid, latitude As Decimal, longitude As Decimal, timestamp As Date) As Boolean Implements HostViews.IServerFunctions.UpdateUserPosition
        Return ExtensionServerFunctions.UpdateUserPosition(userID, latitude, longitude, timestamp)
    End Function

    Public Property GetCurrentUserPositionDelegate As HostViews.IServerFunctions.GetCurrentUserPositionCallBack Implements HostViews.IServerFunctions.GetCurrentUserPositionDelegate
    Public Property GetUserAvailabilityDelegate As HostViews.IServerFunctions.GetUserAvailabilityCallBack Implements HostViews.IServerFunctions.GetUserAvailabilityDelegate
    Public Property GetUserPositionsDelegate As HostViews.IServerFunctions.GetUserPositionsCallBack Implements HostViews.IServerFunctions.GetUserPositionsDelegate
    Public Property GetOrderSignaturesDelegate As HostViews.IServerFunctions.GetOrderSignaturesCallBack Implements HostViews.IServerFunctions.GetOrderSignaturesDelegate
    Public Property UpdateUserAvailabilityDelegate As HostViews.IServerFunctions.UpdateUserAvailabilityCallBack Implements HostViews.IServerFunctions.UpdateUserAvailabilityDelegate
    Public Property UpdateUserPositionDelegate As HostViews.IServerFunctions.UpdateUserPositionCallBack Implements HostViews.IServerFunctions.UpdateUserPositionDelegate
End Class

''' <summary>
''' The host's main window, as 001's ExtensionClientFunctions calls it late-bound.
''' </summary>
Public Class MainWindow
    Inherits Windows.Forms.Form
    ''' <summary>
    ''' Counts StartSync calls; a test expects exactly one after a single RefreshAndSynchronize.
    ''' </summary>
    Public Syncs As Integer

    ''' <summary>
    ''' Kept Public, parameterless and under this name, since a late-bound call finds the member by
    ''' name at run time.
    ''' </summary>
    Public Sub StartSync()
        Syncs += 1
    End Sub
End Class

''' <summary>
''' The host's client functions as a calling program hands them in: each call goes to 001's
''' ExtensionClientFunctions.
''' </summary>
Public Class HostClientFunctions
    Implements HostViews.IClientFunctions

    ''' <summary>
    ''' Returns ExtensionClientFunctions' result unchanged, as Object.
    ''' </summary>
    Public Function ShowDialog(form As Object) As Object Implements HostViews.IClientFunctions.ShowDialog
        Return ExtensionClientFunctions.ShowDialog(form)
    End Function

    Public Sub ShowForm(form As Object) Implements HostViews.IClientFunctions.ShowForm
        ExtensionClientFunctions.ShowForm(form)
    End Sub

    Public Sub RefreshAndSynchronize() Implements HostViews.IClientFunctions.RefreshAndSynchronize
        ExtensionClientFunctions.RefreshAndSynchronize()
    End Sub
End Class
