''' <summary>
''' A number generator as an extension sees it: tracking and customer account numbers. The
''' delegate properties only hold what is assigned to them.
''' </summary>
Public Interface INumberGenerator

    Delegate Function GenerateCustomerAccountNumberCallback() As String
    Delegate Function GenerateTrackingNumberCallback() As String

    Function GenerateCustomerAccountNumber() As String
    Function GenerateTrackingNumber() As String

    Property GenerateCustomerAccountNumberDelegate As GenerateCustomerAccountNumberCallback
    Property GenerateTrackingNumberDelegate As GenerateTrackingNumberCallback
End Interface
