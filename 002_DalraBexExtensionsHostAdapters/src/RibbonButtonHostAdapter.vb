Imports System
Imports System.AddIn
Imports System.AddIn.Pipeline
Imports System.Runtime.Remoting
Imports DalraBex.Extensions.HostViews
Imports DalraBex.Extensions.Contracts

<HostAdapter()>
Public Class RibbonButtonHostAdapter

    ''' <summary>
    ''' Unwraps only an exact RibbonButtonViewToContract living in this AppDomain. A proxy or a subclass
    ''' gets a new RibbonButtonContractToView. So a view-to-contract-to-view round trip returns the
    ''' original view.
    ''' </summary>
    Friend Shared Function ContractToViewAdapter(contract As IRibbonButtonContract) As IRibbonButton
        If Not RemotingServices.IsObjectOutOfAppDomain(contract) AndAlso contract.GetType.Equals(GetType(RibbonButtonViewToContract)) Then
            Return CType(contract, RibbonButtonViewToContract).GetSourceView
        Else
            Return New RibbonButtonContractToView(contract)
        End If
    End Function

    ''' <summary>
    ''' Mirrors the method above for the opposite direction.
    ''' </summary>
    Friend Shared Function ViewToContractAdapter(view As IRibbonButton) As IRibbonButtonContract
        If Not RemotingServices.IsObjectOutOfAppDomain(view) AndAlso view.GetType.Equals(GetType(RibbonButtonContractToView)) Then
            Return CType(view, RibbonButtonContractToView).GetSourceContract
        Else
            Return New RibbonButtonViewToContract(view)
        End If
    End Function
End Class
