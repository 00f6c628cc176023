''' <summary>
''' Comparison Ignore Attribute for NUnit Comparison
''' </summary>
''' <remarks></remarks>
<AttributeUsage(AttributeTargets.All)> _
Public Class ComparisonIgnoreAttribute
    Inherits Attribute
End Class
