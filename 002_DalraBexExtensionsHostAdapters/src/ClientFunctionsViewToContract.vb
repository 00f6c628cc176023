Imports System.AddIn
Imports System.AddIn.Pipeline
Imports DalraBex.Extensions.HostViews
Imports DalraBex.Extensions.Contracts

''' <summary>
''' Exposes the host's IClientFunctions to add-ins as IClientFunctionsContract. Each call forwards
''' to the wrapped view; ContractBase supplies the lifetime handling.
''' </summary>
<HostAdapter()>
Public Class ClientFunctionsViewToContract
    Inherits ContractBase
    Implements IClientFunctionsContract

    Public Sub New(view As IClientFunctions)
        _view = view
    End Sub

    Private _view As IClientFunctions

    Public Function ShowDialog(form As Object) As Object Implements IClientFunctionsContract.ShowDialog
        Return _view.ShowDialog(form)
    End Function

    Public Sub ShowForm(form As Object) Implements IClientFunctionsContract.ShowForm
        _view.ShowForm(form)
    End Sub

    Public Sub RefreshAndSynchronize() Implements IClientFunctionsContract.RefreshAndSynchronize
        _view.RefreshAndSynchronize()
    End Sub

    ''' <summary>
    ''' ClientFunctionsHostAdapter.ContractToViewAdapter uses this to unwrap an in-domain round
    ''' trip back to the original view.
    ''' </summary>
    Public Function GetSourceView() As IClientFunctions
        Return _view
    End Function
End Class
