Imports System.AddIn.Contract
Imports System.AddIn.Pipeline

''' <summary>
''' Contract of a tracking extension: its ribbon and context menu buttons, the selected orders,
''' and the number generator, client and server functions passed between host and extension.
''' </summary>
<AddInContract()>
Public Interface ITrackingContract
    Inherits IContract

    ReadOnly Property ContextMenuButton As IContextMenuButtonContract
    Property NumberGenerator As INumberGeneratorContract
    ReadOnly Property RibbonButtons As IListContract(Of IRibbonButtonContract)
    ReadOnly Property RibbonPageGroupCaption As String
    ReadOnly Property RibbonPageGroupDescription As String

    Sub Initialize(extensionName As String, extensionID As Guid, extensionPath As String, connectionString As String)
    Sub Initialize(extensionName As String, extensionID As Guid, extensionPath As String, connectionString As String, webServiceURL As String)
    Property SelectedOrders As IListContract(Of Guid)

    Property ClientFunctions As IClientFunctionsContract
    Property ServerFunctions As IServerFunctionsContract
End Interface
