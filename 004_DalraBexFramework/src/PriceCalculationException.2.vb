''' <summary>
''' Exception type whose constructors pass an optional message and inner exception to
''' ApplicationException.
''' </summary>
Public Class PriceCalculationException : Inherits System.ApplicationException

	Public Sub New()
	End Sub

	Public Sub New(ByVal message As String)
		MyBase.New(message)
	End Sub

	Public Sub New(ByVal message As String, ByVal inner As Exception)
		MyBase.New(message, inner)
	End Sub

End Class
