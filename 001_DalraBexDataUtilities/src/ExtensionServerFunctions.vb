Imports DalraBex.DataUtilities.DalraBexMS
Imports DalraBex.Framework.CompilerExtensions

Namespace DalraBex.DataUtilities
''' <summary>
''' Each function forwards to the web service proxy in Properties.WS and returns its result
''' unchanged.
''' </summary>
Public Module ExtensionServerFunctions

	''' <summary>
	''' No return type is declared, so the result comes back as Object; GetUserAvailability works
	''' the same way.
	''' </summary>
	Public Function GetCurrentUserPosition(userID As Guid)
		Return Properties.WS.GetCurrentUserPosition(userID)
	End Function

	Public Function GetUserPositions(userID As Guid, startDate As Date, endDate As Date) As Object()
		Return Properties.WS.GetUserPositions(userID, startDate, endDate)
	End Function

	Public Function UpdateUserPosition(userID As Guid, latitude As Decimal, longitude As Decimal, timestamp As Date) As Boolean
		Return Properties.WS.UpdateUserPosition(userID, latitude, longitude, timestamp)
	End Function

	Public Function GetUserAvailability(userID As Guid)
		Return Properties.WS.GetUserAvailability(userID)
	End Function

	Public Function GetOrderSignatures(orderID As Guid) As Byte()()
		Return Properties.WS.GetOrderSignatures(orderID)
	End Function

	''' <summary>
	''' availability is read late-bound, member by member at run time, so any object with these
	''' eight members can be passed; a missing member throws. The values are copied into the proxy's
	''' Availability type before the call.
	''' </summary>
	Public Function UpdateUserAvailability(availability As Object) As Boolean
		Dim newAvailability As New Availability

		With newAvailability
			.CurrentStatus = availability.CurrentStatus
			.ID = availability.ID
			.IsAvailable = availability.IsAvailable
			.LastStatusChange = availability.LastStatusChange
			.Latitude = availability.Latitude
			.Longitude = availability.Longitude
			.NextAvailabilityChange = availability.NextAvailabilityChange
			.UserID = availability.UserID
		End With

		Return Properties.WS.UpdateUserAvailability(newAvailability)
	End Function
End Module
End Namespace
