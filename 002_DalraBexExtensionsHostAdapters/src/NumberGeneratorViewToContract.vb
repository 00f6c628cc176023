' Wraps a host-side INumberGenerator as an INumberGeneratorContract so it can be handed to the
' add-in side. Inheriting ContractBase gives it the pipeline's lifetime-token handling. Both
' generate calls forward directly to the wrapped view and return its string unchanged.
Imports System
Imports System.AddIn
Imports System.AddIn.Pipeline
Imports DalraBex.Extensions.HostViews
Imports DalraBex.Extensions.Contracts

<HostAdapter()>
Public Class NumberGeneratorViewToContract
    Inherits ContractBase
    Implements INumberGeneratorContract

    Public Sub New(view As INumberGenerator)
        _view = view
    End Sub

    Private _view As INumberGenerator

    Public Function GenerateCustomerAccountNumber() As String Implements INumberGeneratorContract.GenerateCustomerAccountNumber
        Return _view.GenerateCustomerAccountNumber()
    End Function

    Public Function GenerateTrackingNumber() As String Implements INumberGeneratorContract.GenerateTrackingNumber
        Return _view.GenerateTrackingNumber()
    End Function

    ''' <summary>
    ''' Returns the stored view unchanged, so in-domain code holding this contract can recover the
    ''' original generator instead of wrapping it again.
    ''' </summary>
    Public Function GetSourceView() As INumberGenerator
        Return _view
    End Function

    Public Property GenerateCustomerAccountNumberDelegate As INumberGeneratorContract.GenerateCustomerAccountNumberCallback Implements INumberGeneratorContract.GenerateCustomerAccountNumberDelegate
    Public Property GenerateTrackingNumberDelegate As INumberGeneratorContract.GenerateTrackingNumberCallback Implements INumberGeneratorContract.GenerateTrackingNumberDelegate
End Class
