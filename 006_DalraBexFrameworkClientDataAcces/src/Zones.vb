' Stores, reads and soft-deletes zone rows in the PriceSetLocations SQLite table, and recommends a
' zone for a destination; `Option Compare Text` makes `=` and `<>` on strings in this file compare
' without regard to case. Every write checks a permission first and sets ClientChanged on the rows
' it touches; archiving and restoring also update detail, destination and selected-zone rows
' inside one transaction. Recommendation goes from the GetBestZone overloads to
' ZoneRecommendation. That method loads cached candidate zones, then tries a point-in-polygon test
' on the coordinates, then postal-code matching, then city matching through
' ZonesForRecommendation.FindMatchingZone. Candidate postal-code and city lists are wrapped in
' commas, so plain substring searches can match whole entries or entry prefixes.
Option Compare Text

Imports System.Data.SQLite
Imports DalraBex.Framework
Imports DalraBex.Framework.CompilerExtensions

Partial Public Class Zones
    Inherits DataAccess

#Region " Database Column Max Lengths  "

    ''' <summary>
    ''' Each read builds a new dictionary, so changing the returned one alters nothing shared; only
    ''' Name has a limit here, 100 characters.
    ''' </summary>
    Public Overrides ReadOnly Property ColumnMaxLengths() As System.Collections.Generic.Dictionary(Of String, Integer)
        Get
            Dim result As New Dictionary(Of String, Integer)
            result.Add("Name", 100)
            Return result
        End Get
    End Property

#End Region

