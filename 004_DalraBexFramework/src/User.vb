Imports System.ComponentModel
Imports System.Drawing

''' <summary>
''' Picture has no Image field behind it, so serialization carries the picture as the PNG bytes in
''' _PictureBytes.
''' </summary>
<Serializable()> _
Public Class User
    Implements IBranchable

#Region " CONSTRUCTORS "
    ''' <summary>
    ''' Runs only when code creates a User with New. Deserializing this Serializable class through a
    ''' formatter does not call constructors, so a user read back that way keeps whichever
    ''' PermissionsList was stored with it, not the current defaults. Every other member starts at
    ''' its type default: strings and Sessions are Nothing, Booleans False and numbers zero.
    ''' </summary>
    Public Sub New()
        ' Copies the defaults into a dictionary of its own, so changing one user's PermissionsList
        ' never changes another user's.
        PermissionsList = New Dictionary(Of PermissionType, Boolean)(DefaultPermissionsList)
    End Sub
#End Region

    Public Event Created(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event Changed(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' ID and Branches double as the IBranchable members, so code that sees a user only through
    ''' that interface reads and writes these same two values, not separate copies.
    ''' </summary>
    Public Property ID As Guid Implements IBranchable.ID
    Public Property PartnerID As Guid
    Public Property Branches As String Implements IBranchable.Branches
    <DisplayName("First Name")> Public Property FirstName As String
    <DisplayName("Last Name")> Public Property LastName As String
    <DisplayName("Username")> Public Property UserName As String
    Public Property Password As String
    Public Property Email As String

    ''' <summary>
    ''' The single store behind both Picture and PictureImageBase64. Only the Picture setter writes
    ''' it, and both readers build something new from it on each call, so neither hands this array
    ''' itself to a caller.
    ''' </summary>
    Private _PictureBytes() As Byte
    ''' <summary>
    ''' The picture is held only as PNG bytes, and each read decodes a new Image. Changes made to a
    ''' returned Image are not kept unless it is assigned back. Returns Nothing when no picture is
    ''' set.
    ''' </summary>
    Public Property Picture As Image
        Get
            ' Starting from Nothing means the If below is the only path that builds an Image;
            ' there is no exception handling around it, so a decoding failure reaches the caller.
            Dim img As Image = Nothing
            If Not _PictureBytes Is Nothing Then
                ' The stream is not wrapped in Using, and that matters: Image.FromStream needs its
                ' stream to stay open for as long as the returned Image is used, so closing it
                ' here would break later drawing or saving of that Image.
                Dim mStream As New IO.MemoryStream(_PictureBytes)
                ' The bytes normally come from the setter, which writes PNG, so they decode. Bytes
                ' restored from serialized data go through the same call, and if they are not a
                ' valid image Image.FromStream throws ArgumentException.
                img = Image.FromStream(mStream)
            End If
            ' Two reads that both return an Image are never the same instance, since each decodes
            ' its own copy of the pixels, so comparing them with Is gives False.
            Return img
        End Get
        Set(value As Image)
            ' Assigning Nothing removes the picture; afterwards Picture reads Nothing and
            ' PictureImageBase64 returns Nothing as well.
            If value Is Nothing Then
                _PictureBytes = Nothing
            Else
                ' Here the stream can be disposed at End Using because ToArray has already copied
                ' its contents into a new array, and nothing else keeps a reference to the stream.
                Using mStream As New IO.MemoryStream
                    ' Whatever format the assigned Image came from, it is re-encoded as PNG. An
                    ' Image loaded from a JPEG file therefore ends up stored as PNG bytes, so
                    ' PictureImageBase64 afterwards returns PNG data rather than the original
                    ' file's bytes, and its length can differ noticeably from that file.
                    value.Save(mStream, Imaging.ImageFormat.Png)
                    ' ToArray copies everything written, whatever the stream's current position,
                    ' so the array holds the complete PNG even though Save leaves the position at
                    ' the end.
                    _PictureBytes = mStream.ToArray
                End Using
            End If
        End Set
    End Property
    ''' <summary>
    ''' Nothing when no picture is set, otherwise the stored PNG bytes in Base64.
    ''' </summary>
    <DisplayName(Nothing)> Public ReadOnly Property PictureImageBase64 As String
        Get
            ' The Nothing check keeps Convert.ToBase64String from being handed a null array, which
            ' it rejects with ArgumentNullException.
            If _PictureBytes Is Nothing Then
                Return Nothing
            Else
                ' Base64 turns every 3 bytes into 4 characters, padding the last group, so the
                ' string has 4 × ceiling(n / 3) characters: a 1,000-byte PNG makes 334 groups, or
                ' 1,336 characters. Each read converts again, since nothing caches the string.
                Return System.Convert.ToBase64String(_PictureBytes)
            End If
        End Get
    End Property
    ''' <summary>
    ''' IsSubcontractor, IsEmployee and IsCompany are three independent Booleans; nothing in this
    ''' class makes them exclusive, so any combination, including all True or all False, can be
    ''' stored.
    ''' </summary>
    <DisplayName("Is Subcontractor")> Public Property IsSubcontractor As Boolean
    <DisplayName("Is Employee")> Public Property IsEmployee As Boolean
    <DisplayName("Is Company")> Public Property IsCompany As Boolean
    <DisplayName("Company Name")> Public Property CompanyName As String
    <DisplayName("Hired Date")> Public Property HiredDate As Date
    Public Property SSN As String
    Public Property EIN As String
    ''' <summary>
    ''' These two login flags are separate from IsDispatcher and IsDriver further down; no code here
    ''' sets one from the other, so they can disagree.
    ''' </summary>
    <DisplayName("Logged In as Dispatcher")> Public Property LoggedInAsDispatcher As Boolean
    <DisplayName("Logged In as Driver")> Public Property LoggedInAsDriver As Boolean
    <DisplayName("Address Line 1")> Public Property Address1 As String
    <DisplayName("Address Line 2")> Public Property Address2 As String
    <DisplayName("City")> Public Property City As String
    <DisplayName("State/Province")> Public Property State As String
    <DisplayName("Postal Code")> Public Property PostalCode As String
    <DisplayName("Country")> Public Property Country As String
    <DisplayName("Mobile Number")> Public Property MobileNumber As String
    <DisplayName("SMS Number")> Public Property SMSNumber As String
    ''' <summary>
    ''' A Guid, not coordinates, so it holds an identifier of something else rather than a position
    ''' that can be read directly.
    ''' </summary>
    <DisplayName("Driver Last Location")> Public Property DriverLastLocation As Guid
    <DisplayName("Driver Last Sync")> Public Property DriverLastSync As Date
    <DisplayName("Is Driver")> Public Property IsDriver As Boolean
    <DisplayName("Is Dispatcher")> Public Property IsDispatcher As Boolean
    <DisplayName("Is Administrator")> Public Property IsAdministrator As Boolean
    <DisplayName("Allow SMS Updates")> Public Property AllowSMSUpdates As Boolean
    ''' <summary>
    ''' The rates are Decimal, so amounts such as 12.35 are held exactly rather than as the nearest
    ''' binary fraction a Double would give. Nothing here checks them, so zero or negative rates are
    ''' accepted.
    ''' </summary>
    <DisplayName("Dispatcher Hourly Rate")> Public Property DispatcherHourlyRate As Decimal
    <DisplayName("Dispatcher Package Rate")> Public Property DispatcherPackageRate As Decimal
    <DisplayName("Driver Hourly Rate")> Public Property DriverHourlyRate As Decimal
    <DisplayName("Mileage Rate")> Public Property MileageRate As Decimal
    <DisplayName("Driver Package Rate")> Public Property DriverPackageRate As Decimal
    <DisplayName("Gross Commission Rate")> Public Property GrossCommissionRate As Decimal
    ''' <summary>
    ''' PriceSet stores a Guid identifier rather than a price set object, so the prices themselves
    ''' are not reachable from a User alone.
    ''' </summary>
    <DisplayName("Price Set")> Public Property PriceSet As Guid
    <DisplayName("Last Modified")> Public Property LastModified As Date
    <DisplayName(Nothing)> Public Property LastModifiedBy As Guid
    <DisplayName(Nothing)> Public Property SyncVersion As Long
    <DisplayName("Creation Date")> Public Property CreationDate As Date
    Public Property Archived As Boolean

    ''' <summary>
    ''' Sessions stays Nothing until it is assigned, because neither the constructor nor the
    ''' declaration creates a list.
    ''' </summary>
    Public Property Sessions As List(Of UserSession)
    Public Property TimeZone As String
    <DisplayName("Limited User Account")> Public Property LimitedUserAccount As Boolean
    Public Property Comments As String
    ''' <summary>
    ''' MobileOptions is one string, while MobileOptionsToString takes an array of separate flags;
    ''' this class does no splitting, so a caller has to turn this string into that array first, and
    ''' a flag only counts once it is its own element.
    ''' </summary>
    <DisplayName("Mobile Options")> Public Property MobileOptions As String
    ''' <summary>
    ''' AuthorizedBranches and the IBranchable Branches property are separate strings; nothing in
    ''' this class derives one from the other.
    ''' </summary>
    <DisplayName("Authorized Branches")> Public Property AuthorizedBranches As String
    ''' <summary>
    ''' Turns mobile option flags into readable lines in a fixed order, whatever order the flags
    ''' arrive in. Null or empty input gives no lines at all. A non-empty array that lacks an on/off
    ''' flag still gets that flag's line, worded for the absent case.
    ''' </summary>
    Public Shared Function MobileOptionsToString(ByVal mobileOptions As String()) As List(Of String)
        ' Count here is the LINQ extension on the array and equals its Length, so a zero-element
        ' array returns the empty list before any line is built.
        If mobileOptions Is Nothing OrElse mobileOptions.Count = 0 Then Return New List(Of String)
        ' For any non-empty array the list gets exactly nine on/off lines, then up to five more
        ' for interval and list-type flags, so it ends with between 9 and 14 lines. Example:
        ' {"-htc", "-sop"} gives nine lines, with clock in and clock out No, prices displayed Yes,
        ' and every other on/off line in its absent wording.
        Dim retStrings As New List(Of String)
        ' Contains matches a whole array element exactly, so a flag only counts when it stands as
        ' its own element. The first four flags switch a feature off: when a flag is absent, its
        ' line says Yes.
        If mobileOptions.Contains("-huo") = True Then
            ' Contains on a String array compares with ordinal, case-sensitive equality, so
            ' "-HUO", or "-huo " with a trailing space, does not count as this flag, and the Else
            ' line saying Yes is added instead.
            retStrings.Add("- Allow access to unassigned orders: No")
        Else
            retStrings.Add("- Allow access to unassigned orders: Yes")
        End If

        If mobileOptions.Contains("-htc") = True Then
            retStrings.Add("- Allow access to clock in and clock out: No")
        Else
            retStrings.Add("- Allow access to clock in and clock out: Yes")
        End If

        If mobileOptions.Contains("-nov") = True Then
            retStrings.Add("- Require vehicle when clocking in and clocking out: No")
        Else
            retStrings.Add("- Require vehicle when clocking in and clocking out: Yes")
        End If

        If mobileOptions.Contains("-not") = True Then
            retStrings.Add("- Allow transferring of orders: No")
        Else
            retStrings.Add("- Allow transferring of orders: Yes")
        End If

        ' From here the on/off flags work the other way round: presence means Yes and absence
        ' means No.
        If mobileOptions.Contains("-bgps") = True Then
            ' Because the two groups work opposite ways, presence alone does not mean Yes:
            ' {"-huo", "-bgps"} gives "unassigned orders: No" and "location tracking (GPS): Yes",
            ' even though both flags are present.
            retStrings.Add("- Start location tracking (GPS) on sign in if available: Yes")
        Else
            retStrings.Add("- Start location tracking (GPS) on sign in if available: No")
        End If

        If mobileOptions.Contains("-ege") = True Then
            retStrings.Add("- Allow modification of order details: Yes")
        Else
            retStrings.Add("- Allow modification of order details: No")
        End If

        If mobileOptions.Contains("-sop") = True Then
            retStrings.Add("- Allow order prices to be displayed: Yes")
        Else
            retStrings.Add("- Allow order prices to be displayed: No")
        End If

        If mobileOptions.Contains("-aps") = True Then
            retStrings.Add("- Allow access to previous signatures: Yes")
        Else
            retStrings.Add("- Allow access to previous signatures: No")
        End If

        ' This is the last of the nine on/off lines that appear for every non-empty array; each
        ' line after it depends on its flag being present.
        If mobileOptions.Contains("-opt") = True Then
            retStrings.Add("- Allow automatic optimization of route assignments: Yes")
        Else
            retStrings.Add("- Allow automatic optimization of route assignments: No")
        End If

        ' Interval lines appear only when their flag is present. Without the flag, that setting is
        ' left out of the summary. The number shown comes from
        ' Utils.ExtractIntegerFromMobileSetting, called with the flag, the whole array and a
        ' per-setting number.
        If mobileOptions.Contains("-aat") = True Then
            ' The integer that comes back is printed as it is; no range check happens here, so a
            ' zero or negative result still appears in the line.
            Dim aat As Integer = Utils.ExtractIntegerFromMobileSetting("-aat", mobileOptions, 120)
            ' String.Format inserts the integer unchanged, so a result of 90 gives "- Sync
            ' interval (active): 90 seconds"; the word seconds is fixed text, not derived from the
            ' value.
            retStrings.Add(String.Format("- Sync interval (active): {0} seconds", aat))
        End If

        If mobileOptions.Contains("-ast") = True Then
            ' Same pattern as the active interval, with 600 as the number handed to the helper
            ' instead of 120.
            Dim ast As Integer = Utils.ExtractIntegerFromMobileSetting("-ast", mobileOptions, 600)
            retStrings.Add(String.Format("- Sync interval (suspended): {0} seconds", ast))
        End If

        If mobileOptions.Contains("-gpsr") = True Then
            Dim gpsr As Integer = Utils.ExtractIntegerFromMobileSetting("-gpsr", mobileOptions, 60)
            retStrings.Add(String.Format("- GPS tracking interval: {0} seconds", gpsr))
        End If

        If mobileOptions.Contains("-gpst") = True Then
            ' "-gpsr", "-gpst" and "-bgps" all share the text "gps", but whole-element matching
            ' keeps each check independent: {"-gpsr"} adds the tracking-interval line and no
            ' transmission-interval line.
            Dim gpst As Integer = Utils.ExtractIntegerFromMobileSetting("-gpst", mobileOptions, 120)
            retStrings.Add(String.Format("- GPS transmission interval: {0} seconds", gpst))
        End If

        If mobileOptions.Contains("-molt") = True Then
            ' Unlike the interval lines, this number is not printed; it only selects one of three
            ' fixed sentences below.
            Dim molt As Integer = Utils.ExtractIntegerFromMobileSetting("-molt", mobileOptions, 120)
            ' Only 0, 1 and 2 produce a line. Any other value leaves the list-type setting out of
            ' the summary.
            Select Case molt
                ' Example: a result of 1 makes the list end with "My Orders list type: Always show
                ' as orders"; a result of 3 matches no Case, so the list ends with whatever line
                ' came before.
                Case 0
                    retStrings.Add("My Orders list type: Let user choose")
                Case 1
                    retStrings.Add("My Orders list type: Always show as orders")
                Case 2
                    retStrings.Add("My Orders list type: Always show as individual stops")
            End Select
        End If

        ' Every path builds a new list, so a caller may change the returned list freely without
        ' affecting later calls.
        Return retStrings
    End Function

    ''' <summary>
    ''' Pay figures for one user, split into dispatcher and driver parts, with per-order detail
    ''' lists. The class only holds values, and no totals are worked out from rates and counts here.
    ''' </summary>
    Public Class Compensation
        ''' <summary>
        ''' Time, rate and total sit side by side for each part, but the totals are plain stored
        ''' values: setting DispatcherTime to 2 and DispatcherTimeRate to 15 leaves
        ''' DispatcherTimeTotal at 0 until it is set to 30 directly.
        ''' </summary>
        <DisplayName("Dispatcher Time")> Public Property DispatcherTime As Decimal
        <DisplayName("Dispatcher Time Rate")> Public Property DispatcherTimeRate As Decimal
        <DisplayName("Dispatcher Time Total")> Public Property DispatcherTimeTotal As Decimal
        <DisplayName("Dispatcher Orders")> Public Property DispatcherOrders As Integer
        <DisplayName("Dispatcher Order Rate")> Public Property DispatcherOrdersRate As Decimal
        <DisplayName("Dispatcher Order Total")> Public Property DispatcherOrdersTotal As Decimal
        <DisplayName("Dispatcher Misc")> Public Property DispatcherMisc As Decimal
        ''' <summary>
        ''' DispatcherTotal, DriverTotal and GrandTotal are likewise independent; GrandTotal is not
        ''' recomputed when either part total changes.
        ''' </summary>
        <DisplayName("Dispatcher Total")> Public Property DispatcherTotal As Decimal
        <DisplayName("Driver Time")> Public Property DriverTime As Decimal
        <DisplayName("Driver Time Rate")> Public Property DriverTimeRate As Decimal
        <DisplayName("Driver Time Total")> Public Property DriverTimeTotal As Decimal
        ''' <summary>
        ''' Unlike DispatcherOrders, which is Integer, this count is Decimal and can hold fractions.
        ''' A copy target whose DriverOrders property has another type makes CopyTo and Copy throw
        ''' at SetValue.
        ''' </summary>
        <DisplayName("Driver Orders")> Public Property DriverOrders As Decimal
        <DisplayName("Driver Order Rate")> Public Property DriverOrdersRate As Decimal
        <DisplayName("Driver Orders Total")> Public Property DriverOrdersTotal As Decimal
        <DisplayName("Driver Distance")> Public Property DriverDistance As Decimal
        <DisplayName("Driver Distance Rate")> Public Property DriverDistanceRate As Decimal
        <DisplayName("Driver Distance Total")> Public Property DriverDistanceTotal As Decimal
        <DisplayName("Driver Price Set")> Public Property DriverPriceSet As Decimal
        <DisplayName("Driver Commission")> Public Property DriverCommission As Decimal
        <DisplayName("Driver Fixed Compensation")> Public Property DriverFlatCompensation As Decimal
        <DisplayName("Driver Percentage Compensation")> Public Property DriverPercentCompensation As Decimal
        <DisplayName("Driver Misc")> Public Property DriverMisc As Decimal
        <DisplayName("Driver Total")> Public Property DriverTotal As Decimal
        <DisplayName("Grand Total")> Public Property GrandTotal As Decimal
        ''' <summary>
        ''' Stored on its own; nothing converts GrandTotal into it, so the two only match when both
        ''' are set. Converting a Decimal to Double can also change the last digits, since Double
        ''' cannot hold every decimal fraction exactly.
        ''' </summary>
        <DisplayName("Grand Total as Double")> Public Property GrandTotalAsDouble As Double
        ''' <summary>
        ''' One row of a per-order breakdown. Order holds the order object, while OrderDate and
        ''' TrackingNumber are separate properties set on their own, so nothing here keeps them in
        ''' step with Order.
        ''' </summary>
        <Serializable()> Public Class OrderDetail
            Public Property Order As Order
            <DisplayName("Order Date")> Public Property OrderDate As Date
            <DisplayName("Tracking Number")> Public Property TrackingNumber As String
            ''' <summary>
            ''' The amount for this one order; nothing adds these amounts into the totals of the
            ''' enclosing Compensation.
            ''' </summary>
            Public Property Compensation As Decimal
            <DisplayName("Detail Information")> Public Property DetailInformation As String
        End Class
        ''' <summary>
        ''' Both lists are created with each Compensation, so they are never Nothing on a new
        ''' instance.
        ''' </summary>
        <DisplayName("Dispatcher Order Details")> Public Property DispatcherOrderDetails As New List(Of OrderDetail)
        <DisplayName("Driver Order Details")> Public Property DriverOrderDetails As New List(Of OrderDetail)
        ''' <summary>
        ''' Starts as an empty list, like the detail lists. Because CopyTo and Copy assign rather
        ''' than clone, a copy's list is this same object, so a warning added through either
        ''' instance shows up in both.
        ''' </summary>
        Public Property SessionCalculationWarnings As New List(Of UserSession)
        ''' <summary>
        ''' Copies each public property of this object onto the target's writable property of the
        ''' same name. Names the target lacks, and read-only target properties, are skipped. Values
        ''' are assigned, not cloned, so reference values such as the detail lists end up shared by
        ''' both objects. SetValue throws when a same-named target property has an incompatible
        ''' type, and a Nothing target throws at GetType.
        ''' </summary>
        Public Sub CopyTo(ByRef target As Object)
            ' The target variable is never reassigned; only its properties are set.
            Dim intType As Type = Me.GetType
            ' GetType reads the runtime type, so even though target is declared as Object, the
            ' properties searched are those of its concrete class.
            Dim checkType As Type = target.GetType
            ' GetProperties with no arguments returns the public properties of this class,
            ' including the three list properties, so every value property and each list reference
            ' takes part in the copy.
            Dim props() As System.Reflection.PropertyInfo = intType.GetProperties
            For Each prop As System.Reflection.PropertyInfo In props
                ' GetProperty matches the name case-sensitively and throws AmbiguousMatchException
                ' when the target type exposes more than one property with that name.
                Dim checkProp As System.Reflection.PropertyInfo = checkType.GetProperty(prop.Name)
                If checkProp IsNot Nothing Then
                    If checkProp.CanWrite = True Then
                        ' Worked case: copying onto an object whose class has only GrandTotal As
                        ' Decimal and DriverOrders As Integer sets GrandTotal and then throws
                        ' ArgumentException on DriverOrders. Properties already set stay changed
                        ' and those not yet reached keep their values; GetProperties guarantees no
                        ' order, so which ones were reached is not fixed.
                        checkProp.SetValue(target, prop.GetValue(Me, Nothing), Nothing)
                    End If
                End If
            Next
        End Sub
        ''' <summary>
        ''' Performs the same copy as CopyTo and returns the target instance itself, not a new
        ''' object.
        ''' </summary>
        Public Function Copy(ByVal target As Object) As Object
            ' Same loop as CopyTo, with target taken ByVal; since neither method assigns to its
            ' parameter, the two behave alike apart from the return value.
            Dim intType As Type = Me.GetType
            Dim checkType As Type = target.GetType
            Dim props() As System.Reflection.PropertyInfo = intType.GetProperties
            For Each prop As System.Reflection.PropertyInfo In props
                Dim checkProp As System.Reflection.PropertyInfo = checkType.GetProperty(prop.Name)
                If checkProp IsNot Nothing Then
                    If checkProp.CanWrite = True Then
                        checkProp.SetValue(target, prop.GetValue(Me, Nothing), Nothing)
                    End If
                End If
            Next
            ' Returning target lets the call sit inline, as in CType(source.Copy(New
            ' Compensation), Compensation), which gives a new Compensation whose lists are the
            ' very lists of the source.
            Return target
        End Function
    End Class

    ''' <summary>
    ''' These numbers are the codes PermissionsToString parses, so changing an existing value
    ''' changes what a saved code string means. A new member only gets a summary line once it has a
    ''' Case in both branches of PermissionsToString.
    ''' </summary>
    Public Enum PermissionType
        ''' <summary>
        ''' Codes start at 1, so 0 names no member, and a 0 in a permissions string produces no
        ''' line.
        ''' </summary>
        CreateOrder = 1
        EditOrder = 2
        DeleteOrder = 3
        DalraBexAccountInformation = 4
        CreateUser = 5
        EditUser = 6
        DeleteUser = 7
        ViewCustomerCreditCardInformation = 8
        UpdateCustomerCreditCardInformation = 9
        ProcessCustomerPayments = 10
        ViewUserPasswords = 11
        ViewCustomerPasswords = 12
        CreateUserSessions = 13
        ModifyUserSessions = 14
        ViewUsers = 15
        ViewLocations = 16
        ViewPrices = 17
        ViewCustomers = 18
        ViewRoutes = 19
        ViewTracking = 20
        ViewBilling = 21
        ViewReports = 22
        ViewVehicles = 23
        CreateLocation = 24
        EditLocation = 25
        DeleteLocation = 26
        CreateZone = 27
        EditZone = 28
        DeleteZone = 29
        CreatePriceSet = 30
        EditPriceSet = 31
        DeletePriceSet = 32
        CreateModifier = 33
        EditModifier = 34
        DeleteModifier = 35
        CreateCustomer = 36
        EditCustomer = 37
        DeleteCustomer = 38
        CreateRoute = 39
        EditRoute = 40
        DeleteRoute = 41
        CreateInvoice = 42
        EditInvoice = 43
        DeleteInvoice = 44
        CreatePayment = 45
        EditPayment = 46
        DeletePayment = 47
        CreateReport = 48
        EditReport = 49
        DeleteReport = 50
        CreateVehicle = 51
        EditVehicle = 52
        DeleteVehicle = 53
        ImportData = 54
        ViewLocationAccessCode = 55
        PublishReport = 56
        ModifyGlobalQuickViews = 57
        ExportData = 58
        ArchiveSettings = 59
        PurgeDeletedItems = 60
        MicrosoftSQLServerTransfers = 61
        MicrosoftAccessTransfers = 62
        ''' <summary>
        ''' EditCustomerLocationAssignment, code 63, is the one numbered member that
        ''' DefaultPermissionsList does not add, so a new user's PermissionsList has no key for it,
        ''' while PermissionsToString still gives it a line in both branches.
        ''' </summary>
        EditCustomerLocationAssignment = 63

        ''' <summary>
        ''' Other names for the members above, as the data access and its permission list name
        ''' them. Each keeps the number of the member it stands for, so saved code strings keep
        ''' their meaning.
        ''' </summary>
        OrdersCreate = CreateOrder
        OrdersEdit = EditOrder
        OrdersDelete = DeleteOrder
        DalraBexAccount = DalraBexAccountInformation
        UsersCreate = CreateUser
        ''' <summary>
        ''' AddUsers and UsersCreate both equal CreateUser, so Enum.GetName or ToString on the value
        ''' 5 may return any of those three names; code that needs one fixed name has to compare
        ''' values, not names.
        ''' </summary>
        AddUsers = CreateUser
        UsersEdit = EditUser
        EditUsers = EditUser
        UsersDelete = DeleteUser
        ArchiveUsers = DeleteUser
        ViewCustomerCreditCardInfo = ViewCustomerCreditCardInformation
        UpdateCustomerCreditCardInfo = UpdateCustomerCreditCardInformation
        TimeClockSessionsCreate = CreateUserSessions
        ModifyTimeClockSessions = ModifyUserSessions
        LocationsCreate = CreateLocation
        LocationsEdit = EditLocation
        EditLocations = EditLocation
        LocationsDelete = DeleteLocation
        ZonesCreate = CreateZone
        ''' <summary>
        ''' The WizardMapping names add no new codes: Enum.Parse of "WizardMappingAddZones" gives
        ''' 27, the same value as CreateZone.
        ''' </summary>
        WizardMappingAddZones = CreateZone
        ZonesEdit = EditZone
        WizardMappingEditZones = EditZone
        ZonesDelete = DeleteZone
        WizardMappingDeleteZones = DeleteZone
        PriceSetsCreate = CreatePriceSet
        PriceSetsEdit = EditPriceSet
        EditPriceLists = EditPriceSet
        PriceSetsDelete = DeletePriceSet
        DeletePriceLists = DeletePriceSet
        PriceModifiersCreate = CreateModifier
        Prices_CreateModifiers = CreateModifier
        PriceModifiersEdit = EditModifier
        Prices_EditModifiers = EditModifier
        PriceModifiersDelete = DeleteModifier
        Prices_DeleteModifiers = DeleteModifier
        CustomersCreate = CreateCustomer
        AddCustomers = CreateCustomer
        CustomersEdit = EditCustomer
        EditCustomers = EditCustomer
        CustomersDelete = DeleteCustomer
        ArchiveCustomers = DeleteCustomer
        RoutesCreate = CreateRoute
        RoutesEdit = EditRoute
        ManageRoutes = EditRoute
        RoutesDelete = DeleteRoute
        DeleteRoutes = DeleteRoute
        InvoicesCreate = CreateInvoice
        NewInvoice = CreateInvoice
        InvoicesEdit = EditInvoice
        EditInvoiceDetails = EditInvoice
        InvoicesDelete = DeleteInvoice
        PaymentsCreate = CreatePayment
        CreatePayments = CreatePayment
        PaymentsEdit = EditPayment
        EditPayments = EditPayment
        PaymentsDelete = DeletePayment
        DeletePayments = DeletePayment
        ReportsCreate = CreateReport
        AddReportCustomization = CreateReport
        ReportsEdit = EditReport
        EditReportCustomization = EditReport
        ReportsDelete = DeleteReport
        DeleteReportCustomization = DeleteReport
        VehiclesCreate = CreateVehicle
        VehiclesEdit = EditVehicle
        ''' <summary>
        ''' SetVehicle and EraseVehicle share codes 52 and 53, so a Select Case on EditVehicle or
        ''' DeleteVehicle already matches them, and adding such an alias needs no new Case anywhere.
        ''' </summary>
        SetVehicle = EditVehicle
        VehiclesDelete = DeleteVehicle
        EraseVehicle = DeleteVehicle
        ReportsPublish = PublishReport
        PublishReportCustomization = PublishReport
        GlobalQuickViews = ModifyGlobalQuickViews
        MsSqlServer = MicrosoftSQLServerTransfers
        MsAccess = MicrosoftAccessTransfers
    End Enum

    ''' <summary>
    ''' Permissions holds the comma-separated signed-code form that PermissionsToString reads, while
    ''' PermissionsList holds a dictionary; nothing in this class converts between them, so changing
    ''' one leaves the other as it was.
    ''' </summary>
    Public Property Permissions As String
    ''' <summary>
    ''' The setter keeps whatever dictionary it is given, Nothing included. Assigning another user's
    ''' PermissionsList makes both users share one dictionary, whereas each read of
    ''' DefaultPermissionsList yields a dictionary of its own.
    ''' </summary>
    Public Property PermissionsList As Dictionary(Of PermissionType, Boolean)
    ''' <summary>
    ''' Builds a new dictionary on every read, so a caller may change the result without affecting
    ''' later reads. Each member is added once, because Add throws ArgumentException on a repeated
    ''' key. A member left out here is absent from a new user's PermissionsList rather than present
    ''' as False.
    ''' </summary>
    Public Shared ReadOnly Property DefaultPermissionsList As Dictionary(Of PermissionType, Boolean)
        Get
            ' The dictionary indexer throws KeyNotFoundException for a member with no entry, so
            ' reading a permission missing from this list fails instead of giving False;
            ' TryGetValue or ContainsKey avoid that.
            Dim returnList As New Dictionary(Of PermissionType, Boolean)
            ' Of the 62 entries, 52 are True and 10 False; the False ones include DeleteOrder,
            ' viewing customer credit card information, both password-viewing permissions,
            ' CreateUserSessions, ArchiveSettings and PurgeDeletedItems.
            returnList.Add(PermissionType.CreateOrder, True)
            returnList.Add(PermissionType.EditOrder, True)
            returnList.Add(PermissionType.DeleteOrder, False)
            returnList.Add(PermissionType.DalraBexAccountInformation, False)
            returnList.Add(PermissionType.CreateUser, True)
            returnList.Add(PermissionType.EditUser, True)
            returnList.Add(PermissionType.DeleteUser, True)
            returnList.Add(PermissionType.ViewCustomerCreditCardInformation, False)
            returnList.Add(PermissionType.UpdateCustomerCreditCardInformation, True)
            returnList.Add(PermissionType.ProcessCustomerPayments, True)
            returnList.Add(PermissionType.ViewUserPasswords, False)
            returnList.Add(PermissionType.ViewCustomerPasswords, False)
            returnList.Add(PermissionType.CreateUserSessions, False)
            returnList.Add(PermissionType.ModifyUserSessions, True)
            returnList.Add(PermissionType.ViewUsers, True)
            returnList.Add(PermissionType.ViewLocations, True)
            returnList.Add(PermissionType.ViewPrices, True)
            returnList.Add(PermissionType.ViewCustomers, True)
            returnList.Add(PermissionType.ViewRoutes, True)
            returnList.Add(PermissionType.ViewTracking, True)
            returnList.Add(PermissionType.ViewBilling, True)
            returnList.Add(PermissionType.ViewReports, True)
            returnList.Add(PermissionType.ViewVehicles, True)
            returnList.Add(PermissionType.CreateLocation, True)
            returnList.Add(PermissionType.EditLocation, True)
            returnList.Add(PermissionType.DeleteLocation, True)
            returnList.Add(PermissionType.CreateZone, True)
            returnList.Add(PermissionType.EditZone, True)
            returnList.Add(PermissionType.DeleteZone, True)
            returnList.Add(PermissionType.CreatePriceSet, True)
            returnList.Add(PermissionType.EditPriceSet, True)
            returnList.Add(PermissionType.DeletePriceSet, True)
            returnList.Add(PermissionType.CreateModifier, True)
            returnList.Add(PermissionType.EditModifier, True)
            returnList.Add(PermissionType.DeleteModifier, True)
            returnList.Add(PermissionType.CreateCustomer, True)
            returnList.Add(PermissionType.EditCustomer, True)
            returnList.Add(PermissionType.DeleteCustomer, True)
            returnList.Add(PermissionType.CreateRoute, True)
            returnList.Add(PermissionType.EditRoute, True)
            returnList.Add(PermissionType.DeleteRoute, True)
            returnList.Add(PermissionType.CreateInvoice, True)
            returnList.Add(PermissionType.EditInvoice, True)
            returnList.Add(PermissionType.DeleteInvoice, True)
            returnList.Add(PermissionType.CreatePayment, True)
            returnList.Add(PermissionType.EditPayment, True)
            returnList.Add(PermissionType.DeletePayment, True)
            returnList.Add(PermissionType.CreateReport, True)
            returnList.Add(PermissionType.EditReport, True)
            returnList.Add(PermissionType.DeleteReport, True)
            ' Entries are added out of numeric order here and for the two transfer permissions at
            ' the end; keys are looked up by value, so the order of Add calls does not affect
            ' ContainsKey or the indexer.
            returnList.Add(PermissionType.PublishReport, True)
            returnList.Add(PermissionType.CreateVehicle, True)
            returnList.Add(PermissionType.EditVehicle, True)
            returnList.Add(PermissionType.DeleteVehicle, True)
            returnList.Add(PermissionType.ImportData, True)
            returnList.Add(PermissionType.ViewLocationAccessCode, False)
            returnList.Add(PermissionType.ModifyGlobalQuickViews, False)
            returnList.Add(PermissionType.ExportData, True)
            returnList.Add(PermissionType.ArchiveSettings, False)
            returnList.Add(PermissionType.PurgeDeletedItems, False)
            returnList.Add(PermissionType.MicrosoftAccessTransfers, True)
            returnList.Add(PermissionType.MicrosoftSQLServerTransfers, True)
            Return returnList
        End Get
    End Property
    ''' <summary>
    ''' Turns a comma-separated list of signed PermissionType codes into one line per recognised
    ''' code. Lines follow the input order, a repeated code gives a repeated line, and a permission
    ''' missing from the string gets no line at all. Null or blank input gives an empty list.
    ''' </summary>
    Public Shared Function PermissionsToString(ByVal permissions As String) As List(Of String)
        If String.IsNullOrWhiteSpace(permissions) Then Return New List(Of String)
        ' Split keeps empty entries, so "1,,5," yields four entries, two of them empty; the empty
        ' ones fail TryParse and add nothing. Only commas separate codes, so "1;5" is a single
        ' entry that fails to parse and gives no line.
        Dim arrPermissions() As String = permissions.Split(","c)
        Dim retStrings As New List(Of String)
        For Each p In arrPermissions
            ' Declared inside the loop, so it starts at 0 for each entry, and TryParse overwrites
            ' it anyway, writing 0 when parsing fails; no value from an earlier entry carries
            ' over.
            Dim retVal As Integer = 0
            ' Entries that are not whole integers add no line and raise no error. Int32.TryParse
            ' accepts surrounding whitespace, so "1, -5" reads as 1 and -5.
            If Int32.TryParse(p, retVal) = False Then
            ElseIf retVal < 0 Then
                ' A negative code means the permission is granted and a positive one that it is
                ' not, so "-5" gives "- Create users: Yes" and "5" gives "- Create users: No".
                ' Math.Abs throws OverflowException for -2147483648, the one parseable value with
                ' no positive counterpart.
                Select Case CType(Math.Abs(retVal), PermissionType)
                    ' Worked example: "-1,abc,70,5" gives "- Create order: Yes" for -1, nothing
                    ' for abc, nothing for 70 since no member has that code, and "- Create users:
                    ' No" for 5. Select Case tests the Cases in turn and stops at the first match;
                    ' aliases share values, so a Case on a main name covers all its aliases.
                    Case PermissionType.CreateOrder
                        retStrings.Add("- Create order: Yes")
                    Case PermissionType.CreateUser
                        retStrings.Add("- Create users: Yes")
                    Case PermissionType.CreateUserSessions
                        retStrings.Add("- Create time clock sessions: Yes")
                    Case PermissionType.DeleteOrder
                        retStrings.Add("- Delete orders: Yes")
                    Case PermissionType.DeleteUser
                        retStrings.Add("- Delete users: Yes")
                    Case PermissionType.EditOrder
                        retStrings.Add("- Modify orders: Yes")
                    Case PermissionType.EditUser
                        retStrings.Add("- Modify users: Yes")
                    Case PermissionType.ModifyUserSessions
                        retStrings.Add("- Modify time clock sessions: Yes")
                    Case PermissionType.DalraBexAccountInformation
                        retStrings.Add("- Access DalraBex account information: Yes")
                    Case PermissionType.ProcessCustomerPayments
                        retStrings.Add("- Process customer payments: Yes")
                    Case PermissionType.UpdateCustomerCreditCardInformation
                        retStrings.Add("- Update customer credit card information: Yes")
                    Case PermissionType.ViewCustomerCreditCardInformation
                        retStrings.Add("- View customer credit card number: Yes")
                    Case PermissionType.ViewCustomerPasswords
                        retStrings.Add("- View customer passwords: Yes")
                    Case PermissionType.ViewUserPasswords
                        retStrings.Add("- View user passwords: Yes")
                    Case PermissionType.ViewUsers
                        retStrings.Add("- View users: Yes")
                    Case PermissionType.ViewLocations
                        retStrings.Add("- View locations: Yes")
                    Case PermissionType.ViewPrices
                        retStrings.Add("- View prices: Yes")
                    Case PermissionType.ViewCustomers
                        retStrings.Add("- View customers: Yes")
                    Case PermissionType.ViewRoutes
                        retStrings.Add("- View routes: Yes")
                    Case PermissionType.ViewTracking
                        retStrings.Add("- View tracking: Yes")
                    Case PermissionType.ViewBilling
                        retStrings.Add("- View billing: Yes")
                    Case PermissionType.ViewReports
                        retStrings.Add("- View reports: Yes")
                    Case PermissionType.ViewVehicles
                        retStrings.Add("- View vehicles: Yes")
                    Case PermissionType.CreateLocation
                        retStrings.Add("- Create locations: Yes")
                    Case PermissionType.EditLocation
                        retStrings.Add("- Modify locations: Yes")
                    Case PermissionType.DeleteLocation
                        retStrings.Add("- Delete locations: Yes")
                    Case PermissionType.CreateZone
                        retStrings.Add("- Create zones: Yes")
                    Case PermissionType.EditZone
                        retStrings.Add("- Modify zones: Yes")
                    Case PermissionType.DeleteZone
                        retStrings.Add("- Delete zones: Yes")
                    Case PermissionType.CreatePriceSet
                        retStrings.Add("- Create price sets: Yes")
                    Case PermissionType.EditPriceSet
                        retStrings.Add("- Modify price sets: Yes")
                    Case PermissionType.DeletePriceSet
                        retStrings.Add("- Delete price sets: Yes")
                    Case PermissionType.CreateModifier
                        retStrings.Add("- Create modifiers: Yes")
                    Case PermissionType.EditModifier
                        retStrings.Add("- Modify modifiers: Yes")
                    Case PermissionType.DeleteModifier
                        retStrings.Add("- Delete modifiers: Yes")
                    Case PermissionType.CreateCustomer
                        retStrings.Add("- Create customers: Yes")
                    Case PermissionType.EditCustomer
                        retStrings.Add("- Modify customers: Yes")
                    Case PermissionType.DeleteCustomer
                        retStrings.Add("- Delete customers: Yes")
                    Case PermissionType.CreateRoute
                        retStrings.Add("- Create routes: Yes")
                    Case PermissionType.EditRoute
                        retStrings.Add("- Modify routes: Yes")
                    Case PermissionType.DeleteRoute
                        retStrings.Add("- Delete routes: Yes")
                    Case PermissionType.CreateInvoice
                        retStrings.Add("- Create invoices: Yes")
                    Case PermissionType.EditInvoice
                        retStrings.Add("- Modify invoices: Yes")
                    Case PermissionType.DeleteInvoice
                        retStrings.Add("- Delete invoices: Yes")
                    Case PermissionType.CreatePayment
                        retStrings.Add("- Create payments: Yes")
                    Case PermissionType.EditPayment
                        retStrings.Add("- Modify payments: Yes")
                    Case PermissionType.DeletePayment
                        retStrings.Add("- Delete payments: Yes")
                    Case PermissionType.CreateReport
                        retStrings.Add("- Create reports: Yes")
                    Case PermissionType.EditReport
                        retStrings.Add("- Modify reports: Yes")
                    Case PermissionType.DeleteReport
                        retStrings.Add("- Delete reports: Yes")
                    Case PermissionType.CreateVehicle
                        retStrings.Add("- Create vehicles: Yes")
                    Case PermissionType.EditVehicle
                        retStrings.Add("- Modify vehicles: Yes")
                    Case PermissionType.DeleteVehicle
                        retStrings.Add("- Delete vehicles: Yes")
                    Case PermissionType.ImportData
                        retStrings.Add("- Import data: Yes")
                    Case PermissionType.ModifyGlobalQuickViews
                        retStrings.Add("- Modify global quick views: Yes")
                    Case PermissionType.ViewLocationAccessCode
                        retStrings.Add("- View location access code: Yes")
                    Case PermissionType.PublishReport
                        retStrings.Add("- Publish report: Yes")
                    Case PermissionType.ExportData
                        retStrings.Add("- Export data: Yes")
                    Case PermissionType.ArchiveSettings
                        retStrings.Add("- Modify archive settings: Yes")
                    Case PermissionType.PurgeDeletedItems
                        retStrings.Add("- Purge deleted items: Yes")
                    Case PermissionType.MicrosoftSQLServerTransfers
                        retStrings.Add("- Microsoft SQL Server database transfer: Yes")
                    Case PermissionType.MicrosoftAccessTransfers
                        retStrings.Add("- Microsoft Access database transfer: Yes")
                    Case PermissionType.EditCustomerLocationAssignment
                        retStrings.Add("- Edit customer location assignments: Yes")
                End Select
            Else
                ' Here the code is zero or positive, so Math.Abs leaves it unchanged. Zero, and
                ' any number that is not a PermissionType member, matches no Case and adds no
                ' line.
                Select Case CType(Math.Abs(retVal), PermissionType)
                    ' A leading plus sign parses, so "+5" lands in this branch and gives "- Create
                    ' users: No". "-0" parses as 0, which is not below zero, so it also comes here
                    ' and, like "0", adds no line.
                    Case PermissionType.CreateOrder
                        retStrings.Add("- Create order: No")
                    Case PermissionType.CreateUser
                        retStrings.Add("- Create users: No")
                    Case PermissionType.CreateUserSessions
                        retStrings.Add("- Create time clock sessions: No")
                    Case PermissionType.DeleteOrder
                        retStrings.Add("- Delete orders: No")
                    Case PermissionType.DeleteUser
                        retStrings.Add("- Delete users: No")
                    Case PermissionType.EditOrder
                        retStrings.Add("- Modify orders: No")
                    Case PermissionType.EditUser
                        retStrings.Add("- Modify users: No")
                    Case PermissionType.ModifyUserSessions
                        retStrings.Add("- Modify time clock sessions: No")
                    Case PermissionType.DalraBexAccountInformation
                        retStrings.Add("- Access DalraBex account information: No")
                    Case PermissionType.ProcessCustomerPayments
                        retStrings.Add("- Process customer payments: No")
                    Case PermissionType.UpdateCustomerCreditCardInformation
                        retStrings.Add("- Update customer credit card information: No")
                    Case PermissionType.ViewCustomerCreditCardInformation
                        retStrings.Add("- View customer credit card number: No")
                    Case PermissionType.ViewCustomerPasswords
                        retStrings.Add("- View customer passwords: No")
                    Case PermissionType.ViewUserPasswords
                        retStrings.Add("- View user passwords: No")
                    Case PermissionType.ViewUsers
                        retStrings.Add("- View users: No")
                    Case PermissionType.ViewLocations
                        retStrings.Add("- View locations: No")
                    Case PermissionType.ViewPrices
                        retStrings.Add("- View prices: No")
                    Case PermissionType.ViewCustomers
                        retStrings.Add("- View customers: No")
                    Case PermissionType.ViewRoutes
                        retStrings.Add("- View routes: No")
                    Case PermissionType.ViewTracking
                        retStrings.Add("- View tracking: No")
                    Case PermissionType.ViewBilling
                        retStrings.Add("- View billing: No")
                    Case PermissionType.ViewReports
                        retStrings.Add("- View reports: No")
                    Case PermissionType.ViewVehicles
                        retStrings.Add("- View vehicles: No")

                    Case PermissionType.CreateLocation
                        retStrings.Add("- Create locations: No")
                    Case PermissionType.EditLocation
                        retStrings.Add("- Modify locations: No")
                    Case PermissionType.DeleteLocation
                        retStrings.Add("- Delete locations: No")
                    Case PermissionType.CreateZone
                        retStrings.Add("- Create zones: No")
                    Case PermissionType.EditZone
                        retStrings.Add("- Modify zones: No")
                    Case PermissionType.DeleteZone
                        retStrings.Add("- Delete zones: No")
                    Case PermissionType.CreatePriceSet
                        retStrings.Add("- Create price sets: No")
                    Case PermissionType.EditPriceSet
                        retStrings.Add("- Modify price sets: No")
                    Case PermissionType.DeletePriceSet
                        retStrings.Add("- Delete price sets: No")
                    Case PermissionType.CreateModifier
                        retStrings.Add("- Create modifiers: No")
                    Case PermissionType.EditModifier
                        retStrings.Add("- Modify modifiers: No")
                    Case PermissionType.DeleteModifier
                        retStrings.Add("- Delete modifiers: No")
                    Case PermissionType.CreateCustomer
                        retStrings.Add("- Create customers: No")
                    Case PermissionType.EditCustomer
                        retStrings.Add("- Modify customers: No")
                    Case PermissionType.DeleteCustomer
                        retStrings.Add("- Delete customers: No")
                    Case PermissionType.CreateRoute
                        retStrings.Add("- Create routes: No")
                    Case PermissionType.EditRoute
                        retStrings.Add("- Modify routes: No")
                    Case PermissionType.DeleteRoute
                        retStrings.Add("- Delete routes: No")
                    Case PermissionType.CreateInvoice
                        retStrings.Add("- Create invoices: No")
                    Case PermissionType.EditInvoice
                        retStrings.Add("- Modify invoices: No")
                    Case PermissionType.DeleteInvoice
                        retStrings.Add("- Delete invoices: No")
                    Case PermissionType.CreatePayment
                        retStrings.Add("- Create payments: No")
                    Case PermissionType.EditPayment
                        retStrings.Add("- Modify payments: No")
                    Case PermissionType.DeletePayment
                        retStrings.Add("- Delete payments: No")
                    Case PermissionType.CreateReport
                        retStrings.Add("- Create reports: No")
                    Case PermissionType.EditReport
                        retStrings.Add("- Modify reports: No")
                    Case PermissionType.DeleteReport
                        retStrings.Add("- Delete reports: No")
                    Case PermissionType.CreateVehicle
                        retStrings.Add("- Create vehicles: No")
                    Case PermissionType.EditVehicle
                        retStrings.Add("- Modify vehicles: No")
                    Case PermissionType.DeleteVehicle
                        retStrings.Add("- Delete vehicles: No")
                    Case PermissionType.ImportData
                        retStrings.Add("- Import data: No")
                    Case PermissionType.ModifyGlobalQuickViews
                        retStrings.Add("- Modify global quick views: No")
                    Case PermissionType.ViewLocationAccessCode
                        retStrings.Add("- View location access code: No")
                    Case PermissionType.PublishReport
                        retStrings.Add("- Publish report: No")
                    Case PermissionType.ExportData
                        retStrings.Add("- Export data: No")
                    Case PermissionType.ArchiveSettings
                        retStrings.Add("- Modify archive settings: No")
                    Case PermissionType.PurgeDeletedItems
                        retStrings.Add("- Purge deleted items: No")
                    Case PermissionType.MicrosoftSQLServerTransfers
                        retStrings.Add("- Microsoft SQL Server database transfer: No")
                    Case PermissionType.MicrosoftAccessTransfers
                        retStrings.Add("- Microsoft Access database transfer: No")
                    Case PermissionType.EditCustomerLocationAssignment
                        retStrings.Add("- Edit customer location assignments: No")
                End Select
            End If
        Next

        ' Nothing is de-duplicated or sorted before returning, so "5,-5" gives "- Create users:
        ' No" followed by "- Create users: Yes", both kept in that order.
        Return retStrings
    End Function

    ''' <summary>
    ''' Returns LastName alone when FirstName is blank, and that may itself be Nothing. A set
    ''' FirstName with no LastName gives the first name with a trailing space, because &amp; treats
    ''' Nothing as an empty string.
    ''' </summary>
    Public Overrides Function ToString() As String
        ' IsNullOrWhiteSpace treats a FirstName of only spaces as blank, so "  " with LastName
        ' "Last" returns "Last", while FirstName "First" with LastName "Last" returns "First
        ' Last".
        If String.IsNullOrWhiteSpace(FirstName) Then
            Return LastName
        Else
            Return FirstName & " " & LastName
        End If
    End Function

End Class
