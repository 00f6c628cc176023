Imports System.AddIn
Imports System.AddIn.Pipeline
Imports DalraBex.Extensions.HostViews
Imports DalraBex.Extensions.Contracts

''' <summary>
''' Presents an add-in's IRibbonButtonContract to the host as IRibbonButton. The caption is read from the
''' contract on each access.
''' </summary>
<HostAdapter()>
Public Class RibbonButtonContractToView
    Implements IRibbonButton

    Public Sub New(contract As IRibbonButtonContract)
        _contract = contract
        ' The handle's lifetime token keeps the add-in's contract alive while this adapter is
        ' reachable.
        _handle = New ContractHandle(contract)
    End Sub

    Private _contract As IRibbonButtonContract

    Private _handle As ContractHandle

    Public ReadOnly Property Caption As String Implements IRibbonButton.Caption
        Get
            Return _contract.Caption
        End Get
    End Property

    ''' <summary>
    ''' RibbonButtonHostAdapter.ViewToContractAdapter uses this to return the original contract
    ''' when this view is passed back, instead of adding a second wrapper layer.
    ''' </summary>
    Public Function GetSourceContract() As IRibbonButtonContract
        Return _contract
    End Function
End Class
