' Stands in for System.Device.Location.GeoCoordinate (System.Device.dll of the .NET Framework):
' a point given by latitude and longitude in degrees, and the great-circle distance between two.
Namespace System.Device.Location

    Public Class GeoCoordinate

        ''' <summary>
        ''' The mean radius of the earth in metres that the framework class uses.
        ''' </summary>
        Private Const EarthRadiusMetres As Double = 6376500.0

        Public Sub New(latitude As Double, longitude As Double)
            If Double.IsNaN(latitude) OrElse latitude > 90.0 OrElse latitude < -90.0 Then
                Throw New ArgumentOutOfRangeException(NameOf(latitude), "Argument must be in range of -90 to 90")
            End If
            If Double.IsNaN(longitude) OrElse longitude > 180.0 OrElse longitude < -180.0 Then
                Throw New ArgumentOutOfRangeException(NameOf(longitude), "Argument must be in range of -180 to 180")
            End If
            Me.Latitude = latitude
            Me.Longitude = longitude
        End Sub

        Public ReadOnly Property Latitude As Double

        Public ReadOnly Property Longitude As Double

        ''' <summary>
        ''' Returns the distance in metres along the surface of the earth (haversine formula).
        ''' </summary>
        Public Function GetDistanceTo(other As GeoCoordinate) As Double
            If other Is Nothing Then Throw New ArgumentNullException(NameOf(other))

            Dim lat1 As Double = Latitude * (Math.PI / 180.0)
            Dim lat2 As Double = other.Latitude * (Math.PI / 180.0)
            Dim dLat As Double = lat2 - lat1
            Dim dLng As Double = (other.Longitude - Longitude) * (Math.PI / 180.0)
            Dim a As Double = Math.Pow(Math.Sin(dLat / 2.0), 2.0) + Math.Cos(lat1) * Math.Cos(lat2) * Math.Pow(Math.Sin(dLng / 2.0), 2.0)
            Return EarthRadiusMetres * (2.0 * Math.Atan2(Math.Sqrt(a), Math.Sqrt(1.0 - a)))
        End Function

    End Class

End Namespace
