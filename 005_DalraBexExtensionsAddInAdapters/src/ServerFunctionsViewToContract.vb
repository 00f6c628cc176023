' Presents an IServerFunctions view as an IServerFunctionsContract so it can be handed across the
' application domain boundary. Each contract method calls the matching view method and returns its
' result unchanged. Inheriting ContractBase supplies the IContract lifetime-token handling that a
' ContractHandle on the other side relies on. GetSourceView lets ServerFunctionsExtensionAdapter
' return the original view when this contract is converted back in the same domain, so a round
' trip does not stack wrappers. The delegate properties only store values, and the forwarding
' methods do not consult them.
Imports System.AddIn
Imports System.AddIn.Pipeline
Imports System.AddIn.Pipeline.CollectionAdapters
Imports DalraBex.Extensions.SDK
Imports DalraBex.Extensions.Contracts


''' <summary>
''' Adapts from the contract used by the Host to allow us to execute the extension.
''' </summary>
''' <remarks>This class is instantiate within an application domain other than that 
''' of the Host.</remarks>
<HostAdapter()> _
Public Class ServerFunctionsViewToContract
    Inherits ContractBase
    Implements IServerFunctionsContract

    ''' <summary>
    ''' Set once by the constructor. Every forwarding method dereferences it, so it must not be
    ''' Nothing.
    ''' </summary>
    Private _view As IServerFunctions

    Private _GetCurrentPositionDelegate As IServerFunctionsContract.GetCurrentUserPositionCallBack

    ''' <summary>
    ''' Explicitly backed, but like the auto-implemented delegate properties below it only stores
    ''' and returns the callback.
    ''' </summary>
    Public Property GetCurrentUserPositionDelegate As IServerFunctionsContract.GetCurrentUserPositionCallBack Implements IServerFunctionsContract.GetCurrentUserPositionDelegate
        Get
            Return _GetCurrentPositionDelegate
        End Get
        Set(value As IServerFunctionsContract.GetCurrentUserPositionCallBack)
            _GetCurrentPositionDelegate = value
        End Set
    End Property

    Public Sub New(ByVal view As IServerFunctions)
        _view = view
    End Sub

    Public Function GetCurrentUserPosition(ByVal userID As System.Guid) As Object Implements IServerFunctionsContract.GetCurrentUserPosition
        Return _view.GetCurrentUserPosition(userID)
    End Function

    ''' <summary>
    ''' Called by ServerFunctionsExtensionAdapter.ContractToViewAdapter after it checks that this
    ''' object is local and of exactly this type.
    ''' </summary>
    Public Function GetSourceView() As IServerFunctions
        Return _view
    End Function

    Public Function GetUserAvailability(ByVal userID As System.Guid) As Object Implements IServerFunctionsContract.GetUserAvailability
        Return _view.GetUserAvailability(userID)
    End Function

    ''' <summary>
    ''' The date range goes to the view as given, and no ordering of startDate and endDate is
    ''' enforced here.
    ''' </summary>
    Public Function GetUserPositions(ByVal userID As System.Guid, ByVal startDate As Date, ByVal endDate As Date) As Object() Implements IServerFunctionsContract.GetUserPositions
        Return _view.GetUserPositions(userID, startDate, endDate)
    End Function

    Public Function GetOrderSignatures(orderID As System.Guid) As Byte()() Implements IServerFunctionsContract.GetOrderSignatures
        Return _view.GetOrderSignatures(orderID)
    End Function

    Public Property GetUserAvailabilityDelegate As IServerFunctionsContract.GetUserAvailabilityCallBack Implements IServerFunctionsContract.GetUserAvailabilityDelegate

    Public Property GetUserPositionsDelegate As IServerFunctionsContract.GetUserPositionsCallBack Implements IServerFunctionsContract.GetUserPositionsDelegate

    Public Property GetOrderSignaturesDelegate As IServerFunctionsContract.GetOrderSignaturesCallBack Implements IServerFunctionsContract.GetOrderSignaturesDelegate

    Public Function UpdateUserAvailability(ByVal availability As Object) As Boolean Implements IServerFunctionsContract.UpdateUserAvailability
        Return _view.UpdateUserAvailability(availability)
    End Function

    Public Property UpdateUserAvailabilityDelegate As IServerFunctionsContract.UpdateUserAvailabilityCallBack Implements IServerFunctionsContract.UpdateUserAvailabilityDelegate

    Public Property UpdateUserPositionDelegate As IServerFunctionsContract.UpdateUserPositionCallBack Implements IServerFunctionsContract.UpdateUserPositionDelegate

    Function UpdateUserPosition(userID As Guid, latitude As Decimal, longitude As Decimal, timestamp As Date) As Boolean Implements IServerFunctionsContract.UpdateUserPosition
        Return _view.UpdateUserPosition(userID, latitude, longitude, timestamp)
    End Function
End Class
