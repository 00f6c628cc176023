''' <summary>
''' The server functions as the host sees them: user positions, user availability and order
''' signatures. The delegate properties only hold what is assigned to them.
''' </summary>
Public Interface IServerFunctions

    ''' <summary>
    ''' Every callback delegate matches the function of the same name in parameters and return type,
    ''' so the matching property can hold an implementation of that function.
    ''' </summary>
    Delegate Function GetCurrentUserPositionCallBack(userID As Guid) As Object
    Delegate Function GetUserAvailabilityCallBack(userID As Guid) As Object
    Delegate Function GetUserPositionsCallBack(userID As Guid, startDate As Date, endDate As Date) As Object()
    Delegate Function GetOrderSignaturesCallBack(orderID As Guid) As Byte()()
    Delegate Function UpdateUserAvailabilityCallBack(availability As Object) As Boolean
    ''' <summary>
    ''' Latitude and longitude are Decimal rather than Double. Each update reports its outcome only
    ''' as a Boolean, with no reason on failure.
    ''' </summary>
    Delegate Function UpdateUserPositionCallBack(userID As Guid, latitude As Decimal, longitude As Decimal, timestamp As Date) As Boolean

    Function GetCurrentUserPosition(userID As Guid) As Object
    Function GetUserAvailability(userID As Guid) As Object
    Function GetUserPositions(userID As Guid, startDate As Date, endDate As Date) As Object()
    ''' <summary>
    ''' The result is jagged: an outer array whose elements are separate byte arrays, each of which
    ''' can have its own length.
    ''' </summary>
    Function GetOrderSignatures(orderID As Guid) As Byte()()
    Function UpdateUserAvailability(availability As Object) As Boolean
    Function UpdateUserPosition(userID As Guid, latitude As Decimal, longitude As Decimal, timestamp As Date) As Boolean

    Property GetCurrentUserPositionDelegate As GetCurrentUserPositionCallBack
    Property GetUserAvailabilityDelegate As GetUserAvailabilityCallBack
    Property GetUserPositionsDelegate As GetUserPositionsCallBack
    Property GetOrderSignaturesDelegate As GetOrderSignaturesCallBack
    Property UpdateUserAvailabilityDelegate As UpdateUserAvailabilityCallBack
    Property UpdateUserPositionDelegate As UpdateUserPositionCallBack
End Interface
