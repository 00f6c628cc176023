' Stands in for Google.Maps.Geocoding (GeocodingRequest, GeocodingService, GeocodeResponse, Result)
' of the Google Maps client library. Addresses are looked up in a gazetteer file named by the
' application setting "Google.Maps.Gazetteer" or else the environment variable
' GOOGLE_MAPS_GAZETTEER. Each line of that file is tab-separated:
'   address  latitude  longitude  [address types, comma-separated]  [location type]  [partial match]
' The address is compared without regard to case, commas or runs of spaces. Types and location
' type take the names of AddressType and LocationType (default StreetAddress and Rooftop). Every
' line whose address matches gives one result, in file order. Lines starting with # are comments.
Imports System.Configuration
Imports System.Globalization
Imports System.IO
Imports Google.Maps.Shared

Namespace Google.Maps.Geocoding

    Public Class GeocodingRequest
        Public Property Address As String
        Public Property Sensor As Boolean
    End Class

    Public Class Result
        Public Property FormattedAddress As String
        Public Property PartialMatch As Boolean
        Public Property Types As AddressType() = New AddressType() {}
        Public Property Geometry As Geometry
    End Class

    Public Class GeocodeResponse
        Public Property Status As ServiceResponseStatus
        Public Property Results As Result() = New Result() {}
    End Class

    Public Class GeocodingService

        Public Const GazetteerSettingName As String = "Google.Maps.Gazetteer"
        Public Const GazetteerVariableName As String = "GOOGLE_MAPS_GAZETTEER"

        Public Function GetResponse(request As GeocodingRequest) As GeocodeResponse
            If request Is Nothing Then Throw New ArgumentNullException(NameOf(request))
            If GoogleSigned.SigningInstance Is Nothing Then
                Return New GeocodeResponse With {.Status = ServiceResponseStatus.RequestDenied}
            End If
            If String.IsNullOrWhiteSpace(request.Address) Then
                Return New GeocodeResponse With {.Status = ServiceResponseStatus.InvalidRequest}
            End If

            Dim path As String = ConfigurationManager.AppSettings(GazetteerSettingName)
            If String.IsNullOrEmpty(path) Then path = Environment.GetEnvironmentVariable(GazetteerVariableName)
            If String.IsNullOrEmpty(path) OrElse Not File.Exists(path) Then
                Throw New InvalidOperationException("The geocoding service could not be reached: no gazetteer file is set.")
            End If

            Dim wanted As String = Normalize(request.Address)
            Dim results As New List(Of Result)
            For Each line As String In File.ReadAllLines(path)
                If line.Trim().Length = 0 OrElse line.TrimStart().StartsWith("#") Then Continue For
                Dim fields As String() = line.Split(ControlChars.Tab)
                If fields.Length < 3 OrElse Normalize(fields(0)) <> wanted Then Continue For

                Dim result As New Result With {
                    .FormattedAddress = fields(0).Trim(),
                    .Geometry = New Geometry With {
                        .Location = New LatLng(Double.Parse(fields(1), CultureInfo.InvariantCulture), Double.Parse(fields(2), CultureInfo.InvariantCulture)),
                        .LocationType = LocationType.Rooftop
                    },
                    .Types = New AddressType() {AddressType.StreetAddress}
                }
                If fields.Length > 3 AndAlso fields(3).Trim().Length > 0 Then
                    result.Types = fields(3).Split(","c).Select(Function(t) DirectCast([Enum].Parse(GetType(AddressType), t.Trim(), True), AddressType)).ToArray()
                End If
                If fields.Length > 4 AndAlso fields(4).Trim().Length > 0 Then
                    result.Geometry.LocationType = DirectCast([Enum].Parse(GetType(LocationType), fields(4).Trim(), True), LocationType)
                End If
                If fields.Length > 5 AndAlso fields(5).Trim().Length > 0 Then
                    result.PartialMatch = Boolean.Parse(fields(5).Trim())
                End If
                results.Add(result)
            Next

            Return New GeocodeResponse With {
                .Status = If(results.Count > 0, ServiceResponseStatus.Ok, ServiceResponseStatus.ZeroResults),
                .Results = results.ToArray()
            }
        End Function

        Private Shared Function Normalize(address As String) As String
            Return String.Join(" ", address.Replace(",", " ").Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)).ToUpperInvariant()
        End Function

    End Class

End Namespace
