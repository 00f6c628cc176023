Imports System.AddIn
Imports System.AddIn.Pipeline
Imports DalraBex.Extensions.HostViews
Imports DalraBex.Extensions.Contracts

''' <summary>
''' Wraps a host-side IRibbonButton as a contract, for a button the host writes into an
''' extension's button list. ContractBase supplies the lifetime handling.
''' </summary>
<HostAdapter()>
Public Class RibbonButtonViewToContract
    Inherits ContractBase
    Implements IRibbonButtonContract

    Public Sub New(view As IRibbonButton)
        _view = view
    End Sub

    Private _view As IRibbonButton

    Public ReadOnly Property Caption As String Implements IRibbonButtonContract.Caption
        Get
            Return _view.Caption
        End Get
    End Property

    ''' <summary>
    ''' RibbonButtonHostAdapter.ContractToViewAdapter uses this to unwrap an in-domain round trip
    ''' back to the original view.
    ''' </summary>
    Public Function GetSourceView() As IRibbonButton
        Return _view
    End Function
End Class
