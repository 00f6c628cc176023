''' <summary>
''' A context menu button that an extension offers the host.
''' </summary>
Public Interface IContextMenuButton
    ReadOnly Property Caption As String
End Interface
