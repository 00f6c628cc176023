' Converts ribbon button lists between their add-in contract form and their host view form,
' delegating each element's conversion to RibbonButtonHostAdapter.
Imports System.AddIn.Pipeline
Imports System.AddIn.Contract
Imports DalraBex.Extensions.Contracts
Imports DalraBex.Extensions.HostViews

Public Class CollectionHostAdapterUtilities
    Public Shared Function RibbonButtonIListContractToIList(ByVal collection As IListContract(Of IRibbonButtonContract)) As IList(Of IRibbonButton)
        ' Both directions are passed so the returned list can convert items it reads and items it
        ' writes.
        Return CollectionAdapters.ToIList(Of IRibbonButtonContract, IRibbonButton)(collection, AddressOf RibbonButtonHostAdapter.ContractToViewAdapter, AddressOf RibbonButtonHostAdapter.ViewToContractAdapter)
    End Function

    Public Shared Function RibbonButtonIListToIListContract(ByVal collection As IList(Of IRibbonButton)) As IListContract(Of IRibbonButtonContract)
        ' Argument order is reversed from the method above, view-to-contract first.
        Return CollectionAdapters.ToIListContract(Of IRibbonButton, IRibbonButtonContract)(collection, AddressOf RibbonButtonHostAdapter.ViewToContractAdapter, AddressOf RibbonButtonHostAdapter.ContractToViewAdapter)
    End Function

End Class
