Imports System
Imports System.AddIn
Imports System.AddIn.Pipeline
Imports System.Runtime.Remoting
Imports DalraBex.Extensions.HostViews
Imports DalraBex.Extensions.Contracts

<HostAdapter()>
Public Class ClientFunctionsHostAdapter

    ''' <summary>
    ''' Unwraps only an exact ClientFunctionsViewToContract living in this AppDomain. A proxy or a subclass
    ''' gets a new ClientFunctionsContractToView. So a view-to-contract-to-view round trip returns the
    ''' original view.
    ''' </summary>
    Friend Shared Function ContractToViewAdapter(contract As IClientFunctionsContract) As IClientFunctions
        If Not RemotingServices.IsObjectOutOfAppDomain(contract) AndAlso contract.GetType.Equals(GetType(ClientFunctionsViewToContract)) Then
            Return CType(contract, ClientFunctionsViewToContract).GetSourceView
        Else
            Return New ClientFunctionsContractToView(contract)
        End If
    End Function

    ''' <summary>
    ''' Mirrors the method above for the opposite direction.
    ''' </summary>
    Friend Shared Function ViewToContractAdapter(view As IClientFunctions) As IClientFunctionsContract
        If Not RemotingServices.IsObjectOutOfAppDomain(view) AndAlso view.GetType.Equals(GetType(ClientFunctionsContractToView)) Then
            Return CType(view, ClientFunctionsContractToView).GetSourceContract
        Else
            Return New ClientFunctionsViewToContract(view)
        End If
    End Function
End Class
