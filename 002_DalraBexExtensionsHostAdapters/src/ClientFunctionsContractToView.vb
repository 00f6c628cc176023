Imports System.AddIn
Imports System.AddIn.Pipeline
Imports DalraBex.Extensions.HostViews
Imports DalraBex.Extensions.Contracts

''' <summary>
''' Presents an add-in's IClientFunctionsContract to the host as IClientFunctions. Each call
''' forwards to the contract.
''' </summary>
<HostAdapter()>
Public Class ClientFunctionsContractToView
    Implements IClientFunctions

    Public Sub New(contract As IClientFunctionsContract)
        _contract = contract
        ' The handle's lifetime token keeps the add-in's contract alive while this adapter is
        ' reachable.
        _handle = New ContractHandle(contract)
    End Sub

    Private _contract As IClientFunctionsContract

    Private _handle As ContractHandle

    Public Function ShowDialog(form As Object) As Object Implements IClientFunctions.ShowDialog
        Return _contract.ShowDialog(form)
    End Function

    Public Sub ShowForm(form As Object) Implements IClientFunctions.ShowForm
        _contract.ShowForm(form)
    End Sub

    Public Sub RefreshAndSynchronize() Implements IClientFunctions.RefreshAndSynchronize
        _contract.RefreshAndSynchronize()
    End Sub

    ''' <summary>
    ''' ClientFunctionsHostAdapter.ViewToContractAdapter uses this to return the original contract
    ''' when this view is passed back, instead of adding a second wrapper layer.
    ''' </summary>
    Public Function GetSourceContract() As IClientFunctionsContract
        Return _contract
    End Function
End Class
