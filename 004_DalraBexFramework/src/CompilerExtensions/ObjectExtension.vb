Option Compare Text

Imports System.IO
Imports System.Reflection
Imports System.Runtime.Serialization

Namespace CompilerExtensions
    Public Module ObjectExtension

        ''' <summary>
        ''' Updates similar named properties in a different object instance. (Port changes from parent to child state objects)
        ''' </summary>
        ''' <typeparam name="T1">Original type</typeparam>
        ''' <typeparam name="T2">Destination type</typeparam>
        ''' <param name="origin">Original instance</param>
        ''' <param name="destination">Destination instance (must be instantiated before calling)</param>
        <System.Runtime.CompilerServices.Extension()>
        Public Sub CloneProperties(Of T1, T2)(ByVal origin As T1, ByVal destination As T2)
            If destination Is Nothing Then Throw New ArgumentNullException("destination", "Destination object must first be instantiated.")

            '# Cycle through destination object's properties and paste values from origin object
            Dim destinationProperties As PropertyInfo() = destination.[GetType]().GetProperties()

            For Each destinationProperty As PropertyInfo In destinationProperties
                '# Make sure destination property must be settable before assigning to Origin object value
                If Not origin Is Nothing AndAlso destinationProperty.CanWrite Then
                    '# Now cycle through properties of the Origin object, to see if there is a match by name
                    For Each originProperty As PropertyInfo In origin.[GetType]().GetProperties()
                        ' Option Compare Text makes this name comparison case-insensitive, so
                        ' "Name" also matches "NAME".
                        If originProperty.CanRead AndAlso originProperty.Name = destinationProperty.Name AndAlso originProperty.PropertyType Is destinationProperty.PropertyType Then
                            '# Types and names match, attempt a transfer of values
                            destinationProperty.SetValue(destination, originProperty.GetValue(origin, Nothing), Nothing)
                        End If
                    Next
                End If
            Next
        End Sub


        ''' <summary>
        ''' The type must be serializable by DataContractSerializer. The known types let time-zone
        ''' adjustment rules and transition times round-trip inside the graph.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Function DeepClone(Of T)(ByVal a As T) As T
            '# Clone the object itself
            If a Is Nothing Then Return Nothing

            Dim knownTypes As New Generic.List(Of Type)
            knownTypes.Add(GetType(TimeZoneInfo.AdjustmentRule()))
            knownTypes.Add(GetType(TimeZoneInfo.TransitionTime))
            knownTypes.Add(GetType(DayOfWeek))
            Dim ser = New DataContractSerializer(a.GetType, knownTypes)

            Using stream = New MemoryStream()
                ser.WriteObject(stream, a)
                ' Rewind so ReadObject starts at the beginning of what WriteObject just wrote.
                stream.Position = 0
                Return DirectCast(ser.ReadObject(stream), T)
            End Using
        End Function


        ''' <summary>
        ''' Mutates and returns the same instance, treating every DateTime property as UTC, so
        ''' calling it twice shifts the dates twice. A DateTime of Local kind makes
        ''' ConvertTimeFromUtc throw.
        ''' </summary>
        Public Function ConvertDatePropertiesByTimeZone(Of T)(dalrabexFrameworkObject As T, tz As TimeZoneInfo) As T
            For Each objectProperty As PropertyInfo In dalrabexFrameworkObject.GetType.GetProperties
                '# Retrieve date property type (not possible to Cast Object to Generic Type!)
                If objectProperty.PropertyType Is GetType(DateTime) Then objectProperty.SetValue(dalrabexFrameworkObject, TimeZoneInfo.ConvertTimeFromUtc(DirectCast(objectProperty.GetValue(dalrabexFrameworkObject, Nothing), DateTime), tz), Nothing)
                ' ItemState properties are converted recursively, and the value must not be
                ' Nothing.
                If objectProperty.PropertyType Is GetType(ItemState) Then objectProperty.SetValue(dalrabexFrameworkObject, ConvertDatePropertiesByTimeZone(Of ItemState)(objectProperty.GetValue(dalrabexFrameworkObject, Nothing), tz), Nothing)

                '# Dig down and handle inherited class properties
                If Not objectProperty.PropertyType.IsValueType AndAlso Not objectProperty.PropertyType.BaseType Is Nothing Then
                    Try
                        For Each p In objectProperty.PropertyType.BaseType.GetProperties()
                            If p.PropertyType Is GetType(DateTime) Then
                                If objectProperty.GetValue(dalrabexFrameworkObject, Nothing) IsNot Nothing Then p.SetValue(objectProperty.GetValue(dalrabexFrameworkObject, Nothing), TimeZoneInfo.ConvertTimeFromUtc(DirectCast(p.GetValue(objectProperty.GetValue(dalrabexFrameworkObject, Nothing), Nothing), DateTime), tz), Nothing)
                            End If
                        Next
                    Catch
                    End Try
                End If
            Next

            Return dalrabexFrameworkObject
        End Function


    End Module

End Namespace
