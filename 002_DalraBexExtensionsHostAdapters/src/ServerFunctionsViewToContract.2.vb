' Exposes a host-side IServerFunctions view as an IServerFunctionsContract that can cross to the
' add-in. Each contract method forwards to the same-named method of the wrapped view and returns
' its result unchanged. ContractBase supplies the IContract and lifetime handling.
' ServerFunctionsHostAdapter creates instances when a host view is handed over, and calls
' GetSourceView to recover the view when the contract comes back in the same domain. The callback
' delegate properties are only stored and read back; nothing in this class invokes them.
Imports System.AddIn
Imports System.AddIn.Contract
Imports System.AddIn.Pipeline
Imports DalraBex.Extensions.Contracts
Imports DalraBex.Extensions.HostViews

<HostAdapter()> _
Public Class ServerFunctionsViewToContract
    Inherits ContractBase
    Implements IServerFunctionsContract

    ''' <summary>
    ''' Assigned only in the constructor, and every forwarding method dereferences it.
    ''' </summary>
    Dim _view As IServerFunctions
    ''' <summary>
    ''' Backing field for GetCurrentUserPositionDelegate. The other delegate properties use
    ''' auto-implemented storage with the same plain get and set behaviour.
    ''' </summary>
    Private _GetCurrentPositionDelegate As IServerFunctionsContract.GetCurrentUserPositionCallBack

    Public Property GetCurrentUserPositionDelegate As IServerFunctionsContract.GetCurrentUserPositionCallBack Implements IServerFunctionsContract.GetCurrentUserPositionDelegate
        Get
            Return _GetCurrentPositionDelegate
        End Get
        Set(ByVal value As IServerFunctionsContract.GetCurrentUserPositionCallBack)
            _GetCurrentPositionDelegate = value
        End Set
    End Property

    Public Property GetUserAvailabilityDelegate As IServerFunctionsContract.GetUserAvailabilityCallBack Implements IServerFunctionsContract.GetUserAvailabilityDelegate

    Public Property GetUserPositionsDelegate As IServerFunctionsContract.GetUserPositionsCallBack Implements IServerFunctionsContract.GetUserPositionsDelegate

    Public Property GetOrderSignaturesDelegate As IServerFunctionsContract.GetOrderSignaturesCallBack Implements IServerFunctionsContract.GetOrderSignaturesDelegate

    Public Property UpdateUserAvailabilityDelegate As IServerFunctionsContract.UpdateUserAvailabilityCallBack Implements IServerFunctionsContract.UpdateUserAvailabilityDelegate

    Public Property UpdateUserPositionDelegate As IServerFunctionsContract.UpdateUserPositionCallBack Implements IServerFunctionsContract.UpdateUserPositionDelegate

    Public Sub New(ByVal view As IServerFunctions)
        _view = view
    End Sub

    Public Function GetCurrentUserPosition(userID As Guid) As Object Implements IServerFunctionsContract.GetCurrentUserPosition
        Return _view.GetCurrentUserPosition(userID)
    End Function

    ''' <summary>
    ''' Not part of the contract. It lets ServerFunctionsHostAdapter.ContractToViewAdapter return
    ''' the original view instead of wrapping this contract in a new view.
    ''' </summary>
    Public Function GetSourceView() As IServerFunctions
        Return _view
    End Function

    Public Function GetUserAvailability(userID As Guid) As Object Implements IServerFunctionsContract.GetUserAvailability
        Return _view.GetUserAvailability(userID)
    End Function

    Public Function GetUserPositions(userID As Guid, startDate As Date, endDate As Date) As Object() Implements IServerFunctionsContract.GetUserPositions
        Return _view.GetUserPositions(userID, startDate, endDate)
    End Function

    Public Function GetOrderSignatures(orderID As Guid) As Byte()() Implements IServerFunctionsContract.GetOrderSignatures
        Return _view.GetOrderSignatures(orderID)
    End Function

    Public Function UpdateUserAvailability(availability As Object) As Boolean Implements IServerFunctionsContract.UpdateUserAvailability
        Return _view.UpdateUserAvailability(availability)
    End Function

    Public Function UpdateUserPosition(userID As Guid, latitude As Decimal, longitude As Decimal, timestamp As Date) As Boolean Implements IServerFunctionsContract.UpdateUserPosition
        Return _view.UpdateUserPosition(userID, latitude, longitude, timestamp)
    End Function
End Class