#Region " CRUD Methods "

    ''' <summary>
    ''' Returns a new Zone even when no row has this ID, so callers get an object with Guid.Empty
    ''' and default fields rather than Nothing; archived rows are returned as well.
    ''' </summary>
    Public Function GetItem(ByVal itemID As Guid) As Zone
        Dim item As New Zone

        Using dbc = GetConnection()
            Using cmd As New SQLiteCommand("SELECT * FROM PriceSetLocations WHERE ID = @ID", dbc)
                cmd.Parameters.AddWithValue("@ID", itemID)

                Using r = cmd.ExecuteReader
                    While r.Read
                        item.ID = r.GetGuid("ID")
                        item.Name = r.GetStringOrDefault("Name")
                        item.ZipCodes = r.GetStringOrDefault("ZipCodes")
                        item.Cities = r.GetStringOrDefault("Cities")
                        item.PolygonPoints = r.GetStringOrDefault("PolygonPoints")
                        ' Dates are converted to local time on read, matching CreateItem, which
                        ' converts them to universal time before writing.
                        item.LastModified = r.GetDateTimeOrDefault("LastModified").ToLocalTime
                        item.LastModifiedBy = r.GetGuidOrDefault("LastModifiedBy")
                        item.SyncVersion = r.GetLongOrDefault("SyncVersion")
                        item.Created = r.GetDateTimeOrDefault("CreationDate").ToLocalTime
                        item.Archived = r.GetBooleanOrDefault("Archived")
                    End While
                End Using
            End Using
        End Using

        Return item
    End Function

    Public Function UpdateItem(ByVal item As Zone) As UpdateResult
        ' Passes True, so the sync-version comparison is skipped and the row is always
        ' overwritten.
        Return UpdateItem(item, True)
    End Function

    Public Function UpdateItem(ByVal item As Zone, ByVal forceUpdate As Boolean) As UpdateResult
        ' Permission denial or a Nothing item returns this freshly built result without touching
        ' the database.
        Dim result As New UpdateResult
        ' Is the user allowed to save?
        If IsPermissionDenied(Nothing, DalraBex.Framework.User.PermissionType.WizardMappingEditZones) Then Return result

        If item Is Nothing Then Return result

        If Not forceUpdate Then
            ' The result from the comparison replaces the default one, so any status other than a
            ' mismatch is returned after the write below.
            result = ClientDataAccess.UpdateResult.CompareSyncVersion("PriceSetLocations", item.ID, item.SyncVersion)
            If result.Status = UpdateResult.UpdateStatus.SyncVersionsDoNotMatch Then Return result
        End If

        Using dbc = GetConnection()
            ' Only the name, the three location lists and ClientChanged are written; Archived, the
            ' dates and SyncVersion are left as stored.
            Using cmd As New SQLiteCommand("UPDATE PriceSetLocations SET Name = @Name, ZipCodes = @ZipCodes, Cities = @Cities, PolygonPoints = @PolygonPoints, ClientChanged = @ClientChanged WHERE ID = @ID", dbc)
                cmd.Parameters.AddWithValue("@ID", item.ID)
                cmd.Parameters.AddWithValue("@Name", item.Name)
                cmd.Parameters.AddWithValue("@ZipCodes", item.ZipCodes)
                cmd.Parameters.AddWithValue("@Cities", item.Cities)
                cmd.Parameters.AddWithValue("@PolygonPoints", item.PolygonPoints)
                cmd.Parameters.AddWithValue("@ClientChanged", True)

                cmd.ExecuteNonQuery()
            End Using
        End Using

        Return result
    End Function

    ''' <summary>
    ''' Soft-deletes a zone and its dependants. The SyncLock on Connection.TransactionLocker
    ''' serialises this with other code that locks the same object. Because all four updates run in
    ''' one transaction, an exception before Commit leaves none of them applied: disposing an
    ''' uncommitted ADO.NET transaction rolls it back.
    ''' </summary>
    Public Sub ArchiveItem(ByVal itemID As Guid)
        ' Is the user allowed to delete?
        If IsPermissionDenied(Nothing, DalraBex.Framework.User.PermissionType.WizardMappingDeleteZones) Then Return

        SyncLock Connection.TransactionLocker
            Using dbc = Me.GetConnection
                Using transaction = dbc.BeginTransaction

                    Using cmd As SQLiteCommand = New SQLiteCommand("UPDATE PriceSetLocations Set Archived = 1, ClientChanged = 1 WHERE (ID = @ID)", dbc, transaction)
                        cmd.Parameters.AddWithValue("@ID", itemID)
                        ' The same command is reused for each statement; only CommandText changes,
                        ' so the @ID parameter bound here stays in effect for all four updates.
                        cmd.ExecuteNonQuery()

                        ' Archive any details
                        cmd.CommandText = "UPDATE PriceSetDetails Set Archived = 1, ClientChanged = 1 WHERE (iFrom = @ID) OR (iTo = @ID)"
                        cmd.ExecuteNonQuery()

                        ' Make destinations inherit the zone from the price set
                        cmd.CommandText = "UPDATE Destinations Set Zone = NULL, ClientChanged = 1 WHERE (Zone = @ID)"
                        ' Destinations are unlinked by setting Zone to NULL, not archived, so
                        ' RestoreItem cannot relink them.
                        cmd.ExecuteNonQuery()

                        ' Archive selected zones
                        cmd.CommandText = "UPDATE PriceSetSelectedZones Set Archived = 1, ClientChanged = 1 WHERE (ZoneID = @ID)"
                        cmd.ExecuteNonQuery()

                        transaction.Commit()
                    End Using

                End Using
            End Using
        End SyncLock

    End Sub

    ''' <summary>
    ''' Undoes ArchiveItem for the zone, its price set details and its selected-zone rows, inside
    ''' one transaction. Destinations are not touched.
    ''' </summary>
    Public Sub RestoreItem(ByVal itemID As Guid)
        ' Is the user allowed to restore?
        If IsPermissionDenied(Nothing, DalraBex.Framework.User.PermissionType.WizardMappingEditZones) Then Return

        ' The zone's stored LastModified is read before the restore. It serves as the centre of a
        ' time window, so that only dependants archived around the same moment are restored.
        Dim lastModified As Date = Me.LastModified(itemID)

        Using dbc = Me.GetConnection
            Using transaction = dbc.BeginTransaction
                Using cmd As New SQLiteCommand("UPDATE PriceSetLocations SET Archived = 0, ClientChanged = 1 WHERE (ID = @ID)", dbc, transaction)
                    cmd.Parameters.AddWithValue("@ID", itemID)
                    cmd.ExecuteNonQuery()

                    ' Restore any related details
                    cmd.CommandText = "UPDATE PriceSetDetails SET Archived = 0, ClientChanged = 1 WHERE ((iFrom = @ID) OR (iTo = @ID)) AND (LastModified BETWEEN @StartDate AND @EndDate)"
                    ' The window is ten minutes wide. For example, a zone LastModified of 10:00
                    ' restores dependants whose LastModified lies between 9:55 and 10:05; older
                    ' archived details stay archived.
                    cmd.Parameters.AddWithValue("@StartDate", lastModified.AddMinutes(-5))
                    cmd.Parameters.AddWithValue("@EndDate", lastModified.AddMinutes(5))
                    cmd.ExecuteNonQuery()

                    ' Restore selected zones
                    cmd.CommandText = "UPDATE PriceSetSelectedZones SET Archived = 0, ClientChanged = 1 WHERE (ZoneID = @ID) AND (LastModified BETWEEN @StartDate AND @EndDate)"
                    ' @ID, @StartDate and @EndDate are still bound from the previous statement, so
                    ' this update uses the same window.
                    cmd.ExecuteNonQuery()

                    transaction.Commit()
                End Using
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Inserts a new zone with Archived fixed at 0 and ClientChanged set. SyncVersion and
    ''' LastModifiedBy are not written.
    ''' </summary>
    Public Sub CreateItem(ByVal item As Zone)
        ' Is the user allowed to save?
        If IsPermissionDenied(Nothing, DalraBex.Framework.User.PermissionType.WizardMappingAddZones) Then Return

        Using dbc = GetConnection()
            Using cmd As New SQLiteCommand("INSERT INTO PriceSetLocations (ID, Name, ZipCodes, Cities, PolygonPoints, Archived, CreationDate, LastModified, ClientChanged) VALUES (@ID, @Name, @ZipCodes, @Cities, @PolygonPoints, 0, @CreationDate, @LastModified, @ClientChanged)", dbc)
                cmd.Parameters.AddWithValue("@ID", item.ID)
                cmd.Parameters.AddWithValue("@Name", item.Name)
                cmd.Parameters.AddWithValue("@ZipCodes", item.ZipCodes)
                cmd.Parameters.AddWithValue("@Cities", item.Cities)
                cmd.Parameters.AddWithValue("@PolygonPoints", item.PolygonPoints)
                ' Both dates go through ToUniversalTimeForSQLParameter, which pairs with the
                ' ToLocalTime conversion in GetItem and GetItemList.
                cmd.Parameters.AddWithValue("@CreationDate", item.Created.ToUniversalTimeForSQLParameter)
                cmd.Parameters.AddWithValue("@LastModified", item.LastModified.ToUniversalTimeForSQLParameter)
                cmd.Parameters.AddWithValue("@ClientChanged", True)

                cmd.ExecuteNonQuery()
            End Using
        End Using

    End Sub


    ''' <summary>
    ''' Returns the first non-null LastModified for the ID, unconverted. If there is no row or the
    ''' value is null, it returns Nothing, which for a Date is its minimum value.
    ''' </summary>
    Private Function LastModified(ByVal itemID As Guid) As Date

        Using dbc = GetConnection()
            Using cmd As New SQLiteCommand("SELECT LastModified FROM PriceSetLocations WHERE ID = @ID", dbc)
                cmd.Parameters.AddWithValue("@ID", itemID)

                Using r = cmd.ExecuteReader
                    While r.Read
                        If Not r.IsDBNull(0) Then
                            Return r.GetDateTime(0)
                        End If
                    End While
                End Using
            End Using
        End Using
        Return Nothing
    End Function

