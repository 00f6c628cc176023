' Bridges the server-functions interface in both directions. ServerFunctionsContractToView
' presents a contract as the SDK IServerFunctions view, and ServerFunctionsViewToContract presents
' a view as the contract. ServerFunctionsExtensionAdapter chooses between them: it wraps objects
' that come from another AppDomain, and it unwraps its own adapters when an object wrapped once is
' passed back within the same AppDomain. Each query and update method on both adapters forwards
' its arguments unchanged and returns the wrapped object's result. The callback properties on both
' adapters only store what is assigned to them.
Imports System.AddIn.Pipeline

''' <summary>
''' Marked as an add-in-side adapter; it does not inherit ContractBase because it acts as a view,
''' not as a contract.
''' </summary>
<AddInAdapter()> _
Public Class ServerFunctionsContractToView
    Implements DalraBex.Extensions.SDK.IServerFunctions

    Private _contract As DalraBex.Extensions.Contracts.IServerFunctionsContract
    ''' <summary>
    ''' ContractHandle takes a lifetime token on the contract, which keeps the remote object alive
    ''' for as long as this view holds the handle.
    ''' </summary>
    Private _handle As ContractHandle

    ''' <summary>
    ''' Backing field for GetCurrentUserPositionDelegate; the other callback properties use
    ''' auto-implemented backing fields.
    ''' </summary>
    Private _GetCurrentPositionDelegate As SDK.IServerFunctions.GetCurrentUserPositionCallBack

    Public Property GetCurrentUserPositionDelegate As SDK.IServerFunctions.GetCurrentUserPositionCallBack Implements SDK.IServerFunctions.GetCurrentUserPositionDelegate
        Get
            Return _GetCurrentPositionDelegate
        End Get
        Set(value As SDK.IServerFunctions.GetCurrentUserPositionCallBack)
            _GetCurrentPositionDelegate = value
        End Set
    End Property

    Public Property GetUserAvailabilityDelegate As SDK.IServerFunctions.GetUserAvailabilityCallBack Implements SDK.IServerFunctions.GetUserAvailabilityDelegate

    Public Property GetUserPositionsDelegate As SDK.IServerFunctions.GetUserPositionsCallBack Implements SDK.IServerFunctions.GetUserPositionsDelegate

    Public Property GetOrderSignaturesDelegate As SDK.IServerFunctions.GetOrderSignaturesCallBack Implements SDK.IServerFunctions.GetOrderSignaturesDelegate

    Public Property UpdateUserAvailabilityDelegate As SDK.IServerFunctions.UpdateUserAvailabilityCallBack Implements SDK.IServerFunctions.UpdateUserAvailabilityDelegate

    Public Property UpdateUserPositionDelegate As SDK.IServerFunctions.UpdateUserPositionCallBack Implements SDK.IServerFunctions.UpdateUserPositionDelegate

    ''' <summary>
    ''' Keeps the contract for forwarding and wraps it in a ContractHandle, so the lifetime token is
    ''' taken as soon as the view exists.
    ''' </summary>
    Public Sub New(ByVal contract As Contracts.IServerFunctionsContract)
        _contract = contract
        _handle = New System.AddIn.Pipeline.ContractHandle(contract)
    End Sub

    Public Function GetCurrentUserPosition(userID As Guid) As Object Implements SDK.IServerFunctions.GetCurrentUserPosition
        Return _contract.GetCurrentUserPosition(userID)
    End Function

    ''' <summary>
    ''' Lets ServerFunctionsExtensionAdapter recover the original contract when this view is
    ''' converted back, instead of wrapping it a second time.
    ''' </summary>
    Public Function GetSourceContract() As Contracts.IServerFunctionsContract
        Return _contract
    End Function

    Public Function GetUserAvailability(userID As Guid) As Object Implements SDK.IServerFunctions.GetUserAvailability
        Return _contract.GetUserAvailability(userID)
    End Function

    ''' <summary>
    ''' The dates and the Object array pass through untouched; no range check on startDate and
    ''' endDate happens here.
    ''' </summary>
    Public Function GetUserPositions(userID As Guid, startDate As Date, endDate As Date) As Object() Implements SDK.IServerFunctions.GetUserPositions
        Return _contract.GetUserPositions(userID, startDate, endDate)
    End Function

    Public Function GetOrderSignatures(orderID As Guid) As System.Byte()() Implements SDK.IServerFunctions.GetOrderSignatures
        Return Me._contract.GetOrderSignatures(orderID)
    End Function

    Public Function UpdateUserAvailability(availability As Object) As Boolean Implements SDK.IServerFunctions.UpdateUserAvailability
        Return Me._contract.UpdateUserAvailability(availability)
    End Function

    ''' <summary>
    ''' Decimal coordinates reach the contract without rounding or validation.
    ''' </summary>
    Public Function UpdateUserPosition(userID As Guid, latitude As Decimal, longitude As Decimal, timestamp As Date) As Boolean Implements SDK.IServerFunctions.UpdateUserPosition
        Return Me._contract.UpdateUserPosition(userID, latitude, longitude, timestamp)
    End Function
End Class

<AddInAdapter()> _
Public Class ServerFunctionsExtensionAdapter
    ''' <summary>
    ''' An object from another AppDomain is always wrapped. A local ServerFunctionsViewToContract
    ''' built around view V returns V itself, so a view sent out and handed back arrives as the same
    ''' object. Any other local contract is wrapped.
    ''' </summary>
    Friend Shared Function ContractToViewAdapter(ByVal contract As DalraBex.Extensions.Contracts.IServerFunctionsContract) As SDK.IServerFunctions
        If System.Runtime.Remoting.RemotingServices.IsObjectOutOfAppDomain(contract) Then
            Return New ServerFunctionsContractToView(contract)
        Else
            ' GetType().Equals matches the exact type only, so a subclass of
            ' ServerFunctionsViewToContract would be wrapped rather than unwrapped.
            If contract.GetType().Equals(GetType(ServerFunctionsViewToContract)) Then
                Return CType(contract, ServerFunctionsViewToContract).GetSourceView
            Else
                Return New ServerFunctionsContractToView(contract)
            End If
        End If
    End Function

    ''' <summary>
    ''' Mirrors ContractToViewAdapter: a ServerFunctionsContractToView in this AppDomain yields its
    ''' source contract, and anything else gets a new ServerFunctionsViewToContract.
    ''' </summary>
    Friend Shared Function ViewToContractAdapter(ByVal view As SDK.IServerFunctions) As Contracts.IServerFunctionsContract
        If System.Runtime.Remoting.RemotingServices.IsObjectOutOfAppDomain(view) Then
            Return New ServerFunctionsViewToContract(view)
        Else
            If view.GetType().Equals(GetType(ServerFunctionsContractToView)) Then
                Return CType(view, ServerFunctionsContractToView).GetSourceContract
            Else
                Return New ServerFunctionsViewToContract(view)
            End If
        End If

    End Function
