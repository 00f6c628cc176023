Imports System.AddIn.Contract
Imports System.AddIn.Pipeline

''' <summary>
''' Contract of an independent extension: one button list and its ribbon page group, with no
''' context menu and no selected records.
''' </summary>
<AddInContract()>
Public Interface IIndependentContract
    Inherits IContract

    ReadOnly Property Buttons As IListContract(Of IRibbonButtonContract)
    Property NumberGenerator As INumberGeneratorContract
    ReadOnly Property RibbonPageGroupCaption As String
    ReadOnly Property RibbonPageGroupDescription As String

    Sub Initialize(extensionName As String, extensionID As Guid, connectionString As String)
    Sub Initialize(extensionName As String, extensionID As Guid, connectionString As String, webServiceURL As String)

    Property ClientFunctions As IClientFunctionsContract
    Property ServerFunctions As IServerFunctionsContract
End Interface
