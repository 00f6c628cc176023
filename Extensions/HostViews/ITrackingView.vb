''' <summary>
''' The host's view of a tracking extension.
''' </summary>
Public Interface ITrackingView

    ReadOnly Property ContextMenuButton As IContextMenuButton
    Property NumberGenerator As INumberGenerator
    ReadOnly Property RibbonButtons As IList(Of IRibbonButton)
    ReadOnly Property RibbonPageGroupCaption As String
    ReadOnly Property RibbonPageGroupDescription As String

    ''' <summary>
    ''' Of the three views, only the tracking view's Initialize takes an extension path.
    ''' TrackingView.InitializeInternal receives the same arguments, and its second overload adds
    ''' the web service URL.
    ''' </summary>
    Sub Initialize(extensionName As String, extensionID As Guid, extensionPath As String, connectionString As String)
    Sub Initialize(extensionName As String, extensionID As Guid, extensionPath As String, connectionString As String, webServiceURL As String)
    ''' <summary>
    ''' Unlike the buttons and captions, the selection is settable. The SDK base holds it as
    ''' SelectedOrderGuids.
    ''' </summary>
    Property SelectedOrders As IList(Of Guid)

    Property ClientFunctions As IClientFunctions
    Property ServerFunctions As IServerFunctions
End Interface
