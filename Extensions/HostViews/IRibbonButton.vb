''' <summary>
''' A ribbon button of an extension as the host sees it.
''' </summary>
Public Interface IRibbonButton
    ReadOnly Property Caption As String
End Interface
