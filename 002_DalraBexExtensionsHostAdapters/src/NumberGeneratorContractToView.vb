Imports System.AddIn
Imports System.AddIn.Pipeline
Imports DalraBex.Extensions.HostViews
Imports DalraBex.Extensions.Contracts

''' <summary>
''' Presents an add-in's INumberGeneratorContract to the host as INumberGenerator. Each call
''' forwards to the contract.
''' </summary>
<HostAdapter()>
Public Class NumberGeneratorContractToView
    Implements INumberGenerator

    Public Sub New(contract As INumberGeneratorContract)
        _contract = contract
        ' The handle's lifetime token keeps the add-in's contract alive while this adapter is
        ' reachable.
        _handle = New ContractHandle(contract)
    End Sub

    Private _contract As INumberGeneratorContract

    Private _handle As ContractHandle

    Public Function GenerateCustomerAccountNumber() As String Implements INumberGenerator.GenerateCustomerAccountNumber
        Return _contract.GenerateCustomerAccountNumber()
    End Function

    Public Function GenerateTrackingNumber() As String Implements INumberGenerator.GenerateTrackingNumber
        Return _contract.GenerateTrackingNumber()
    End Function

    ''' <summary>
    ''' NumberGeneratorHostAdapter.ViewToContractAdapter uses this to return the original contract
    ''' when this view is passed back, instead of adding a second wrapper layer.
    ''' </summary>
    Public Function GetSourceContract() As INumberGeneratorContract
        Return _contract
    End Function
End Class
