Imports System.AddIn.Pipeline

<AddInAdapter()> _
Public Class ContextMenuButtonExtensionAdapter
    ''' <summary>
    ''' Turns an extension's context menu button into a contract. Context menu buttons only go out
    ''' to the host, so there is no contract of the host's to unwrap here.
    ''' </summary>
    Friend Shared Function ViewToContractAdapter(ByVal view As SDK.IContextMenuButton) As Contracts.IContextMenuButtonContract
        Return New ContextMenuButtonViewToContract(view)
    End Function
End Class

''' <summary>
''' Exposes an extension's context menu button as a contract. ContractBase supplies the lifetime
''' handling that objects crossing the boundary need.
''' </summary>
<AddInAdapter()> _
Public Class ContextMenuButtonViewToContract
    Inherits System.AddIn.Pipeline.ContractBase
    Implements DalraBex.Extensions.Contracts.IContextMenuButtonContract

    Private _view As DalraBex.Extensions.SDK.IContextMenuButton

    Public Sub New(ByVal view As SDK.IContextMenuButton)
        _view = view
    End Sub

    Public ReadOnly Property Caption As String Implements Contracts.IContextMenuButtonContract.Caption
        Get
            Return _view.Caption
        End Get
    End Property
End Class
