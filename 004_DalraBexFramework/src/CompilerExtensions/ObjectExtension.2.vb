Option Compare Text

Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Runtime.Serialization

Namespace CompilerExtensions

    ''' <summary> Object extension methods.</summary>
    Public Module ObjectExtension

        ''' <summary> Clone properties.</summary>
        ''' <typeparam name="T1"> Generic type parameter.</typeparam>
        ''' <typeparam name="T2"> Generic type parameter.</typeparam>
        ''' <param name="origin">      The origin to extend.</param>
        ''' <param name="destination"> Destination for the.</param>
        <Extension()>
        Public Sub CloneProperties(Of T1, T2)(ByVal origin As T1, ByVal destination As T2)

            ' The check runs before the loop. A Nothing origin leaves destination untouched
            ' without error.
            If destination Is Nothing Then _
                Throw New ArgumentNullException("destination", "Destination object must first be instantiated.")


            ' Option Compare Text makes the name match case-insensitive. The types must be
            ' identical, so Integer does not copy to Long or Integer?. Values are assigned as they
            ' are, so reference-type properties end up shared by both objects.
            For Each p As System.Reflection.PropertyInfo In destination.GetType().GetProperties()
                If Not (origin Is Nothing) AndAlso p.CanWrite Then
                    For Each op As System.Reflection.PropertyInfo In origin.GetType().GetProperties()
                        If op.CanRead AndAlso op.Name = p.Name AndAlso op.PropertyType Is p.PropertyType Then
                            p.SetValue(destination, op.GetValue(origin, Nothing), Nothing)
                        End If
                    Next
                End If
            Next

        End Sub

        ''' <summary> Performs a deep copy.</summary>
        ''' <remarks> Turns out the Timezone Info class won't clone!!!!!</remarks>
        ''' <typeparam name="T">  Generic type parameter.</typeparam>
        ''' <param name="a"> The.</param>
        ''' <returns> T.</returns>
        <Extension()> _
        Public Function DeepClone(Of T)(ByVal a As T) As T

            ' These types are registered so that TimeZoneInfo data held inside an object can
            ' round-trip through the serializer.
            Dim knownTypeCollection = New List(Of Type)
            knownTypeCollection.Add(GetType(TimeZoneInfo.AdjustmentRule()))
            knownTypeCollection.Add(GetType(TimeZoneInfo.TransitionTime))
            knownTypeCollection.Add(GetType(DayOfWeek))

            ' The serializer is built for the runtime type, so a must not be Nothing and its type
            ' must be serializable by DataContractSerializer.
            Dim dcs As DataContractSerializer = New DataContractSerializer(a.GetType(), knownTypeCollection)
            Using ms = New MemoryStream()
                dcs.WriteObject(ms, a)
                ' Rewind so ReadObject starts at the beginning of what was just written.
                ms.Position = 0
                Return CType(dcs.ReadObject(ms), T)
            End Using

        End Function

        ''' <summary> Converts the one of the DalraBex framework data objects dates from UTC to a destination timezone.</summary>
        ''' <typeparam name="T"> Generic object type.</typeparam>
        ''' <param name="dalrabexFrameworkObject"> The dalrabexFrameworkObject to convert.</param>
        ''' <param name="tz">                    Target Timezone for the dates.</param>
        ''' <returns> T.</returns>
        <Extension()>
        Public Function ConvertDatePropertiesByTimeZone(Of T)(ByVal dalrabexFrameworkObject As T, ByVal tz As TimeZoneInfo) As T

            ' The object is changed in place and also returned. Every DateTime property is treated
            ' as UTC, so calling this twice shifts the values twice.
            For Each p As Reflection.PropertyInfo In dalrabexFrameworkObject.GetType().GetProperties
                If p.PropertyType Is GetType(DateTime) Then
                    p.SetValue(dalrabexFrameworkObject, TimeZoneInfo.ConvertTimeFromUtc(DirectCast(p.GetValue(dalrabexFrameworkObject, Nothing), DateTime), tz), Nothing)
                End If
                'Derived Date object from Base Data Object ItemState
                If p.PropertyType Is GetType(ItemState) Then
                    ' The converted ItemState is assigned back to the property.
                    p.SetValue(dalrabexFrameworkObject, DirectCast(p.GetValue(dalrabexFrameworkObject, Nothing), ItemState).ConvertDatePropertiesByTimeZone(tz), Nothing)
                End If
                ' This goes one level down: DateTime properties declared on the base type of a
                ' reference-type property are converted on the nested object. Any failure here,
                ' such as a Nothing nested object, is swallowed, so the remaining properties are
                ' still processed.
                If Not p.PropertyType.IsValueType AndAlso p.PropertyType.BaseType IsNot Nothing Then
                    Try
                        For Each pi As Reflection.PropertyInfo In p.PropertyType.BaseType.GetProperties
                            If pi.PropertyType Is GetType(DateTime) Then
                                pi.SetValue(p.GetValue(dalrabexFrameworkObject, Nothing), TimeZoneInfo.ConvertTimeFromUtc(DirectCast(pi.GetValue(p.GetValue(dalrabexFrameworkObject, Nothing), Nothing), DateTime), tz), Nothing)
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
