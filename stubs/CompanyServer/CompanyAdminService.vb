' Stands in for the company server's CompanyAdminService web service (SOAP 1.1, namespace
' http://tempuri.org/Delivery_System/CompanyAdminService): the methods that DataUtilities calls.
' Company data (Tracking, TrackingModifiers, TrackingModifiersCustomInput, UserFields, Invoices,
' Payments and any table asked for by name) is read from the store as seeded; the tables below are
' the service's own.
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml.Serialization

Namespace CompanyServer

    Public Enum RecordType
        None
        Order
    End Enum

    ''' <summary>
    ''' Same names, in the same order, as the client's ExchangeResult.
    ''' </summary>
    Public Enum ExchangeResult
        Success
        Failure
        Unauthorized
        NoPermission
        NotFound
        Conflict
        FeatureNotAvailable
        NotSupported
        NoRecipient
        [Error]
    End Enum

    <XmlType([Namespace]:=CompanyAdminService.Ns)>
    Public Class DataExchangeResult
        Public Property Result As ExchangeResult
        Public Property SharedIDs As Guid()
        Public Property Data As String()
    End Class

    <XmlType([Namespace]:=CompanyAdminService.Ns)>
    Public Class Position
        Public Property UserID As Guid
        Public Property Latitude As Decimal
        Public Property Longitude As Decimal
        Public Property Timestamp As Date
    End Class

    <XmlType([Namespace]:=CompanyAdminService.Ns)>
    Public Class Availability
        Public Property ID As Guid
        Public Property UserID As Guid
        Public Property IsAvailable As Boolean
        Public Property CurrentStatus As String
        Public Property LastStatusChange As Date
        Public Property NextAvailabilityChange As Date
        Public Property Latitude As Decimal
        Public Property Longitude As Decimal
    End Class

    Public Class CompanyAdminService
        Inherits SoapService

        Public Const Ns As String = "http://tempuri.org/Delivery_System/CompanyAdminService"

        ''' <summary>
        ''' Partner.Permission values as stored in Partnerships.Permissions ("1|2").
        ''' </summary>
        Private Const SendOrders As String = "1", SendStatusUpdates As String = "2"

        Public Overrides ReadOnly Property [Namespace] As String
            Get
                Return Ns
            End Get
        End Property

        Public Overrides Sub CreateTables()
            Execute("CREATE TABLE IF NOT EXISTS UserPositions (UserID GUID, Latitude NUMERIC, Longitude NUMERIC, Timestamp DATETIME);
                CREATE TABLE IF NOT EXISTS UserAvailability (UserID GUID PRIMARY KEY, ID GUID, IsAvailable BOOLEAN, CurrentStatus TEXT, LastStatusChange DATETIME, NextAvailabilityChange DATETIME, Latitude NUMERIC, Longitude NUMERIC);
                CREATE TABLE IF NOT EXISTS OrderSignatures (OrderID GUID, Signature BLOB);
                CREATE TABLE IF NOT EXISTS ClientReportTemplates (ID GUID PRIMARY KEY, Name TEXT, ReportType INTEGER, Version INTEGER, Created DATETIME, LastModifiedBy GUID, Contents BLOB);
                CREATE TABLE IF NOT EXISTS GeocodingFailures (Address TEXT, GeocodingService INTEGER, Created DATETIME);
                CREATE TABLE IF NOT EXISTS Companies (CompanyID TEXT PRIMARY KEY, Name TEXT, NextTrackingNumber INTEGER NOT NULL DEFAULT 1);
                CREATE TABLE IF NOT EXISTS Partnerships (ID GUID PRIMARY KEY, CompanyID TEXT, Name TEXT, AuthorizationKey BLOB, Permissions TEXT, IsActive BOOLEAN);
                CREATE TABLE IF NOT EXISTS SharedRecords (SharedID GUID PRIMARY KEY, CompanyID TEXT, RecordType INTEGER, SourceID GUID, TrackingNumber TEXT, Record BLOB, Received DATETIME);
                CREATE TABLE IF NOT EXISTS SharedStatusUpdates (SharedID GUID, CompanyID TEXT, Data TEXT, IncludeSignatures BOOLEAN, IncludeFileAttachments BOOLEAN, Received DATETIME);")
        End Sub

#Region " Server data on demand "

        Public Function GetDataRows(tableName As String, columnNames As String(), ids As Guid()) As DataTable
            Dim columns As String = If(columnNames Is Nothing OrElse columnNames.Length = 0, "*", String.Join(", ", columnNames.Select(AddressOf Quote)))
            Return Table(tableName, String.Format("SELECT {0} FROM {1} WHERE ID IN (SELECT value FROM json_each(@p0))", columns, Quote(tableName)), IdList(ids))
        End Function

        ''' <summary>
        ''' ID, the column and SyncVersion of the rows whose SyncVersion lies between the two bounds,
        ''' lowest first; a maxRecords below 1 sets no limit.
        ''' </summary>
        Public Function GetColumnData(tableName As String, columnName As String, minSyncVersion As Long, maxSyncVersion As Long, maxRecords As Integer) As DataTable
            Return Table(tableName, String.Format("SELECT ID, {0}, SyncVersion FROM {1} WHERE SyncVersion BETWEEN @p0 AND @p1 ORDER BY SyncVersion LIMIT @p2", Quote(columnName), Quote(tableName)),
                         minSyncVersion, maxSyncVersion, If(maxRecords > 0, maxRecords, -1))
        End Function

        ''' <summary>
        ''' The orders' rows of Tracking (keyed on ID), TrackingModifiers, TrackingModifiersCustomInput
        ''' and UserFields.
        ''' </summary>
        Public Function GetOrders(orderIds As Guid()) As DataSet
            Dim ids As String = IdList(orderIds)
            Dim result As New DataSet("Orders")
            Dim tracking As DataTable = Table("Tracking", "SELECT * FROM Tracking WHERE ID IN (SELECT value FROM json_each(@p0))", ids)
            tracking.PrimaryKey = {tracking.Columns("ID")}
            result.Tables.Add(tracking)
            result.Tables.Add(Table("TrackingModifiers", "SELECT * FROM TrackingModifiers WHERE TrackingID IN (SELECT value FROM json_each(@p0))", ids))
            result.Tables.Add(Table("TrackingModifiersCustomInput", "SELECT * FROM TrackingModifiersCustomInput WHERE TrackingID IN (SELECT value FROM json_each(@p0))", ids))
            result.Tables.Add(Table("UserFields", "SELECT * FROM UserFields WHERE RecordID IN (SELECT value FROM json_each(@p0))", ids))
            Return result
        End Function

        Public Function GetTotalCost(orderIds As Guid()) As Decimal
            Return CDec(Scalar("SELECT TOTAL(TotalCost) FROM Tracking WHERE ID IN (SELECT value FROM json_each(@p0))", IdList(orderIds)))
        End Function

        ''' <summary>
        ''' The total of the orders listed on the customer's invoices (each invoice's Orders column is
        ''' a comma-separated list of order IDs), less the customer's payments; archived invoices and
        ''' payments don't count.
        ''' </summary>
        Public Function GetCustomerCurrentBalance(customerID As Guid) As Decimal
            Dim invoices As DataTable = Table("Invoices", "SELECT Orders FROM Invoices WHERE (Archived = 0 OR Archived IS NULL) AND CustomerID = @p0", customerID)
            Dim balance As Decimal = 0
            For Each invoice As DataRow In invoices.Rows
                Dim ids As New List(Of Guid)
                For Each text As String In Convert.ToString(invoice("Orders")).Split(","c)
                    Dim id As Guid
                    If Guid.TryParse(text, id) Then ids.Add(id)
                Next
                balance += GetTotalCost(ids.ToArray())
            Next
            Return balance - CDec(Scalar("SELECT TOTAL(Amount) FROM Payments WHERE (Archived = 0 OR Archived IS NULL) AND CustomerID = @p0", customerID))
        End Function

        Private Shared Function Quote(name As String) As String
            Return """" & name.Replace("""", """""") & """"
        End Function

#End Region

#Region " Positions, availability, signatures "

        Public Function GetCurrentUserPosition(userID As Guid) As Position
            Return ReadPositions("SELECT * FROM UserPositions WHERE UserID = @p0 ORDER BY Timestamp DESC LIMIT 1", userID).FirstOrDefault()
        End Function

        Public Function GetUserPositions(userID As Guid, startDate As Date, endDate As Date) As Position()
            Return ReadPositions("SELECT * FROM UserPositions WHERE UserID = @p0 AND Timestamp BETWEEN @p1 AND @p2 ORDER BY Timestamp", userID, startDate.ToUniversalTime(), endDate.ToUniversalTime())
        End Function

        Public Function UpdateUserPosition(userID As Guid, latitude As Decimal, longitude As Decimal, timestamp As Date) As Boolean
            Return Execute("INSERT INTO UserPositions (UserID, Latitude, Longitude, Timestamp) VALUES (@p0, @p1, @p2, @p3)", userID, latitude, longitude, timestamp.ToUniversalTime()) = 1
        End Function

        Private Function ReadPositions(sql As String, ParamArray values() As Object) As Position()
            Return Table("UserPositions", sql, values).Rows.Cast(Of DataRow)().Select(
                Function(row) New Position With {.UserID = row("UserID"), .Latitude = row("Latitude"), .Longitude = row("Longitude"), .Timestamp = row("Timestamp")}).ToArray()
        End Function

        Public Function GetUserAvailability(userID As Guid) As Availability
            Dim rows As DataRowCollection = Table("UserAvailability", "SELECT * FROM UserAvailability WHERE UserID = @p0", userID).Rows
            If rows.Count = 0 Then Return Nothing
            Dim row As DataRow = rows(0)
            Return New Availability With {.ID = row("ID"), .UserID = row("UserID"), .IsAvailable = row("IsAvailable"), .CurrentStatus = Convert.ToString(row("CurrentStatus")),
                .LastStatusChange = row("LastStatusChange"), .NextAvailabilityChange = row("NextAvailabilityChange"), .Latitude = row("Latitude"), .Longitude = row("Longitude")}
        End Function

        Public Function UpdateUserAvailability(availability As Availability) As Boolean
            With availability
                Return Execute("INSERT OR REPLACE INTO UserAvailability (UserID, ID, IsAvailable, CurrentStatus, LastStatusChange, NextAvailabilityChange, Latitude, Longitude) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7)",
                               .UserID, .ID, .IsAvailable, .CurrentStatus, .LastStatusChange.ToUniversalTime(), .NextAvailabilityChange.ToUniversalTime(), .Latitude, .Longitude) = 1
            End With
        End Function

        Public Function GetOrderSignatures(orderID As Guid) As Byte()()
            Return Table("OrderSignatures", "SELECT Signature FROM OrderSignatures WHERE OrderID = @p0 ORDER BY rowid", orderID).Rows.Cast(Of DataRow)().Select(Function(row) DirectCast(row(0), Byte())).ToArray()
        End Function

#End Region

#Region " Report templates "

        ''' <summary>
        ''' Every published template without its contents; Created is the publish date.
        ''' </summary>
        Public Function GetClientReportTemplatesLastPublished() As DataSet
            Dim result As New DataSet("ClientReportTemplates")
            result.Tables.Add(Table("ClientReportTemplates", "SELECT ID, Name, ReportType, Version, Created, LastModifiedBy FROM ClientReportTemplates ORDER BY Name"))
            Return result
        End Function

        ''' <summary>
        ''' Stores (or replaces, by ID) the template and returns the published list.
        ''' </summary>
        Public Function PublishClientReportTemplate(id As Guid, name As String, reportType As Integer, version As Integer, lastModified As Date, lastModifiedBy As Guid, contents As Byte()) As DataSet
            Execute("INSERT OR REPLACE INTO ClientReportTemplates (ID, Name, ReportType, Version, Created, LastModifiedBy, Contents) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6)",
                    id, name, reportType, version, lastModified.ToUniversalTime(), lastModifiedBy, contents)
            Return GetClientReportTemplatesLastPublished()
        End Function

        ''' <summary>
        ''' The templates, with contents, that the client lacks: those whose Name is not in
        ''' publishedDates (Name, Created) or was published after the date given there.
        ''' </summary>
        Public Function GetClientReportTemplates(publishedDates As DataSet) As DataSet
            Dim known As New Dictionary(Of String, Date)
            If publishedDates IsNot Nothing AndAlso publishedDates.Tables.Count > 0 Then
                For Each row As DataRow In publishedDates.Tables(0).Rows
                    known(Convert.ToString(row("Name"))) = CDate(row("Created")).ToUniversalTime()
                Next
            End If

            Dim templates As DataTable = Table("ClientReportTemplates", "SELECT * FROM ClientReportTemplates ORDER BY Name")
            For Each row As DataRow In templates.Select()
                Dim published As Date
                If known.TryGetValue(Convert.ToString(row("Name")), published) AndAlso published >= CDate(row("Created")) Then row.Delete()
            Next
            templates.AcceptChanges()

            Dim result As New DataSet("ClientReportTemplates")
            result.Tables.Add(templates)
            Return result
        End Function

#End Region

#Region " Geocoding failures "

        Public Sub AddGeocodingFailure(address As String, geocodingService As Integer)
            Execute("INSERT INTO GeocodingFailures (Address, GeocodingService, Created) VALUES (@p0, @p1, @p2)", address, geocodingService, Date.UtcNow)
        End Sub

        Public Function AddressLoggedAsGeocodingFailure(address As String) As Boolean
            Return CLng(Scalar("SELECT COUNT(*) FROM GeocodingFailures WHERE Address = @p0 COLLATE NOCASE", address)) > 0
        End Function

#End Region

#Region " Partner data exchange "

        ''' <summary>
        ''' Hands records to the partner company toCompanyID, whose Partnerships row must hold
        ''' toAuthorization as its key, be active and grant SendOrders. Each record (the product's
        ''' serialised Order) is kept under its PartnerAccountSharedID and gets the next tracking
        ''' number of the receiving company; the result lists the shared IDs and those numbers.
        ''' </summary>
        Public Function SendData(toCompanyID As String, toAuthorization As Byte(), recordType As RecordType, ids As Guid(), serializedRecords As Byte()()) As DataExchangeResult
            Dim refusal As ExchangeResult? = CheckPartnership(toCompanyID, toAuthorization, SendOrders)
            If refusal.HasValue Then Return New DataExchangeResult With {.Result = refusal.Value}
            If recordType <> RecordType.Order Then Return New DataExchangeResult With {.Result = ExchangeResult.NotSupported}

            Dim records As Object() = serializedRecords.Select(Function(bytes) New BinaryFormatter().Deserialize(New MemoryStream(bytes))).ToArray()
            Dim sharedIDs As Guid() = records.Select(Function(record) CType(record.PartnerAccountSharedID, Guid)).ToArray()
            If CLng(Scalar("SELECT COUNT(*) FROM SharedRecords WHERE SharedID IN (SELECT value FROM json_each(@p0))", IdList(sharedIDs))) > 0 Then
                Return New DataExchangeResult With {.Result = ExchangeResult.Conflict}
            End If

            Dim trackingNumbers(records.Length - 1) As String
            For i As Integer = 0 To records.Length - 1
                trackingNumbers(i) = Convert.ToString(Scalar("SELECT NextTrackingNumber FROM Companies WHERE CompanyID = @p0", toCompanyID))
                Execute("UPDATE Companies SET NextTrackingNumber = NextTrackingNumber + 1 WHERE CompanyID = @p0", toCompanyID)
                Execute("INSERT INTO SharedRecords (SharedID, CompanyID, RecordType, SourceID, TrackingNumber, Record, Received) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6)",
                        sharedIDs(i), toCompanyID, CInt(recordType), ids(i), trackingNumbers(i), serializedRecords(i), Date.UtcNow)
            Next
            Return New DataExchangeResult With {.Result = ExchangeResult.Success, .SharedIDs = sharedIDs, .Data = trackingNumbers}
        End Function

        ''' <summary>
        ''' Hands a status update (toDataSet) for an order sent earlier (toOrderID, the sender's ID)
        ''' to the partner company, under the same checks as SendData with SendStatusUpdates.
        ''' </summary>
        Public Function SendStatusUpdate(toCompanyID As String, toAuthorization As Byte(), toOrderID As Guid, toDataSet As DataSet, includeSignatures As Boolean, includeFileAttachments As Boolean, ignoreUpdateQueue As Boolean) As DataExchangeResult
            Dim refusal As ExchangeResult? = CheckPartnership(toCompanyID, toAuthorization, SendStatusUpdates)
            If refusal.HasValue Then Return New DataExchangeResult With {.Result = refusal.Value}

            Dim sent As DataTable = Table("SharedRecords", "SELECT SharedID, TrackingNumber FROM SharedRecords WHERE CompanyID = @p0 AND SourceID = @p1", toCompanyID, toOrderID)
            If sent.Rows.Count = 0 Then Return New DataExchangeResult With {.Result = ExchangeResult.NotFound}

            Dim sharedID As Guid = sent.Rows(0)("SharedID")
            Execute("INSERT INTO SharedStatusUpdates (SharedID, CompanyID, Data, IncludeSignatures, IncludeFileAttachments, Received) VALUES (@p0, @p1, @p2, @p3, @p4, @p5)",
                    sharedID, toCompanyID, toDataSet?.GetXml(), includeSignatures, includeFileAttachments, Date.UtcNow)
            Return New DataExchangeResult With {.Result = ExchangeResult.Success, .SharedIDs = {sharedID}, .Data = {Convert.ToString(sent.Rows(0)("TrackingNumber"))}}
        End Function

        ''' <summary>
        ''' Nothing when the company is known and one of its active partnerships holds this key and
        ''' grants the permission; otherwise the refusal.
        ''' </summary>
        Private Function CheckPartnership(companyID As String, authorization As Byte(), permission As String) As ExchangeResult?
            If CLng(Scalar("SELECT COUNT(*) FROM Companies WHERE CompanyID = @p0", companyID)) = 0 Then Return ExchangeResult.NoRecipient
            Dim partnerships As DataTable = Table("Partnerships", "SELECT Permissions FROM Partnerships WHERE CompanyID = @p0 AND AuthorizationKey = @p1 AND IsActive = 1", companyID, If(authorization, New Byte() {}))
            If partnerships.Rows.Count = 0 Then Return ExchangeResult.Unauthorized
            If Not Convert.ToString(partnerships.Rows(0)("Permissions")).Split("|"c).Contains(permission) Then Return ExchangeResult.NoPermission
            Return Nothing
        End Function

#End Region

    End Class

End Namespace
