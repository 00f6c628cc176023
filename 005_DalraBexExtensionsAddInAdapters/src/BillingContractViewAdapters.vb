' Exposes a BillingView object through IBillingContract so the host can drive a billing extension
' that lives in another application domain. Every contract member reads or writes the wrapped
' view. Strings and flags pass straight through, and list-valued members are converted with the
' collection adapters. Context menu buttons, the number generator, client functions and server
' functions go through their own adapter classes, and a Nothing on the view is returned to the
' host as Nothing. Either Initialize overload records the settings here, passes them to the view's
' InitializeInternal, and then calls the view's Initialize.
Imports System
Imports System.Drawing
Imports System.AddIn
Imports System.AddIn.Contract
Imports System.AddIn.Pipeline


Imports DalraBex.Extensions.SDK
Imports DalraBex.Extensions.Contracts

''' <summary>
''' Adapts from the contract used by the Host to allow us to execute the extension.
''' </summary>
''' <remarks>This class is instantiate within an application domain other than that 
''' of the Host.</remarks>
<AddInAdapter()> _
Public Class BillingViewToContract
    Inherits ContractBase
    Implements IBillingContract


    ''' <summary>
    ''' Both Initialize overloads record the connection string, extension name and ID. Only the
    ''' four-argument overload sets _webServiceURL below, so it stays Nothing after the
    ''' three-argument one.
    ''' </summary>
    Private _connectionString As String
    Private _converter As ImageConverter
    Private _extensionID As String
    Private _extensionName As String
    ''' <summary>
    ''' The wrapped view is set only in the constructor and is dereferenced by every property and by
    ''' both Initialize overloads.
    ''' </summary>
    Private _view As BillingView

    Private _webServiceURL As String

    Public ReadOnly Property InvoiceContextMenuButton As IContextMenuButtonContract Implements IBillingContract.InvoiceContextMenuButton
        Get
            ' A missing button is reported to the host as Nothing rather than being passed to the
            ' adapter.
            If _view.InvoiceContextMenuButton IsNot Nothing Then
                Return ContextMenuButtonExtensionAdapter.ViewToContractAdapter(_view.InvoiceContextMenuButton)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property InvoiceExportColumnName As String Implements IBillingContract.InvoiceExportColumnName
        Get
            Return _view.InvoiceExportColumnName
        End Get
    End Property

    Public ReadOnly Property InvoiceExtensionInitialized As Boolean Implements IBillingContract.InvoiceExtensionInitialized
        Get
            Return _view.InvoiceExtensionInitialized
        End Get
    End Property


    Public ReadOnly Property InvoiceRibbonButtons As IListContract(Of IRibbonButtonContract) Implements IBillingContract.InvoiceRibbonButtons
        Get
            ' The view's invoice button list is converted to a contract list on each read of this
            ' property.
            Return CollectionExtensionAdapterUtilities.RibbonButtonIListToIListContract(_view.InvoiceButtons)
        End Get
    End Property

    Public ReadOnly Property InvoiceRibbonPageGroupCaption As String Implements IBillingContract.InvoiceRibbonPageGroupCaption
        Get
            Return _view.InvoiceRibbonPageGroupCaption
        End Get
    End Property

    Public ReadOnly Property InvoiceRibbonPageGroupDescription As String Implements IBillingContract.InvoiceRibbonPageGroupDescription
        Get
            Return _view.InvoiceRibbonPageGroupDescription
        End Get
    End Property

    Public Property NumberGenerator As INumberGeneratorContract Implements IBillingContract.NumberGenerator
        Get
            ' Uses the same Nothing guard as the buttons. If the view's generator is itself a
            ' NumberGeneratorContractToView in this domain, NumberGeneratorExtensionAdapter
            ' returns the contract it wraps instead of building a second wrapper. A generator set
            ' by the host therefore comes back to it as the original contract object.
            If _view.NumberGenerator IsNot Nothing Then
                Return NumberGeneratorExtensionAdapter.ViewToContractAdapter(_view.NumberGenerator)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As INumberGeneratorContract)
            ' The host's contract is turned into a view before it is stored. A
            ' NumberGeneratorViewToContract from this domain is unwrapped to its source view, and
            ' anything else is wrapped in a new NumberGeneratorContractToView.
            _view.NumberGenerator = NumberGeneratorExtensionAdapter.ContractToViewAdapter(value)
        End Set
    End Property



    Public ReadOnly Property PaymentContextMenuButton As IContextMenuButtonContract Implements IBillingContract.PaymentContextMenuButton
        Get
            If _view.PaymentContextMenuButton IsNot Nothing Then
                Return ContextMenuButtonExtensionAdapter.ViewToContractAdapter(_view.PaymentContextMenuButton)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property PaymentExportColumnName As String Implements IBillingContract.PaymentExportColumnName
        Get
            Return _view.PaymentExportColumnName
        End Get
    End Property

    Public ReadOnly Property PaymentExtensionInitialized As Boolean Implements IBillingContract.PaymentExtensionInitialized
        Get
            Return _view.PaymentExtensionInitialized
        End Get
    End Property


    Public ReadOnly Property PaymentRibbonButtons As IListContract(Of IRibbonButtonContract) Implements IBillingContract.PaymentRibbonButtons
        Get
            Return CollectionExtensionAdapterUtilities.RibbonButtonIListToIListContract(_view.PaymentButtons)
        End Get
    End Property

    Public ReadOnly Property PaymentRibbonPageGroupCaption As String Implements IBillingContract.PaymentRibbonPageGroupCaption
        Get
            Return _view.PaymentRibbonPageGroupCaption
        End Get
    End Property

    Public ReadOnly Property PaymentRibbonPageGroupDescription As String Implements IBillingContract.PaymentRibbonPageGroupDescription
        Get
            Return _view.PaymentRibbonPageGroupDescription
        End Get
    End Property

    Public Property SelectedInvoices As IListContract(Of Guid) Implements IBillingContract.SelectedInvoices
        Get
            ' CollectionAdapters.ToIListContract wraps the view's Guid list as an IListContract
            ' that can cross the application domain boundary. The setter below applies ToIList to
            ' convert in the other direction.
            Return CollectionAdapters.ToIListContract(_view.SelectedInvoiceGuids)
        End Get
        Set(value As IListContract(Of Guid))
            _view.SelectedInvoiceGuids = CollectionAdapters.ToIList(value)
        End Set
    End Property


    Public Property SelectedPayments As IListContract(Of Guid) Implements IBillingContract.SelectedPayments
        Get
            Return CollectionAdapters.ToIListContract(_view.SelectedPaymentGuids)
        End Get
        Set(value As IListContract(Of Guid))
            _view.SelectedPaymentGuids = CollectionAdapters.ToIList(value)
        End Set
    End Property

    Public Property ClientFunctions As IClientFunctionsContract Implements IBillingContract.ClientFunctions
        Get
            If _view.ClientFunctions IsNot Nothing Then
                ' Converted through ClientFunctionsExtensionAdapter, with Nothing on the view
                ' reported as Nothing. The setter converts the host's contract back into a view.
                Return ClientFunctionsExtensionAdapter.ViewToContractAdapter(_view.ClientFunctions)
            Else
                Return Nothing
            End If
        End Get
        Set(value As IClientFunctionsContract)
            _view.ClientFunctions = ClientFunctionsExtensionAdapter.ContractToViewAdapter(value)
        End Set
    End Property

    Public Property ServerFunctions As IServerFunctionsContract Implements IBillingContract.ServerFunctions
        Get
            If _view.ServerFunctions IsNot Nothing Then
                ' Server functions follow the same pattern, and ServerFunctionsExtensionAdapter
                ' unwraps an existing wrapper instead of wrapping it again.
                Return ServerFunctionsExtensionAdapter.ViewToContractAdapter(_view.ServerFunctions)
            Else
                Return Nothing
            End If
        End Get
        Set(value As IServerFunctionsContract)
            _view.ServerFunctions = ServerFunctionsExtensionAdapter.ContractToViewAdapter(value)
        End Set
    End Property

    Public ReadOnly Property ShowInvoiceExportColumn As Boolean Implements IBillingContract.ShowInvoiceExportColumn
        Get
            Return _view.ShowInvoiceExportColumn
        End Get
    End Property

    Public ReadOnly Property ShowPaymentExportColumn As Boolean Implements IBillingContract.ShowPaymentExportColumn
        Get
            Return _view.ShowPaymentExportColumn
        End Get
    End Property

    ''' <summary>
    ''' The view must not be Nothing, because no member checks _view before using it.
    ''' </summary>
    Public Sub New(ByVal view As BillingView)
        _view = view
        _converter = New ImageConverter
    End Sub

    Public Sub Initialize(ByVal extensionName As String, ByVal extensionID As String, ByVal connectionString As String) Implements IBillingContract.Initialize
        _connectionString = connectionString
        _extensionName = extensionName
        _extensionID = extensionID
        ' The view receives the settings through InitializeInternal before its own Initialize
        ' runs, so code in Initialize can already see them.
        _view.InitializeInternal(extensionName, extensionID, connectionString)
        _view.Initialize()
    End Sub

    ''' <summary>
    ''' Runs the same sequence as the three-argument overload, but also stores and forwards the web
    ''' service URL.
    ''' </summary>
    Public Sub Initialize(extensionName As String, extensionID As String, connectionString As String, webServiceURL As String) Implements IBillingContract.Initialize
        _connectionString = connectionString
        _extensionName = extensionName
        _extensionID = extensionID
        _webServiceURL = webServiceURL

        _view.InitializeInternal(extensionName, extensionID, connectionString, webServiceURL)
        _view.Initialize()
    End Sub
End Class