#End Region

#Region " Methods "

    ''' <summary>
    ''' Returns an open reader of ID and Name for non-archived zones. With getMatches True these are
    ''' zones whose ZipCodes contain the postal code anywhere; with False they are the remaining
    ''' zones, including those with no ZipCodes. The caller must close the reader, which also closes
    ''' the connection because of CommandBehavior.CloseConnection.
    ''' </summary>
    Public Function GetItemList(ByVal postalCode As String, ByVal getMatches As Boolean) As Data.SQLite.SQLiteDataReader

        Dim sql As String
        If getMatches Then
            sql = "SELECT ID, Name FROM PriceSetLocations WHERE (ZipCodes LIKE @SearchString) AND (ZipCodes IS NOT NULL) AND (Archived = 0 OR Archived IS NULL) ORDER BY NAME COLLATE NOCASE"
        Else
            sql = "SELECT ID, Name FROM PriceSetLocations WHERE ((ZipCodes NOT LIKE @SearchString) OR (ZipCodes IS NULL)) AND (Archived = 0 OR Archived IS NULL) ORDER BY NAME COLLATE NOCASE"
        End If

        Using cmd As New SQLiteCommand(sql, GetConnection)
            ' The code is wrapped in % wildcards, so it matches as a substring: "12" matches
            ' ZipCodes "51234,6000" as well as "12".
            cmd.Parameters.AddWithValue("@SearchString", "%" & postalCode & "%")
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Using
    End Function


    ''' <summary>
    ''' Loads every non-archived zone (Archived 0 or null) fully, ordered by name without regard to
    ''' case.
    ''' </summary>
    Public Function GetItemList() As System.Collections.Generic.List(Of Zone)
        Dim result As New List(Of Zone)

        Using dbc = GetConnection()
            Using cmd As New SQLiteCommand("SELECT * FROM PriceSetLocations WHERE (Archived = 0 OR Archived IS NULL) ORDER BY Name COLLATE NOCASE", dbc)

                Using r = cmd.ExecuteReader
                    While r.Read
                        Dim item As New Zone
                        item.ID = r.GetGuid("ID")
                        item.Name = r.GetStringOrDefault("Name")
                        item.ZipCodes = r.GetStringOrDefault("ZipCodes")
                        item.Cities = r.GetStringOrDefault("Cities")
                        item.PolygonPoints = r.GetStringOrDefault("PolygonPoints")
                        item.LastModified = r.GetDateTimeOrDefault("LastModified").ToLocalTime
                        item.Created = r.GetDateTimeOrDefault("CreationDate").ToLocalTime
                        item.SyncVersion = r.GetLongOrDefault("SyncVersion")
                        item.Archived = r.GetBooleanOrDefault("Archived")
                        item.LastModifiedBy = r.GetGuidOrDefault("LastModifiedBy")
                        result.Add(item)
                    End While
                End Using
            End Using
        End Using

        Return result
    End Function

    Public Function GetBestZone(ByVal location As Destination, ByVal priceSetID As Guid) As Guid
        ' Returning Nothing from a Guid function yields Guid.Empty, which is also what callers
        ' receive when no zone matches.
        If location Is Nothing Then Return Nothing

        Return ZoneRecommendation(location.LatLong, location.PostalCode, location.City, priceSetID)
    End Function

    Public Function GetBestZone(ByVal postalCode As String, ByVal priceSetID As Guid) As Guid
        ' An empty or missing postal code returns Guid.Empty without loading any zones; otherwise
        ' only postal-code matching can succeed, since no coordinates or city are passed.
        If postalCode.IsNullOrEmpty Then Return Nothing

        Return ZoneRecommendation(Nothing, postalCode, Nothing, priceSetID)
    End Function

    Public Function GetBestZone(ByVal latLng As String, ByVal postalCode As String, ByVal city As String, ByVal priceSetID As Guid) As Guid
        Return ZoneRecommendation(latLng, postalCode, city, priceSetID)
    End Function

    ''' <summary>
    ''' Returns the first candidate zone that contains the coordinates, else the first that matches
    ''' the postal code, else the first that matches the city, else Guid.Empty. Candidates are in
    ''' name order, so the earliest-named zone wins ties.
    ''' </summary>
    Private Function ZoneRecommendation(ByVal latLng As String, ByVal postalCode As String, ByVal city As String, ByVal priceSetID As Guid) As Guid

        Dim zoneRecommendationReference As String = CompanySettings.LoadSetting("ZoneRecommendationReference")

        ' If ZoneRecommendationReference is not 2, set priceSetID to nothing.
        If zoneRecommendationReference <> "2" Then
            ' Clearing the ID also changes the cache key below, so every price set shares the
            ' single Guid.Empty entry when the setting is not "2".
            priceSetID = Nothing
        End If

        Dim sql As String

        If priceSetID = Nothing Then
            sql = "SELECT ID, ZipCodes, Cities, PolygonPoints FROM PriceSetLocations WHERE ((Archived = 0) OR (Archived IS NULL)) " &
                "ORDER BY Name COLLATE NOCASE"
        Else

            ' Zone Recommendation should only recommend a Zone that has been Selected = 1
            Dim selectedZones = Me.PriceSets.LoadPriceSetSelectedZones(priceSetID)
            ' The ?. operator leaves selectedZoneIDs as Nothing when the load returns Nothing;
            ' that case, and an empty result, fall back to all non-archived zones.
            Dim selectedZoneIDs = selectedZones?.Select(Function(x) x.ID)

            If selectedZoneIDs Is Nothing OrElse selectedZoneIDs.Count = 0 Then
                sql = "SELECT ID, ZipCodes, Cities, PolygonPoints FROM PriceSetLocations WHERE ((Archived = 0) OR (Archived IS NULL)) " &
                    "ORDER BY Name COLLATE NOCASE"
            Else
                ' The IDs go into the SQL text through ToHexString instead of being bound as
                ' parameters.
                sql = $"SELECT ID, ZipCodes, Cities, PolygonPoints FROM PriceSetLocations WHERE (ID IN ({selectedZoneIDs.ToHexString()})) AND ((Archived = 0) OR (Archived IS NULL)) " &
                    "ORDER BY Name COLLATE NOCASE"
            End If
        End If

        ' The candidate list is fetched by a key built only from the price set ID, with 60 passed
        ' as the cache's lifetime argument. The lambda, which captures the SQL chosen above, only
        ' runs when the cache needs to build the list.
        Dim zones As ZonesForRecommendation = New ZonesForRecommendation() With {
            .Zones = Cache.GetObjectFromCache(Of List(Of ZoneForRecommendation))($"Zones.ZoneRecommendation.{priceSetID}",
                                                                                 60,
                                                                                 Function()
                                                                                     Dim result = New List(Of ZoneForRecommendation)

                                                                                     Using dbc = GetConnection()
                                                                                         Using cmd As New SQLiteCommand(sql, dbc)
                                                                                             Try
                                                                                                 Using dbr = cmd.ExecuteReader()
                                                                                                     While dbr.Read()
                                                                                                         Dim z As ZoneForRecommendation = New ZoneForRecommendation()

                                                                                                         With z
                                                                                                             .ID = dbr.GetGuidOrDefault("ID")
                                                                                                             .PolygonPoints = dbr.GetStringOrDefault("PolygonPoints")
                                                                                                             ' Both lists are trimmed and wrapped in commas, e.g.
                                                                                                             ' "A1,B2" becomes ",A1,B2,". A search for ",B2,"
                                                                                                             ' then matches only the whole entry B2, while ",B"
                                                                                                             ' matches any entry that begins with B.
                                                                                                             .Cities = "," & dbr.GetStringOrDefault("Cities").Trim & ","
                                                                                                             .PostalCodes = "," & dbr.GetStringOrDefault("ZipCodes").Trim & ","
                                                                                                         End With

                                                                                                         result.Add(z)

                                                                                                     End While
                                                                                                 End Using
                                                                                             Catch
                                                                                             End Try
                                                                                         End Using
                                                                                     End Using

                                                                                     Return result
                                                                                 End Function)}

        Dim recommendedZoneID As Guid

        If zones.Zones.Count > 0 Then
            ' Get the match type.
            Dim sequentialSearch As String = CompanySettings.LoadSetting("ZoneRecommendationMatching")
            ' Only the value "1" selects exact matching; any other value, including a missing
            ' setting, selects prefix-based best matching.
            If sequentialSearch = "1" Then
                zones.MatchType = ZonesForRecommendation.MatchTypes.ExactMatch
            Else
                zones.MatchType = ZonesForRecommendation.MatchTypes.BestMatch
            End If

            ' Should we ignore non-alphanumeric characters?
            Dim ignoreNonAlphanumeric As Boolean
            Dim currentSetting As String = CompanySettings.LoadSetting("ZoneRecommendationIgnoreNonAlphanumeric")
            ' The setting applies to both the postal-code and the city matching below.
            If currentSetting = "1" Then
                ignoreNonAlphanumeric = True
            Else
                ignoreNonAlphanumeric = False
            End If

            ' Prefer Lat Long to the address
            If latLng.IsNotNullOrEmpty Then

                ' Only a string of exactly two comma-separated parts is tried; anything else skips
                ' the polygon test.
                Dim coordinates() As String = latLng.Split(CChar(","))
                If coordinates.Count = 2 Then

                    Dim tempX As Double, tempY As Double, isXValueValid As Boolean, isYValueValid As Boolean
                    ' The first part is treated as latitude (range ±90) and the second as
                    ' longitude (range ±180). The pair is passed to PointIsInPolygon in that
                    ' order, so polygon points must use the same order.
                    isXValueValid = Double.TryParse(coordinates.First, tempX)
                    isYValueValid = Double.TryParse(coordinates.Last, tempY)

                    ' Values outside those ranges are rejected, and so is exactly 0,0, which would
                    ' otherwise be tested against every polygon.
                    If isXValueValid AndAlso isYValueValid AndAlso
                        -90 <= tempX AndAlso tempX <= 90 AndAlso
                        -180 <= tempY AndAlso tempY <= 180 _
                        AndAlso (tempX <> 0.0 OrElse tempY <> 0.0) Then

                        ' Rounds to six decimal places, e.g. 51.50735123 becomes 51.507351, and 0
                        ' stays 0.
                        tempX = Double.Parse(tempX.ToString("0.######"))
                        tempY = Double.Parse(tempY.ToString("0.######"))

                        ' The first zone in name order whose polygon contains the point wins;
                        ' zones without valid polygon text simply fail the test.
                        For Each zone In zones.Zones

                            If PointIsInPolygon(tempX, tempY, zone.PolygonPoints) Then
                                recommendedZoneID = zone.ID
                                Exit For
                            End If

                        Next

                    End If

                End If

            End If

            ' Postal matching is only tried when the coordinates were absent, invalid or inside no
            ' polygon.
            If recommendedZoneID = Guid.Empty AndAlso postalCode.IsNotNullOrEmpty Then

                ' Match postal code.
                Select Case zones.MatchType

                    Case ZonesForRecommendation.MatchTypes.ExactMatch

                        ' Exact matching looks for ",code," in the comma-wrapped list, e.g.
                        ' ",12345," inside ",11111,12345,", so "1234" does not match "12345".
                        For Each zone In zones.Zones
                            If ignoreNonAlphanumeric Then
                                Dim regExSearchTerm As String = "[^a-zA-Z0-9,]"
                                ' The pattern removes everything except ASCII letters, digits and
                                ' commas on both sides. For example, "AB1 2CD" becomes "AB12CD"
                                ' and ",AB1 2CD,XY9," becomes ",AB12CD,XY9,", so spacing and
                                ' punctuation differences still match.
                                Dim sanitizedZip As String = Text.RegularExpressions.Regex.Replace(zone.PostalCodes, regExSearchTerm, "")
                                Dim sanitizedPostalCode As String = "," & Text.RegularExpressions.Regex.Replace(postalCode, regExSearchTerm, String.Empty) & ","
                                If sanitizedZip.Contains(sanitizedPostalCode, StringComparison.OrdinalIgnoreCase) Then
                                    recommendedZoneID = zone.ID
                                    Exit For
                                End If
                            Else
                                If zone.PostalCodes.Contains("," & postalCode & ",", StringComparison.OrdinalIgnoreCase) Then
                                    recommendedZoneID = zone.ID
                                    Exit For
                                End If
                            End If
                        Next

                    ' Best matching searches for entries that begin with the code, shortening the
                    ' code by one character each pass. For example, code "12345" against
                    ' ",12399,": ",12345" fails, then ",1234", then ",123" matches on the third
                    ' pass.
                    Case ZonesForRecommendation.MatchTypes.BestMatch
                        Dim currentPhrase As String = postalCode
                        Dim phraseLength As Integer = postalCode.Length
                        ' The loop runs once per character, so the searched lengths go from the
                        ' full length down to 1.
                        For offsetStart As Integer = 1 To phraseLength
                            For Each zone In zones.Zones
                                If ignoreNonAlphanumeric Then
                                    Dim regExSearchTerm As String = "[^a-zA-Z0-9,]"
                                    Dim sanitizedZip As String = Text.RegularExpressions.Regex.Replace(zone.PostalCodes, regExSearchTerm, "")
                                    Dim sanitizedPostalCode As String = "," & Text.RegularExpressions.Regex.Replace(currentPhrase, regExSearchTerm, String.Empty)
                                    If sanitizedZip.Contains(sanitizedPostalCode, StringComparison.OrdinalIgnoreCase) Then
                                        recommendedZoneID = zone.ID
                                        ' Exit For leaves only the zone loop; the outer loop keeps
                                        ' running.
                                        Exit For
                                    End If
                                Else
                                    If zone.PostalCodes.Contains("," & currentPhrase, StringComparison.OrdinalIgnoreCase) Then
                                        recommendedZoneID = zone.ID
                                        Exit For
                                    End If
                                End If
                            Next
                            ' Once a zone is found the phrase stops shrinking, so the remaining
                            ' passes repeat the same search and keep the same first zone.
                            If recommendedZoneID = Nothing Then
                                currentPhrase = currentPhrase.Substring(0, currentPhrase.Length - 1)
                            End If
                        Next

                End Select

            End If

            ' Match city.
            If recommendedZoneID = Guid.Empty Then
                ' City matching uses the same match type and character filtering as postal codes;
                ' a missing city returns Guid.Empty from FindMatchingZone.
                recommendedZoneID = zones.FindMatchingZone(city, ZonesForRecommendation.ListTypes.Cities, ignoreNonAlphanumeric)
            End If

            Return recommendedZoneID
        Else
            ' No candidate zones at all means no recommendation, Guid.Empty.
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Holds the candidate zones and the chosen match type, so that city matching can reuse the
    ''' list and setting built in ZoneRecommendation.
    ''' </summary>
    Private Class ZonesForRecommendation

        Public Property IsLoaded() As Boolean = False
        Property MatchType As MatchTypes
        Property Zones As List(Of ZoneForRecommendation)

        ''' <summary>
        ''' Returns the ID of the first zone, in list order, whose postal-code or city list matches
        ''' the phrase. It returns Guid.Empty when the phrase is empty or nothing matches, because a
        ''' Guid function that ends without Return yields its default value.
        ''' </summary>
        Function FindMatchingZone(ByVal phrase As String, ByVal listType As ListTypes, ByVal ignoreNonAlphanumeric As Boolean) As Guid

            If phrase.IsNullOrEmpty Then Return Nothing

            ' _MatchType is the backing field of the auto-implemented MatchType property.
            Select Case _MatchType

                Case MatchTypes.ExactMatch
                    For Each zone In Me.Zones
                        Dim listString As String = ""
                        Select Case listType
                            Case ListTypes.PostalCodes
                                listString = zone.PostalCodes
                            Case ListTypes.Cities
                                listString = zone.Cities
                        End Select
                        If ignoreNonAlphanumeric Then
                            Dim regExSearchTerm As String = "[^a-zA-Z0-9,]"
                            Dim sanitizedString As String = Text.RegularExpressions.Regex.Replace(listString, regExSearchTerm, "")
                            Dim sanitizedPhrase As String = "," & Text.RegularExpressions.Regex.Replace(phrase, regExSearchTerm, String.Empty) & ","
                            If sanitizedString.Contains(sanitizedPhrase, StringComparison.OrdinalIgnoreCase) Then
                                Return zone.ID
                            End If
                        Else
                            ' Exact matching requires the whole entry, e.g. ",Leeds," inside
                            ' ",York,Leeds,".
                            If listString.Contains("," & phrase & ",", StringComparison.OrdinalIgnoreCase) Then
                                Return zone.ID
                            End If
                        End If
                    Next

                ' Prefix matching shortens the phrase from the end and returns at the first hit.
                ' For example, city "Springfield" against a list ",Spring," fails for five passes
                ' and matches once the phrase is cut to "Spring".
                Case MatchTypes.BestMatch
                    Dim phraseLength As Integer = phrase.Length
                    For offsetStart As Integer = 1 To phraseLength
                        For Each zone In Me.Zones
                            Dim listString As String = ""
                            Select Case listType
                                Case ListTypes.PostalCodes
                                    listString = zone.PostalCodes
                                Case ListTypes.Cities
                                    listString = zone.Cities
                            End Select
                            If ignoreNonAlphanumeric Then
                                Dim regExSearchTerm As String = "[^a-zA-Z0-9,]"
                                Dim sanitizedString As String = Text.RegularExpressions.Regex.Replace(listString, regExSearchTerm, "")
                                ' Only a leading comma is added, so the phrase must match the
                                ' start of an entry but may end partway through it.
                                Dim sanitizedPhrase As String = "," & Text.RegularExpressions.Regex.Replace(phrase, regExSearchTerm, String.Empty)
                                If sanitizedString.Contains(sanitizedPhrase, StringComparison.OrdinalIgnoreCase) Then
                                    Return zone.ID
                                End If
                            Else
                                If listString.Contains("," & phrase, StringComparison.OrdinalIgnoreCase) Then
                                    Return zone.ID
                                End If
                            End If
                        Next
                        ' The phrase is shortened after each pass; since the method returns on a
                        ' match, this only happens while nothing has matched.
                        phrase = phrase.Substring(0, phrase.Length - 1)
                    Next

            End Select

        End Function

        ''' <summary>
        ''' Selects which comma-wrapped list of a candidate zone is searched.
        ''' </summary>
        Enum ListTypes
            PostalCodes
            Cities
        End Enum

        Enum MatchTypes
            ExactMatch
            BestMatch
            IgnoreAlphanumeric
        End Enum

    End Class

    ''' <summary>
    ''' A candidate zone held in the recommendation cache. PostalCodes and Cities hold the
    ''' comma-wrapped lists built by the loader, and PolygonPoints holds the raw "a,b|c,d" text read
    ''' by PointIsInPolygon.
    ''' </summary>
    Public Class ZoneForRecommendation

        Private _ID As Guid
        Private _PostalCodes As String
        Private _Cities As String
        Private _PolygonPoints As String

        Public Property ID() As Guid
            Get
                Return _ID
            End Get
            Set(ByVal value As Guid)
                _ID = value
            End Set
        End Property


        Public Property PostalCodes() As String
            Get
                Return _PostalCodes
            End Get
            Set(ByVal value As String)
                _PostalCodes = value
            End Set
        End Property


        Public Property Cities() As String
            Get
                Return _Cities
            End Get
            Set(ByVal value As String)
                _Cities = value
            End Set
        End Property


        Public Property PolygonPoints() As String
            Get
                Return _PolygonPoints
            End Get
            Set(ByVal value As String)
                _PolygonPoints = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Parses the polygon text as "|"-separated "first,second" pairs, skipping any pair that does
    ''' not parse into two doubles. It rejects points outside the bounding box, then applies an
    ''' even-odd crossing test. Each polygon edge whose ends lie on opposite sides of y, with x
    ''' below the edge's crossing point on the first axis, flips the result; an odd number of flips
    ''' means inside.
    ''' </summary>
    Public Function PointIsInPolygon(ByVal x As Double, ByVal y As Double, ByVal polygonPoints As String) As Boolean

        If polygonPoints.IsNullOrEmpty Then Return False

        Dim polygon As New List(Of Double())
        For Each point In polygonPoints.Split(CChar("|"))
            Dim coordinate() As String = point.Split(CChar(","))
            Dim tempX As Double, tempY As Double
            If coordinate.Count = 2 AndAlso
                Double.TryParse(coordinate.First, tempX) AndAlso
                Double.TryParse(coordinate.Last, tempY) Then
                polygon.Add({tempX, tempY})
            End If
        Next

        ' No usable pair means no polygon, so the point is outside.
        If polygon.Count = 0 Then Return False

        Dim xMax As Double = Double.MinValue
        Dim xMin As Double = Double.MaxValue
        Dim yMax As Double = Double.MinValue
        Dim yMin As Double = Double.MaxValue

        For Each point In polygon
            If point.First > xMax Then
                xMax = point.First
            End If

            If point.First < xMin Then
                xMin = point.First
            End If
            If point.Last > yMax Then
                yMax = point.Last
            End If

            If point.Last < yMin Then
                yMin = point.Last
            End If
        Next

        ' Points on the bounding box's edges are not rejected here; the crossing test decides
        ' them.
        If x > xMax OrElse x < xMin OrElse y > yMax OrElse y < yMin Then
            Return False
        End If

        'For this algorithm the last point is the same as the first point.
        Dim j As Integer = polygon.Count - 1
        Dim oddNodes As Boolean = False

        For i = 0 To polygon.Count - 1
            ' The straddle test ensures the two ends differ in y, so the division cannot be by
            ' zero. For the square (0,0),(0,10),(10,10),(10,0) and point (5,5), only the vertical
            ' edges straddle 5. The edge at 0 gives 5 < 0, false; the edge at 10 gives 5 < 10,
            ' true. One flip, so the point is inside.
            If ((polygon(i).Last > y) <> (polygon(j).Last > y)) AndAlso (x < (polygon(j).First - polygon(i).First) * (y - polygon(i).Last) / (polygon(j).Last - polygon(i).Last) + polygon(i).First) Then
                oddNodes = Not oddNodes
            End If

            j = i
        Next

        Return oddNodes

    End Function

    ''' <summary>
    ''' Collects price sets that use the zone, either as the from or to zone of a non-archived
    ''' detail, or as a non-archived selected zone with Selected = 1. Each ID is kept once,
    ''' Guid.Empty is skipped, and price sets that are themselves archived are dropped after
    ''' loading.
    ''' </summary>
    Public Function PriceSetsUsingZone(ByVal itemID As Guid) As List(Of PriceSet)
        Dim list As New List(Of Guid)

        ' Get price sets where this zone is a from or to zone
        Using dbc = GetConnection()
            Using cmd As New SQLiteCommand("SELECT PriceSetID FROM PriceSetDetails WHERE ((iFrom = @ID) OR (iTo = @ID)) AND ((Archived = 0) OR (Archived IS NULL))", dbc)
                cmd.Parameters.AddWithValue("@ID", itemID)

                Using r = cmd.ExecuteReader
                    While r.Read()
                        Dim priceSet As Guid = r.GetGuidOrDefault("PriceSetID")
                        If priceSet <> Nothing AndAlso Not list.Contains(priceSet) Then
                            list.Add(priceSet)
                        End If
                    End While
                End Using

                ' Get price set where this is a selected zone with selected = 1.
                cmd.CommandText = "SELECT PriceSetID FROM PriceSetSelectedZones WHERE (ZoneID = @ID) AND (Selected = 1) AND ((Archived = 0) OR (Archived IS NULL))"
                Using r = cmd.ExecuteReader

                    While r.Read()
                        Dim priceSet As Guid = r.GetGuidOrDefault("PriceSetID")
                        If priceSet <> Nothing AndAlso Not list.Contains(priceSet) Then
                            list.Add(priceSet)
                        End If
                    End While

                End Using

            End Using
        End Using

        Dim result As New List(Of PriceSet)
        ' Load the price sets
        For Each itemPriceSet In list
            Dim ps As PriceSet = Me.PriceSets.GetPriceSet(itemPriceSet)
            ' Price sets are loaded one at a time through PriceSets.GetPriceSet, in the order
            ' their IDs were first found.
            If ps.Archived = False Then result.Add(ps)
        Next

        Return result
    End Function

    ''' <summary>
    ''' Returns the non-archived destinations whose Zone column holds this ID. Each one is loaded
    ''' through Locations.GetItem while this reader is still open, and Nothing results are skipped.
    ''' </summary>
    Public Function LocationsUsingZone(ByVal itemID As Guid) As List(Of Destination)
        Dim result As New List(Of Destination)

        ' Get any locations that reference this zone
        Using dbc = GetConnection()
            Using cmd As New SQLiteCommand("SELECT ID FROM Destinations WHERE (Zone = @ID) AND ((Archived = 0) OR (Archived IS NULL))", dbc)
                cmd.Parameters.AddWithValue("@ID", itemID)

                Using r = cmd.ExecuteReader
                    While r.Read()
                        Dim item = Me.Locations.GetItem(r.GetGuid("ID"))
                        If item IsNot Nothing Then
                            result.Add(item)
                        End If
                    End While
                End Using

            End Using
        End Using

        Return result
    End Function

    ''' <summary>
    ''' Reports the stored Archived flag; when no row has this ID the zone is treated as archived
    ''' and True is returned.
    ''' </summary>
    Public Function IsZoneArchived(ByVal itemID As Guid) As Boolean

        Using dbc = GetConnection()
            Using cmd As SQLiteCommand = dbc.CreateCommand()
                cmd.CommandText = "SELECT Archived FROM PriceSetLocations WHERE ID = @ID"
                cmd.Parameters.AddWithValue("@ID", itemID)

                Using r = cmd.ExecuteReader
                    If r.Read() Then
                        Return r.GetBooleanOrDefault("Archived")
                    End If
                End Using
            End Using
        End Using
        Return True
    End Function

#End Region

End Class
