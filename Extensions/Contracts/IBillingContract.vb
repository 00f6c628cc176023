Imports System.AddIn.Contract
Imports System.AddIn.Pipeline

''' <summary>
''' Contract of a billing extension. Invoices and payments each have their own context menu
''' button, ribbon buttons, page group text, export column, initialized flag and selection.
''' The extension ID is a String here.
''' </summary>
<AddInContract()>
Public Interface IBillingContract
    Inherits IContract

    ReadOnly Property InvoiceContextMenuButton As IContextMenuButtonContract
    ReadOnly Property InvoiceExportColumnName As String
    ReadOnly Property InvoiceExtensionInitialized As Boolean
    ReadOnly Property InvoiceRibbonButtons As IListContract(Of IRibbonButtonContract)
    ReadOnly Property InvoiceRibbonPageGroupCaption As String
    ReadOnly Property InvoiceRibbonPageGroupDescription As String
    ReadOnly Property ShowInvoiceExportColumn As Boolean
    Property SelectedInvoices As IListContract(Of Guid)

    ReadOnly Property PaymentContextMenuButton As IContextMenuButtonContract
    ReadOnly Property PaymentExportColumnName As String
    ReadOnly Property PaymentExtensionInitialized As Boolean
    ReadOnly Property PaymentRibbonButtons As IListContract(Of IRibbonButtonContract)
    ReadOnly Property PaymentRibbonPageGroupCaption As String
    ReadOnly Property PaymentRibbonPageGroupDescription As String
    ReadOnly Property ShowPaymentExportColumn As Boolean
    Property SelectedPayments As IListContract(Of Guid)

    Sub Initialize(extensionName As String, extensionID As String, connectionString As String)
    Sub Initialize(extensionName As String, extensionID As String, connectionString As String, webServiceURL As String)

    Property NumberGenerator As INumberGeneratorContract
    Property ClientFunctions As IClientFunctionsContract
    Property ServerFunctions As IServerFunctionsContract
End Interface
