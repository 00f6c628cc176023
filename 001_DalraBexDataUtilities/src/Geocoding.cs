using System.Collections.Generic;
using System.Data.SqlServerCe;
using System.Linq;
using System.Device.Location;
using System;
using DalraBex.Framework;
using System.Data.SqlClient;
using Google.Maps.Geocoding;
using Google.Maps;
using Google.Maps.Shared;
using DalraBex.DataUtilities.OTCDService;
using Microsoft.VisualBasic.CompilerServices;
using System.Diagnostics;
using ClientDataAccess = DalraBex.Framework.ClientDataAccess;
using ServerDataAccess = DalraBex.Framework.ServerDataAccess;

namespace DalraBex.DataUtilities {
    public sealed class Geocoding {
        public string Username;
        public string CompanyName;
        /// <summary>
        /// Static property to store addresses that cannot be geocoded
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private static LinkedList<string> _RecentlyFailedGeocodeStrings;

        /// <summary>
        /// Once we have reached this many failures, stop adding failures as the pool size has been reached
        /// </summary>
        private static int MaxFailedGeocodeStringsStored = 30;
        /// <summary>
        /// This field is per instance but overwritten by every GetLatLong call. When true, any
        /// result type is accepted.
        /// </summary>
        private bool DisableGeocodingAccuracy;

        static Geocoding() {
            RecentlyFailedGeocodeStrings = new LinkedList<string>();
        }

        public Geocoding() {
            DisableGeocodingAccuracy = false;
        }

        public static LinkedList<string> RecentlyFailedGeocodeStrings {
            get { return _RecentlyFailedGeocodeStrings; }
            set { _RecentlyFailedGeocodeStrings = value; }
        }

        /// <summary>
        /// Geocode a location in the client applications
        /// </summary>
        /// <param name="locationID">ID for the location</param>
        /// <param name="ForceUpdateFromService">If true, the service will be queried for a new geocode location</param>
        public Tuple<string, ValidateLocationForGeocodeResult> GetLatLong(Guid locationID, Guid CurrentCompanyAccountID, bool ForceUpdateFromService, string ConnectionString) {
            var locations = new ClientDataAccess.Locations(ConnectionString);
            var location = locations.GetItem(locationID);
            return GetLatLong(GeocodingContext.CLIENT, location, CurrentCompanyAccountID, ForceUpdateFromService, ConnectionString);
        }

        /// <summary>
        /// Geocode a location in the server applications with default parameters
        /// </summary>
        /// <param name="location">Location object to geocode</param>
        public Tuple<string, ValidateLocationForGeocodeResult> GetLatLong(Destination location, string conString) {
            return GetLatLong(GeocodingContext.SERVER, location, default(Guid), false, conString);
        }

