Namespace DalraBex.DataUtilities

''' <summary>
''' The card given for a payment did not pass the card check (number, expiry date, type).
''' </summary>
Public Class CardException
	Inherits Exception

	Public Sub New(message As String)
		MyBase.New(message)
	End Sub
End Class

''' <summary>
''' The payment gateway is not set up well enough to take the payment (credentials, location).
''' </summary>
Public Class GatewayException
	Inherits Exception

	Public Sub New(message As String)
		MyBase.New(message)
	End Sub
End Class

''' <summary>
''' The transaction itself is not valid (amount missing, badly formatted or not above zero).
''' </summary>
Public Class TransactionException
	Inherits Exception

	Public Sub New(message As String)
		MyBase.New(message)
	End Sub
End Class

End Namespace
