Imports System.AddIn.Pipeline
Imports System.AddIn.Contract
Imports DalraBex.Extensions.Contracts
Imports DalraBex.Extensions.SDK

Public Class CollectionExtensionAdapterUtilities

    ''' <summary>
    ''' The returned list contract wraps the view's list, so the first adapter converts buttons
    ''' read from it and the second converts buttons the host writes back.
    ''' </summary>
    Public Shared Function RibbonButtonIListToIListContract(ByVal collection As IList(Of IRibbonButton)) As IListContract(Of IRibbonButtonContract)
        Return CollectionAdapters.ToIListContract(Of IRibbonButton, IRibbonButtonContract)(collection, AddressOf RibbonButtonExtensionAdapter.ViewToContractAdapter, AddressOf RibbonButtonExtensionAdapter.ContractToViewAdapter)
    End Function

End Class