        /// <summary>
        /// Actually geocodes a location.
        /// </summary>
        /// <param name="Context">The application from which the calling source originates</param>
        /// <param name="location">Location object to geocode</param>
        /// <param name="ForceUpdateFromService">If true, the service will be queried for a new geocode location</param>
        /// <returns></returns>
        public Tuple<string, ValidateLocationForGeocodeResult> GetLatLong(GeocodingContext Context, Destination location, Guid CurrentCompanyAccountID = default(Guid), bool ForceUpdateFromService = false, string ConnectionString = null) {
            string MappingService = null;
            string MappingRegionCode = null;
            switch (Context) {
                case GeocodingContext.CLIENT: {
                        MappingService = ClientDataAccess.CompanySettings.LoadSetting("MappingService", ConnectionString, false);
                        MappingRegionCode = ClientDataAccess.CompanySettings.LoadSetting("MappingRegionCode", ConnectionString, false);
                        // DisableGeocodingAccuracy is re-read on every call, and
                        // FirstValidGoogleGeocodingResult depends on it. If parsing fails,
                        // TryParse leaves it false.
                        bool.TryParse(ClientDataAccess.CompanySettings.LoadSetting("MappingDisableGeocodingAccuracy", ConnectionString, false), out DisableGeocodingAccuracy);
                        break;
                    }

                case GeocodingContext.SERVER: {
                        MappingService = ServerDataAccess.CompanySettings.LoadSetting("MappingService", ConnectionString, false);
                        MappingRegionCode = ServerDataAccess.CompanySettings.LoadSetting("MappingRegionCode", ConnectionString, false);
                        bool.TryParse(ServerDataAccess.CompanySettings.LoadSetting("MappingDisableGeocodingAccuracy", ConnectionString, false), out DisableGeocodingAccuracy);
                        // Server calls always send an all-zero account ID to the geocoding web
                        // service, replacing whatever was passed in.
                        CurrentCompanyAccountID = new Guid("00000000-0000-0000-0000-000000000000");
                        break;
                    }
            }
            // The recent-failure cache is checked before the existing LatLong, so an address in
            // the cache returns an empty result even if the stored location already has
            // coordinates.
            if (RecentlyFailedGeocodeStrings.Contains(CreateLocationString(location)))
                return new Tuple<string, ValidateLocationForGeocodeResult>(string.Empty, new ValidateLocationForGeocodeResult(false, ValidateLocationForGeocodeResult.ResultMessage.RECENTLY_FAILED, ValidateLocationForGeocodeResult.ResultService.NONE));
            else {
                // A non-empty stored LatLong (compared ignoring case) is returned without calling
                // any service unless ForceUpdateFromService is set.
                if (Operators.CompareString(location.LatLong, "", true) != 0 & !ForceUpdateFromService)
                    return new Tuple<string, ValidateLocationForGeocodeResult>(location.LatLong, new ValidateLocationForGeocodeResult(true, ValidateLocationForGeocodeResult.ResultMessage.OK, ValidateLocationForGeocodeResult.ResultService.NONE));
                else {
                    // Only the setting value "2" selects Bing. Any other value, including a
                    // missing setting, falls through to Google.
                    if (Operators.CompareString(MappingService, "2", true) == 0) // BING
                    {
                        ValidateLocationForGeocodeResult fStatus = ValidateLocationForGeocode(location, 2);
                        if (!fStatus.IsValid | !fStatus.Message.Equals(ValidateLocationForGeocodeResult.ResultMessage.OK))
                            return new Tuple<string, ValidateLocationForGeocodeResult>(string.Empty, fStatus);
                        else // Valid for geocodification with Bing
                        {
                            // LatLong is cleared before the call, so every failure path below
                            // returns and leaves an empty string rather than the old coordinates.
                            location.LatLong = "";
                            using (var service = new Service()) {
                                service.PreAuthenticate = true;
                                service.Credentials = Properties.CustomerDirectoryCredentials;
                                FindResults Response = null;
                                try {
                                    Response = service.GeocodeAddress(CurrentCompanyAccountID, location.GetAddressForGeocode(), MappingRegionCode);
                                } catch (Exception ex) {
                                    // ProjectData set and clear calls keep the Visual Basic
                                    // runtime error state paired. Keep them together.
                                    ProjectData.SetProjectError(ex);
                                    var ex2 = ex;
                                    LogGeocodingFailure(Context, "Bing Maps", location.GetAddressForGeocode(), ex2);
                                    ProjectData.ClearProjectError();
                                }
                                if (Response != null && Response.NumberFound > 0) {
                                    // Invariant culture keeps "." as the decimal mark, so the ","
                                    // separator stays unambiguous. For example, 40.5 and -73.25
                                    // give "40.5,-73.25".
                                    location.LatLong = Response.Results[0].FoundLocation.LatLong.Latitude.ToString(System.Globalization.CultureInfo.InvariantCulture) + "," + Response.Results[0].FoundLocation.LatLong.Longitude.ToString(System.Globalization.CultureInfo.InvariantCulture);
                                    if (Context == GeocodingContext.CLIENT)
                                        UpdateItemClient(location);
                                    else // SERVER
                                        if (Context == GeocodingContext.SERVER)
                                        UpdateItemServer(location, ConnectionString);
                                    return new Tuple<string, ValidateLocationForGeocodeResult>(location.LatLong, new ValidateLocationForGeocodeResult(true, ValidateLocationForGeocodeResult.ResultMessage.OK, ValidateLocationForGeocodeResult.ResultService.BING));
                                } else // Geocoding fail
                                  {
                                    // Recorded locally first, so the address is blocked in this
                                    // process even if the web service call below fails.
                                    AddRecentGeocodeFailure(location);
                                    try {
                                        // This might have failed because the server couldn't be reached.
                                        Properties.WS.AddGeocodingFailure(CreateLocationString(location), (int)ValidateLocationForGeocodeResult.ResultService.BING);
                                    } catch (Exception ex) {
                                        ProjectData.SetProjectError(ex);
                                        ProjectData.ClearProjectError();
                                    }
                                    // When Response is null the exception was already logged in
                                    // the catch above, so logging happens only for an empty
                                    // answer.
                                    if (Response != null)
                                        LogGeocodingFailure(Context, "Bing Maps", location.GetAddressForGeocode(), null);
                                    return new Tuple<string, ValidateLocationForGeocodeResult>(location.LatLong, new ValidateLocationForGeocodeResult(false, ValidateLocationForGeocodeResult.ResultMessage.UNKNOWN_INVALID, ValidateLocationForGeocodeResult.ResultService.BING));
                                } // end geocoding fail
                            }
                        }
                    } // end Bing
                    else // Default to Google
                    {
                        ValidateLocationForGeocodeResult fStatus = ValidateLocationForGeocode(location, 1);
                        if (!fStatus.IsValid | !fStatus.Message.Equals(ValidateLocationForGeocodeResult.ResultMessage.OK))
                            return new Tuple<string, ValidateLocationForGeocodeResult>(string.Empty, fStatus);
                        else {
                            location.LatLong = "";
                            GoogleSigned.AssignAllServices(new GoogleSigned("YOUR_GOOGLE_API_KEY"));
                            var geocodingRequest = new GeocodingRequest();
                            geocodingRequest.Address = location.GetAddressForGeocode();
                            geocodingRequest.Sensor = false;
                            GeocodeResponse geocodingResponse = null;
                            try {
                                geocodingResponse = new GeocodingService().GetResponse(geocodingRequest);
                            } catch (Exception ex) {
                                ProjectData.SetProjectError(ex);
                                var ex2 = ex;
                                LogGeocodingFailure(Context, "Google.Maps.Geocoding.GeocodeResponse", location.GetAddressForGeocode(), ex2);
                                ProjectData.ClearProjectError();
                            }
                            // Success needs an Ok status and at least one result. Anything else
                            // takes the failure branch.
                            if (geocodingResponse != null && geocodingResponse.Status == ServiceResponseStatus.Ok && geocodingResponse.Results.Count() > 0) {
                                try {
                                    // The same selection is repeated in the else branch. It
                                    // depends only on the response and DisableGeocodingAccuracy,
                                    // so both calls pick the same result.
                                    if (FirstValidGoogleGeocodingResult(geocodingResponse) == null) // No results are valid
                                      {
                                        // Lists each rejected result's address, partial-match flag
                                        // and types for the log message.
                                        string Resultdescription = "";
                                        foreach (Result result in geocodingResponse.Results) {
                                            Resultdescription = Resultdescription + "\r\n" + result.FormattedAddress + "; partial-match: " + result.PartialMatch.ToString() + "; type: ";
                                            foreach (var type in result.Types) {
                                                Resultdescription = Resultdescription + type.ToString() + " ";
                                            }
                                        }
                                        AddRecentGeocodeFailure(location);
                                        try {
                                            // This might have failed because the server couldn't be reached.
                                            Properties.WS.AddGeocodingFailure(CreateLocationString(location), (int)ValidateLocationForGeocodeResult.ResultService.GOOGLE);
                                        } catch (Exception ex) {
                                            ProjectData.SetProjectError(ex);
                                            ProjectData.ClearProjectError();
                                        }
                                        LogGeocodingFailure(Context, "Google Maps", location.GetAddressForGeocode(), null, "The results are a partial match, which means the address is not correct or specific enough to ensure confidence in accurate geocoded results.\r\nPartial match results found:" + Resultdescription);
                                        return new Tuple<string, ValidateLocationForGeocodeResult>(location.LatLong, new ValidateLocationForGeocodeResult(false, ValidateLocationForGeocodeResult.ResultMessage.UNKNOWN_INVALID, ValidateLocationForGeocodeResult.ResultService.GOOGLE));
                                    } else // Results are valid
                                      {
                                        var validResult = FirstValidGoogleGeocodingResult(geocodingResponse);
                                        location.LatLong = validResult.Geometry.Location.Latitude.ToString(System.Globalization.CultureInfo.InvariantCulture) + "," + validResult.Geometry.Location.Longitude.ToString(System.Globalization.CultureInfo.InvariantCulture);
                                        if (Context == GeocodingContext.CLIENT)
                                            UpdateItemClient(location);
                                        else // SERVER
                                            if (Context == GeocodingContext.SERVER)
                                            UpdateItemServer(location, ConnectionString);
                                        return new Tuple<string, ValidateLocationForGeocodeResult>(location.LatLong, new ValidateLocationForGeocodeResult(true, ValidateLocationForGeocodeResult.ResultMessage.OK, ValidateLocationForGeocodeResult.ResultService.GOOGLE));
                                    }
                                } catch (Exception ex) {
                                    ProjectData.SetProjectError(ex);
                                    var ex2 = ex;
                                    LogGeocodingFailure(Context, "Google Maps", location.GetAddressForGeocode(), ex2);
                                    var failedResult = new Tuple<string, ValidateLocationForGeocodeResult>(location.LatLong, new ValidateLocationForGeocodeResult(false, ValidateLocationForGeocodeResult.ResultMessage.UNKNOWN_INVALID, ValidateLocationForGeocodeResult.ResultService.GOOGLE));
                                    ProjectData.ClearProjectError();
                                    return failedResult;
                                } // end valid Google
                            } else // Geocoding fail
                              {
                                AddRecentGeocodeFailure(location);
                                try {
                                    // This might have failed because the server couldn't be reached.
                                    Properties.WS.AddGeocodingFailure(CreateLocationString(location), (int)ValidateLocationForGeocodeResult.ResultService.GOOGLE);
                                } catch (Exception ex) {
                                    ProjectData.SetProjectError(ex);
                                    ProjectData.ClearProjectError();
                                }
                                if (geocodingResponse != null)
                                    LogGeocodingFailure(Context, "Google Maps", location.GetAddressForGeocode(), null);
                                return new Tuple<string, ValidateLocationForGeocodeResult>(location.LatLong, new ValidateLocationForGeocodeResult(false, ValidateLocationForGeocodeResult.ResultMessage.UNKNOWN_INVALID, ValidateLocationForGeocodeResult.ResultService.GOOGLE));
                            } // end geocoding fail
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Get the distance between two points on the goegraphical circle in a specified unit.
        /// </summary>
        /// <param name="startPoint">Lat,Long pair of the first point</param>
        /// <param name="endPoint">Lat,Long pair of the second point</param>
        /// <param name="unit">Unit in which to calculate distance (see <see cref="Geocoding.DistanceUnit"/> enumeration).</param>
        /// <returns>The calculated distance between two points</returns>
        /// <remarks>This function does not account for terrain elevation, predefined travel paths, or geographical obstacles.</remarks>
        public decimal GetDistance(string startPoint, string endPoint, DistanceUnit unit) {
            if (startPoint.Length == 0)
                throw new Exception("Starting point is empty");
            if (endPoint.Length == 0)
                throw new Exception("Ending point is empty");
            decimal distanceBetween = default(decimal);
            string[] startVals = startPoint.Split(',');
            string[] endVals = endPoint.Split(',');
            if (!(startVals.Count() == 2))
                throw new Exception("Starting point is incorrectly formatted");
            if (!(endVals.Count() == 2))
                throw new Exception("Ending point is incorrectly formatted");

            double startLat = 0, startLng = 0, endLat = 0, endLng = 0;
            // TryParse uses the current culture, so the decimal mark in the inputs must match it.
            if (!double.TryParse(startVals[0], out startLat))
                throw new Exception("Starting point latitude is not numeric");
            if (!double.TryParse(startVals[1], out startLng))
                throw new Exception("Starting point longitude is not numeric");
            if (!double.TryParse(endVals[0], out endLat))
                throw new Exception("Ending point latitude is not numeric");
            if (!double.TryParse(endVals[1], out endLng))
                throw new Exception("Ending point longitude is not numeric");

            if (startLat > 90 | startLat < -90)
                throw new Exception("Starting point latitude is beyond expected range");
            if (startLng > 180 | startLng < -180)
                throw new Exception("Starting point longitude is beyond expected range");
            if (endLat > 90 | endLat < -90)
                throw new Exception("Ending point latitude is beyond expected range");
            if (endLng > 180 | endLng < -180)
                throw new Exception("Ending point longitude is beyond expected range");
            var start = new GeoCoordinate(startLat, startLng);
            var end = new GeoCoordinate(endLat, endLng);
            // GetDistanceTo gives a great-circle distance in meters. It ignores altitude.
            double distanceBetweenInMeters = start.GetDistanceTo(end);

            // Any other unit value leaves the result at 0.
            switch (unit) {
                case DistanceUnit.MILES: {
                        const double metersInMile = 1609.344d;
                        // There are 1609.344 meters per mile, and the result is rounded to one
                        // decimal. For example, 5000 m becomes 3.1 mi.
                        double distanceInMiles = Math.Round(distanceBetweenInMeters / metersInMile, 1);
                        distanceBetween = Convert.ToDecimal(distanceInMiles);
                        break;
                    }

                case DistanceUnit.KILOMETERS: {
                        // Rounded to one decimal, so 2345 m becomes 2.3 km.
                        double distanceInKilometers = Math.Round(distanceBetweenInMeters / 1000d, 1);
                        distanceBetween = Convert.ToDecimal(distanceInKilometers);
                        break;
                    }
            }
            return distanceBetween;
        }

        /// <summary>
        /// Sum the total distance of a list of points in the given unit and assuming using the given distance calculation method
        /// </summary>
        /// <param name="list">List of (String)latlng</param>
        /// <param name="unit">Unit to return distance in (one of <see cref="Geocoding.DistanceUnit"/>)</param>
        /// <returns>The total distance of the list of points</returns>
        public decimal GetTotalDistance(List<string> list, DistanceUnit unit) {
            // With fewer than two points there are no legs, so the result is 0.
            if (list.Count() < 2)
                return default(decimal);
            else {
                // Each leg is rounded before it is added. For example, legs of 1.04 and 1.04 km
                // sum to 2.0, not 2.1.
                double totalDistance = 0;
                LinkedList<string> listClone = new LinkedList<string>(list);
                for (LinkedListNode<string> node = listClone.First; node != null; node = node.Next) {
                    if (node.Next != null) {
                        string current = node.Value;
                        string next = node.Next.Value;

                        try {
                            totalDistance = totalDistance + Convert.ToDouble(GetDistance(current, next, unit));
                        } catch (Exception ex) {
                            ProjectData.SetProjectError(ex);
                            throw new Exception(string.Format("Error calculating total distance: {0}", ex.Message));
                        }
                    }
                }

                return Convert.ToDecimal(totalDistance);
            }
        }

        /// <summary>
        /// Get an optimized list of points with shortest route (only works for 3 or more points.)
        /// </summary>
        /// <param name="list">List of (String)LatLng pairs</param>
        /// <param name="unit">Unit (one of <see cref="Geocoding.DistanceUnit"/>) to assume while calculating how to build an optimized route</param>
        /// <returns>Same list of (String)LatLng pairs, ordered in an optimized route</returns>
        /// <remarks>This function optimizes the route with the current point and the next point closest in the list down in a one-way chain. It could return different results if you started at a different point.</remarks>
        public List<string> GetOptimizedRoute(List<string> list, DistanceUnit unit) {
            // Lists with fewer than three points are returned as the same instance, not a copy.
            if (list.Count() < 3)
                return list;
            else {
                List<string> listCopy = new List<string>(list);
                LinkedList<string> route = new LinkedList<string>();
                route.AddFirst(listCopy.First());
                LinkedListNode<string> node = route.First;
                // clone is the same list object as listCopy, not a copy. Removing from clone
                // shifts listCopy too, so the index returned for clone is also the right index
                // into listCopy.
                List<string> clone = listCopy;
                clone.Remove(listCopy.First());
                while (clone.Count() > 0) {
                    int currentIndex;
                    try {
                        // This is greedy nearest-neighbour from the first point. Each step takes
                        // the closest remaining point to the last one placed.
                        currentIndex = IndexOfClosestFromList(node.Value, clone, unit);
                    } catch (Exception ex) {
                        ProjectData.SetProjectError(ex);
                        throw new Exception(string.Format("Error getting closest point: {0}", ex.Message));
                    }
                    route.AddAfter(node, listCopy[currentIndex]);
                    clone.Remove(listCopy[currentIndex]);
                    node = node.Next;
                }

                return (route.ToList());
            }
        }

        /// <summary>
        /// Outer loop of a very crude implementation of the Travelling Salesman problem.
        /// </summary>
        /// <param name="routeStops">The list of stops to optimize</param>
        /// <param name="unit">Unit to use in the distance calculation (this is just so we can build a list of possibilities and select the lowest distance)</param>
        /// <returns>A list that represents an optimized order for the list of routeStops passed in</returns>
        /// <remarks>Crude algorithm. Uses Naive Distance by default.</remarks>
        public List<RouteStop> GetOptimizedRoute(List<Queue<RouteStop>> routeStops, DistanceUnit unit) {
            return GetOptimizedRoute(routeStops, false, unit, null, false);
        }

        /// <summary>
        /// Main entry point for optimizing a set of RouteStop objects.
        /// </summary>
        /// <param name="routeStops">List of points that need to be ordered</param>
        /// <param name="useNaiveDistance">If true, the Naive distance calculation will be used (see GetNaiveDistance). If false, the GetDistance method will be used.</param>
        /// <param name="unit">The unit to use, one of <see cref="Geocoding.DistanceUnit"/>. Only important if useNaiveDistance is false.</param>
        /// <param name="start">The first route stop (usually the home base)</param>
        /// <returns>List of RouteStop items ordered by this class.</returns>
        public List<RouteStop> GetOptimizedRoute(List<Queue<RouteStop>> routeStops, bool useNaiveDistance, DistanceUnit unit, RouteStop start, bool returnToHome) {
            List<RouteStop> optimizedRoute = null;
            List<Queue<RouteStop>> routeStopsClone = new List<Queue<RouteStop>>();
            List<RouteStop> route = new List<RouteStop>();
            decimal shortestDistance = decimal.MaxValue;
            // Each queue index is tried once as the source of the first stop.
            int numToCycleTest = routeStops.Count - 1;
            for (int i = 0; i <= numToCycleTest; i++) {
                // Each trial rebuilds fresh queue copies because OptimizeRoute dequeues from them.
                // This keeps the caller's queues and later trials intact.
                for (int s = 0, loopTo1 = routeStops.Count - 1; s <= loopTo1; s++)
                    routeStopsClone.Add(new Queue<RouteStop>(routeStops[s]));
                // Test the initial point as each possible item in the main list (in order of occurance).
                OptimizeRoute(ref route, ref routeStopsClone, start, i, useNaiveDistance, unit);
                // Totals always use GetDistance between "lat,lng" strings, whatever
                // useNaiveDistance is set to. A stop with a malformed coordinate throws here.
                decimal totalRouteDistance = GetTotalDistance(route.Select(s => s.Latitude + "," + s.Longitude).ToList(), unit);
                // Only a strictly shorter total replaces the best, so on ties the earliest start
                // index is kept.
                if (decimal.Compare(totalRouteDistance, shortestDistance) < 0) {
                    shortestDistance = totalRouteDistance;
                    optimizedRoute = new List<RouteStop>(route);
                }
                // Clear out things before we test again with the new starting point
                routeStopsClone.Clear();
                route.Clear();
            }

            // This is null when routeStops is empty, because the loop never runs.
            return (optimizedRoute);
        }

        /// <summary>
        /// Gets the index of the closest string in the list to the given start point using the float calculation method
        /// </summary>
        /// <param name="startPoint">The starting point in "(Float)Latitude,(Float)Longitude" format</param>
        /// <param name="list">The list to search for the closest index</param>
        /// <param name="unit">The unit in which to calculate distance (one of <see cref="Geocoding.DistanceUnit"/>)</param>
        /// <returns>Integer index that corresponds with the closest point in the list to the startPoint passed in</returns>
        private int IndexOfClosestFromList(string startPoint, List<string> list, DistanceUnit unit) {
            // An empty list throws instead of returning -1.
            if (list.Count() < 1)
                throw new Exception("List is empty");
            GeoCoordinate start = null;
            string[] values = startPoint.Split(',');
            if (!(values.Count() == 2))
                throw new Exception("Starting point is incorrectly formatted");
            double lat, lng;
            if (!double.TryParse(values[0], out lat))
                throw new Exception("Starting point latitude is not numeric");
            if (!double.TryParse(values[1], out lng))
                throw new Exception("Starting point longitude is not numeric");
            if (lat > 90 | lat < -90)
                throw new Exception("Starting point latitude is beyond expected range");
            if (lng > 180 | lng < -180)
                throw new Exception("Starting point longitude is beyond expected range");
            start = new GeoCoordinate(lat, lng);

            List<GeoCoordinate> coords = new List<GeoCoordinate>();
            foreach (string coord in list) {
                string[] cvals = coord.Split(',');
                if (!(cvals.Count() == 2))
                    throw new Exception(string.Format("Value at list index {0} is incorrectly formatted", list.IndexOf(coord)));

                double clat, clng;
                if (!double.TryParse(cvals[0], out clat))
                    throw new Exception(string.Format("Latitude at index {0} is not numeric", list.IndexOf(coord)));
                if (!double.TryParse(cvals[1], out clng))
                    throw new Exception(string.Format("Longitude at index {0} is not numeric", list.IndexOf(coord)));
                if (clat > 90 | clat < -90)
                    throw new Exception(string.Format("Latitude at index {0} is beyond expected range", list.IndexOf(coord)));
                if (clng > 180 | clng < -180)
                    throw new Exception(string.Format("Longitude at index {0} is beyond expected range", list.IndexOf(coord)));

                coords.Add(new GeoCoordinate(clat, clng));
            }

            GeoCoordinate closest = null;
            // On equal distances, the point earlier in the list wins because OrderBy is stable.
            closest = coords.Select(x => new GeoCoordinate(x.Latitude, x.Longitude)).OrderBy(x => x.GetDistanceTo(start)).First();

            int indexOfClosest;
            // The match compares each list entry, with its spaces removed, against the closest
            // coordinate formatted back as "{lat},{lng}". Entries must therefore already be in
            // that exact form. For example, "40.50,-73.1" will not match the 40.5 that was parsed
            // from it, and the method then throws the -1 error below.
            indexOfClosest = list.IndexOf(list.Find(x => x.Trim().Replace(" ", "").Equals(string.Format("{0},{1}", closest.Latitude, closest.Longitude))));
            if (indexOfClosest == -1)
                throw new Exception("Index of closest in list unexpectedly returned -1");
            return indexOfClosest;
        }

        /// <summary>
        /// Get the distance between two points using the naive method: (a.x-b.x)^2 + (a.y-b.y)^2
        /// </summary>
        /// <param name="point1">A point to calculate the distance to</param>
        /// <param name="point2">The point from which the distance will be calculated</param>
        /// <returns></returns>
        public decimal GetNaiveDistance(RouteStop point1, RouteStop point2) {
            // Assumes the calculating to be squared is in the form: (a.x-b.x)^2 + (a.y-b.y)^2
            if ((!string.IsNullOrEmpty(point1.Latitude)) & !string.IsNullOrWhiteSpace(point1.Longitude) & !string.IsNullOrWhiteSpace(point2.Latitude) & !string.IsNullOrWhiteSpace(point2.Longitude)) {
                // decimal.Parse uses the current culture, so the coordinate strings must use that
                // culture's decimal separator.
                decimal oneLat = decimal.Parse(point1.Latitude);
                decimal oneLong = decimal.Parse(point1.Longitude);
                decimal twoLat = decimal.Parse(point2.Latitude);
                decimal twoLong = decimal.Parse(point2.Longitude);

                decimal calc2 = decimal.Subtract(oneLat, twoLat);
                decimal calc3 = decimal.Subtract(oneLong, twoLong);

                // The square root is not taken. The value is the squared difference in degrees,
                // which is only useful for comparing candidates, since the ordering is the same.
                // For example, (1,1) to (4,5) gives 9 + 16 = 25, not 5.
                return new decimal(System.Math.Pow(Convert.ToDouble(calc2), 2d) + System.Math.Pow(Convert.ToDouble(calc3), 2d));
            } else
                return new decimal(-1, -1, -1, false, 0);
        }

        /// <summary>
        /// The inner loop of the shortest route algorithm.
        /// </summary>
        /// <param name="route">This function is a recursive function, this (pass-by-ref) parameter stores the calculated items in the route (on the way in it should be an empty list of RouteStops)</param>
        /// <param name="routeStops">This is the list of stops with at least one in each floatiner slot list (on the way in, this should be a deep copy of the original list)</param>
        /// <remarks>Crude algorithm.</remarks>
        private void OptimizeRoute(ref List<RouteStop> route, ref List<Queue<RouteStop>> routeStops, RouteStop start, int startIndex, bool useNaiveDistance, DistanceUnit unit) {
            if (start != null) {
                if (route.Count == 0)
                    route.Add(start);
            }
            // The seed stop only comes from startIndex when no start stop was given. When start is
            // non-null the route already holds it, so startIndex has no effect.
            if (route.Count == 0 && routeStops[startIndex] != null && routeStops[startIndex].Count > 0)
                route.Add(routeStops[startIndex].Dequeue());
            // new decimal(-1, -1, -1, false, 0) sets all 96 bits and equals decimal.MaxValue. Any
            // real distance compares lower than it.
            decimal shortestDistance = new decimal(-1, -1, -1, false, 0);
            int indexOfShortest = -1;
            for (int i = 0; i <= routeStops.Count - 1; i++) {
                // Only the head of each queue is a candidate, so stops within one queue always
                // keep their queued order in the route.
                if (routeStops[i].Count > 0) {
                    // GetDistance uses the float calc method, GetNaiveDistance uses the naive calc method
                    var currentNaiveDistance = useNaiveDistance ? GetNaiveDistance(routeStops[i].Peek(), route.Last()) : GetDistance(routeStops[i].Peek().Latitude + "," + routeStops[i].Peek().Longitude, route.Last().Latitude + "," + route.Last().Longitude, unit);
                    // GetNaiveDistance returns the same all-bits sentinel when a coordinate is
                    // missing, so such a stop never wins this comparison. Once only such stops
                    // remain, indexOfShortest stays -1 and they are left out of the route.
                    if (decimal.Compare(currentNaiveDistance, shortestDistance) < 0) {
                        shortestDistance = currentNaiveDistance;
                        indexOfShortest = Convert.ToInt32(i);
                    }
                }
            }
            if (indexOfShortest > -1) {
                route.Add(routeStops[indexOfShortest].Dequeue());
                // Each call appends exactly one stop and recurses, so the recursion depth equals
                // the number of stops placed.
                OptimizeRoute(ref route, ref routeStops, start, startIndex, useNaiveDistance, unit);
            }
        }

        private Google.Maps.Geocoding.Result FirstValidGoogleGeocodingResult(GeocodeResponse response) {
            Google.Maps.Geocoding.Result result = null;
            // A single result is accepted even when it is a partial match. With several results,
            // only non-partial ones qualify, and the first qualifying one wins.
            if (response.Results.Count() == 1) /*All the results found match the address exactly.*/
            {
                var validResult = response.Results[0];
                // If the actual result found by Google is of type address, street, or number, it's relatively close to what we're looking for.
                if (DisableGeocodingAccuracy | validResult.Types.Contains(AddressType.StreetAddress) | validResult.Types.Contains(AddressType.Premise) | validResult.Types.Contains(AddressType.Subpremise) | validResult.Geometry.LocationType == LocationType.Rooftop)
                    result = validResult;
            } else {
                foreach (var validResult in response.Results) {
                    // If the actual result found by Google is of type address, street, or number, it's relatively close to what we're looking for.
                    if ((validResult.PartialMatch == false) && (DisableGeocodingAccuracy | validResult.Types.Contains(AddressType.StreetAddress) | validResult.Types.Contains(AddressType.Premise) | validResult.Types.Contains(AddressType.Subpremise) | validResult.Geometry.LocationType == LocationType.Rooftop)) {
                        result = validResult;
                        break;
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// Save new geocoded location to server
        /// </summary>
        /// <param name="item">Location to save to server</param>
        private void UpdateItemClient(Destination item) {
            // This uses the shared client connection, which must already be open. ClientChanged =
            // 1 marks the row as edited on the client.
            using (SqlCeCommand cmd = new SqlCeCommand("UPDATE Destinations SET LatLong = @LatLong, ClientChanged = 1 WHERE ID = @ID", ClientDataAccess.ConnectionPool.Connection)) {
                cmd.Parameters.AddWithValue("@ID", item.ID);
                cmd.Parameters.AddWithValue("@LatLong", item.LatLong);
                cmd.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Save new geocoded location to server
        /// </summary>
        /// <param name="item">Location to save to server</param>
        private void UpdateItemServer(Destination item, string conString) {
            // Opens its own connection for a single update and disposes it afterwards.
            using (SqlConnection cn = new SqlConnection(conString)) {
                using (SqlCommand cmd = new SqlCommand("UPDATE Destinations SET LatLong = @LatLong WHERE ID = @ID", cn)) {
                    cmd.Parameters.AddWithValue("@ID", item.ID);
                    cmd.Parameters.AddWithValue("@LatLong", item.LatLong);
                    cn.Open();
                    cmd.ExecuteNonQuery();
                    cn.Close();
                }
            }
        }

        private void LogGeocodingFailure(GeocodingContext Context, string mappingService, string attemptedAddress, Exception ex, string additionalMessage = "") {
            string descriptionString = null;
            if (Context == GeocodingContext.SERVER)
                descriptionString = "DalraBex Customer Portal - Geocoding Failure";
            else {
                descriptionString = "DalraBex Desktop Apps - Geocoding Failure";
                // On the client, this overwrites the public Username and CompanyName fields of
                // this instance.
                Username = Properties.CurrentUserName;
                CompanyName = DalraBex.Framework.ClientDataAccess.CompanySettings.LoadSetting("CompanyName", Properties.LocalDataConnectionString, false);
            }
            using (DalraBex.DataUtilities.DratelorWS.DratelorServices error = new DalraBex.DataUtilities.DratelorWS.DratelorServices()) {
                string additionalMessageString = "";
                try {
                    if (!string.IsNullOrEmpty(additionalMessage)) {
                        additionalMessageString = "\r\n" + additionalMessage;
                    }
                    if (ex == null)
                        error.LogException(descriptionString, Username, CompanyName, "", "", "", "", "Failure attempting to geocode the following address with " + mappingService + ":\r\n" + attemptedAddress + additionalMessageString, "", "");
                    else {
                        error.LogException(descriptionString, Username, CompanyName, ex.StackTrace, ex.GetType().ToString(), ex.Source, ex.TargetSite.ToString(), ex.Message + "\r\nFailure attempting to geocode the following address with " + mappingService + ":\r\n" + attemptedAddress + additionalMessageString, "", "");
                    }
                } catch (Exception ex2) {
                    ProjectData.SetProjectError(ex2);
                    ProjectData.ClearProjectError();
                }
            }
        }

        /// <summary>
        /// Add new recently failed geocoded location
        /// </summary>
        /// <param name="location">Location to check for geocodification</param>
        public void AddRecentGeocodeFailure(Destination location) {
            // The list holds at most 30 entries, newest first. At the cap the oldest entry is
            // dropped before the duplicate check, so the list can shrink by one when the string is
            // already present.
            if (RecentlyFailedGeocodeStrings.Count == MaxFailedGeocodeStringsStored)
                RecentlyFailedGeocodeStrings.RemoveLast();
            if (!RecentlyFailedGeocodeStrings.Contains(CreateLocationString(location)))
                RecentlyFailedGeocodeStrings.AddFirst(CreateLocationString(location));
        }

        /// <summary>
        /// Add new recently failed geocoded location
        /// </summary>
        /// <param name="locationString">Pre-formed location string</param>
        public void AddRecentGeocodeFailure(string locationString) {
            // This follows the same rule as the Destination overload. The string must be in
            // CreateLocationString form, or the lookup in GetLatLong will not match it.
            if (RecentlyFailedGeocodeStrings.Count == MaxFailedGeocodeStringsStored)
                RecentlyFailedGeocodeStrings.RemoveLast();
            if (!RecentlyFailedGeocodeStrings.Contains(locationString))
                RecentlyFailedGeocodeStrings.AddFirst(locationString);
        }

        public string CreateLocationString(Destination location) {
            string geocodingLocation = "";
            // Runs of spaces inside Address1 collapse to one, so "12  Main St" and "12 Main St"
            // give the same key. For example, the result is "12 Main St,Springfield,IL,62701",
            // with ",Country" appended only when Country is non-empty.
            geocodingLocation += string.Join(" ", location.Address1.Trim().Split(' ').Where(x => !string.IsNullOrWhiteSpace(x)));
            geocodingLocation += "," + location.City.Trim();
            geocodingLocation += "," + location.State.Trim();
            geocodingLocation += "," + location.PostalCode.Trim();
            if (location.Country.Length > 0)
                geocodingLocation += "," + location.Country.Trim();
            return geocodingLocation;
        }

        public ValidateLocationForGeocodeResult ValidateLocationForGeocode(Destination location, int service) {
            // Service values 0, 1 and 2 pass this check, including 0, which is NONE.
            if (!Enum.IsDefined(typeof(ValidateLocationForGeocodeResult.ResultService), service))
                return new ValidateLocationForGeocodeResult(false, ValidateLocationForGeocodeResult.ResultMessage.SERVICE_INVALID, (ValidateLocationForGeocodeResult.ResultService)service);
            else if (location.Address1.Length == 0)
                return new ValidateLocationForGeocodeResult(false, ValidateLocationForGeocodeResult.ResultMessage.ADDRESS1_EMPTY, (ValidateLocationForGeocodeResult.ResultService)service);
            else if (location.City.Length == 0)
                return new ValidateLocationForGeocodeResult(false, ValidateLocationForGeocodeResult.ResultMessage.CITY_EMPTY, (ValidateLocationForGeocodeResult.ResultService)service);
            else if (location.City.Any(c => char.IsDigit(c)))
                return new ValidateLocationForGeocodeResult(false, ValidateLocationForGeocodeResult.ResultMessage.CITY_INVALID, (ValidateLocationForGeocodeResult.ResultService)service);
            else if (location.State.Length == 0)
                return new ValidateLocationForGeocodeResult(false, ValidateLocationForGeocodeResult.ResultMessage.STATE_EMPTY, (ValidateLocationForGeocodeResult.ResultService)service);
            else if (location.State.Any(c => char.IsDigit(c)))
                return new ValidateLocationForGeocodeResult(false, ValidateLocationForGeocodeResult.ResultMessage.STATE_INVALID, (ValidateLocationForGeocodeResult.ResultService)service);
            else if (location.PostalCode.Length == 0)
                return new ValidateLocationForGeocodeResult(false, ValidateLocationForGeocodeResult.ResultMessage.POSTALCODE_EMPTY, (ValidateLocationForGeocodeResult.ResultService)service);
            else if (!location.PostalCode.Any(c => char.IsDigit(c)))
                return new ValidateLocationForGeocodeResult(false, ValidateLocationForGeocodeResult.ResultMessage.POSTALCODE_NO_NUMERIC, (ValidateLocationForGeocodeResult.ResultService)service);
            else {
                if (location.Country.Length > 0) {
                }
                // If the web service cannot be reached, the blacklist check is skipped and the
                // location is treated as valid.
                try {
                    if (Properties.WS.AddressLoggedAsGeocodingFailure(CreateLocationString(location))) {
                        return new ValidateLocationForGeocodeResult(false, ValidateLocationForGeocodeResult.ResultMessage.LOCATION_BLACKLISTED, (ValidateLocationForGeocodeResult.ResultService)service);
                    }
                } catch (Exception ex) {
                    ProjectData.SetProjectError(ex);
                    // Someone running an older version of the library uses this function. Just ignore the problem and move on.
                    ProjectData.ClearProjectError();
                }
            }
            return new ValidateLocationForGeocodeResult(true, ValidateLocationForGeocodeResult.ResultMessage.OK, (ValidateLocationForGeocodeResult.ResultService)service);
        }

        public class ValidateLocationForGeocodeResult {
            /// <summary>
        /// Place holder methods in case we want to do more with the validation process later. Possibly color-coding or something
        /// </summary>
        public enum ResultMessage {
                OK,
                ADDRESS1_EMPTY,
                ADDRESS1_INVALID,
                CITY_EMPTY,
                CITY_INVALID,
                STATE_EMPTY,
                STATE_INVALID,
                POSTALCODE_EMPTY,
                POSTALCODE_NO_NUMERIC,
                POSTALCODE_INVALID,
                UNKNOWN_INVALID,
                RECENTLY_FAILED,
                LOCATION_BLACKLISTED,
                SERVICE_INVALID
            }

        public enum ResultService {
                NONE,
                GOOGLE,
                BING
            }

        private ResultService _Service;

        /// <summary>
        /// The label text for a given message. Values without a case fall back to "Unknown reason".
        /// </summary>
        public string ResultMessageDisplayText(ResultMessage result) {
                switch (result) {
                    case ResultMessage.OK: {
                            return "Success";
                        }

                    case ResultMessage.ADDRESS1_EMPTY: {
                            return "Address line 1 is missing";
                        }

                    case ResultMessage.ADDRESS1_INVALID: {
                            return "Address line 1 appears to be invalid";
                        }

                    case ResultMessage.CITY_EMPTY: {
                            return "City is missing";
                        }

                    case ResultMessage.CITY_INVALID: {
                            return "City appears to be invalid";
                        }

                    case ResultMessage.STATE_EMPTY: {
                            return "State or province is missing";
                        }

                    case ResultMessage.POSTALCODE_EMPTY: {
                            return "Postal code is missing";
                        }

                    case ResultMessage.POSTALCODE_NO_NUMERIC: {
                            return "Postal code is missing a number";
                        }

                    case ResultMessage.POSTALCODE_INVALID: {
                            return "Postal code appears to be invalid";
                        }

                    case ResultMessage.UNKNOWN_INVALID: {
                            return "Unknown reason";
                        }

                    case ResultMessage.RECENTLY_FAILED: {
                            return "This address recently failed validation";
                        }

                    case ResultMessage.LOCATION_BLACKLISTED: {
                            return "This address has failed verification before and is not whitelisted";
                        }

                    case ResultMessage.SERVICE_INVALID: {
                            return "The selected mapping service is unavailable";
                        }

                    default: {
                            return "Unknown reason";
                        }
                }
            }

        public string ResultServiceDisplayText(ResultService result) {
                switch (result) {
                    case ResultService.GOOGLE: {
                            return "Google Maps";
                        }

                    case ResultService.BING: {
                            return "Bing Maps";
                        }
                }

                // Used for NONE and for any value outside the enum.
                return "Local results or unknown";
            }

        private bool _IsValid;
        public bool IsValid {
                get { return _IsValid; }
                private set { _IsValid = value; }
            }
            private ResultMessage _Message;
        public ResultMessage Message {
                get { return _Message; }
                private set { _Message = value; }
            }
            public ResultService Service {
                get { return _Service; }
                private set { _Service = value; }
            }

        public ValidateLocationForGeocodeResult(bool isValid, ResultMessage message, ResultService service) {
                IsValid = isValid;
                Message = message;
                Service = service;
            }
        }

        /// <summary>
        /// Available distance units
        /// </summary>
        public enum DistanceUnit {
            MILES = 1,
            KILOMETERS = 2
        }


        /// <summary>
        /// Available geocoding entities
        /// </summary>
        public enum GeocodingContext {
            CLIENT = 1,
            SERVER = 2
        }
    }
}
