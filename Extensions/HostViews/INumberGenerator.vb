''' <summary>
''' A number generator as the host sees it: tracking and customer account numbers.
''' </summary>
Public Interface INumberGenerator
    Function GenerateCustomerAccountNumber() As String
    Function GenerateTrackingNumber() As String
End Interface
