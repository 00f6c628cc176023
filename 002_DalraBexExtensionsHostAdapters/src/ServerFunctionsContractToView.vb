' Turns an IServerFunctionsContract from the other side of the pipeline into a host-side
' IServerFunctions. Each call forwards its arguments to the wrapped contract and returns the
' result untouched, so position, availability and signature data keep whatever shape the contract
' gives them. ServerFunctionsHostAdapter creates this wrapper, and through GetSourceContract it
' unwraps it again when the same object is passed back, avoiding a wrapper around a wrapper.
Imports System.AddIn
Imports System.AddIn.Pipeline
Imports DalraBex.Extensions.HostViews
Imports DalraBex.Extensions.Contracts

<HostAdapter()>
Public Class ServerFunctionsContractToView
    Implements IServerFunctions

    ''' <summary>
    ''' The ContractHandle takes a lifetime token on the contract, so the contract is not released
    ''' while this wrapper holds it.
    ''' </summary>
    Public Sub New(contract As IServerFunctionsContract)
        _contract = contract
        _handle = New ContractHandle(contract)
    End Sub

    Private _contract As IServerFunctionsContract

    Private _handle As ContractHandle

    Private _GetCurrentPositionDelegate As IServerFunctions.GetCurrentUserPositionCallBack

    Public Property GetCurrentUserPositionDelegate As IServerFunctions.GetCurrentUserPositionCallBack Implements IServerFunctions.GetCurrentUserPositionDelegate
        Get
            Return _GetCurrentPositionDelegate
        End Get
        Set(value As IServerFunctions.GetCurrentUserPositionCallBack)
            _GetCurrentPositionDelegate = value
        End Set
    End Property

    Public Function GetCurrentUserPosition(userID As Guid) As Object Implements IServerFunctions.GetCurrentUserPosition
        Return _contract.GetCurrentUserPosition(userID)
    End Function

    ''' <summary>
    ''' Read by ServerFunctionsHostAdapter.ViewToContractAdapter. When this wrapper is handed back
    ''' in the same domain, the original contract is returned instead of a new
    ''' ServerFunctionsViewToContract built around it.
    ''' </summary>
    Public Function GetSourceContract() As IServerFunctionsContract
        Return _contract
    End Function

    Public Property GetUserAvailabilityDelegate As IServerFunctions.GetUserAvailabilityCallBack Implements IServerFunctions.GetUserAvailabilityDelegate

    Public Function GetUserAvailability(userID As Guid) As Object Implements IServerFunctions.GetUserAvailability
        Return _contract.GetUserAvailability(userID)
    End Function

    Public Property GetUserPositionsDelegate As IServerFunctions.GetUserPositionsCallBack Implements IServerFunctions.GetUserPositionsDelegate

    ''' <summary>
    ''' No range check is made here; startDate and endDate reach the contract exactly as given.
    ''' </summary>
    Public Function GetUserPositions(userID As Guid, startDate As Date, endDate As Date) As Object() Implements IServerFunctions.GetUserPositions
        Return _contract.GetUserPositions(userID, startDate, endDate)
    End Function

    Public Property GetOrderSignaturesDelegate As IServerFunctions.GetOrderSignaturesCallBack Implements IServerFunctions.GetOrderSignaturesDelegate

    ''' <summary>
    ''' The jagged array comes straight from the contract, with no copy made at this layer.
    ''' </summary>
    Public Function GetOrderSignatures(orderID As Guid) As Byte()() Implements IServerFunctions.GetOrderSignatures
        Return _contract.GetOrderSignatures(orderID)
    End Function

    Public Property UpdateUserAvailabilityDelegate As IServerFunctions.UpdateUserAvailabilityCallBack Implements IServerFunctions.UpdateUserAvailabilityDelegate

    Public Function UpdateUserAvailability(availability As Object) As Boolean Implements IServerFunctions.UpdateUserAvailability
        Return _contract.UpdateUserAvailability(availability)
    End Function

    Public Property UpdateUserPositionDelegate As IServerFunctions.UpdateUserPositionCallBack Implements IServerFunctions.UpdateUserPositionDelegate

    Public Function UpdateUserPosition(userID As Guid, latitude As Decimal, longitude As Decimal, timestamp As Date) As Boolean Implements IServerFunctions.UpdateUserPosition
        Return _contract.UpdateUserPosition(userID, latitude, longitude, timestamp)
    End Function
End Class
