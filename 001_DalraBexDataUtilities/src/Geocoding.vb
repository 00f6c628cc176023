Option Compare Text

Imports DalraBex.Framework
Imports DalraBex.Framework.CompilerExtensions
Imports Google.Maps.Geocoding
Imports Google.Maps
Imports System.Device.Location
Imports System.Data.SQLite
Imports System.Data.SqlClient
Imports System.Globalization
Imports DalraBex.DataUtilities.OTCDService

Namespace DalraBex.DataUtilities
Public NotInheritable Class Geocoding
    ''' <summary>
    ''' Cap on RecentlyFailedGeocodeStrings; AddRecentGeocodeFailure drops the last (oldest) entry
    ''' once the list holds exactly this many.
    ''' </summary>
    Private Const MaxFailedGeocodeStringsStored As Integer = 30


    ''' <summary>
    ''' Shared by every instance for the life of the process, with the newest failure first.
    ''' GetLatLong tests it with LinkedList.Contains, which compares strings ordinally and
    ''' case-sensitively, so Option Compare Text does not apply to this lookup.
    ''' </summary>
    Public Shared Property RecentlyFailedGeocodeStrings As LinkedList(Of String) = New LinkedList(Of String)()

    ''' <summary>
    ''' Selects how GetDistance converts its meter result; any other value matches no case there and
    ''' the distance comes back as 0.
    ''' </summary>
    Public Enum DistanceUnit
        MILES = 1
        KILOMETERS = 2
    End Enum

    ''' <summary>
    ''' Outcome of address validation and geocoding: a validity flag, the reason code and the
    ''' service that produced it. GetLatLong treats a result as usable only when IsValid is True and
    ''' Message is OK.
    ''' </summary>
    Public Class ValidateLocationForGeocodeResult
        Public Enum ResultMessage
            OK = 0
            ADDRESS1_EMPTY = 1
            ADDRESS1_INVALID = 2
            CITY_EMPTY = 3
            CITY_INVALID = 4
            STATE_EMPTY = 5
            STATE_INVALID = 6
            POSTALCODE_EMPTY = 7
            POSTALCODE_NO_NUMERIC = 8
            POSTALCODE_INVALID = 9
            UNKNOWN_INVALID = 10
            RECENTLY_FAILED = 11
            LOCATION_BLACKLISTED = 12
            SERVICE_INVALID = 13
        End Enum

        ''' <summary>
        ''' Maps each reason code to user-facing text. STATE_INVALID has no case of its own, so it
        ''' falls to Case Else and reads "Unknown reason", as do values outside the enum.
        ''' </summary>
        Public Shared Function ResultMessageDisplayText(result As ResultMessage) As String
            Select Case result
                Case ResultMessage.OK
                    Return "Success"
                Case ResultMessage.ADDRESS1_EMPTY
                    Return "Address line 1 is missing"
                Case ResultMessage.ADDRESS1_INVALID
                    Return "Address line 1 appears to be invalid"
                Case ResultMessage.CITY_EMPTY
                    Return "City is missing"
                Case ResultMessage.CITY_INVALID
                    Return "City appears to be invalid"
                Case ResultMessage.STATE_EMPTY
                    Return "State or province is missing"
                Case ResultMessage.POSTALCODE_EMPTY
                    Return "Postal code is missing"
                Case ResultMessage.POSTALCODE_NO_NUMERIC
                    Return "Postal code is missing a number"
                Case ResultMessage.POSTALCODE_INVALID
                    Return "Postal code appears to be invalid"
                Case ResultMessage.UNKNOWN_INVALID
                    Return "Unknown reason"
                Case ResultMessage.RECENTLY_FAILED
                    Return "This address recently failed validation"
                Case ResultMessage.LOCATION_BLACKLISTED
                    Return "This address has failed verification before and is not whitelisted"
                Case ResultMessage.SERVICE_INVALID
                    Return "The selected mapping service is unavailable"
                Case Else
                    Return "Unknown reason"
            End Select
        End Function

        ''' <summary>
        ''' NONE marks results that came from the failure cache or from coordinates already on the
        ''' location rather than from a service call; ResultServiceDisplayText shows NONE and any
        ''' undefined value as local or unknown.
        ''' </summary>
        Public Enum ResultService
            NONE = 0
            GOOGLE = 1
            BING = 2
        End Enum

        Public Shared Function ResultServiceDisplayText(result As ResultService) As String
            Select Case result
                Case ResultService.GOOGLE
                    Return "Google Maps"
                Case ResultService.BING
                    Return "Bing Maps"
                Case Else
                    Return "Local results or unknown"
            End Select
        End Function

        Public Sub New(isValid As Boolean, message As ResultMessage, service As ResultService)
            Me.IsValid = isValid
            Me.Message = message
            Me.Service = service
        End Sub

        Public Property IsValid As Boolean
        Public Property Message As ResultMessage
        Public Property Service As ResultService
    End Class

    ''' <summary>
    ''' Chooses where GetLatLong reads settings and writes coordinates: CLIENT uses ClientDataAccess
    ''' and the SQLite UpdateItemClient, SERVER uses ServerDataAccess with a connection string and
    ''' UpdateItemServer.
    ''' </summary>
    Public Enum GeocodingContext
        CLIENT = 1
        SERVER = 2
    End Enum

    ''' <summary>
    ''' Per-instance flag, reset from the MappingDisableGeocodingAccuracy setting on each GetLatLong
    ''' call; Boolean.TryParse stores False when the setting is missing or not a boolean. When True,
    ''' FirstValidGoogleGeocodingResult skips its address-type and rooftop tests.
    ''' </summary>
    Private _disableGeocodingAccuracy As Boolean = False

   
    ''' <summary>
    ''' Client-side entry point: loads the destination by ID through ClientDataAccess.Locations and
    ''' geocodes it in CLIENT context, so any new coordinates are written to the local database.
    ''' </summary>
    Public Function GetLatLong(locationID As Guid, currentCompanyAccountID As Guid, forceUpdateFromService As Boolean) As System.Tuple(Of String, ValidateLocationForGeocodeResult)
        '
        ' Get the location item from the DB
        '
        Dim locationDAL As New ClientDataAccess.Locations()
        Dim location As Framework.Destination = locationDAL.GetItem(locationID)

        Return GetLatLong(Geocoding.GeocodingContext.CLIENT, location, currentCompanyAccountID, forceUpdateFromService)
    End Function

    ''' <summary>
    ''' Server-side entry point: settings and the coordinate update both go through conString, and
    ''' forceUpdateFromService stays False, so coordinates already on the location are returned as
    ''' they are through this overload.
    ''' </summary>
    Public Function GetLatLong(location As Framework.Destination, conString As String) As System.Tuple(Of String, ValidateLocationForGeocodeResult)
        Return GetLatLong(Geocoding.GeocodingContext.SERVER, location, connectionString:=conString)
    End Function

    ''' <summary>
    ''' Returns the coordinate string paired with a validation result. Validation failures return
    ''' String.Empty, while service failures return whatever LatLong the location already had.
    ''' location.LatLong is changed only after a service has returned coordinates.
    ''' </summary>
    Public Function GetLatLong(context As GeocodingContext, location As Framework.Destination, Optional currentCompanyAccountID As Guid = Nothing, Optional forceUpdateFromService As Boolean = False,
        Optional connectionString As String = Nothing) _
        As System.Tuple(Of String, ValidateLocationForGeocodeResult)

        Dim mappingService As String = Nothing
        Dim mappingRegionCode As String = Nothing

        'Get relevant company settings based on client or server context
        Select Case context
            ' The setting value "2" selects the Bing branch below; any other value, including a
            ' missing setting, falls to the Google branch.
            Case GeocodingContext.CLIENT
                mappingService = ClientDataAccess.CompanySettings.LoadSetting("MappingService")
                mappingRegionCode = ClientDataAccess.CompanySettings.LoadSetting("MappingRegionCode")
                Boolean.TryParse(ClientDataAccess.CompanySettings.LoadSetting("MappingDisableGeocodingAccuracy"), _disableGeocodingAccuracy)
            Case GeocodingContext.SERVER
                mappingService = ServerDataAccess.CompanySettings.LoadSetting("MappingService", connectionString, False)
                mappingRegionCode = ServerDataAccess.CompanySettings.LoadSetting("MappingRegionCode", connectionString, False)
                Boolean.TryParse(ServerDataAccess.CompanySettings.LoadSetting("MappingDisableGeocodingAccuracy", connectionString, False), _disableGeocodingAccuracy)
                ' Server calls ignore the caller's account ID and replace it with this fixed GUID,
                ' which is the value the Bing GeocodeAddress call receives.
                currentCompanyAccountID = New Guid("00000000-0000-0000-0000-000000000000")
        End Select

        '
        ' Had this address failed geocoding recently?
        '
        If RecentlyFailedGeocodeStrings.Contains(CreateLocationString(location)) Then
            ' This cache check runs before the existing-coordinates check, so an address in the
            ' recent-failure list returns RECENTLY_FAILED with an empty string even when
            ' forceUpdateFromService is True or the location already holds coordinates.
            Return System.Tuple.Create(String.Empty, New ValidateLocationForGeocodeResult(False, ValidateLocationForGeocodeResult.ResultMessage.RECENTLY_FAILED, ValidateLocationForGeocodeResult.ResultService.NONE))
        End If

        '
        ' Already have valid coordinates, or they failed validation, so return the existing data.
        '
        If (IsCoordinatesValid(location.LatLong) OrElse location.LatLong.IsNotNullOrEmpty) And forceUpdateFromService = False _
        Then
            ' When not forced, a LatLong that passes IsCoordinatesValid or the IsNotNullOrEmpty
            ' check is returned unchanged with service NONE, and no validation, service call or
            ' database write happens.
            Return System.Tuple.Create(location.LatLong, New ValidateLocationForGeocodeResult(True, ValidateLocationForGeocodeResult.ResultMessage.OK, ValidateLocationForGeocodeResult.ResultService.NONE))
        End If

        '
        ' Try to geocode the location address using the selected mapping service
        '
        If mappingService = "2" Then
            ' BING MAPS
            Dim result As ValidateLocationForGeocodeResult = ValidateLocationForGeocode(location, ValidateLocationForGeocodeResult.ResultService.BING)

            ' Validation stops at the first failing check, and its result is returned with an
            ' empty coordinate string; nothing is added to the failure cache or to the remote
            ' failure log on this path.
            If result.IsValid = False Or result.Message.Equals(ValidateLocationForGeocodeResult.ResultMessage.OK) = False Then
                Return System.Tuple.Create(String.Empty, result)
            End If

            Dim newLocation As String = ""

            ' The Using block disposes the web service client after either branch returns;
            ' PreAuthenticate sends the stored credentials with the first request.
            Using client As New DalraBex.DataUtilities.OTCDService.Service()
                client.PreAuthenticate = True
                client.Credentials = DalraBex.DataUtilities.Properties.CustomerDirectoryCredentials

                '
                ' Make the web method remote call
                '
                Dim findResults As DalraBex.DataUtilities.OTCDService.FindResults = Nothing

                ' Any exception from the remote call is discarded and leaves findResults as
                ' Nothing, which the check below routes to the failure path.
                Try
                    findResults = client.GeocodeAddress(currentCompanyAccountID, location.GetAddressForGeocode(), mappingRegionCode)
                Catch er As Exception

                End Try


                ' If GeocodeAddress threw, findResults is Nothing. The comparison then yields Nothing,
                ' which If treats as false, so the failure path records the address.
                If findResults?.NumberFound > 0 Then
                    ' Only the first match is used. Invariant culture keeps a period as the
                    ' decimal separator, so the comma between the two numbers stays unambiguous:
                    ' 38.8951 and -77.0364 become "38.8951,-77.0364", which IsCoordinatesValid
                    ' accepts.
                    newLocation = findResults.Results(0).FoundLocation.LatLong.Latitude.ToString(CultureInfo.InvariantCulture) & "," &
                                  findResults.Results(0).FoundLocation.LatLong.Longitude.ToString(CultureInfo.InvariantCulture)
                    location.LatLong = newLocation
                    ' The in-memory destination already holds the new string; CLIENT writes it to
                    ' SQLite and flags the row as changed by the client, SERVER writes it through
                    ' the given connection string.
                    If context = GeocodingContext.CLIENT Then
                        UpdateItemClient(location)
                    ElseIf context = GeocodingContext.SERVER Then
                        UpdateItemServer(location, connectionString)
                    End If
                    Return System.Tuple.Create(location.LatLong, New ValidateLocationForGeocodeResult(True, ValidateLocationForGeocodeResult.ResultMessage.OK, ValidateLocationForGeocodeResult.ResultService.BING))
                Else
                    ' The failure is recorded twice. The shared in-memory list makes the next
                    ' GetLatLong for the same address return RECENTLY_FAILED at once. The remote
                    ' log is what ValidateLocationForGeocode later consults for
                    ' LOCATION_BLACKLISTED. Errors from the remote log are ignored.
                    AddRecentGeocodeFailure(location)
                    Try
                        Properties.WS.AddGeocodingFailure(CreateLocationString(location), ValidateLocationForGeocodeResult.ResultService.BING)
                    Catch Ex As Exception

                    End Try
                    ' Returns the location's existing LatLong, which on a forced update may be
                    ' earlier coordinates rather than an empty string.
                    Return System.Tuple.Create(location.LatLong, New ValidateLocationForGeocodeResult(False, ValidateLocationForGeocodeResult.ResultMessage.UNKNOWN_INVALID, ValidateLocationForGeocodeResult.ResultService.BING))
                End If

            End Using
        Else
            ' GOOGLE MAPS
            Dim resultGoogle As ValidateLocationForGeocodeResult = ValidateLocationForGeocode(location, ValidateLocationForGeocodeResult.ResultService.GOOGLE)

            ' Same early return as the Bing branch: a failing field check or a blacklisted address
            ' returns an empty string without touching the failure records.
            If (resultGoogle.IsValid = False Or resultGoogle.Message.Equals(ValidateLocationForGeocodeResult.ResultMessage.OK) = False) Then
                Return System.Tuple.Create(String.Empty, resultGoogle)
            End If

            Dim newLocation As String = ""

            ' Registers the signing credentials for every Google.Maps service before the request
            ' is built and sent.
            GoogleSigned.AssignAllServices(New GoogleSigned("YOUR_GOOGLE_MAPS_API_KEY"))

            '
            ' Set up the Google Geocoding web service request
            '
            Dim request As New GeocodingRequest()
            ' The service receives GetAddressForGeocode's text, while the failure records are
            ' keyed by CreateLocationString, so the two can differ for the same destination.
            request.Address = location.GetAddressForGeocode()
            request.Sensor = False

            Dim response As GeocodeResponse = Nothing
            Dim ws As New GeocodingService()

            '
            ' Make the web service call as long as we found a valid result and locationtype
            '
            Try
                ' Exceptions are swallowed; response stays Nothing, and the null-conditional
                ' checks below then make validGoogleGeocodingResult Nothing, which fails the =
                ' True test.
                response = ws.GetResponse(request)
            Catch ex As Exception

            End Try

            ' Nullable because ?. yields Nothing when response is Nothing. A reply with status Ok
            ' and two results gives True; a request that threw gives Nothing, and the Else branch
            ' records the failure.
            Dim validGoogleGeocodingResult As Boolean? =
                (
                    response?.Status = ServiceResponseStatus.Ok And
                    response?.Results.Count > 0
                )

            If validGoogleGeocodingResult = True Then
                Try
                    ' A reply can succeed yet hold no result that passes the accuracy rules; that
                    ' case is recorded as a failure in the same way as a failed request.
                    If FirstValidGoogleGeocodingResult(response) Is Nothing Then
                        Dim resultTrace As String = ""
                        
                        For Each res As Result In response.Results
                            resultTrace &= vbCrLf & res.FormattedAddress & "; partial-match: " & res.PartialMatch.ToString() & "; type: "
                            For Each ty As Google.Maps.Shared.AddressType In res.Types
                                resultTrace &= ty.ToString() & " "
                            Next
                        Next

                        AddRecentGeocodeFailure(location)
                        Try
                            Properties.WS.AddGeocodingFailure(CreateLocationString(location), ValidateLocationForGeocodeResult.ResultService.GOOGLE)
                        Catch Ex As Exception

                        End Try
                        Return System.Tuple.Create(location.LatLong, New ValidateLocationForGeocodeResult(False, ValidateLocationForGeocodeResult.ResultMessage.UNKNOWN_INVALID, ValidateLocationForGeocodeResult.ResultService.GOOGLE))
                    End If

                    ' Called again over the same response with the flag unchanged, so it yields
                    ' the same result the check above found.
                    Dim googleResult As Result = FirstValidGoogleGeocodingResult(response)
                    newLocation = googleResult.Geometry.Location.Latitude.ToString(CultureInfo.InvariantCulture) & "," &
                                  googleResult.Geometry.Location.Longitude.ToString(CultureInfo.InvariantCulture)
                    location.LatLong = newLocation
                    If (context = GeocodingContext.CLIENT) Then
                        UpdateItemClient(location)
                    ElseIf context = GeocodingContext.SERVER Then
                        UpdateItemServer(location, connectionString)
                    End If
                    Return System.Tuple.Create(location.LatLong, New ValidateLocationForGeocodeResult(True, ValidateLocationForGeocodeResult.ResultMessage.OK, ValidateLocationForGeocodeResult.ResultService.GOOGLE))
                Catch ex As Exception
                    ' Any exception while reading the result or writing the row lands here without
                    ' touching the failure records. If it came from the database write,
                    ' location.LatLong already holds the new coordinates and is returned marked
                    ' invalid.
                    Return System.Tuple.Create(location.LatLong, New ValidateLocationForGeocodeResult(False, ValidateLocationForGeocodeResult.ResultMessage.UNKNOWN_INVALID, ValidateLocationForGeocodeResult.ResultService.GOOGLE))
                End Try
            Else
                AddRecentGeocodeFailure(location)
                Try
                    Properties.WS.AddGeocodingFailure(CreateLocationString(location), ValidateLocationForGeocodeResult.ResultService.GOOGLE)
                Catch Ex As Exception

                End Try
                Return System.Tuple.Create(location.LatLong, New ValidateLocationForGeocodeResult(False, ValidateLocationForGeocodeResult.ResultMessage.UNKNOWN_INVALID, ValidateLocationForGeocodeResult.ResultService.GOOGLE))
            End If
        End If
    End Function

    ''' <summary>
    ''' Accepts exactly one comma with two numbers parsed in invariant culture, latitude in -90..90
    ''' and longitude in -180..180 inclusive. "38.8951,-77.0364" passes; "91,0", "1,2,3" and a
    ''' single number fail. NumberStyles.Any allows surrounding spaces, so "38.8951, -77.0364" also
    ''' passes.
    ''' </summary>
    Public Shared Function IsCoordinatesValid(latLng As String) As Boolean
        If latLng.IsNullOrEmpty() Then
            Return False
        End If

        Dim arr As String() = latLng.Split(CChar(","))

        If (arr.Length <> 2) Then
            Return False
        End If

        Dim lat As Decimal
        Dim lng As Decimal

        If Not Decimal.TryParse(arr(0), NumberStyles.Any, CultureInfo.InvariantCulture, lat) OrElse _
           Not Decimal.TryParse(arr(1), NumberStyles.Any, CultureInfo.InvariantCulture, lng) Then
            Return False
        End If

        If Convert.ToDouble(lat) >= -90 AndAlso Convert.ToDouble(lat) <= 90 AndAlso _
           Convert.ToDouble(lng) >= -180 AndAlso Convert.ToDouble(lng) <= 180 Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Gets the distance in kilometers or miles between two latitude-longitude coordinates. Also throws an exception if one of the two parameters are incorrectly formatted.
    ''' </summary>
    ''' <param name="startPoint">Latitude and longitude coordinates formatted as two decimal valued numbers separated by a comma (e.g. 38.8951,-77.0364). Maximum valid value for latitude is 90, maximum valid value for longitude is 180</param>
    ''' <param name="endPoint">Same requirements apply as with the starting point</param>
    ''' <param name="unit">Expected unit of measurement</param>
    ''' <returns>The distance between the start and end points, paraphased as a decimal numbers</returns>
    Public Overloads Shared Function GetDistance(startPoint As String, endPoint As String, unit As DistanceUnit) As Decimal
        ' Distance comes from the great-circle meters of GeoCoordinate.GetDistanceTo, converted
        ' and then rounded to one decimal. Coordinates are parsed with Double.TryParse in the
        ' current culture, unlike IsCoordinatesValid. A Nothing argument throws on .Length before
        ' any check, and a unit other than MILES or KILOMETERS returns 0.
        Dim dist As Decimal

        If (startPoint.Length = 0) Then
            Throw New Exception("Starting point is empty")
        End If

        If (endPoint.Length = 0) Then
            Throw New Exception("Ending point is empty")
        End If

        ' Each point must split into exactly two parts, so an extra or trailing comma throws as
        ' incorrectly formatted.
        Dim startArr As String() = startPoint.Split(CType(",", Char))
        Dim endArr As String() = endPoint.Split(CType(",", Char))

        If startArr.Count <> 2 Then
            Throw New Exception("Starting point is incorrectly formatted")
        ElseIf endArr.Count <> 2 Then
            Throw New Exception("Ending point is incorrectly formatted")
        End If

        Dim startLat As Double
        If Not Double.TryParse(startArr(0), startLat) Then Throw New Exception("Starting point latitude is not numeric")
        Dim startLng As Double
        If Not Double.TryParse(startArr(1), startLng) Then Throw New Exception("Starting point longitude is not numeric")

        Dim endLat As Double
        If Not Double.TryParse(endArr(0), endLat) Then Throw New Exception("Ending point latitude is not numeric")
        Dim endLng As Double
        If Not Double.TryParse(endArr(1), endLng) Then Throw New Exception("Ending point longitude is not numeric")

        If startLat > 90 Or startLat < -90 Then Throw New Exception("Starting point latitude is beyond expected range")
        If startLng > 180 Or startLng < -180 Then Throw New Exception("Starting point longitude is beyond expected range")

        If endLat > 90 Or endLat < -90 Then Throw New Exception("Ending point latitude is beyond expected range")
        If endLng > 180 Or endLng < -180 Then Throw New Exception("Ending point longitude is beyond expected range")

        Dim startPnt As New GeoCoordinate(startLat, startLng)
        Dim endPnt As New GeoCoordinate(endLat, endLng)
        Dim distMeters As Double = startPnt.GetDistanceTo(endPnt)

        Select Case unit
            Case DistanceUnit.MILES
                ' 1609.344 meters per mile: 16093.44 m becomes 10.0 miles here, or 16.1 in the
                ' kilometer case below.
                Dim distMiles As Double = Math.Round((distMeters / 1609.344), 1)
                dist = Convert.ToDecimal(distMiles)
            Case DistanceUnit.KILOMETERS
                Dim distKilo As Double = Math.Round((distMeters / 1000), 1)
                dist = Convert.ToDecimal(distKilo)
        End Select

        Return dist
    End Function

    ''' <summary>
    ''' Gets the total distance of all paths between all consecutive coordinates in the list. Also throws an exception if any of the two consecutive parameters are incorrectly formatted.
    ''' </summary>
    ''' <param name="list">A list containing latitude and longitude coordinates formatted as two decimal valued numbers separated by a comma (e.g. 38.8951,-77.0364). Maximum valid value for latitude is 90, maximum valid value for longitude is 180</param>
    ''' <param name="unit">Expected unit of measurement</param>
    ''' <returns>The total of all distances between consecutive items, paraphased as a decimal number</returns>
    Public Overloads Shared Function GetTotalDistance(list As List(Of String), unit As DistanceUnit) As Decimal
        ' Sums GetDistance over each consecutive pair, so list order matters, and each leg is
        ' already rounded to 0.1 before adding: legs of 1.24 km and 2.36 km total 1.2 + 2.4 = 3.6.
        ' An empty list or a single point gives 0.
        Dim dist As Decimal

        If list?.Count < 2 Then
            dist = 0
        Else
            Dim totalDist As Double = 0

            ' The points are copied into a LinkedList so the loop can walk pairs by node; the
            ' caller's list is left as it is.
            Dim _list As New LinkedList(Of String)(list)

            Dim currentNode As LinkedListNode(Of String) = _list.First
            Do While currentNode IsNot Nothing AndAlso currentNode.Next IsNot Nothing
                Dim startPoint As String = currentNode.Value
                Dim endPoint As String = currentNode.Next.Value

                Try
                    totalDist += Convert.ToDouble(GetDistance(startPoint, endPoint, unit))
                Catch ex As Exception
                    ' Wraps any leg's error in a plain Exception that carries the original
                    ' message, so callers see one exception type.
                    Throw New Exception(String.Format("Error calculating total distance: {0}", ex.Message))
                End Try

                currentNode = currentNode.Next
            Loop

            dist = Convert.ToDecimal(totalDist)
        End If

        Return dist
    End Function

    ''' <summary>
    ''' Greedy nearest-neighbor ordering: the first point stays first, then the remaining point
    ''' closest to the last appended one is appended, repeatedly. Lists of fewer than three points
    ''' are returned as the same instance, since with a fixed start their order cannot change.
    ''' </summary>
    Public Function GetOptimizedRoute(list As List(Of String), unit As DistanceUnit) As List(Of String)
        If list?.Count < 3 Then
            Return list
        End If

        ' Works on a copy, so the caller's list keeps its order and contents; the result is a new
        ' list.
        Dim initialList As New List(Of String)(list)
        Dim newList As New LinkedList(Of String)

        newList.AddFirst(initialList.First)

        Dim newListCurrent As LinkedListNode(Of String) = newList.First
        With initialList
            .Remove(initialList.First)

            ' Each pass moves one point from initialList to after newListCurrent, so the loop runs
            ' once per point after the first. From 0,0 with 0,5 and 0,1 remaining, it appends 0,1
            ' and then 0,5.
            Do While .Count > 0
                Dim currentClosest As Integer

                Try
                    currentClosest = IndexOfClosestFromList(newListCurrent.Value, initialList, unit)
                Catch ex As Exception
                    Throw New Exception(String.Format("Error getting closest point: {0}", ex.Message))
                End Try

                newList.AddAfter(newListCurrent, initialList(currentClosest))

                ' Remove by value takes out the first equal string, which is the one at
                ' currentClosest, because IndexOfClosestFromList also returns the first matching
                ' entry.
                initialList.Remove(initialList(currentClosest))
                newListCurrent = newListCurrent.Next
            Loop
        End With

        Return newList.ToList
    End Function

    ''' <summary>
    ''' Single-call form: no fixed start, GetDistance rather than the naive metric, and returnToHome
    ''' set to False.
    ''' </summary>
    Public Function GetOptimizedRoute(routeStops As List(Of Queue(Of RouteStop)), unit As DistanceUnit) As List(Of RouteStop)
        Return GetOptimizedRoute(routeStops, False, unit, Nothing, False)
    End Function

    ''' <summary>
    ''' Given the possible paths in routeStops, greedily search for the best path. We say "the best path" because we are not necessarily constrained to
    ''' a single vehicle route. Each queue in routeStops represents a list of RoutStops derived from a vehicle route. Therefore, we may just have multiple
    ''' vehicle routes throughout the day (e.g., 4 routes starting at 8am, 10:30, 12:30, 4pm). In other words, the other Overloads of this method assumed
    ''' only a single queue existed, whereas this method supports multiple queues.
    ''' </summary>
    ''' <param name="routeStops">The list of routes that we can take in order to construct the best path</param>
    ''' <param name="start">The RouteStop to start the current route</param>
    ''' <param name="unit">The unit we want to use for our distance calculations</param>
    ''' <returns>The list of the RouteStops that we will set as our route's stops</returns>
    Public Function GetOptimizedRoute(routeStops As List(Of Queue(Of RouteStop)), useNaiveDistance As Boolean, unit As DistanceUnit, start As RouteStop,
        returnToHome As Boolean) As List(Of RouteStop)
        ' Runs OptimizeRoute once with each queue index as the starting queue and keeps the route
        ' with the smallest GetTotalDistance. A later route must be strictly shorter to replace
        ' the kept one, so ties keep the earliest start.
        Dim minRoute As List(Of RouteStop) = Nothing
        ' Starting from Decimal.MaxValue, the first route's distance always replaces it. If
        ' routeStops is empty the loop never runs and Nothing is returned.
        Dim minRouteTotalDist As Decimal = Decimal.MaxValue
        Dim routeList As New List(Of Queue(Of RouteStop))()
        Dim currentRoute As New List(Of RouteStop)()
        
        For startRouteStopIdx As Integer = 0 To routeStops.Count - 1
            For i As Integer = 0 To routeStops.Count - 1
                ' The queues are copied fresh on every pass because OptimizeRoute dequeues from
                ' them; the caller's queues keep all their stops.
                routeList.Add(New Queue(Of RouteStop)(routeStops(i)))
            Next

            ' When start is given, OptimizeRoute puts it into the empty currentRoute first, so
            ' startRouteStopIdx is never used to pick a first stop and every pass builds its route
            ' from the same beginning.
            OptimizeRoute(currentRoute, routeList, start, startRouteStopIdx, useNaiveDistance, unit)

            ' Route length is always measured with GetTotalDistance in the chosen unit, even when
            ' the naive metric chose the stops; a stop with blank coordinates in the route makes
            ' this call throw.
            Dim currentDist As Decimal = GetTotalDistance(currentRoute.Select(Function(s) s.Latitude & "," & s.Longitude).ToList(), unit)

            If currentDist < minRouteTotalDist Then
                minRouteTotalDist = currentDist
                ' Copied because currentRoute is cleared and reused on the next pass.
                minRoute = New List(Of RouteStop)(currentRoute)
            End If

            routeList.Clear()
            currentRoute.Clear()
        Next

        Return minRoute
    End Function

    ''' <summary>
    ''' Returns the index in list of the point nearest startPoint by GeoCoordinate distance. Every
    ''' entry is parsed and range-checked first, so one bad entry throws even if it is not the
    ''' nearest. Error messages report its index through IndexOf, which for duplicates is the first
    ''' copy.
    ''' </summary>
    Private Shared Function IndexOfClosestFromList(startPoint As String, list As List(Of String), unit As DistanceUnit) As Integer
        If (list?.Count < 1) Then
            Throw New Exception("List is empty")
        End If

        Dim startArr As String() = startPoint.Split(CType(",", Char))
        If startArr.Count <> 2 Then Throw New Exception("Starting point is incorrectly formatted")

        Dim startLat As Double
        If Not Double.TryParse(startArr(0), startLat) Then Throw New Exception("Starting point latitude is not numeric")
        Dim startLng As Double
        If Not Double.TryParse(startArr(1), startLng) Then Throw New Exception("Starting point longitude is not numeric")

        If startLat > 90 Or startLat < -90 Then Throw New Exception("Starting point latitude is beyond expected range")
        If startLng > 180 Or startLng < -180 Then Throw New Exception("Starting point longitude is beyond expected range")

        Dim startPnt As New GeoCoordinate(startLat, startLng)
        Dim destinationList As New List(Of GeoCoordinate)

        For Each item As String In list
            Dim destArr As String() = item.Split(CType(",", Char))
            If destArr.Count <> 2 Then Throw New Exception(String.Format("Value at list index {0} is incorrectly formatted", list.IndexOf(item)))

            Dim destLat As Double
            If Not Double.TryParse(destArr(0), destLat) Then Throw New Exception(String.Format("Latitude at index {0} is not numeric", list.IndexOf(item)))
            Dim destLng As Double
            If Not Double.TryParse(destArr(1), destLng) Then Throw New Exception(String.Format("Longitude at index {0} is not numeric", list.IndexOf(item)))

            If destLat > 90 Or destLat < -90 Then Throw New Exception(String.Format("Latitude at index {0} is beyond expected range", list.IndexOf(item)))
            If destLng > 180 Or destLng < -180 Then Throw New Exception(String.Format("Longitude at index {0} is beyond expected range", list.IndexOf(item)))

            destinationList.Add(New GeoCoordinate(destLat, destLng))
        Next

        ' OrderBy is stable, so among equally near points the one earliest in the list wins; the
        ' Select builds fresh GeoCoordinate copies and leaves the ordering unchanged.
        Dim closest As GeoCoordinate = destinationList.Select(Function(x) New GeoCoordinate(x.Latitude, x.Longitude)).OrderBy(Function(x) x.GetDistanceTo(startPnt)).First()
        ' The winner is mapped back to an entry by text: each entry, trimmed and stripped of
        ' spaces, is compared ordinally with the winner's numbers formatted by String.Format in
        ' the current culture. An entry such as 38.89510,-77.0364 parses but matches nothing,
        ' giving -1 and the exception below.
        Dim indexOfClosest As Integer = list.IndexOf(list.Find(Function(x) x.Trim().Replace(" ", "").Equals(String.Format("{0},{1}", closest.Latitude, closest.Longitude))))

        If indexOfClosest = -1 Then
            Throw New Exception("Index of closest in list unexpectedly returned -1")
        Else
            Return indexOfClosest
        End If
    End Function

    ''' <summary>
    ''' Squared difference in degrees, with no square root and no unit, so its values only rank
    ''' points against one another and do not compare with GetDistance results: (1,1) to (4,5) gives
    ''' 9 + 16 = 25. A blank coordinate returns Decimal.MaxValue, which OptimizeRoute's strict &lt;
    ''' test never picks.
    ''' </summary>
    Public Function GetNaiveDistance(point1 As RouteStop, point2 As RouteStop) As Decimal
        If (Not String.IsNullOrEmpty(point1.Latitude)) And (Not String.IsNullOrWhiteSpace(point1.Longitude)) And
           (Not String.IsNullOrWhiteSpace(point2.Latitude)) And (Not String.IsNullOrWhiteSpace(point2.Longitude)) Then
            Dim lat1 As Decimal = Decimal.Parse(point1.Latitude)
            Dim lng1 As Decimal = Decimal.Parse(point1.Longitude)
            Dim lat2 As Decimal = Decimal.Parse(point2.Latitude)
            Dim lng2 As Decimal = Decimal.Parse(point2.Longitude)
            Return Math.Pow((lat1 - lat2), 2) + Math.Pow((lng1 - lng2), 2)
        End If

        Return Decimal.MaxValue
    End Function

    ''' <summary>
    ''' Recursively build the best route starting from the given route propagated with the next best stop. For ties, just go with the
    ''' first one found. At the moment, going back home is no implemented for the vehicle route. We take that route stops are
    ''' from the same vehicle route (i.e., a VehicleRouteStopGroup). That is, we cannot just take stops from different routes and
    ''' combine them to make our newly generated vehicle route.
    ''' </summary>
    ''' <param name="route">List of route stop objects to be propagated with "next best" stop</param>
    ''' <param name="routeStops">List of route stops that the algorithm navigates (and dequeues) to find the "next best" stop</param>
    ''' <param name="start">Route stop to start from</param> 
    ''' <param name="startIndex">Index of route stop queue to start from</param>
    ''' <param name="useNaiveDistance">Whether to use a naive distance function for increased performance. The user is given the option as the tradeoff is less accurate distance values.</param>
    ''' <param name="unit">The unit used for the distance between two points.</param>
    Private Sub OptimizeRoute(ByRef route As List(Of RouteStop), ByRef routeStops As List(Of Queue(Of RouteStop)), start As RouteStop, startIndex As Integer, useNaiveDistance As Boolean, unit As DistanceUnit)
        ' Each call appends at most one stop, the queue head nearest the route's last stop, then
        ' recurses. Depth therefore grows by one per stop, ending when all queues are empty or no
        ' head scores below Decimal.MaxValue. Only heads are candidates, so each queue keeps its
        ' own stop order, and start is added only while route is empty.
        If start IsNot Nothing Then
            If route.Count = 0 Then
                route.Add(start)
            End If
        End If

        ' Without a start, the first stop comes from the startIndex queue. If that queue is empty
        ' the route stays empty, and route.Last() below throws when any other queue still has
        ' stops.
        If route.Count = 0 AndAlso routeStops(startIndex)?.Count > 0 Then
            route.Add(routeStops(startIndex).Dequeue())
        End If

        Dim minDist As Decimal = Decimal.MaxValue
        Dim minDistIdx As Integer = -1

        For i As Integer = 0 To routeStops.Count - 1
            If routeStops(i).Count > 0 Then
                Dim dist As Decimal
                
                If useNaiveDistance Then
                    ' Peek leaves each candidate in its queue; only the winner is dequeued after
                    ' the loop.
                    dist = GetNaiveDistance(routeStops(i).Peek(), route.Last())
                Else
                    dist = GetDistance($"{routeStops(i).Peek().Latitude},{routeStops(i).Peek().Longitude}", $"{route.Last().Latitude},{route.Last().Longitude}", unit)
                End If

                ' Strict < means ties go to the lowest queue index.
                If dist < minDist Then
                    minDist = dist
                    minDistIdx = i
                End If
            End If
        Next

        If minDistIdx > -1 Then
            route.Add(routeStops(minDistIdx).Dequeue())
            OptimizeRoute(route, routeStops, start, startIndex, useNaiveDistance, unit)
        End If
    End Sub

    ''' <summary>
    ''' Returns the first acceptable result, or Nothing when none qualifies or the reply has no
    ''' results. A lone result only has to pass the accuracy test, while among several, partial
    ''' matches are skipped. The test passes when _disableGeocodingAccuracy is set, the types
    ''' include StreetAddress, Premise or Subpremise, or the location type is Rooftop.
    ''' </summary>
    Private Function FirstValidGoogleGeocodingResult(response As GeocodeResponse) As Result
        Dim validResult As Google.Maps.Geocoding.Result = Nothing

        If response.Results.Count = 1 Then
            Dim addressType As Google.Maps.Shared.AddressType
            Dim result As Google.Maps.Geocoding.Result = response.Results(0)

            ' Or does not short-circuit, so every part, including result.Geometry, is evaluated
            ' even when the accuracy flag is set.
            If _disableGeocodingAccuracy Or
                (result.Types.Contains(addressType.StreetAddress) Or
                result.Types.Contains(addressType.Premise) Or
                result.Types.Contains(addressType.Subpremise)) Or
                result.Geometry.LocationType = Google.Maps.Shared.LocationType.Rooftop Then
                validResult = result
            End If
        ElseIf response.Results.Count > 1 Then
            ' Results are scanned in the service's order, and the loop stops at the first full
            ' match that passes the test.
            For Each result As Google.Maps.Geocoding.Result In response.Results
                Dim addressType As Google.Maps.Shared.AddressType

                If result.PartialMatch = False And
                    (_disableGeocodingAccuracy Or
                    (result.Types.Contains(addressType.StreetAddress) Or
                    result.Types.Contains(addressType.Premise) Or
                    result.Types.Contains(addressType.Subpremise)) Or
                    result.Geometry.LocationType = Google.Maps.Shared.LocationType.Rooftop) Then
                    validResult = result
                    Exit For
                End If
                
            Next 
        End If

        Return validResult
    End Function

    ''' <summary>
    ''' Writes only LatLong and sets ClientChanged to 1 on the local SQLite row, using the
    ''' connection from ClientDataAccess.Connection.GetConnection, which is disposed here. An ID
    ''' with no row updates nothing and raises no error.
    ''' </summary>
    Private Shared Sub UpdateItemClient(item As DalraBex.Framework.Destination)
        Using cn As SQLiteConnection = ClientDataAccess.Connection.GetConnection()
            Using cmd As New SQLiteCommand("UPDATE Destinations SET LatLong = @LatLong, ClientChanged = 1 WHERE ID = @ID", cn)
                cmd.Parameters.AddWithValue("@ID", item.ID)
                cmd.Parameters.AddWithValue("@LatLong", item.LatLong)

                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Opens its own SqlConnection from conString for this one statement and writes only LatLong;
    ''' an ID with no row changes nothing and raises no error.
    ''' </summary>
    Private Shared Sub UpdateItemServer(item As DalraBex.Framework.Destination, conString As String)
        Using cn As New SqlConnection(conString)
            Using cmd As New SqlCommand("UPDATE Destinations SET LatLong = @LatLong WHERE ID = @ID", cn)
                cmd.Parameters.AddWithValue("@ID", item.ID)
                cmd.Parameters.AddWithValue("@LatLong", item.LatLong)

                cn.Open()

                cmd.ExecuteNonQuery()

                cn.Close()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' New strings go to the front, so removing from the end discards the oldest. The removal at
    ''' the cap happens before the duplicate test, so repeating a known string when the list holds
    ''' 30 leaves 29 entries.
    ''' </summary>
    Private Shared Sub AddRecentGeocodeFailure(location As Framework.Destination)
        If (RecentlyFailedGeocodeStrings.Count = MaxFailedGeocodeStringsStored) Then
            RecentlyFailedGeocodeStrings.RemoveLast()
        End If

        If Not RecentlyFailedGeocodeStrings.Contains(CreateLocationString(location)) Then
            RecentlyFailedGeocodeStrings.AddFirst(CreateLocationString(location))
        End If
    End Sub

    ''' <summary>
    ''' Public form for callers that already hold a location string; it only matches GetLatLong's
    ''' cache check when built in the same format as CreateLocationString.
    ''' </summary>
    Public Shared Sub AddRecentGeocodeFailure(locationString As String)
        If (RecentlyFailedGeocodeStrings.Count = MaxFailedGeocodeStringsStored) Then
            RecentlyFailedGeocodeStrings.RemoveLast()
        End If

        If Not RecentlyFailedGeocodeStrings.Contains(locationString) Then
            RecentlyFailedGeocodeStrings.AddFirst(locationString)
        End If
    End Sub

    ''' <summary>
    ''' Renders a string usable for AddGeocodingFailure()
    ''' </summary>
    Private Shared Function CreateLocationString(location As Framework.Destination) As String
        ' Builds the key for both failure records. Runs of spaces in Address1 collapse to one,
        ' then the trimmed city, state, postal code and, when Country is non-empty, country are
        ' appended after commas. Address1 "  12   Main St ", City Springfield, State IL,
        ' PostalCode 62701 and empty Country give "12 Main St,Springfield,IL,62701".
        Dim separator As String = " "
        Dim result As String = separator.Join(separator, location.Address1.Trim().Split(separator.ToCharArray()).Where(Function(x) Not String.IsNullOrWhiteSpace(x)))

        result &= "," & location.City.Trim()
        result &= "," & location.State.Trim()
        result &= "," & location.PostalCode.Trim()

        ' Length is tested before trimming, so a Country of only spaces still appends a lone
        ' comma.
        If (location.Country.Length > 0) Then
            result &= "," & location.Country.Trim()
        End If

        Return result
    End Function

    ''' <summary>
    ''' Checks run in a fixed order and the first failure decides the message: service, Address1,
    ''' City, State, PostalCode, then the remote failure log. Empty means zero length, so
    ''' whitespace-only fields pass. A digit in City or State is invalid, while PostalCode needs at
    ''' least one; City "Springfield 2" fails as CITY_INVALID before State is examined.
    ''' </summary>
    Private Shared Function ValidateLocationForGeocode(location As Framework.Destination, service As Integer) As ValidateLocationForGeocodeResult
        If Not [Enum].IsDefined(GetType(ValidateLocationForGeocodeResult.ResultService), service) Then
            Return New ValidateLocationForGeocodeResult(False, ValidateLocationForGeocodeResult.ResultMessage.SERVICE_INVALID, CType(service, ValidateLocationForGeocodeResult.ResultService))
        ElseIf (location.Address1.Length = 0) Then
            Return New ValidateLocationForGeocodeResult(False, ValidateLocationForGeocodeResult.ResultMessage.ADDRESS1_EMPTY, CType(service, ValidateLocationForGeocodeResult.ResultService))
        ElseIf (location.City.Length = 0) Then
            Return New ValidateLocationForGeocodeResult(False, ValidateLocationForGeocodeResult.ResultMessage.CITY_EMPTY, CType(service, ValidateLocationForGeocodeResult.ResultService))
        ElseIf (location.City.Any(Function(c) Char.IsDigit(c))) Then
            Return New ValidateLocationForGeocodeResult(False, ValidateLocationForGeocodeResult.ResultMessage.CITY_INVALID, CType(service, ValidateLocationForGeocodeResult.ResultService))
        ElseIf (location.State.Length = 0) Then
            Return New ValidateLocationForGeocodeResult(False, ValidateLocationForGeocodeResult.ResultMessage.STATE_EMPTY, CType(service, ValidateLocationForGeocodeResult.ResultService))
        ElseIf (location.State.Any(Function(c) Char.IsDigit(c))) Then
            Return New ValidateLocationForGeocodeResult(False, ValidateLocationForGeocodeResult.ResultMessage.STATE_INVALID, CType(service, ValidateLocationForGeocodeResult.ResultService))
        ElseIf (location.PostalCode.Length = 0) Then
            Return New ValidateLocationForGeocodeResult(False, ValidateLocationForGeocodeResult.ResultMessage.POSTALCODE_EMPTY, CType(service, ValidateLocationForGeocodeResult.ResultService))
        ElseIf (Not location.PostalCode.Any(Function(c) Char.IsDigit(c))) Then
            Return New ValidateLocationForGeocodeResult(False, ValidateLocationForGeocodeResult.ResultMessage.POSTALCODE_NO_NUMERIC, CType(service, ValidateLocationForGeocodeResult.ResultService))
        Else
            If location.Country.Length > 0 Then

            End If

            Try
                ' If the remote log cannot be reached, the error is swallowed and the address
                ' counts as valid, so only a True from the service marks it LOCATION_BLACKLISTED.
                If (Properties.WS.AddressLoggedAsGeocodingFailure(CreateLocationString(location))) Then
                    Return New ValidateLocationForGeocodeResult(False, ValidateLocationForGeocodeResult.ResultMessage.LOCATION_BLACKLISTED, CType(service, ValidateLocationForGeocodeResult.ResultService))
                End If
            Catch Ex As Exception
            End Try


            Return New ValidateLocationForGeocodeResult(True, ValidateLocationForGeocodeResult.ResultMessage.OK, CType(service, ValidateLocationForGeocodeResult.ResultService))
        End If
    End Function
End Class
End Namespace
