''' <summary>
''' Marker attribute with no data members, allowed on any kind of code element.
''' </summary>
<AttributeUsage(AttributeTargets.All)>
Public NotInheritable Class ComparisonIgnoreAttribute
    Inherits Attribute
    Public Sub New()
    End Sub
End Class
