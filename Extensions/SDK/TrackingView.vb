Imports System.AddIn.Pipeline

''' <summary>
''' Base of a tracking extension. The extension fills in its buttons and ribbon page group text
''' and overrides Initialize. The pipeline sets the extension's name, ID, path, connection string
''' and web service URL before Initialize runs, and sets the selected orders, number generator,
''' client and server functions when the host hands them over.
''' </summary>
<AddInBase()>
Public MustInherit Class TrackingView

    Public ReadOnly Property ExtensionName As String
    Public ReadOnly Property ExtensionID As Guid
    Public ReadOnly Property ExtensionPath As String
    Public ReadOnly Property ConnectionString As String
    Public ReadOnly Property WebServiceURL As String

    Public ReadOnly Property Buttons As IList(Of IRibbonButton) = New List(Of IRibbonButton)
    Public Property ContextMenuButton As IContextMenuButton
    Public Property RibbonPageGroupCaption As String
    Public Property RibbonPageGroupDescription As String

    Public Property SelectedOrderGuids As IList(Of Guid)
    Public Property NumberGenerator As INumberGenerator
    Public Property ClientFunctions As IClientFunctions
    Public Property ServerFunctions As IServerFunctions

    ''' <summary>
    ''' Called by the pipeline just before Initialize, so the values are in place when the
    ''' extension's own Initialize runs.
    ''' </summary>
    Public Sub InitializeInternal(extensionName As String, extensionID As Guid, extensionPath As String, connectionString As String)
        _ExtensionName = extensionName
        _ExtensionID = extensionID
        _ExtensionPath = extensionPath
        _ConnectionString = connectionString
    End Sub

    Public Sub InitializeInternal(extensionName As String, extensionID As Guid, extensionPath As String, connectionString As String, webServiceURL As String)
        InitializeInternal(extensionName, extensionID, extensionPath, connectionString)
        _WebServiceURL = webServiceURL
    End Sub

    ''' <summary>
    ''' The extension's own start-up code.
    ''' </summary>
    Public MustOverride Sub Initialize()

End Class
