Imports System.AddIn.Pipeline
Imports System.AddIn.Pipeline.CollectionAdapters
Imports DalraBex.Extensions.SDK
Imports DalraBex.Extensions.Contracts

''' <summary>
''' If the object passed to the ContractToViewAdapter is already a view we can just
''' re-use it. If it is a contract we need to create the view from the contract.
''' </summary>
''' <remarks>Objects passed to this method are always within the app domain of the 
''' Add-In.</remarks>
<AddInAdapter()> _
Public Class ServerFunctionsExtensionAdapter

    ''' <summary>
    ''' Convert a contract into a view. An application domain boundary exists between the 
    ''' contract and this method. Types defined in this assembly should be converted to
    ''' types defined in the companion assembly.
    ''' </summary>
    ''' <param name="contract">IAddIn instance from the Add-In Pipeline. Any
    ''' calls to that interface are proxied across the boundary.</param>
    ''' <returns>Object that implements the IServerFunctions interface.</returns>
    ''' <remarks>Cannot run in partial trust. Can only be called after the add-in token is resolved.</remarks>
    Friend Shared Function ContractToViewAdapter(ByVal contract As IServerFunctionsContract) As IServerFunctions

        'Check if the contract is really just a wrapper for an IServerFunctions
        If Not System.Runtime.Remoting.RemotingServices.IsObjectOutOfAppDomain(contract) Then
            ' The unwrap applies only to an object in this domain whose type is exactly
            ' ServerFunctionsViewToContract. A proxy or a subclass is wrapped instead.
            If contract.GetType().Equals(GetType(ServerFunctionsViewToContract)) Then
                ' Returning the source view keeps a round trip from building a view, contract,
                ' view chain.
                Return DirectCast(contract, ServerFunctionsViewToContract).GetSourceView
            End If
        End If

        'If not then create a view that wraps the contract.
        Return New ServerFunctionsContractToView(contract)
    End Function

    ''' <summary>
    ''' Convert a view into a contract. An application domain boundary exists between the 
    ''' contract and this method. Types defined in this assembly should be converted to
    ''' types defined in the companion assembly.
    ''' </summary>
    ''' <param name="view">IServerFunctions instance from the Add-In Pipeline. Any
    ''' calls to that interface are local to the application domain in which this method
    ''' is called.</param>
    ''' <returns>Object that implements the IServerFunctionsContract interface.</returns>
    ''' <remarks>Cannot run in partial trust. Can only be called after the add-in token is resolved.</remarks>
    Friend Shared Function ViewToContractAdapter(ByVal view As IServerFunctions) As IServerFunctionsContract

        'Check if the view is really just a wrapper for an IServerFunctionsContract
        If Not System.Runtime.Remoting.RemotingServices.IsObjectOutOfAppDomain(view) Then
            ' A view that only wraps a contract returns that contract, so crossing back yields the
            ' original object rather than a new adapter.
            If view.GetType().Equals(GetType(ServerFunctionsContractToView)) Then
                Return DirectCast(view, ServerFunctionsContractToView).GetSourceContract
            End If
        End If

        'If not then create a contract that wraps the view.
        Return New ServerFunctionsViewToContract(view)

    End Function

End Class
