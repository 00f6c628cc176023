Public Interface IBranchable
    ''' <summary>
    ''' The record's ID, by which the branch assignments find it.
    ''' </summary>
    Property ID As Guid
    ''' <summary>
    ''' One plain string; this interface enforces no format on it.
    ''' </summary>
    Property Branches As String
End Interface
