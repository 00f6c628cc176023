''' <summary>
''' Exposes an object's earlier copy as OriginalVersion, a property marked ComparisonIgnore.
''' </summary>
Public Interface IComparableObject

    <ComparisonIgnore()> _
    Property OriginalVersion() As Object

End Interface
