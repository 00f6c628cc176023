Imports System
Imports System.AddIn
Imports System.AddIn.Pipeline
Imports System.Runtime.Remoting
Imports DalraBex.Extensions.HostViews
Imports DalraBex.Extensions.Contracts

<HostAdapter()>
Public Class NumberGeneratorHostAdapter

    ''' <summary>
    ''' Unwraps only an exact NumberGeneratorViewToContract living in this AppDomain. A proxy or a subclass
    ''' gets a new NumberGeneratorContractToView. So a view-to-contract-to-view round trip returns the
    ''' original view.
    ''' </summary>
    Friend Shared Function ContractToViewAdapter(contract As INumberGeneratorContract) As INumberGenerator
        If Not RemotingServices.IsObjectOutOfAppDomain(contract) AndAlso contract.GetType.Equals(GetType(NumberGeneratorViewToContract)) Then
            Return CType(contract, NumberGeneratorViewToContract).GetSourceView
        Else
            Return New NumberGeneratorContractToView(contract)
        End If
    End Function

    ''' <summary>
    ''' Mirrors the method above for the opposite direction.
    ''' </summary>
    Friend Shared Function ViewToContractAdapter(view As INumberGenerator) As INumberGeneratorContract
        If Not RemotingServices.IsObjectOutOfAppDomain(view) AndAlso view.GetType.Equals(GetType(NumberGeneratorContractToView)) Then
            Return CType(view, NumberGeneratorContractToView).GetSourceContract
        Else
            Return New NumberGeneratorViewToContract(view)
        End If
    End Function
End Class
