Imports System.AddIn
Imports System.AddIn.Pipeline
Imports DalraBex.Extensions.HostViews
Imports DalraBex.Extensions.Contracts

''' <summary>
''' Presents an add-in's IContextMenuButtonContract to the host as IContextMenuButton. The caption is read from the
''' contract on each access.
''' </summary>
<HostAdapter()>
Public Class ContextMenuButtonContractToView
    Implements IContextMenuButton

    Public Sub New(contract As IContextMenuButtonContract)
        _contract = contract
        ' The handle's lifetime token keeps the add-in's contract alive while this adapter is
        ' reachable.
        _handle = New ContractHandle(contract)
    End Sub

    Private _contract As IContextMenuButtonContract

    Private _handle As ContractHandle

    Public ReadOnly Property Caption As String Implements IContextMenuButton.Caption
        Get
            Return _contract.Caption
        End Get
    End Property
End Class
