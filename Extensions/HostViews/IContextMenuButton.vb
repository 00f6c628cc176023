''' <summary>
''' A context menu button of an extension as the host sees it.
''' </summary>
Public Interface IContextMenuButton
    ReadOnly Property Caption As String
End Interface
