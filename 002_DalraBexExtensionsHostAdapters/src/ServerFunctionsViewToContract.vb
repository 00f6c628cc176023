' Exposes a host-side IServerFunctions to the add-in side as an IServerFunctionsContract.
' ContractBase supplies the pipeline's contract and lifetime handling, and every server call is
' forwarded to the wrapped view with its arguments and result unchanged.
' ServerFunctionsHostAdapter builds this wrapper when a view is converted to a contract. Through
' GetSourceView it returns the wrapped view when the same contract comes back in the host's
' domain.
Imports System
Imports System.AddIn
Imports System.AddIn.Pipeline
Imports DalraBex.Extensions.HostViews
Imports DalraBex.Extensions.Contracts

<HostAdapter()>
Public Class ServerFunctionsViewToContract
    Inherits ContractBase
    Implements IServerFunctionsContract

    ''' <summary>
    ''' Unlike the contract-to-view wrappers, no ContractHandle is taken here. This object is itself
    ''' the contract, and its lifetime tokens are managed by ContractBase.
    ''' </summary>
    Public Sub New(view As IServerFunctions)
        _view = view
    End Sub

    Private _view As IServerFunctions

    Private _GetCurrentPositionDelegate As IServerFunctionsContract.GetCurrentUserPositionCallBack

    Public Property GetCurrentUserPositionDelegate As IServerFunctionsContract.GetCurrentUserPositionCallBack Implements IServerFunctionsContract.GetCurrentUserPositionDelegate
        Get
            Return _GetCurrentPositionDelegate
        End Get
        Set(value As IServerFunctionsContract.GetCurrentUserPositionCallBack)
            _GetCurrentPositionDelegate = value
        End Set
    End Property

    Public Function GetCurrentUserPosition(userID As Guid) As Object Implements IServerFunctionsContract.GetCurrentUserPosition
        Return _view.GetCurrentUserPosition(userID)
    End Function

    ''' <summary>
    ''' Read by ServerFunctionsHostAdapter.ContractToViewAdapter. Returning the stored view lets a
    ''' round trip hand the host back the object it supplied.
    ''' </summary>
    Public Function GetSourceView() As IServerFunctions
        Return _view
    End Function

    Public Property GetUserAvailabilityDelegate As IServerFunctionsContract.GetUserAvailabilityCallBack Implements IServerFunctionsContract.GetUserAvailabilityDelegate

    Public Function GetUserAvailability(userID As Guid) As Object Implements IServerFunctionsContract.GetUserAvailability
        Return _view.GetUserAvailability(userID)
    End Function

    Public Property GetUserPositionsDelegate As IServerFunctionsContract.GetUserPositionsCallBack Implements IServerFunctionsContract.GetUserPositionsDelegate

    Public Function GetUserPositions(userID As Guid, startDate As Date, endDate As Date) As Object() Implements IServerFunctionsContract.GetUserPositions
        Return _view.GetUserPositions(userID, startDate, endDate)
    End Function

    Public Property GetOrderSignaturesDelegate As IServerFunctionsContract.GetOrderSignaturesCallBack Implements IServerFunctionsContract.GetOrderSignaturesDelegate

    Public Function GetOrderSignatures(orderID As Guid) As Byte()() Implements IServerFunctionsContract.GetOrderSignatures
        Return _view.GetOrderSignatures(orderID)
    End Function

    Public Property UpdateUserAvailabilityDelegate As IServerFunctionsContract.UpdateUserAvailabilityCallBack Implements IServerFunctionsContract.UpdateUserAvailabilityDelegate

    Public Function UpdateUserAvailability(availability As Object) As Boolean Implements IServerFunctionsContract.UpdateUserAvailability
        Return _view.UpdateUserAvailability(availability)
    End Function

    Public Property UpdateUserPositionDelegate As IServerFunctionsContract.UpdateUserPositionCallBack Implements IServerFunctionsContract.UpdateUserPositionDelegate

    ''' <summary>
    ''' Latitude and longitude arrive as Decimal and are passed on without range checks. The Boolean
    ''' result is whatever the view returns.
    ''' </summary>
    Public Function UpdateUserPosition(userID As Guid, latitude As Decimal, longitude As Decimal, timestamp As Date) As Boolean Implements IServerFunctionsContract.UpdateUserPosition
        Return _view.UpdateUserPosition(userID, latitude, longitude, timestamp)
    End Function
End Class
