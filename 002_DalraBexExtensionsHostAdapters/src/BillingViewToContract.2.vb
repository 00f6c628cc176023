' Presents an add-in's IBillingContract to the host as an IBillingView by forwarding every member
' to the contract set in the constructor. Strings and booleans pass straight through.
' Contract-typed members are converted on each access: single objects go through the
' NumberGenerator, ServerFunctions and ContextMenuButton host adapters, ribbon button lists go
' through CollectionHostAdapterUtilities, and Guid selection lists go through CollectionAdapters.
' Invoice and payment members form two parallel sets, each read from its matching contract member.
' A ContractHandle taken alongside the contract holds the contract's lifetime for as long as this
' adapter exists.
Imports System.AddIn.Pipeline
Imports DalraBex.Extensions.Contracts
Imports DalraBex.Extensions.HostViews

''' <summary>
''' The HostAdapter attribute lets add-in pipeline discovery find this class as a host-side adapter.
''' </summary>
<HostAdapter()> _
Public Class BillingViewToContract
    Implements IBillingView
    ReadOnly _contract As IBillingContract
    ''' <summary>
    ''' Never read after construction. The ContractHandle acquires a lifetime token on the contract,
    ''' so keeping it in a field keeps the add-in side alive while this adapter is referenced.
    ''' </summary>
    ReadOnly _handle As ContractHandle

    Public ReadOnly Property InvoiceContextMenuButton As IContextMenuButton Implements IBillingView.InvoiceContextMenuButton
        Get
            ' Nothing on the contract side is returned as Nothing without calling the adapter.
            ' Otherwise the adapter is called again on every read rather than caching a result.
            Return If(_contract.InvoiceContextMenuButton Is Nothing, Nothing, ContextMenuButtonHostAdapter.ContractToViewAdapter(_contract.InvoiceContextMenuButton))
        End Get
    End Property

    Public ReadOnly Property InvoiceExportColumnName As String Implements IBillingView.InvoiceExportColumnName
        Get
            Return _contract.InvoiceExportColumnName
        End Get
    End Property

    Public ReadOnly Property InvoiceExtensionInitialized As Boolean Implements IBillingView.InvoiceExtensionInitialized
        Get
            Return _contract.InvoiceExtensionInitialized
        End Get
    End Property

    Public ReadOnly Property InvoiceRibbonButtons As IList(Of IRibbonButton) Implements IBillingView.InvoiceRibbonButtons
        Get
            ' The list is converted on every read, with each element passed through the ribbon
            ' button host adapter.
            Return CollectionHostAdapterUtilities.RibbonButtonIListContractToIList(_contract.InvoiceRibbonButtons)
        End Get
    End Property

    Public ReadOnly Property InvoiceRibbonPageGroupCaption As String Implements IBillingView.InvoiceRibbonPageGroupCaption
        Get
            Return _contract.InvoiceRibbonPageGroupCaption
        End Get
    End Property

    Public ReadOnly Property InvoiceRibbonPageGroupDescription As String Implements IBillingView.InvoiceRibbonPageGroupDescription
        Get
            Return _contract.InvoiceRibbonPageGroupDescription
        End Get
    End Property

    Public Property NumberGenerator As INumberGenerator Implements IBillingView.NumberGenerator
        Get
            Return If(_contract.NumberGenerator Is Nothing, Nothing, NumberGeneratorHostAdapter.ContractToViewAdapter(_contract.NumberGenerator))
        End Get
        Set
            ' The host view is converted to a contract before it is stored, so the add-in side
            ' receives a contract type rather than the host view itself.
            _contract.NumberGenerator = NumberGeneratorHostAdapter.ViewToContractAdapter(Value)
        End Set
    End Property

    Public ReadOnly Property PaymentContextMenuButton As IContextMenuButton Implements IBillingView.PaymentContextMenuButton
        Get
            Return If(_contract.PaymentContextMenuButton Is Nothing, Nothing, ContextMenuButtonHostAdapter.ContractToViewAdapter(_contract.PaymentContextMenuButton))
        End Get
    End Property

    Public ReadOnly Property PaymentExportColumnName As String Implements IBillingView.PaymentExportColumnName
        Get
            Return _contract.PaymentExportColumnName
        End Get
    End Property

    Public ReadOnly Property PaymentExtensionInitialized As Boolean Implements IBillingView.PaymentExtensionInitialized
        Get
            Return _contract.PaymentExtensionInitialized
        End Get
    End Property

    Public ReadOnly Property PaymentRibbonButtons As IList(Of IRibbonButton) Implements IBillingView.PaymentRibbonButtons
        Get
            Return CollectionHostAdapterUtilities.RibbonButtonIListContractToIList(_contract.PaymentRibbonButtons)
        End Get
    End Property

    Public ReadOnly Property PaymentRibbonPageGroupCaption As String Implements IBillingView.PaymentRibbonPageGroupCaption
        Get
            Return _contract.PaymentRibbonPageGroupCaption
        End Get
    End Property

    Public ReadOnly Property PaymentRibbonPageGroupDescription As String Implements IBillingView.PaymentRibbonPageGroupDescription
        Get
            Return _contract.PaymentRibbonPageGroupDescription
        End Get
    End Property

    Public Property SelectedInvoices As IList(Of Guid) Implements IBillingView.SelectedInvoices
        Get
            ' Guid needs no element converter, so only the list itself is adapted in each
            ' direction.
            Return CollectionAdapters.ToIList(Of Guid)(_contract.SelectedInvoices)
        End Get
        Set
            _contract.SelectedInvoices = CollectionAdapters.ToIListContract(Of Guid)(Value)
        End Set
    End Property

    Public Property SelectedPayments As IList(Of Guid) Implements IBillingView.SelectedPayments
        Get
            Return CollectionAdapters.ToIList(Of Guid)(_contract.SelectedPayments)
        End Get
        Set
            _contract.SelectedPayments = CollectionAdapters.ToIListContract(Of Guid)(Value)
        End Set
    End Property

    Public Property ServerFunctions As IServerFunctions Implements IBillingView.ServerFunctions
        Get
            ' When the stored contract is an in-domain ServerFunctionsViewToContract, the adapter
            ' hands back the original host view instead of building a new wrapper.
            Return If(_contract.ServerFunctions Is Nothing, Nothing, ServerFunctionsHostAdapter.ContractToViewAdapter(_contract.ServerFunctions))
        End Get
        Set
            _contract.ServerFunctions = ServerFunctionsHostAdapter.ViewToContractAdapter(Value)
        End Set
    End Property

    Public ReadOnly Property ShowInvoiceExportColumn As Boolean Implements IBillingView.ShowInvoiceExportColumn
        Get
            Return _contract.ShowInvoiceExportColumn
        End Get
    End Property

    Public ReadOnly Property ShowPaymentExportColumn As Boolean Implements IBillingView.ShowPaymentExportColumn
        Get
            Return _contract.ShowPaymentExportColumn
        End Get
    End Property

    Public Sub New(contract As IBillingContract)
        _contract = contract
        ' The handle is created in the constructor, so the lifetime token is held before any
        ' member can call across the boundary.
        _handle = New ContractHandle(contract)
    End Sub

    Public Sub Initialize(extensionName As String, extensionID As String, connectionString As String) Implements IBillingView.Initialize
        _contract.Initialize(extensionName, extensionID, connectionString)
    End Sub

    Public Sub Initialize(extensionName As String, extensionID As String, connectionString As String, webServiceURL As String) Implements IBillingView.Initialize
        _contract.Initialize(extensionName, extensionID, connectionString)
    End Sub
End Class
