-- Local data file: the tables and columns that the client data access and data utilities read and
-- write. GUIDs are stored as the provider binds them (16-byte BLOBs); the type names are those
-- the connection maps (GUID, BOOLEAN, DATE, DECIMAL), so readers get Guid, Boolean, Date and
-- Decimal back. Every synchronised table has ID, SyncVersion and ClientChanged. Run again on an
-- existing file, it adds only the tables that are missing.
CREATE TABLE IF NOT EXISTS Actions (
    ID GUID NOT NULL PRIMARY KEY,
    EventType INTEGER,
    Scope INTEGER,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS BillingExtensionExports (
    ID GUID NOT NULL PRIMARY KEY,
    RecordID GUID,
    RecordType INTEGER,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS BillingSchedules (
    ID GUID NOT NULL PRIMARY KEY,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS Branches (
    ID GUID NOT NULL PRIMARY KEY,
    Name TEXT,
    Color TEXT,
    CreationDate DATE,
    LastModified DATE,
    LastModifiedBy GUID,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS CompanyNames (
    ID GUID NOT NULL PRIMARY KEY,
    CustomerID GUID,
    CompanyName TEXT,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS CompanySettings (
    ID GUID NOT NULL PRIMARY KEY,
    Name TEXT,
    Value TEXT,
    LargeValue TEXT,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS Customers (
    ID GUID NOT NULL PRIMARY KEY,
    Company TEXT,
    Name TEXT,
    Address1 TEXT,
    Address2 TEXT,
    City TEXT,
    State TEXT,
    PostalCode TEXT,
    Country TEXT,
    Phone TEXT,
    Fax TEXT,
    Email TEXT,
    WebSite TEXT,
    AccountNumber TEXT,
    Password TEXT,
    PriceSets TEXT,
    DefaultPriceSet GUID,
    GrantCWPAccess BOOLEAN,
    ShowCWPOrderPriceCalculation BOOLEAN,
    CWPAccessLastChanged DATE,
    CWPContactsAccessAllOrders BOOLEAN,
    DestinationCategories TEXT,
    IsDispatcher BOOLEAN,
    Adjustment DECIMAL,
    OrderEntryPaymentRequired BOOLEAN,
    OrderEntryRequiredFields TEXT,
    EmailConfirmationOnAssigned BOOLEAN,
    EmailConfirmationOnPickedUp BOOLEAN,
    EmailConfirmationOnDelivered BOOLEAN,
    FaxConfirmationOnDelivered BOOLEAN,
    InvoiceEmail BOOLEAN,
    InvoicePostal BOOLEAN,
    InvoiceFax BOOLEAN,
    InvoiceTermDays INTEGER,
    BillingCycleSchedule BLOB,
    BillingContactName TEXT,
    BillingEmail TEXT,
    CreditCardNumber TEXT,
    CreditCardExpirationMonth INTEGER,
    CreditCardExpirationYear INTEGER,
    CreditCardName TEXT,
    CreditCardAddress TEXT,
    CreditCardPostalCode TEXT,
    TimeZone TEXT,
    ReferenceNumber TEXT,
    PurchaseOrderNumber TEXT,
    Comments TEXT,
    Inactive BOOLEAN,
    PricingMethod INTEGER,
    DefaultInvoiceTemplate TEXT,
    LastModified DATE,
    LastModifiedBy GUID,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS CustomersBranchesLink (
    ID GUID NOT NULL PRIMARY KEY,
    BranchID GUID,
    CustomerID GUID,
    CreationDate DATE,
    LastModified DATE,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS CustomerSubaccounts (
    ID GUID NOT NULL PRIMARY KEY,
    CustomerID GUID,
    Name TEXT,
    Email TEXT,
    Phone TEXT,
    Password TEXT,
    LastModified DATE,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS Destinations (
    ID GUID NOT NULL PRIMARY KEY,
    ContactName TEXT,
    CompanyName TEXT,
    Address1 TEXT,
    Address2 TEXT,
    City TEXT,
    State TEXT,
    PostalCode TEXT,
    Country TEXT,
    Comments TEXT,
    Zone GUID,
    Email TEXT,
    Phone TEXT,
    AccessCode TEXT,
    AddedBy GUID,
    Category TEXT,
    LatLong TEXT,
    StopDuration INTEGER,
    Availability TEXT,
    LastModified DATE,
    LastModifiedBy GUID,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS DestinationsBranchesLink (
    ID GUID NOT NULL PRIMARY KEY,
    BranchID GUID,
    DestinationID GUID,
    CreationDate DATE,
    LastModified DATE,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS DestinationsCustomersLink (
    ID GUID NOT NULL PRIMARY KEY,
    DestinationID GUID,
    CustomerID GUID,
    LastModified DATE,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS EventProcessing (
    ID GUID NOT NULL PRIMARY KEY,
    ActionID GUID,
    param_OrderID GUID,
    param_CustomerID GUID,
    param_DispatcherID GUID,
    param_DriverID GUID,
    RaiseOnServer BOOLEAN,
    HandledByServer BOOLEAN,
    RaiseOnClient BOOLEAN,
    HandledByClient BOOLEAN,
    LastModified DATE,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS EventSubscriptions (
    ID GUID NOT NULL PRIMARY KEY,
    ActionID GUID,
    CustomerID GUID,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS HandoffLog (
    ID GUID NOT NULL PRIMARY KEY,
    CreationDate DATE,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS Invoices (
    ID GUID NOT NULL PRIMARY KEY,
    InvoiceNumber BIGINT,
    CustomerID GUID,
    InvoiceDate DATE,
    DueDate DATE,
    Terms GUID,
    Orders TEXT,
    Memo TEXT,
    Paid BOOLEAN,
    SentToQuickBooks BOOLEAN,
    ReportTemplate TEXT,
    Locked BOOLEAN,
    AvailableOnline BOOLEAN,
    EmailRecipient TEXT,
    EmailTimestamp DATE,
    CreationDate DATE,
    LastModified DATE,
    LastModifiedBy GUID,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS LocalSettings (
    Name TEXT NOT NULL,
    Value TEXT
);

CREATE TABLE IF NOT EXISTS LogEvents (
    ID GUID NOT NULL PRIMARY KEY,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS Messages (
    ID GUID NOT NULL PRIMARY KEY,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS MobileApplicationSignInLog (
    ID GUID NOT NULL PRIMARY KEY
);

CREATE TABLE IF NOT EXISTS ModifierGroups (
    ID GUID NOT NULL PRIMARY KEY,
    ModifierID GUID,
    GroupItemID GUID,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS Modifiers (
    ID GUID NOT NULL PRIMARY KEY,
    Name TEXT,
    InternalName TEXT,
    Description TEXT,
    Notes TEXT,
    Type INTEGER,
    Threshold DOUBLE,
    RangeUpper DOUBLE,
    RangeType INTEGER,
    CalculatedThreshold DOUBLE,
    Value DOUBLE,
    ValueTiers TEXT,
    VehicleTypeLinkValues TEXT,
    PackageTypeLinkValues TEXT,
    ControlType INTEGER,
    Visibility INTEGER,
    WatchValue INTEGER,
    Multiplier INTEGER,
    Category INTEGER,
    IsGroup BOOLEAN,
    IncrementalStep DOUBLE,
    CommissionableAmount DOUBLE,
    FlatCompensation DOUBLE,
    PercentCompensation DOUBLE,
    ZoneLookupTableID GUID,
    ZoneLookupTableDefaultValue DECIMAL,
    LastModified DATE,
    LastModifiedBy GUID,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS ModifiersPriceSetsLink (
    ID GUID NOT NULL PRIMARY KEY,
    PriceSetID GUID,
    ModifierID GUID,
    SelectedByDefault BOOLEAN,
    IsRequired BOOLEAN,
    BasePriceForFlatPercentage TEXT,
    CalculationIndex INTEGER,
    LastModified DATE,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS OrdersBilled (
    ID GUID NOT NULL PRIMARY KEY,
    OrderID GUID,
    CreationDate DATE,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS OrderStatusChanges (
    ID GUID NOT NULL PRIMARY KEY,
    OrderID GUID,
    StatusLevel DECIMAL,
    StatusDetailText TEXT,
    StatusListID GUID,
    ChangeDate DATE,
    CreationDate DATE,
    LastModified DATE,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS OrdersUsersMiscCompensation (
    ID GUID NOT NULL PRIMARY KEY,
    OrderID GUID,
    UserID GUID,
    UserRole INTEGER,
    Description TEXT,
    Value DOUBLE,
    Type INTEGER,
    CreationDate DATE,
    LastModified DATE,
    LastModifiedBy GUID,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS PackageType (
    ID GUID NOT NULL PRIMARY KEY,
    TypeName TEXT,
    LastModified DATE,
    LastModifiedBy GUID,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS PartnerAccounts (
    ID GUID NOT NULL PRIMARY KEY,
    Name TEXT,
    CompanyID TEXT,
    UserID GUID,
    AuthorizationKey TEXT,
    LastModified DATE,
    LastModifiedBy GUID,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS Payments (
    ID GUID NOT NULL PRIMARY KEY,
    CustomerID GUID,
    InvoiceID GUID,
    Amount DECIMAL,
    Date DATE,
    Memo TEXT,
    Type INTEGER,
    ReferenceNumber TEXT,
    SentToQuickBooks BOOLEAN,
    CreationDate DATE,
    LastModified DATE,
    LastModifiedBy GUID,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS PriceSetDetails (
    ID GUID NOT NULL PRIMARY KEY,
    PriceSetID GUID,
    iFrom GUID,
    iTo GUID,
    Price DECIMAL,
    LastModified DATE,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS PriceSetLocations (
    ID GUID NOT NULL PRIMARY KEY,
    Name TEXT,
    ZipCodes TEXT,
    Cities TEXT,
    PolygonPoints TEXT,
    CreationDate DATE,
    LastModified DATE,
    LastModifiedBy GUID,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS PriceSets (
    ID GUID NOT NULL PRIMARY KEY,
    AutoNumberID INTEGER,
    Name TEXT,
    Urgency TEXT,
    DispatcherInstructions TEXT,
    CustomerInstructions TEXT,
    Description TEXT,
    OrderEntryRequiredFields TEXT,
    OrderEntryPaymentRequired BOOLEAN,
    Type INTEGER,
    DueDateTimeOffset INTEGER,
    CommissionableAmount DOUBLE,
    UseDistanceBaseIfZoneDoesNotApply BOOLEAN,
    DisplayOnCustomerWebPortal BOOLEAN,
    Schedule BLOB,
    LastModified DATE,
    LastModifiedBy GUID,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS PriceSetSelectedZones (
    ID GUID NOT NULL PRIMARY KEY,
    PriceSetID GUID,
    ZoneID GUID,
    Selected BOOLEAN DEFAULT 1,
    LastModified DATE,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS RouteItems (
    ID GUID NOT NULL PRIMARY KEY,
    RouteID GUID,
    RouteItemType INTEGER,
    ZoneID GUID,
    ZoneStartTime DATE,
    ZoneEndTime DATE,
    LastModified DATE,
    LastModifiedBy GUID,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS Routes (
    ID GUID NOT NULL PRIMARY KEY,
    DriverID GUID,
    Name TEXT,
    Color INTEGER,
    Active BOOLEAN,
    LastModified DATE,
    LastModifiedBy GUID,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS RouteStopItems (
    ID GUID NOT NULL PRIMARY KEY,
    RouteStopID GUID,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS RouteStops (
    ID GUID NOT NULL PRIMARY KEY,
    RouteID GUID,
    Identifier INTEGER,
    OrderData BLOB,
    ScheduleData BLOB,
    LastRunDate DATE,
    CustomerID GUID,
    PickupLocationID GUID,
    DeliveryLocationID GUID,
    LastModified DATE,
    LastModifiedBy GUID,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS StatusList (
    ID GUID NOT NULL PRIMARY KEY,
    Name TEXT,
    Description TEXT,
    Level DECIMAL,
    CreationDate DATE,
    LastModified DATE,
    LastModifiedBy GUID,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS Terms (
    ID GUID NOT NULL PRIMARY KEY,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS Tracking (
    ID GUID NOT NULL PRIMARY KEY,
    OrderID TEXT,
    dtDate DATE,
    Status INTEGER,
    SubmissionSource INTEGER,
    CustomerID GUID,
    CustomerSubaccountID GUID,
    CompanyID GUID,
    RequestedBy TEXT,
    ReferenceNumber TEXT,
    PurchaseOrderNumber TEXT,
    dFrom GUID,
    dTo GUID,
    TimeReadyBy DATE,
    EarliestTimeReadyBy DATE,
    NeededBy DATE,
    EarliestNeededBy DATE,
    WhenPickedUp DATE,
    PickedUpFrom TEXT,
    WhenDroppedOff DATE,
    DroppedOffTo TEXT,
    PickupSignatureRequired BOOLEAN,
    SignatureRequired BOOLEAN,
    COD DECIMAL,
    CODOptions INTEGER,
    CODPaymentMethod INTEGER,
    PriceSet GUID,
    BasePrice DECIMAL,
    BasePriceType INTEGER,
    PriceAdjustment DECIMAL,
    CustomerAdjustmentPercentage DECIMAL,
    TotalCost DECIMAL,
    DeclaredValue DECIMAL,
    Pieces INTEGER,
    ItemDescription TEXT,
    ItemWeight DECIMAL,
    Height DECIMAL,
    Width DECIMAL,
    Depth DECIMAL,
    Mileage DECIMAL,
    VehicleRequired GUID,
    Comments TEXT,
    DispatchedBy GUID,
    CurrentAssignedDriverID GUID,
    PickedUpByDriverID GUID,
    DroppedOffByDriverID GUID,
    DriverSortOrder INTEGER,
    DriverSortOrderDelivery INTEGER,
    RouteID GUID,
    InvoiceID GUID,
    Locked BOOLEAN,
    IncomingShipperTrackingNumber TEXT,
    OutgoingShipperTrackingNumber TEXT,
    PartnerAccountSharedID GUID,
    PartnerAccountSenderID GUID,
    PartnerAccountReceiverID GUID,
    CreationDate DATE,
    LastModified DATE,
    LastModifiedBy GUID,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS TrackingBranchesLink (
    ID GUID NOT NULL PRIMARY KEY,
    BranchID GUID,
    OrderID GUID,
    CreationDate DATE,
    LastModified DATE,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS TrackingItems (
    ID GUID NOT NULL PRIMARY KEY,
    OrderID GUID,
    TrackingID TEXT,
    Weight DOUBLE,
    WeightMeasurement INTEGER,
    DimensionalWeight DOUBLE,
    Description TEXT,
    Comments TEXT,
    Height DOUBLE,
    Width DOUBLE,
    Depth DOUBLE,
    CreationDate DATE,
    LastModified DATE,
    LastModifiedBy GUID,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS TrackingModifiers (
    ID GUID NOT NULL PRIMARY KEY,
    TrackingID GUID,
    ModifierID GUID,
    Name TEXT,
    CalculatedCost DECIMAL,
    CustomInput DECIMAL,
    RouteDeliveryID GUID,
    CreationDate DATE,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS TrackingModifiersCustomInput (
    ID GUID NOT NULL PRIMARY KEY,
    TrackingID GUID,
    ModifierID GUID,
    CustomValue DECIMAL,
    CreationDate DATE,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS TrackingUserViews (
    ID GUID NOT NULL PRIMARY KEY,
    Name TEXT,
    Contents BLOB,
    Modified DATE,
    ModifiedBy GUID
);

CREATE TABLE IF NOT EXISTS UserFields (
    ID GUID NOT NULL PRIMARY KEY,
    RecordType INTEGER,
    RecordID GUID,
    String1 TEXT,
    String2 TEXT,
    String3 TEXT,
    String4 TEXT,
    String5 TEXT,
    String6 TEXT,
    String7 TEXT,
    String8 TEXT,
    String9 TEXT,
    String10 TEXT,
    String11 TEXT,
    String12 TEXT,
    String13 TEXT,
    String14 TEXT,
    String15 TEXT,
    String16 TEXT,
    String17 TEXT,
    String18 TEXT,
    String19 TEXT,
    String20 TEXT,
    DateTime1 DATE,
    DateTime2 DATE,
    DateTime3 DATE,
    DateTime4 DATE,
    DateTime5 DATE,
    DateTime6 DATE,
    DateTime7 DATE,
    DateTime8 DATE,
    DateTime9 DATE,
    DateTime10 DATE,
    Bool1 BOOLEAN,
    Bool2 BOOLEAN,
    Bool3 BOOLEAN,
    Bool4 BOOLEAN,
    Bool5 BOOLEAN,
    Decimal1 DOUBLE,
    Decimal2 DOUBLE,
    Decimal3 DOUBLE,
    Decimal4 DOUBLE,
    Decimal5 DOUBLE,
    Decimal6 DOUBLE,
    Decimal7 DOUBLE,
    Decimal8 DOUBLE,
    Decimal9 DOUBLE,
    Decimal10 DOUBLE,
    CreationDate DATE,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS UserFieldsSetup (
    ID GUID NOT NULL PRIMARY KEY,
    RecordType INTEGER,
    String1Active BOOLEAN,
    String1Label TEXT,
    String2Active BOOLEAN,
    String2Label TEXT,
    String3Active BOOLEAN,
    String3Label TEXT,
    String4Active BOOLEAN,
    String4Label TEXT,
    String5Active BOOLEAN,
    String5Label TEXT,
    String6Active BOOLEAN,
    String6Label TEXT,
    String7Active BOOLEAN,
    String7Label TEXT,
    String8Active BOOLEAN,
    String8Label TEXT,
    String9Active BOOLEAN,
    String9Label TEXT,
    String10Active BOOLEAN,
    String10Label TEXT,
    String11Active BOOLEAN,
    String11Label TEXT,
    String12Active BOOLEAN,
    String12Label TEXT,
    String13Active BOOLEAN,
    String13Label TEXT,
    String14Active BOOLEAN,
    String14Label TEXT,
    String15Active BOOLEAN,
    String15Label TEXT,
    String16Active BOOLEAN,
    String16Label TEXT,
    String17Active BOOLEAN,
    String17Label TEXT,
    String18Active BOOLEAN,
    String18Label TEXT,
    String19Active BOOLEAN,
    String19Label TEXT,
    String20Active BOOLEAN,
    String20Label TEXT,
    DateTime1Active BOOLEAN,
    DateTime1Label TEXT,
    DateTime2Active BOOLEAN,
    DateTime2Label TEXT,
    DateTime3Active BOOLEAN,
    DateTime3Label TEXT,
    DateTime4Active BOOLEAN,
    DateTime4Label TEXT,
    DateTime5Active BOOLEAN,
    DateTime5Label TEXT,
    DateTime6Active BOOLEAN,
    DateTime6Label TEXT,
    DateTime7Active BOOLEAN,
    DateTime7Label TEXT,
    DateTime8Active BOOLEAN,
    DateTime8Label TEXT,
    DateTime9Active BOOLEAN,
    DateTime9Label TEXT,
    DateTime10Active BOOLEAN,
    DateTime10Label TEXT,
    Bool1Active BOOLEAN,
    Bool1Label TEXT,
    Bool2Active BOOLEAN,
    Bool2Label TEXT,
    Bool3Active BOOLEAN,
    Bool3Label TEXT,
    Bool4Active BOOLEAN,
    Bool4Label TEXT,
    Bool5Active BOOLEAN,
    Bool5Label TEXT,
    Decimal1Active BOOLEAN,
    Decimal1Label TEXT,
    Decimal2Active BOOLEAN,
    Decimal2Label TEXT,
    Decimal3Active BOOLEAN,
    Decimal3Label TEXT,
    Decimal4Active BOOLEAN,
    Decimal4Label TEXT,
    Decimal5Active BOOLEAN,
    Decimal5Label TEXT,
    Decimal6Active BOOLEAN,
    Decimal6Label TEXT,
    Decimal7Active BOOLEAN,
    Decimal7Label TEXT,
    Decimal8Active BOOLEAN,
    Decimal8Label TEXT,
    Decimal9Active BOOLEAN,
    Decimal9Label TEXT,
    Decimal10Active BOOLEAN,
    Decimal10Label TEXT,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS Users (
    ID GUID NOT NULL PRIMARY KEY,
    FirstName TEXT,
    LastName TEXT,
    UserName TEXT,
    Password TEXT,
    Email TEXT,
    Picture BLOB,
    Address1 TEXT,
    Address2 TEXT,
    City TEXT,
    State TEXT,
    PostalCode TEXT,
    Country TEXT,
    IsSubcontractor BOOLEAN,
    IsEmployee BOOLEAN,
    IsCompany BOOLEAN,
    CompanyName TEXT,
    HiredDate DATE,
    SSN TEXT,
    EIN TEXT,
    LoggedInAsDispatcher BOOLEAN,
    LoggedInAsDriver BOOLEAN,
    MobileNumber TEXT,
    SMSNumber TEXT,
    DriverLastLocation GUID,
    DriverLastSync DATE,
    IsDriver BOOLEAN,
    IsDispatcher BOOLEAN,
    IsAdministrator BOOLEAN,
    LimitedUserAccount BOOLEAN,
    AllowSMSUpdates BOOLEAN,
    DispatcherHourlyRate DECIMAL,
    DispatcherPackageRate DECIMAL,
    DriverHourlyRate DECIMAL,
    MileageRate DECIMAL,
    DriverPackageRate DECIMAL,
    GrossCommissionRate DECIMAL,
    PriceSet GUID,
    TimeZone TEXT,
    Comments TEXT,
    MobileOptions TEXT,
    Permissions TEXT,
    ViewableBranches TEXT,
    CreationDate DATE,
    LastModified DATE,
    LastModifiedBy GUID,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS UsersBranchesLink (
    ID GUID NOT NULL PRIMARY KEY,
    BranchID GUID,
    UserID GUID,
    CreationDate DATE,
    LastModified DATE,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS UserSessions (
    ID GUID NOT NULL PRIMARY KEY,
    LogInType INTEGER,
    LogIn DATE,
    LogOut DATE,
    UserID GUID,
    VehicleID GUID,
    StartMileage INTEGER,
    EndMileage INTEGER,
    CreationDate DATE,
    LastModified DATE,
    LastModifiedBy GUID,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS VehicleMaintenance (
    ID GUID NOT NULL PRIMARY KEY,
    Name TEXT,
    MileageInterval INTEGER,
    DateInterval INTEGER,
    WhicheverComesFirst BOOLEAN,
    LastModified DATE,
    LastModifiedBy GUID,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS VehicleMaintenanceLink (
    ID GUID NOT NULL PRIMARY KEY,
    VehicleID GUID,
    MaintenanceDefinitionID GUID,
    MileageLastPerformed INTEGER,
    DateLastPerformed DATE,
    Notes TEXT,
    CreationDate DATE,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS Vehicles (
    ID GUID NOT NULL PRIMARY KEY,
    Type GUID,
    Picture BLOB,
    Capacity TEXT,
    FleetIDNumber TEXT,
    Odometer INTEGER,
    VIN TEXT,
    LicensePlateNumber TEXT,
    Comments TEXT,
    Make TEXT,
    Model TEXT,
    Year INTEGER,
    OwnedBy TEXT,
    IsCompanyVehicle BOOLEAN,
    Capabilities TEXT,
    CreationDate DATE,
    LastModified DATE,
    LastModifiedBy GUID,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS VehiclesBranchesLink (
    ID GUID NOT NULL PRIMARY KEY,
    BranchID GUID,
    VehicleID GUID,
    CreationDate DATE,
    LastModified DATE,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS VehicleType (
    ID GUID NOT NULL PRIMARY KEY,
    TypeName TEXT,
    LastModified DATE,
    LastModifiedBy GUID,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);

CREATE TABLE IF NOT EXISTS ZoneLookupTables (
    ID GUID NOT NULL PRIMARY KEY,
    Name TEXT,
    TableData BLOB,
    Archived BOOLEAN,
    SyncVersion BIGINT,
    ClientChanged BOOLEAN
);
