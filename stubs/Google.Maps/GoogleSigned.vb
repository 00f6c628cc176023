' Stands in for Google.Maps.GoogleSigned and Google.Maps.ServiceResponseStatus of the Google Maps
' client library: the key is kept, but no request leaves this machine.
Namespace Google.Maps

    Public Class GoogleSigned

        Public Sub New(apiKey As String)
            Me.ApiKey = apiKey
        End Sub

        Public ReadOnly Property ApiKey As String

        ''' <summary>
        ''' The signing key every service uses from now on.
        ''' </summary>
        Public Shared Property SigningInstance As GoogleSigned

        Public Shared Sub AssignAllServices(signingInstance As GoogleSigned)
            GoogleSigned.SigningInstance = signingInstance
        End Sub

    End Class

    Public Enum ServiceResponseStatus
        Unknown = 0
        Ok
        ZeroResults
        OverQueryLimit
        RequestDenied
        InvalidRequest
    End Enum

    Public Class LatLng
        Public Sub New(latitude As Double, longitude As Double)
            Me.Latitude = latitude
            Me.Longitude = longitude
        End Sub

        Public ReadOnly Property Latitude As Double
        Public ReadOnly Property Longitude As Double
    End Class

    Public Class Geometry
        Public Property Location As LatLng
        Public Property LocationType As [Shared].LocationType
    End Class

End Namespace

Namespace Google.Maps.Shared

    Public Enum AddressType
        Unknown = 0
        StreetAddress
        Route
        Intersection
        Political
        Country
        AdministrativeAreaLevel1
        AdministrativeAreaLevel2
        Locality
        Sublocality
        Neighborhood
        Premise
        Subpremise
        PostalCode
        PointOfInterest
    End Enum

    Public Enum LocationType
        Unknown = 0
        Rooftop
        RangeInterpolated
        GeometricCenter
        Approximate
    End Enum

End Namespace
