''' <summary>
''' The client functions the host hands to an extension. The adapters only pass them through,
''' so the view carries no members of its own.
''' </summary>
Public Interface IClientFunctions
End Interface