End Class

''' <summary>
''' Marked as a host-side adapter. ContractBase supplies the lifetime management that a contract
''' object needs when it is handed across the boundary.
''' </summary>
<HostAdapter()> _
Public Class ServerFunctionsViewToContract
    Inherits System.AddIn.Pipeline.ContractBase
    Implements DalraBex.Extensions.Contracts.IServerFunctionsContract


    ''' <summary>
    ''' The view that every contract member forwards to.
    ''' </summary>
    Private _view As DalraBex.Extensions.SDK.IServerFunctions

    Private _GetCurrentPositionDelegate As Contracts.IServerFunctionsContract.GetCurrentUserPositionCallBack

    Public Sub New(ByVal view As SDK.IServerFunctions)
        _view = view
    End Sub

    Public Property GetCurrentUserPositionDelegate As Contracts.IServerFunctionsContract.GetCurrentUserPositionCallBack Implements Contracts.IServerFunctionsContract.GetCurrentUserPositionDelegate
        Get
            Return _GetCurrentPositionDelegate
        End Get
        Set(value As Contracts.IServerFunctionsContract.GetCurrentUserPositionCallBack)
            _GetCurrentPositionDelegate = value
        End Set
    End Property

    Public Property GetUserAvailabilityDelegate As Contracts.IServerFunctionsContract.GetUserAvailabilityCallBack Implements Contracts.IServerFunctionsContract.GetUserAvailabilityDelegate

    Public Property GetUserPositionsDelegate As Contracts.IServerFunctionsContract.GetUserPositionsCallBack Implements Contracts.IServerFunctionsContract.GetUserPositionsDelegate

    Public Property GetOrderSignaturesDelegate As Contracts.IServerFunctionsContract.GetOrderSignaturesCallBack Implements Contracts.IServerFunctionsContract.GetOrderSignaturesDelegate

    Public Property UpdateUserAvailabilityDelegate As Contracts.IServerFunctionsContract.UpdateUserAvailabilityCallBack Implements Contracts.IServerFunctionsContract.UpdateUserAvailabilityDelegate

    Public Property UpdateUserPositionDelegate As Contracts.IServerFunctionsContract.UpdateUserPositionCallBack Implements Contracts.IServerFunctionsContract.UpdateUserPositionDelegate

    Public Function GetCurrentUserPosition(userID As Guid) As Object Implements Contracts.IServerFunctionsContract.GetCurrentUserPosition
        Return _view.GetCurrentUserPosition(userID)
    End Function

    ''' <summary>
    ''' Used by ContractToViewAdapter to return this view unchanged when the contract comes back in
    ''' the same AppDomain.
    ''' </summary>
    Public Function GetSourceView() As SDK.IServerFunctions
        Return _view
    End Function

    Public Function GetUserAvailability(userID As Guid) As Object Implements Contracts.IServerFunctionsContract.GetUserAvailability
        Return _view.GetUserAvailability(userID)
    End Function

    Public Function GetUserPositions(userID As Guid, startDate As Date, endDate As Date) As Object() Implements Contracts.IServerFunctionsContract.GetUserPositions
        Return _view.GetUserPositions(userID, startDate, endDate)
    End Function

    Public Function GetOrderSignatures(orderID As Guid) As Byte()() Implements Contracts.IServerFunctionsContract.GetOrderSignatures
        Return Me._view.GetOrderSignatures(orderID)
    End Function

    Public Function UpdateUserAvailability(availability As Object) As Boolean Implements Contracts.IServerFunctionsContract.UpdateUserAvailability
        Return Me._view.UpdateUserAvailability(availability)
    End Function

    Public Function UpdateUserPosition(userID As Guid, latitude As Decimal, longitude As Decimal, timestamp As Date) As Boolean Implements Contracts.IServerFunctionsContract.UpdateUserPosition
        Return Me._view.UpdateUserPosition(userID, latitude, longitude, timestamp)
    End Function
End Class
