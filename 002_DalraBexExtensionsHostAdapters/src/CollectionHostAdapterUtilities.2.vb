' Turns a list contract of ribbon button contracts into a host-side list of ribbon button views
' and back. It gives CollectionAdapters the per-element converters from RibbonButtonHostAdapter.
Imports System.AddIn
Imports System.AddIn.Contract
Imports System.AddIn.Pipeline
Imports DalraBex.Extensions.Contracts
Imports DalraBex.Extensions.HostViews

Public Class CollectionHostAdapterUtilities
    Public Shared Function RibbonButtonIListContractToIList(ByVal collection As IListContract(Of IRibbonButtonContract)) As IList(Of IRibbonButton)
        ' Converters for both directions are supplied. Items read from the list become views, and
        ' items written through the returned list are turned back into contracts.
        Return CollectionAdapters.ToIList(Of IRibbonButtonContract, IRibbonButton)(collection, AddressOf RibbonButtonHostAdapter.ContractToViewAdapter, AddressOf RibbonButtonHostAdapter.ViewToContractAdapter)
    End Function

    Public Shared Function RibbonButtonIListToIListContract(ByVal collection As IList(Of IRibbonButton)) As IListContract(Of IRibbonButtonContract)
        Return CollectionAdapters.ToIListContract(Of IRibbonButton, IRibbonButtonContract)(collection, AddressOf RibbonButtonHostAdapter.ViewToContractAdapter, AddressOf RibbonButtonHostAdapter.ContractToViewAdapter)
    End Function
End Class
