''' <summary>
''' A ribbon button that an extension offers the host.
''' </summary>
Public Interface IRibbonButton
    ReadOnly Property Caption As String
End Interface
