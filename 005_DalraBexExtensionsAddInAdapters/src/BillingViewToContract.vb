' Exposes an add-in's BillingView to the host through IBillingContract, so the host can drive the
' add-in across the System.AddIn isolation boundary. Each member reads from or writes to the
' wrapped view. View-side types are converted into contract types on the way out, and contract
' types into view types on the way in, with the shared adapter classes doing the per-type
' conversion. Initialize hands the view its name, ID and connection string and then runs the
' view's own Initialize. Optional view members that are Nothing come back to the host as Nothing
' rather than as a wrapper.
Imports System.AddIn.Pipeline
Imports System.Drawing
Imports DalraBex.Extensions.Contracts

''' <summary>
''' AddInAdapter marks this class for the pipeline as the add-in-side adapter. Inheriting
''' ContractBase gives each instance the lifetime-token handling that a contract crossing the
''' boundary needs.
''' </summary>
<System.AddIn.Pipeline.AddInAdapter()> _
Public Class BillingViewToContract
    Inherits System.AddIn.Pipeline.ContractBase
    Implements DalraBex.Extensions.Contracts.IBillingContract

    ''' <summary>
    ''' The add-in view that every member delegates to; it is set once in the constructor.
    ''' </summary>
    Private _view As DalraBex.Extensions.SDK.BillingView

    ''' <summary>
    ''' Here the extension ID is a String, while the independent and tracking adapters take a Guid.
    ''' </summary>
    Private _extensionID As String
    Private _extensionName, _webServiceURL, _connectionString As String
    Private _converter As System.Drawing.ImageConverter

    Public Sub New(ByVal view As DalraBex.Extensions.SDK.BillingView)
        _view = view
        _converter = New System.Drawing.ImageConverter
    End Sub

    ''' <summary>
    ''' Copies the values into fields, then gives them to the view through InitializeInternal before
    ''' calling the view's own Initialize. The add-in's setup code therefore runs with its name, ID
    ''' and connection string already set.
    ''' </summary>
    Public Sub Initialize(ByVal extensionName As String, ByVal extensionID As String, ByVal connectionString As String) Implements Contracts.IBillingContract.Initialize
        _connectionString = connectionString
        _extensionName = extensionName
        _extensionID = extensionID

        _view.InitializeInternal(extensionName, extensionID, connectionString)
        _view.Initialize()
    End Sub

    ''' <summary>
    ''' Follows the same sequence as the three-argument overload, and forwards webServiceURL only to
    ''' the view.
    ''' </summary>
    Public Sub Initialize(ByVal extensionName As String, ByVal extensionID As String, ByVal connectionString As String, ByVal webServiceURL As String) Implements Contracts.IBillingContract.Initialize
        _connectionString = connectionString
        _extensionName = extensionName
        _extensionID = extensionID

        _view.InitializeInternal(extensionName, extensionID, connectionString, webServiceURL)
        _view.Initialize()
    End Sub

    Public Property NumberGenerator() As Contracts.INumberGeneratorContract Implements Contracts.IBillingContract.NumberGenerator
        Get
            ' A view without a number generator yields Nothing for the host; otherwise the shared
            ' adapter converts the view object into its contract.
            If _view.NumberGenerator IsNot Nothing Then
                Return Extensions.AddInAdapters.NumberGeneratorExtensionAdapter.ViewToContractAdapter(_view.NumberGenerator)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As Contracts.INumberGeneratorContract)
            ' The incoming contract is turned back into a view object by the shared adapter before
            ' it is stored on the view.
            _view.NumberGenerator = Extensions.AddInAdapters.NumberGeneratorExtensionAdapter.ContractToViewAdapter(value)
        End Set
    End Property

    ''' <summary>
    ''' These flags and names are pass-throughs read from the view on every access, so the host sees
    ''' the view's current values and not a copy taken at Initialize.
    ''' </summary>
    Public ReadOnly Property InvoiceExtensionInitialized() As Boolean Implements Contracts.IBillingContract.InvoiceExtensionInitialized
        Get
            Return _view.InvoiceExtensionInitialized
        End Get
    End Property

    Public ReadOnly Property PaymentExtensionInitialized() As Boolean Implements Contracts.IBillingContract.PaymentExtensionInitialized
        Get
            Return _view.PaymentExtensionInitialized
        End Get
    End Property

    Public ReadOnly Property ShowInvoiceExportColumn() As Boolean Implements Contracts.IBillingContract.ShowInvoiceExportColumn
        Get
            Return _view.ShowInvoiceExportColumn
        End Get
    End Property

    Public ReadOnly Property ShowPaymentExportColumn() As Boolean Implements Contracts.IBillingContract.ShowPaymentExportColumn
        Get
            Return _view.ShowPaymentExportColumn
        End Get
    End Property

    Public ReadOnly Property InvoiceExportColumnName() As String Implements Contracts.IBillingContract.InvoiceExportColumnName
        Get
            Return _view.InvoiceExportColumnName
        End Get
    End Property

    Public ReadOnly Property PaymentExportColumnName() As String Implements Contracts.IBillingContract.PaymentExportColumnName
        Get
            Return _view.PaymentExportColumnName
        End Get
    End Property

    ''' <summary>
    ''' The view's InvoiceButtons list is converted into an IListContract each time the property is
    ''' read, so the host can enumerate the buttons across the boundary.
    ''' </summary>
    Public ReadOnly Property InvoiceRibbonButtons() As System.AddIn.Contract.IListContract(Of DalraBex.Extensions.Contracts.IRibbonButtonContract) Implements DalraBex.Extensions.Contracts.IBillingContract.InvoiceRibbonButtons
        Get
            Return DalraBex.Extensions.AddInAdapters.CollectionExtensionAdapterUtilities.RibbonButtonIListToIListContract(_view.InvoiceButtons)
        End Get
    End Property

    Public ReadOnly Property PaymentRibbonButtons() As System.AddIn.Contract.IListContract(Of DalraBex.Extensions.Contracts.IRibbonButtonContract) Implements DalraBex.Extensions.Contracts.IBillingContract.PaymentRibbonButtons
        Get
            Return DalraBex.Extensions.AddInAdapters.CollectionExtensionAdapterUtilities.RibbonButtonIListToIListContract(_view.PaymentButtons)
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when the add-in defines no invoice context-menu button, so the host can test
    ''' for its absence; otherwise the button is adapted to its contract.
    ''' </summary>
    Public ReadOnly Property InvoiceContextMenuButton() As Contracts.IContextMenuButtonContract Implements Contracts.IBillingContract.InvoiceContextMenuButton
        Get
            If _view.InvoiceContextMenuButton IsNot Nothing Then
                Return Extensions.AddInAdapters.ContextMenuButtonExtensionAdapter.ViewToContractAdapter(_view.InvoiceContextMenuButton)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Uses the same Nothing-or-adapt pattern for the payment-side button.
    ''' </summary>
    Public ReadOnly Property PaymentContextMenuButton() As Contracts.IContextMenuButtonContract Implements Contracts.IBillingContract.PaymentContextMenuButton
        Get
            If _view.PaymentContextMenuButton IsNot Nothing Then
                Return Extensions.AddInAdapters.ContextMenuButtonExtensionAdapter.ViewToContractAdapter(_view.PaymentContextMenuButton)
            Else
                Return Nothing
            End If
        End Get
    End Property


    Public ReadOnly Property InvoiceRibbonPageGroupDescription() As String Implements Contracts.IBillingContract.InvoiceRibbonPageGroupDescription
        Get
            Return _view.InvoiceRibbonPageGroupDescription
        End Get
    End Property

    Public ReadOnly Property InvoiceRibbonPageGroupCaption() As String Implements Contracts.IBillingContract.InvoiceRibbonPageGroupCaption
        Get
            Return _view.InvoiceRibbonPageGroupCaption
        End Get
    End Property

    Public ReadOnly Property PaymentRibbonPageGroupDescription() As String Implements Contracts.IBillingContract.PaymentRibbonPageGroupDescription
        Get
            Return _view.PaymentRibbonPageGroupDescription
        End Get
    End Property

    Public ReadOnly Property PaymentRibbonPageGroupCaption() As String Implements Contracts.IBillingContract.PaymentRibbonPageGroupCaption
        Get
            Return _view.PaymentRibbonPageGroupCaption
        End Get
    End Property

    ''' <summary>
    ''' CollectionAdapters.ToIListContract wraps the view's Guid list so the host can read it
    ''' through the boundary. The setter uses ToIList to turn the host's contract list back into an
    ''' IList that the view can hold.
    ''' </summary>
    Public Property SelectedInvoices() As System.AddIn.Contract.IListContract(Of System.Guid) Implements Contracts.IBillingContract.SelectedInvoices
        Get
            Return CollectionAdapters.ToIListContract(Me._view.SelectedInvoiceGuids)
        End Get
        Set(ByVal value As System.AddIn.Contract.IListContract(Of System.Guid))
            Me._view.SelectedInvoiceGuids = CollectionAdapters.ToIList(value)
        End Set
    End Property

    ''' <summary>
    ''' Payment selection works the same way as invoice selection, backed by the view's
    ''' SelectedPaymentGuids.
    ''' </summary>
    Public Property SelectedPayments() As System.AddIn.Contract.IListContract(Of System.Guid) Implements Contracts.IBillingContract.SelectedPayments
        Get
            Return CollectionAdapters.ToIListContract(Me._view.SelectedPaymentGuids)
        End Get
        Set(ByVal value As System.AddIn.Contract.IListContract(Of System.Guid))
            Me._view.SelectedPaymentGuids = CollectionAdapters.ToIList(value)
        End Set
    End Property

    ''' <summary>
    ''' Server functions follow the same Nothing-or-adapt rule as NumberGenerator.
    ''' ServerFunctionsExtensionAdapter returns the original contract instead of a new wrapper when
    ''' the view object is one of its own local adapters.
    ''' </summary>
    Public Property ServerFunctions() As Contracts.IServerFunctionsContract Implements Contracts.IBillingContract.ServerFunctions
        Get
            If _view.ServerFunctions IsNot Nothing Then
                Return Extensions.AddInAdapters.ServerFunctionsExtensionAdapter.ViewToContractAdapter(_view.ServerFunctions)
            Else
                Return Nothing
            End If
        End Get
        Set(value As Contracts.IServerFunctionsContract)
            ' The setter hands the host's contract to ContractToViewAdapter. When the contract is
            ' a local ServerFunctionsViewToContract, that call returns the original view.
            _view.ServerFunctions = Extensions.AddInAdapters.ServerFunctionsExtensionAdapter.ContractToViewAdapter(value)
        End Set
    End Property
End Class
