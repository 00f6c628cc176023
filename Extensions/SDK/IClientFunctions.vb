''' <summary>
''' The client functions an extension receives from the host. The adapters only pass them
''' through, so the view carries no members of its own.
''' </summary>
Public Interface IClientFunctions
End Interface
