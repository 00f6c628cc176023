Imports System
Imports System.AddIn
Imports System.AddIn.Pipeline
Imports DalraBex.Extensions.HostViews
Imports DalraBex.Extensions.Contracts

<HostAdapter()>
Public Class ContextMenuButtonHostAdapter

    ''' <summary>
    ''' Context menu buttons only come from the extension, so a contract is always wrapped; no
    ''' host object can come back here to be unwrapped.
    ''' </summary>
    Friend Shared Function ContractToViewAdapter(contract As IContextMenuButtonContract) As IContextMenuButton
        Return New ContextMenuButtonContractToView(contract)
    End Function
End Class
