Imports System.IO
Imports DalraBex.DataUtilities
Imports DalraBex.Framework
Imports DalraBex.Framework.ClientDataAccess
Imports Xunit

''' <summary>
''' Geocoding and routing. Addresses are geocoded by the Google Maps stand-in, which answers
''' from a gazetteer file that the test writes and names in GOOGLE_MAPS_GAZETTEER, or by the
''' company server stand-in, which answers from its own gazetteer table.
''' </summary>
<Collection(TestDataFile.CollectionName)>
Public Class GeocodingTests

    ''' <summary>
    ''' Builds a Washington, DC destination with a fresh ID and saves it through Locations, so a
    ''' test can geocode it by ID; the local data file must exist first.
    ''' </summary>
    Private Shared Function NewLocation(address1 As String) As Destination
        Dim location As New Destination With {.ID = Guid.NewGuid, .Address1 = address1, .City = "Washington", .State = "DC",
            .PostalCode = "20500", .Country = "USA", .LastModified = Now}
        Call New Locations().CreateItem(location)
        Return location
    End Function

    ''' <summary>
    ''' Writes the lines to a new temp file and names it in GOOGLE_MAPS_GAZETTEER; each line is the
    ''' full address, a tab, the latitude, a tab and the longitude. The variable is process-wide and
    ''' stays set afterwards.
    ''' </summary>
    Private Shared Sub UseGazetteer(ParamArray lines As String())
        Dim gazetteer As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        File.WriteAllLines(gazetteer, lines)
        Environment.SetEnvironmentVariable("GOOGLE_MAPS_GAZETTEER", gazetteer)
    End Sub

    <Fact>
    Public Sub AddressIsGeocodedAndSavedAndRoutesAreMeasured()
        LocalDataFile.Create()
        UseGazetteer("1600 Pennsylvania Ave NW, Washington, DC, 20500, USA" & vbTab & "38.8977" & vbTab & "-77.0365")
        Dim location As Destination = NewLocation("1600 Pennsylvania Ave NW")

        ' This call is not forced. The returned pair holds the "lat,long" text and the validation
        ' result, and the coordinates are also written to the stored location.
        Dim result = New Geocoding().GetLatLong(location.ID, Guid.Empty, False)

        Assert.True(result.Item2.IsValid)
        Assert.Equal(Geocoding.ValidateLocationForGeocodeResult.ResultService.GOOGLE, result.Item2.Service)
        Assert.Equal("38.8977,-77.0365", result.Item1)
        Assert.Equal("38.8977,-77.0365", New Locations().GetItem(location.ID).LatLong)

        ' Washington to Baltimore along the earth's surface.
        Assert.Equal(57.3D, Geocoding.GetDistance("38.8951,-77.0364", "39.2904,-76.6122", Geocoding.DistanceUnit.KILOMETERS))
        ' 57.3 km divided by about 1.609 gives 35.6 miles; both are compared to one decimal place.
        Assert.Equal(35.6D, Geocoding.GetDistance("38.8951,-77.0364", "39.2904,-76.6122", Geocoding.DistanceUnit.MILES))

        ' Nearest next stop each time: Washington, Baltimore, Philadelphia, New York.
        Dim stops As New List(Of String) From {"38.8951,-77.0364", "40.7128,-74.006", "39.2904,-76.6122", "39.9526,-75.1652"}
        ' From the first stop the route takes the nearest unvisited stop each time: Baltimore
        ' comes before Philadelphia and New York, then Philadelphia, then New York.
        Assert.Equal(New String() {"38.8951,-77.0364", "39.2904,-76.6122", "39.9526,-75.1652", "40.7128,-74.006"},
                     New Geocoding().GetOptimizedRoute(stops, Geocoding.DistanceUnit.MILES).ToArray())
    End Sub

    ' MappingService "2" selects the company's own geocoding service, which the library's setting names.
    <Fact>
    Public Sub CompanyServiceGeocodesWhenTheSettingSelectsIt()
        LocalDataFile.Create()
        ' @p0 takes the new Guid as the setting's row ID in the fresh data file.
        Execute("INSERT INTO CompanySettings (ID, Name, Value, Archived) VALUES (@p0, 'MappingService', '2', 0)", Guid.NewGuid)
        Dim location As Destination = NewLocation("1600 Pennsylvania Ave NW")

        Using server As New StubServer("INSERT INTO Gazetteer VALUES ('1600 Pennsylvania Ave NW, Washington, DC, 20500, USA', NULL, 38.8977, -77.0365);")
            server.Serve("DalraBex_DataUtilities_OTCDService_Service", "OTCDService/Service.asmx")

            Dim result = New Geocoding().GetLatLong(location.ID, Guid.Empty, False)

            Assert.Equal(Geocoding.ValidateLocationForGeocodeResult.ResultService.BING, result.Item2.Service)
            Assert.Equal("38.8977,-77.0365", New Locations().GetItem(location.ID).LatLong)
        End Using
    End Sub

    <Fact>
    Public Sub ForcedGeocodeOfAChangedAddressAsksTheGeocoder()
        LocalDataFile.Create()
        UseGazetteer("1600 Pennsylvania Ave NW, Washington, DC, 20500, USA" & vbTab & "38.8977" & vbTab & "-77.0365")
        Dim location As Destination = NewLocation("1600 Pennsylvania Ave NW")
        location.LatLong = "39.2904,-76.6122" ' the coordinates of the address before it changed
        Call New Locations().UpdateItem(location)

        ' Forced is True, so the stored coordinates are not reused: the geocoder is asked, and its
        ' answer replaces them.
        Dim result = New Geocoding().GetLatLong(location.ID, Guid.Empty, True)

        Assert.Equal(Geocoding.ValidateLocationForGeocodeResult.ResultService.GOOGLE, result.Item2.Service)
        Assert.Equal("38.8977,-77.0365", New Locations().GetItem(location.ID).LatLong)
    End Sub

    <Fact>
    Public Sub UnknownAddressFailsAndIsNotTriedAgain()
        LocalDataFile.Create()
        UseGazetteer("1600 Pennsylvania Ave NW, Washington, DC, 20500, USA" & vbTab & "38.8977" & vbTab & "-77.0365")
        ' The Guid in "N" form makes the address unique, so no gazetteer line and no earlier
        ' failure match it.
        Dim location As Destination = NewLocation("1 Nowhere Lane " & Guid.NewGuid.ToString("N"))

        Dim first = New Geocoding().GetLatLong(location.ID, Guid.Empty, False)
        Assert.False(first.Item2.IsValid)
        Assert.Equal(Geocoding.ValidateLocationForGeocodeResult.ResultMessage.UNKNOWN_INVALID, first.Item2.Message)

        ' The first failure is remembered, so this call is refused without another lookup, and no
        ' coordinates are stored.
        Dim second = New Geocoding().GetLatLong(location.ID, Guid.Empty, False)
        Assert.Equal(Geocoding.ValidateLocationForGeocodeResult.ResultMessage.RECENTLY_FAILED, second.Item2.Message)
        Assert.Equal(String.Empty, New Locations().GetItem(location.ID).LatLong)
    End Sub

    <Fact>
    Public Sub AddressWithoutPostalCodeIsNotSentToTheService()
        LocalDataFile.Create()
        ' The destination is never saved; this overload takes the object itself, and the empty
        ' postal code stops validation whatever gazetteer is set.
        Dim location As New Destination With {.Address1 = "1600 Pennsylvania Ave NW", .City = "Washington", .State = "DC", .PostalCode = "", .Country = ""}

        Dim result = New Geocoding().GetLatLong(Geocoding.GeocodingContext.CLIENT, location)

        Assert.False(result.Item2.IsValid)
        Assert.Equal(Geocoding.ValidateLocationForGeocodeResult.ResultMessage.POSTALCODE_EMPTY, result.Item2.Message)
    End Sub

End Class
