Public Interface IBranchable
    ''' <summary>
    ''' One plain string; this interface enforces no format on it.
    ''' </summary>
    Property Branches As String
End Interface
