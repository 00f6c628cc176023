' Decides how server function objects cross between host views and contracts. It unwraps an
' adapter it made earlier rather than stacking a second adapter on top.
Imports System
Imports System.AddIn
Imports System.AddIn.Pipeline
Imports System.Runtime.Remoting
Imports DalraBex.Extensions.HostViews
Imports DalraBex.Extensions.Contracts

<HostAdapter()>
Public Class ServerFunctionsHostAdapter

    Friend Shared Function ContractToViewAdapter(contract As IServerFunctionsContract) As IServerFunctions
        ' The out-of-domain check runs first, and AndAlso stops there for remote proxies. Only a
        ' local object whose exact type is ServerFunctionsViewToContract is unwrapped, so a round
        ' trip of view to contract to view gives back the original view.
        If Not RemotingServices.IsObjectOutOfAppDomain(contract) AndAlso contract.GetType.Equals(GetType(ServerFunctionsViewToContract)) Then
            Return CType(contract, ServerFunctionsViewToContract).GetSourceView
        Else
            Return New ServerFunctionsContractToView(contract)
        End If
    End Function

    Friend Shared Function ViewToContractAdapter(view As IServerFunctions) As IServerFunctionsContract
        ' Mirrors the check above: an in-domain ServerFunctionsContractToView yields its source
        ' contract, and anything else, including a subclass, gets a new wrapper.
        If Not RemotingServices.IsObjectOutOfAppDomain(view) AndAlso view.GetType.Equals(GetType(ServerFunctionsContractToView)) Then
            Return CType(view, ServerFunctionsContractToView).GetSourceContract
        Else
            Return New ServerFunctionsViewToContract(view)
        End If
    End Function
End Class
