''' <summary>
''' The host's view of an independent extension.
''' </summary>
Public Interface IIndependentView

    ''' <summary>
    ''' Unlike the billing and tracking views, this view has no context menu button and no
    ''' selection, and its extension ID is a Guid rather than a String.
    ''' </summary>
    ReadOnly Property Buttons As IList(Of IRibbonButton)
    Property NumberGenerator As INumberGenerator
    ReadOnly Property RibbonPageGroupCaption As String
    ReadOnly Property RibbonPageGroupDescription As String

    Sub Initialize(extensionName As String, extensionID As Guid, connectionString As String)
    Sub Initialize(extensionName As String, extensionID As Guid, connectionString As String, webServiceURL As String)

    Property ClientFunctions As IClientFunctions
    Property ServerFunctions As IServerFunctions
End Interface
