' Presents an add-in's IBillingContract to the host as an IBillingView, so host code can read
' invoice and payment extension settings, pass selections and supply service objects without
' handling contract types. Every member forwards to the single wrapped contract. Strings and
' Booleans pass straight through. Nested contract objects are turned into host views by their host
' adapters on the way out, and host views are turned back into contracts on the way in. Lists go
' through the pipeline collection adapters, so neither side sees the other's list type.
Imports System.AddIn
Imports System.AddIn.Pipeline
Imports DalraBex.Extensions.HostViews
Imports DalraBex.Extensions.Contracts


<HostAdapter()>
Public Class BillingViewToContract : Implements IBillingView

    ''' <summary>
    ''' Stores the contract together with a ContractHandle over it. The handle acquires a lifetime
    ''' token on the contract, so the add-in side stays alive while this adapter holds the handle.
    ''' </summary>
    Public Sub New(contract As IBillingContract)
        _contract = contract
        _handle = New ContractHandle(contract)
    End Sub

    Private _contract As IBillingContract

    ''' <summary>
    ''' Held only so the lifetime token taken in the constructor is kept for as long as this view is
    ''' reachable.
    ''' </summary>
    Private _handle As ContractHandle

    Public ReadOnly Property InvoiceContextMenuButton As IContextMenuButton Implements IBillingView.InvoiceContextMenuButton
        Get
            ' A missing contract button is returned as Nothing rather than as an adapter around
            ' nothing, so host code can test the property directly.
            If Not _contract.InvoiceContextMenuButton Is Nothing Then
                Return ContextMenuButtonHostAdapter.ContractToViewAdapter(_contract.InvoiceContextMenuButton)
            End If
            Return Nothing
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

    Public ReadOnly Property InvoiceRibbonButtons As System.Collections.Generic.IList(Of IRibbonButton) Implements IBillingView.InvoiceRibbonButtons
        Get
            ' Turning the contract's ribbon button list into host views is left to
            ' CollectionHostAdapterUtilities; this getter adds no null check of its own.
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
            ' Getter and setter run opposite conversions: on the way out the contract generator
            ' becomes a host view, and on the way in the host's view becomes a contract, so the
            ' add-in only ever stores contract types.
            If _contract.NumberGenerator IsNot Nothing Then
                Return NumberGeneratorHostAdapter.ContractToViewAdapter(_contract.NumberGenerator)
            End If
            Return Nothing
        End Get
        Set(value As INumberGenerator)
            _contract.NumberGenerator = NumberGeneratorHostAdapter.ViewToContractAdapter(value)
        End Set
    End Property

    Public ReadOnly Property PaymentContextMenuButton As IContextMenuButton Implements IBillingView.PaymentContextMenuButton
        Get
            If Not _contract.PaymentContextMenuButton Is Nothing Then
                Return ContextMenuButtonHostAdapter.ContractToViewAdapter(_contract.PaymentContextMenuButton)
            End If
            Return Nothing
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

    Public ReadOnly Property PaymentRibbonButtons As System.Collections.Generic.IList(Of IRibbonButton) Implements IBillingView.PaymentRibbonButtons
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


#Region " Mandatory "

    ''' <summary>
    ''' Both Initialize overloads forward their arguments unchanged. Here the extension ID is a
    ''' String, while the independent and tracking views take a Guid.
    ''' </summary>
    Public Sub Initialize(extensionName As String, extensionID As String, connectionString As String) Implements IBillingView.Initialize
        _contract.Initialize(extensionName, extensionID, connectionString)
    End Sub

    ''' <summary>
    ''' Matches the three-argument call, with the web service address added as the last argument.
    ''' </summary>
    Public Sub Initialize(extensionName As String, extensionID As String, connectionString As String, webServiceURL As String) Implements IBillingView.Initialize
        _contract.Initialize(extensionName, extensionID, connectionString, webServiceURL)
    End Sub

    Public Property SelectedInvoices As System.Collections.Generic.IList(Of System.Guid) Implements IBillingView.SelectedInvoices
        Get
            ' CollectionAdapters.ToIList wraps the contract list as an IList(Of Guid) for the
            ' host. The setter does the reverse with ToIListContract, so the add-in receives a
            ' contract list of the selected invoice IDs.
            Return CollectionAdapters.ToIList(_contract.SelectedInvoices)
        End Get
        Set(value As System.Collections.Generic.IList(Of System.Guid))
            _contract.SelectedInvoices = CollectionAdapters.ToIListContract(value)
        End Set
    End Property

    ''' <summary>
    ''' Uses the same two conversions as SelectedInvoices, applied to the selected payment IDs.
    ''' </summary>
    Public Property SelectedPayments As System.Collections.Generic.IList(Of System.Guid) Implements IBillingView.SelectedPayments
        Get
            Return CollectionAdapters.ToIList(_contract.SelectedPayments)
        End Get
        Set(value As System.Collections.Generic.IList(Of System.Guid))
            _contract.SelectedPayments = CollectionAdapters.ToIListContract(value)
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Client functions follow the NumberGenerator pattern: wrap on read after a null check,
    ''' convert on write, each through its own host adapter.
    ''' </summary>
    Public Property ClientFunctions As IClientFunctions Implements IBillingView.ClientFunctions
        Get
            If _contract.ClientFunctions IsNot Nothing Then
                Return ClientFunctionsHostAdapter.ContractToViewAdapter(_contract.ClientFunctions)
            End If
            Return Nothing
        End Get
        Set(value As IClientFunctions)
            _contract.ClientFunctions = ClientFunctionsHostAdapter.ViewToContractAdapter(value)
        End Set
    End Property

    ''' <summary>
    ''' When the stored contract is an in-domain ServerFunctionsViewToContract,
    ''' ServerFunctionsHostAdapter returns the original host view. A host object that is set here
    ''' and then read back is therefore the same instance, not a new wrapper.
    ''' </summary>
    Public Property ServerFunctions As IServerFunctions Implements IBillingView.ServerFunctions
        Get
            If _contract.ServerFunctions IsNot Nothing Then
                Return ServerFunctionsHostAdapter.ContractToViewAdapter(_contract.ServerFunctions)
            End If
            Return Nothing
        End Get
        Set(value As IServerFunctions)
            _contract.ServerFunctions = ServerFunctionsHostAdapter.ViewToContractAdapter(value)
        End Set
    End Property

    ''' <summary>
    ''' Only forwards the flag; the add-in side decides its value.
    ''' </summary>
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

End Class
