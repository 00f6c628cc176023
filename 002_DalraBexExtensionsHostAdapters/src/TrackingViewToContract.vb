' Presents an add-in's ITrackingContract to the host as an ITrackingView, forwarding all members
' to the one wrapped contract. Captions pass through unchanged. The context menu button, number
' generator and function objects are adapted between contract and view form by their host
' adapters, and the selected order IDs travel through the pipeline's list adapters. Initialization
' differs from the billing and independent views by also passing a path argument.
Imports System.AddIn
Imports System.AddIn.Pipeline
Imports DalraBex.Extensions.HostViews
Imports DalraBex.Extensions.Contracts

<HostAdapter()>
Public Class TrackingViewToContract : Implements ITrackingView

    ''' <summary>
    ''' The handle takes a lifetime token on the contract. Keeping it in _handle holds that token
    ''' for as long as this view is reachable.
    ''' </summary>
    Public Sub New(contract As ITrackingContract)
        _contract = contract
        _handle = New ContractHandle(contract)
    End Sub

    Private _contract As ITrackingContract

    Private _handle As ContractHandle

#Region " Inheritance "

    Public ReadOnly Property ContextMenuButton As IContextMenuButton Implements ITrackingView.ContextMenuButton
        Get
            ' Nothing from the contract stays Nothing; only a button that is present is adapted
            ' into a host view.
            If Not _contract.ContextMenuButton Is Nothing Then
                Return ContextMenuButtonHostAdapter.ContractToViewAdapter(_contract.ContextMenuButton)
            End If
            Return Nothing
        End Get
    End Property

    Public Property NumberGenerator As INumberGenerator Implements ITrackingView.NumberGenerator
        Get
            If _contract.NumberGenerator IsNot Nothing Then
                Return NumberGeneratorHostAdapter.ContractToViewAdapter(_contract.NumberGenerator)
            End If
            Return Nothing
        End Get
        Set(value As INumberGenerator)
            ' The host's view is converted into a contract before being stored, so the add-in side
            ' only ever holds contract types.
            _contract.NumberGenerator = NumberGeneratorHostAdapter.ViewToContractAdapter(value)
        End Set
    End Property

    Public ReadOnly Property RibbonButtons As System.Collections.Generic.IList(Of IRibbonButton) Implements ITrackingView.RibbonButtons
        Get
            ' Conversion of the ribbon button list is delegated, with no null check in this
            ' getter.
            Return CollectionHostAdapterUtilities.RibbonButtonIListContractToIList(_contract.RibbonButtons)
        End Get
    End Property

    Public ReadOnly Property RibbonPageGroupCaption As String Implements ITrackingView.RibbonPageGroupCaption
        Get
            Return _contract.RibbonPageGroupCaption
        End Get
    End Property

    Public ReadOnly Property RibbonPageGroupDescription As String Implements ITrackingView.RibbonPageGroupDescription
        Get
            Return _contract.RibbonPageGroupDescription
        End Get
    End Property

#Region " Mandatory "

    ''' <summary>
    ''' Arguments are forwarded in the same order, with extensionPath between the ID and the
    ''' connection string. Swapping them would hand the add-in a path as its connection string.
    ''' </summary>
    Public Sub Initialize(extensionName As String, extensionID As System.Guid, extensionPath As String, connectionString As String) Implements ITrackingView.Initialize
        _contract.Initialize(extensionName, extensionID, extensionPath, connectionString)
    End Sub

    ''' <summary>
    ''' Makes the same call as the four-argument overload, with the web service address added as the
    ''' final argument.
    ''' </summary>
    Public Sub Initialize(extensionName As String, extensionID As System.Guid, extensionPath As String, connectionString As String, webServiceURL As String) Implements ITrackingView.Initialize
        _contract.Initialize(extensionName, extensionID, extensionPath, connectionString, webServiceURL)
    End Sub

    Public Property SelectedOrders As System.Collections.Generic.IList(Of System.Guid) Implements ITrackingView.SelectedOrders
        Get
            ' ToIList gives the host an IList(Of Guid) over the contract list. The setter builds a
            ' contract list with ToIListContract, so the add-in receives the order IDs in pipeline
            ' form.
            Return CollectionAdapters.ToIList(_contract.SelectedOrders)
        End Get
        Set(value As System.Collections.Generic.IList(Of System.Guid))
            _contract.SelectedOrders = CollectionAdapters.ToIListContract(value)
        End Set
    End Property

#End Region

    Public Property ClientFunctions As IClientFunctions Implements ITrackingView.ClientFunctions
        Get
            If _contract.ClientFunctions IsNot Nothing Then
                Return ClientFunctionsHostAdapter.ContractToViewAdapter(_contract.ClientFunctions)
            End If
            Return Nothing
        End Get
        Set(value As IClientFunctions)
            ' Client functions are converted to a contract by their host adapter before being
            ' stored, matching the other setters.
            _contract.ClientFunctions = ClientFunctionsHostAdapter.ViewToContractAdapter(value)
        End Set
    End Property

    Public Property ServerFunctions As IServerFunctions Implements ITrackingView.ServerFunctions
        Get
            If _contract.ServerFunctions IsNot Nothing Then
                ' When the stored contract is an in-domain ServerFunctionsViewToContract, the host
                ' gets back its own original object rather than a new wrapper.
                Return ServerFunctionsHostAdapter.ContractToViewAdapter(_contract.ServerFunctions)
            End If
            Return Nothing
        End Get
        Set(value As IServerFunctions)
            _contract.ServerFunctions = ServerFunctionsHostAdapter.ViewToContractAdapter(value)
        End Set
    End Property
#End Region

End Class
