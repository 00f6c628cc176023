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
Public Class NumberGeneratorExtensionAdapter
    ''' <summary>
    ''' Convert a contract into a view. An application domain boundary exists between the 
    ''' contract and this method. Types defined in this assembly should be converted to
    ''' types defined in the companion assembly.
    ''' </summary>
    ''' <param name="contract">IAddIn instance from the Add-In Pipeline. Any
    ''' calls to that interface are proxied across the boundary.</param>
    ''' <returns>Object that implements the INumberGenerator interface.</returns>
    ''' <remarks>Cannot run in partial trust. Can only be called after the add-in token is resolved.</remarks>
    Friend Shared Function ContractToViewAdapter(ByVal contract As INumberGeneratorContract) As INumberGenerator

        'Check if the contract is really just a wrapper for an INumberGenerator
        If Not System.Runtime.Remoting.RemotingServices.IsObjectOutOfAppDomain(contract) Then
            ' Only an object in this domain can be unwrapped, because a proxy's source view lives
            ' in the other domain. The exact type test also stops subclasses from being unwrapped.
            If contract.GetType().Equals(GetType(NumberGeneratorViewToContract)) Then
                ' Handing back the original view avoids a view, contract, view chain when a
                ' generator returns to the domain that made it.
                Return DirectCast(contract, NumberGeneratorViewToContract).GetSourceView()
            End If
        End If

        'If not then create a view that wraps the contract.
        Return New NumberGeneratorContractToView(contract)
    End Function

    ''' <summary>
    ''' Convert a view into a contract. An application domain boundary exists between the 
    ''' contract and this method. Types defined in this assembly should be converted to
    ''' types defined in the companion assembly.
    ''' </summary>
    ''' <param name="view">INumberGenerator instance from the Add-In Pipeline. Any
    ''' calls to that interface are local to the application domain in which this method
    ''' is called.</param>
    ''' <returns>Object that implements the INumberGeneratorContract interface.</returns>
    ''' <remarks>Cannot run in partial trust. Can only be called after the add-in token is resolved.</remarks>
    Friend Shared Function ViewToContractAdapter(ByVal view As INumberGenerator) As INumberGeneratorContract

        'Check if the view is really just a wrapper for an INumberGeneratorContract
        If Not System.Runtime.Remoting.RemotingServices.IsObjectOutOfAppDomain(view) Then
            ' This mirrors the check above. A view that only wraps a contract gives back that
            ' contract, so the caller gets the original object and not a second adapter.
            If view.GetType().Equals(GetType(NumberGeneratorContractToView)) Then
                Return DirectCast(view, NumberGeneratorContractToView).GetSourceContract
            End If
        End If

        'If not then create a contract that wraps the view.
        Return New NumberGeneratorViewToContract(view)

    End Function

End Class
