''' <summary>
''' OriginalVersion is typed Object, so callers must cast the stored copy.
''' </summary>
Public Interface IComparableObject

#Region "Properties "

    'Temporarily store the original version of an object when comparing to find changes
    <ComparisonIgnore()> Property OriginalVersion() As Object

#End Region

End Interface
