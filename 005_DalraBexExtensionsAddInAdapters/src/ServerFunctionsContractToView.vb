' Gives add-in code an IServerFunctions object that forwards every call to an
' IServerFunctionsContract from across the application domain boundary, passing arguments and
' results through unchanged. The ContractHandle created with it ties the contract's lifetime to
' this wrapper. ServerFunctionsExtensionAdapter uses GetSourceContract to unwrap this object back
' to the original contract rather than wrapping it again. The delegate properties only hold what
' is assigned to them, and none of the forwarding methods read them.
Imports System.AddIn.Pipeline
Imports DalraBex.Extensions.Contracts
Imports DalraBex.Extensions.SDK

''' <summary>
''' Adapts from the view that will be used by the Add-In to the contract.
''' </summary>
''' <remarks>This class is instantiated within the application domain of the 
''' ServerFunctions Add-In.</remarks>
<AddInAdapter()> _
Public Class ServerFunctionsContractToView
    Implements IServerFunctions


    Private _contract As IServerFunctionsContract

    ''' <summary>
    ''' Holds a lifetime token on the contract for as long as this wrapper is alive. It is only kept
    ''' referenced, never read.
    ''' </summary>
    Private _handle As ContractHandle

    Private _GetCurrentPositionDelegate As IServerFunctions.GetCurrentUserPositionCallBack

    ''' <summary>
    ''' Backed by an explicit field. GetCurrentUserPosition below calls the contract directly,
    ''' whatever this property holds.
    ''' </summary>
    Public Property GetCurrentUserPositionDelegate As IServerFunctions.GetCurrentUserPositionCallBack
        Get
            Return _GetCurrentPositionDelegate
        End Get
        Set(value As IServerFunctions.GetCurrentUserPositionCallBack)
            _GetCurrentPositionDelegate = value
        End Set
    End Property

    Public Sub New(ByVal contract As IServerFunctionsContract)
        _contract = contract
        _handle = New ContractHandle(contract)
    End Sub

    Public Function GetCurrentUserPosition(ByVal userID As System.Guid) As Object Implements IServerFunctions.GetCurrentUserPosition
        Return _contract.GetCurrentUserPosition(userID)
    End Function

    ''' <summary>
    ''' Lets the adapter return the wrapped contract itself when this view is converted back.
    ''' </summary>
    Public Function GetSourceContract() As IServerFunctionsContract
        Return _contract
    End Function

    Public Function GetUserAvailability(ByVal userID As System.Guid) As Object Implements IServerFunctions.GetUserAvailability
        Return _contract.GetUserAvailability(userID)
    End Function

    ''' <summary>
    ''' The date range goes to the contract as given, and no ordering of startDate and endDate is
    ''' checked here.
    ''' </summary>
    Public Function GetUserPositions(ByVal userID As System.Guid, ByVal startDate As Date, ByVal endDate As Date) As Object() Implements IServerFunctions.GetUserPositions
        Return _contract.GetUserPositions(userID, startDate, endDate)
    End Function

    ''' <summary>
    ''' The jagged byte array comes back from the contract as is, with no per-element conversion
    ''' here.
    ''' </summary>
    Public Function GetOrderSignatures(orderID As System.Guid) As Byte()() Implements IServerFunctions.GetOrderSignatures
        Return _contract.GetOrderSignatures(orderID)
    End Function


    Public Property GetUserAvailabilityDelegate As IServerFunctions.GetUserAvailabilityCallBack Implements IServerFunctions.GetUserAvailabilityDelegate

    Public Property GetUserPositionsDelegate As IServerFunctions.GetUserPositionsCallBack Implements IServerFunctions.GetUserPositionsDelegate

    Public Property GetOrderSignaturesDelegate As IServerFunctions.GetOrderSignaturesCallBack Implements IServerFunctions.GetOrderSignaturesDelegate

    Public Function UpdateUserAvailability(ByVal availability As Object) As Boolean Implements IServerFunctions.UpdateUserAvailability
        Return _contract.UpdateUserAvailability(availability)
    End Function

    Public Property UpdateUserAvailabilityDelegate As IServerFunctions.UpdateUserAvailabilityCallBack Implements IServerFunctions.UpdateUserAvailabilityDelegate

    Public Property UpdateUserPositionDelegate As IServerFunctions.UpdateUserPositionCallBack Implements IServerFunctions.UpdateUserPositionDelegate

    Function UpdateUserPosition(userID As Guid, latitude As Decimal, longitude As Decimal, timestamp As Date) As Boolean Implements IServerFunctions.UpdateUserPosition
        Return _contract.UpdateUserPosition(userID, latitude, longitude, timestamp)
    End Function
End Class
