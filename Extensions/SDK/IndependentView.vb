Imports System.AddIn.Pipeline

''' <summary>
''' Base of an independent extension: ribbon buttons of its own, not tied to records. The
''' pipeline sets the extension's name, ID, connection string and web service URL before
''' Initialize runs.
''' </summary>
<AddInBase()>
Public MustInherit Class IndependentView

    Public ReadOnly Property ExtensionName As String
    Public ReadOnly Property ExtensionID As Guid
    Public ReadOnly Property ConnectionString As String
    Public ReadOnly Property WebServiceURL As String

    Public ReadOnly Property Buttons As IList(Of IRibbonButton) = New List(Of IRibbonButton)
    Public Property RibbonPageGroupCaption As String
    Public Property RibbonPageGroupDescription As String

    Public Property NumberGenerator As INumberGenerator
    Public Property ClientFunctions As IClientFunctions
    Public Property ServerFunctions As IServerFunctions

    ''' <summary>
    ''' Called by the pipeline just before Initialize.
    ''' </summary>
    Public Sub InitializeInternal(extensionName As String, extensionID As Guid, connectionString As String)
        _ExtensionName = extensionName
        _ExtensionID = extensionID
        _ConnectionString = connectionString
    End Sub

    Public Sub InitializeInternal(extensionName As String, extensionID As Guid, connectionString As String, webServiceURL As String)
        InitializeInternal(extensionName, extensionID, connectionString)
        _WebServiceURL = webServiceURL
    End Sub

    ''' <summary>
    ''' The extension's own start-up code.
    ''' </summary>
    Public MustOverride Sub Initialize()

End Class
