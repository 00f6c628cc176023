''' <summary>
''' The host's view of a billing extension, with an invoice half and a payment half.
''' </summary>
Public Interface IBillingView

    ''' <summary>
    ''' The invoice and payment members form two parallel sets; the SDK's BillingView calls the
    ''' button lists InvoiceButtons and PaymentButtons.
    ''' </summary>
    ReadOnly Property InvoiceContextMenuButton As IContextMenuButton
    ReadOnly Property InvoiceExportColumnName As String
    ReadOnly Property InvoiceExtensionInitialized As Boolean
    ReadOnly Property InvoiceRibbonButtons As IList(Of IRibbonButton)
    ReadOnly Property InvoiceRibbonPageGroupCaption As String
    ReadOnly Property InvoiceRibbonPageGroupDescription As String
    ReadOnly Property ShowInvoiceExportColumn As Boolean
    ''' <summary>
    ''' The selection is the only settable invoice member, so it is the one invoice value the host
    ''' can write. The SDK base holds it as SelectedInvoiceGuids.
    ''' </summary>
    Property SelectedInvoices As IList(Of Guid)

    ReadOnly Property PaymentContextMenuButton As IContextMenuButton
    ReadOnly Property PaymentExportColumnName As String
    ReadOnly Property PaymentExtensionInitialized As Boolean
    ReadOnly Property PaymentRibbonButtons As IList(Of IRibbonButton)
    ReadOnly Property PaymentRibbonPageGroupCaption As String
    ReadOnly Property PaymentRibbonPageGroupDescription As String
    ReadOnly Property ShowPaymentExportColumn As Boolean
    Property SelectedPayments As IList(Of Guid)

    ''' <summary>
    ''' The extension ID is a String here, while the other views take a Guid.
    ''' BillingView.InitializeInternal takes the same arguments.
    ''' </summary>
    Sub Initialize(extensionName As String, extensionID As String, connectionString As String)
    Sub Initialize(extensionName As String, extensionID As String, connectionString As String, webServiceURL As String)

    Property NumberGenerator As INumberGenerator
    Property ClientFunctions As IClientFunctions
    Property ServerFunctions As IServerFunctions
End Interface
