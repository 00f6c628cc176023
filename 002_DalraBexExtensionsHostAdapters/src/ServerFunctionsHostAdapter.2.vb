' Converts server-function objects between their contract and host-view forms. When an object is
' already one of this assembly's own wrappers, it is unwrapped instead of wrapped a second time,
' so a view handed to an add-in and returned in the same domain comes back as the same view.
Imports System.AddIn
Imports System.AddIn.Contract
Imports System.AddIn.Pipeline
Imports DalraBex.Extensions.Contracts
Imports DalraBex.Extensions.HostViews

<HostAdapter()> _
Public Class ServerFunctionsHostAdapter
    ''' <summary>
    ''' Convert a IServerFunctionsContract to IServerFunctions
    ''' </summary>
    Friend Shared Function ContractToViewAdapter(ByVal contract As IServerFunctionsContract) As IServerFunctions
        ' The out-of-domain test runs first, so a remoting proxy is never type-checked or cast.
        ' The type must match exactly, so a subclass of the wrapper is wrapped again rather than
        ' unwrapped.
        If Not System.Runtime.Remoting.RemotingServices.IsObjectOutOfAppDomain(contract) AndAlso contract.GetType.Equals(GetType(ServerFunctionsViewToContract)) Then
            Return CType(contract, ServerFunctionsViewToContract).GetSourceView
        Else
            Return New ServerFunctionsContractToView(contract)
        End If
    End Function

    ''' <summary>
    ''' Converts a IServerFunctions to IServerFunctionsContract
    ''' </summary>
    Friend Shared Function ViewToContractAdapter(ByVal view As IServerFunctions) As IServerFunctionsContract
        If Not System.Runtime.Remoting.RemotingServices.IsObjectOutOfAppDomain(view) AndAlso view.GetType.Equals(GetType(ServerFunctionsContractToView)) Then
            Return CType(view, ServerFunctionsContractToView).GetSourceContract
        Else
            Return New ServerFunctionsViewToContract(view)
        End If
    End Function
End Class
