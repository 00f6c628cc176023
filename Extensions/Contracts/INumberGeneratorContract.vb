Imports System.AddIn.Contract
Imports System.AddIn.Pipeline

''' <summary>
''' Contract of a number generator: tracking and customer account numbers. The delegate
''' properties only hold what is assigned to them.
''' </summary>
<AddInContract()>
Public Interface INumberGeneratorContract
    Inherits IContract

    Delegate Function GenerateCustomerAccountNumberCallback() As String
    Delegate Function GenerateTrackingNumberCallback() As String

    Function GenerateCustomerAccountNumber() As String
    Function GenerateTrackingNumber() As String

    Property GenerateCustomerAccountNumberDelegate As GenerateCustomerAccountNumberCallback
    Property GenerateTrackingNumberDelegate As GenerateTrackingNumberCallback
End Interface
