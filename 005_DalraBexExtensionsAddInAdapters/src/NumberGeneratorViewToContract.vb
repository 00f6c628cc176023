Imports System.AddIn
Imports System.AddIn.Pipeline.CollectionAdapters
Imports System.AddIn.Pipeline

Imports DalraBex.Extensions.SDK
Imports DalraBex.Extensions.Contracts

''' <summary>
''' Adapts from the contract used by the Host to allow us to execute the extension.
''' </summary>
''' <remarks>This class is instantiate within an application domain other than that 
''' of the Host.</remarks>
<HostAdapter()> _
Public Class NumberGeneratorViewToContract
    Inherits ContractBase
    Implements INumberGeneratorContract

    ''' <summary>
    ''' The extension's own view, called locally. ContractBase supplies the lifetime handling this
    ''' contract needs to cross the boundary.
    ''' </summary>
    Private _view As INumberGenerator

    Public Sub New(ByVal view As INumberGenerator)
        _view = view
    End Sub

    Function GenerateCustomerAccountNumber() As String Implements INumberGeneratorContract.GenerateCustomerAccountNumber
        Return _view.GenerateCustomerAccountNumber()
    End Function

    Public Function GenerateTrackingNumber() As String Implements INumberGeneratorContract.GenerateTrackingNumber
        Return _view.GenerateTrackingNumber()
    End Function

    ''' <summary>
    ''' Used by NumberGeneratorExtensionAdapter to return the original view when this contract comes
    ''' back into the domain that made it.
    ''' </summary>
    Public Function GetSourceView() As INumberGenerator
        Return _view
    End Function


    ''' <summary>
    ''' These auto-properties are only stored here. Both generate methods call the view, not these
    ''' delegates.
    ''' </summary>
    Public Property GenerateCustomerAccountNumberDelegate As INumberGeneratorContract.GenerateCustomerAccountNumberCallback Implements INumberGeneratorContract.GenerateCustomerAccountNumberDelegate

    Public Property GenerateTrackingNumberDelegate As INumberGeneratorContract.GenerateTrackingNumberCallback Implements INumberGeneratorContract.GenerateTrackingNumberDelegate
End Class
