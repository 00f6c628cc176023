' Presents an add-in's ITrackingContract to the host as an ITrackingView by forwarding every
' member to the contract given to the constructor. Strings pass through unchanged. The context
' menu button, number generator and server functions go through their host adapters on each
' access, ribbon buttons go through CollectionHostAdapterUtilities, and the selected order Guids
' go through CollectionAdapters. A ContractHandle taken in the constructor holds the contract's
' lifetime for as long as this adapter exists.
Imports System.AddIn.Pipeline
Imports DalraBex.Extensions.Contracts
Imports DalraBex.Extensions.HostViews

<HostAdapter()> _
Public Class TrackingViewToContract
    Implements ITrackingView
    ReadOnly _contract As ITrackingContract
    ''' <summary>
    ''' Not read anywhere. It is kept in a field so the lifetime token it acquires on the contract
    ''' is not released while this adapter is alive.
    ''' </summary>
    ReadOnly _handle As ContractHandle

    Public ReadOnly Property ContextMenuButton As IContextMenuButton Implements ITrackingView.ContextMenuButton
        Get
            Return If(_contract.ContextMenuButton Is Nothing, Nothing, ContextMenuButtonHostAdapter.ContractToViewAdapter(_contract.ContextMenuButton))
        End Get
    End Property

    Public Property NumberGenerator As INumberGenerator Implements ITrackingView.NumberGenerator
        Get
            Return If(_contract.NumberGenerator Is Nothing, Nothing, NumberGeneratorHostAdapter.ContractToViewAdapter(_contract.NumberGenerator))
        End Get
        Set
            _contract.NumberGenerator = NumberGeneratorHostAdapter.ViewToContractAdapter(Value)
        End Set
    End Property

    Public ReadOnly Property RibbonButtons As IList(Of IRibbonButton) Implements ITrackingView.RibbonButtons
        Get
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

    Public Property SelectedOrders As IList(Of Guid) Implements ITrackingView.SelectedOrders
        Get
            ' Guid needs no element converter, so only the list is adapted. The getter and the
            ' setter each build a fresh adapter around the list they are given.
            Return CollectionAdapters.ToIList(Of Guid)(_contract.SelectedOrders)
        End Get
        Set
            _contract.SelectedOrders = CollectionAdapters.ToIListContract(Of Guid)(Value)
        End Set
    End Property

    Public Property ServerFunctions As IServerFunctions Implements ITrackingView.ServerFunctions
        Get
            Return If(_contract.ServerFunctions Is Nothing, Nothing, ServerFunctionsHostAdapter.ContractToViewAdapter(_contract.ServerFunctions))
        End Get
        Set
            ' The host view is converted before it is stored. A wrapper that came from an add-in
            ' contract in this domain is unwrapped to that original contract rather than wrapped
            ' again.
            _contract.ServerFunctions = ServerFunctionsHostAdapter.ViewToContractAdapter(Value)
        End Set
    End Property

    Public Sub New(contract As ITrackingContract)
        _contract = contract
        _handle = New ContractHandle(contract)
    End Sub

    Public Sub Initialize(extensionName As String, ByVal extensionID As Guid, extensionPath As String, connectionString As String) Implements ITrackingView.Initialize
        _contract.Initialize(extensionName, extensionID, extensionPath, connectionString)
    End Sub

    Public Sub Initialize(extensionName As String, extensionID As Guid, extensionPath As String, connectionString As String, webServiceURL As String) Implements ITrackingView.Initialize
        _contract.Initialize(extensionName, extensionID, extensionPath, connectionString, webServiceURL)
    End Sub
End Class
