Imports System.AddIn
Imports System.AddIn.Pipeline
Imports DalraBex.Extensions.HostViews
Imports DalraBex.Extensions.Contracts

''' <summary>
''' Exposes the host's IClientFunctions to add-ins as IClientFunctionsContract. ContractBase
''' supplies the lifetime handling.
''' </summary>
<HostAdapter()>
Public Class ClientFunctionsViewToContract
    Inherits ContractBase
    Implements IClientFunctionsContract

    Public Sub New(view As IClientFunctions)
        _view = view
    End Sub

    Private _view As IClientFunctions

    ''' <summary>
    ''' ClientFunctionsHostAdapter.ContractToViewAdapter uses this to unwrap an in-domain round
    ''' trip back to the original view.
    ''' </summary>
    Public Function GetSourceView() As IClientFunctions
        Return _view
    End Function
End Class
