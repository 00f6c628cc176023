Imports System.Runtime.Serialization

''' <summary>
''' Lets a BinaryFormatter build only the types that this library's stored objects and data sets
''' are made of: this library's own types, data sets, value types, the standard collections,
''' Version and time zones. Any other type named in the data stops the read with a
''' SerializationException before an object of it is made.
''' </summary>
Public NotInheritable Class KnownTypesBinder
    Inherits SerializationBinder

    Public Overrides Function BindToType(assemblyName As String, typeName As String) As Type
        Dim boundType As Type = Type.GetType(typeName & ", " & assemblyName, False)
        If boundType Is Nothing OrElse Not IsKnown(boundType) Then Throw New SerializationException("The data names a type that is not read: " & typeName)
        Return boundType
    End Function

    Private Shared Function IsKnown(type As Type) As Boolean
        If type.IsArray Then Return IsKnown(type.GetElementType)
        If type.IsGenericType AndAlso Not type.GetGenericArguments.All(AddressOf IsKnown) Then Return False
        Return type.IsValueType OrElse
            type.Assembly Is GetType(KnownTypesBinder).Assembly OrElse
            type.Assembly Is GetType(DataSet).Assembly OrElse
            (type.Assembly Is GetType(Object).Assembly AndAlso (type.Namespace = "System.Collections" OrElse type.Namespace = "System.Collections.Generic")) OrElse
            type Is GetType(Version) OrElse type Is GetType(TimeZoneInfo) OrElse type.DeclaringType Is GetType(TimeZoneInfo)
    End Function
End Class
