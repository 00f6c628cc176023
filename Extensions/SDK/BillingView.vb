Imports System.AddIn.Pipeline

''' <summary>
''' Base of a billing extension, with an invoice half and a payment half: buttons, context menu
''' button, ribbon page group text, export column and initialized flag for each. The extension
''' ID is a String. The pipeline sets the extension's name, ID, connection string and web
''' service URL before Initialize runs.
''' </summary>
<AddInBase()>
Public MustInherit Class BillingView

    Public ReadOnly Property ExtensionName As String
    Public ReadOnly Property ExtensionID As String
    Public ReadOnly Property ConnectionString As String
    Public ReadOnly Property WebServiceURL As String

    Public ReadOnly Property InvoiceButtons As IList(Of IRibbonButton) = New List(Of IRibbonButton)
    Public Property InvoiceContextMenuButton As IContextMenuButton
    Public Property InvoiceRibbonPageGroupCaption As String
    Public Property InvoiceRibbonPageGroupDescription As String
    Public Property InvoiceExportColumnName As String
    Public Property ShowInvoiceExportColumn As Boolean
    Public Property InvoiceExtensionInitialized As Boolean
    Public Property SelectedInvoiceGuids As IList(Of Guid)

    Public ReadOnly Property PaymentButtons As IList(Of IRibbonButton) = New List(Of IRibbonButton)
    Public Property PaymentContextMenuButton As IContextMenuButton
    Public Property PaymentRibbonPageGroupCaption As String
    Public Property PaymentRibbonPageGroupDescription As String
    Public Property PaymentExportColumnName As String
    Public Property ShowPaymentExportColumn As Boolean
    Public Property PaymentExtensionInitialized As Boolean
    Public Property SelectedPaymentGuids As IList(Of Guid)

    Public Property NumberGenerator As INumberGenerator
    Public Property ClientFunctions As IClientFunctions
    Public Property ServerFunctions As IServerFunctions

    ''' <summary>
    ''' Called by the pipeline just before Initialize.
    ''' </summary>
    Public Sub InitializeInternal(extensionName As String, extensionID As String, connectionString As String)
        _ExtensionName = extensionName
        _ExtensionID = extensionID
        _ConnectionString = connectionString
    End Sub

    Public Sub InitializeInternal(extensionName As String, extensionID As String, connectionString As String, webServiceURL As String)
        InitializeInternal(extensionName, extensionID, connectionString)
        _WebServiceURL = webServiceURL
    End Sub

    ''' <summary>
    ''' The extension's own start-up code.
    ''' </summary>
    Public MustOverride Sub Initialize()

End Class
