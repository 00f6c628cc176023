Imports System.AddIn.Pipeline
Imports DalraBex.Extensions.Contracts
Imports DalraBex.Extensions.SDK

''' <summary>
''' Adapts from the view that will be used by the Add-In to the contract.
''' </summary>
''' <remarks>This class is instantiated within the application domain of the 
''' NumberGenerator Add-In.</remarks>
<AddInAdapter()> _
Public Class NumberGeneratorContractToView
    Implements INumberGenerator

    Private _contract As INumberGeneratorContract

    ''' <summary>
    ''' Holds a lifetime token on the host's contract, so the contract stays alive across the
    ''' boundary for as long as this view exists.
    ''' </summary>
    Private _handle As ContractHandle

    Public Sub New(ByVal contract As INumberGeneratorContract)
        _contract = contract
        _handle = New ContractHandle(contract)
    End Sub


    Public Function GenerateTrackingNumber() As String Implements INumberGenerator.GenerateTrackingNumber
        Return _contract.GenerateTrackingNumber()
    End Function

    Function GenerateCustomerAccountNumber() As String Implements SDK.INumberGenerator.GenerateCustomerAccountNumber
        Return _contract.GenerateCustomerAccountNumber()
    End Function

    ''' <summary>
    ''' Lets NumberGeneratorExtensionAdapter unwrap this view back to the original contract instead
    ''' of wrapping it again.
    ''' </summary>
    Public Function GetSourceContract() As INumberGeneratorContract
        Return _contract
    End Function


    ''' <summary>
    ''' Plain auto-properties kept on this adapter. The generate methods above call the contract,
    ''' not these delegates.
    ''' </summary>
    Public Property GenerateTrackingNumberDelegate As INumberGenerator.GenerateTrackingNumberCallback Implements INumberGenerator.GenerateTrackingNumberDelegate

    Public Property GenerateCustomerAccountNumberDelegate As INumberGenerator.GenerateCustomerAccountNumberCallback Implements INumberGenerator.GenerateCustomerAccountNumberDelegate
End Class
