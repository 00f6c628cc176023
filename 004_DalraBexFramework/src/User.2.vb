Imports System.ComponentModel
Imports System.Drawing
Imports System.IO

''' <summary>
''' Represents a person as a part of the DalraBex system.  User's can be employees (dispatcher/driver) or customers.  In addition,
''' a User can have commission and pay rate structures as well as a number of other features.  All these attributes are what the
''' <see cref="User.Compensation"/> class encapsulates.
''' </summary>
<Serializable()>
Public Class User

    ' Events
    Public Event Created(sender As Object, e As EventArgs)
    Public Event Changed(sender As Object, e As EventArgs)

    ' Properties
    ''' <summary>
    ''' Gets or sets the unique 32-digit identifier.
    ''' </summary>
    ''' <value>The unique identifier.</value>
    Public Property ID As Guid
    ''' <summary>
    ''' Gets or sets the first name.
    ''' </summary>
    ''' <value>The first name.</value>
    <DisplayName("First Name")> _
    Public Property FirstName As String
    ''' <summary>
    ''' Gets or sets the last name.
    ''' </summary>
    ''' <value>The last name.</value>
    <DisplayName("Last Name")> _
    Public Property LastName As String
    ''' <summary>
    ''' Gets or sets the user name.
    ''' </summary>
    ''' <value>The user name.</value>
    <DisplayName("Username")> _
    Public Property UserName As String
    ''' <summary>
    ''' Gets or sets the user's password.
    ''' </summary>
    ''' <value>The user's password.</value>
    Public Property Password As String
    ''' <summary>
    ''' Gets or sets the primary email address.
    ''' </summary>
    ''' <value>The email.</value>
    Public Property Email As String

    ''' <summary>
    ''' Gets or sets the backing property for the <see cref="User.Picture"/> property.
    ''' </summary>
    ''' <value>The bytes that represent the image.</value>
    Private _PictureBytes As Byte()
    ''' <summary>
    ''' Gets or sets the picture of the user.
    ''' </summary>
    ''' <value>The picture.</value>
    Public Property Picture As Image
        Get
            ' Each read decodes a new Image from the stored bytes. Two reads therefore never
            ' return the same object, and each returned Image is owned by the caller.
            Dim result As Image = Nothing

            ' With no stored bytes the getter returns Nothing instead of throwing.
            If _PictureBytes IsNot Nothing Then
                Using ms As New MemoryStream(_PictureBytes)
                    ' FromStream throws an ArgumentException when the bytes are not a readable
                    ' image. Bytes written by the setter are always PNG, so they decode.
                    Using decoded As Image = Image.FromStream(ms)
                        result = New Bitmap(decoded)
                    End Using
                End Using
            End If

            ' Changes made to the returned Image are not stored; they are kept only if the image
            ' is assigned back to Picture.
            Return result
        End Get
        Set(value As Image)
            ' Assigning Nothing is allowed and removes the stored picture.
            If value Is Nothing Then
                ' Clearing the picture makes both Picture and PictureImageBase64 return Nothing,
                ' not an empty image or an empty string.
                _PictureBytes = Nothing
            Else
                ' The MemoryStream only collects the encoded bytes, so it is disposed once they
                ' have been copied out.
                Using ms As New MemoryStream
                    ' The image is always re-encoded as PNG, whatever its source format. Because
                    ' PNG is lossless, setting a value that was read back from Picture does not
                    ' degrade it. The stored bytes may be larger than the original, for example
                    ' when the source was a JPEG.
                    value.Save(ms, Imaging.ImageFormat.Png)
                    ' ToArray copies the stream contents, so only these bytes are kept, and the
                    ' caller may dispose the image it passed in once the set returns.
                    _PictureBytes = ms.ToArray()
                End Using
            End If
        End Set
    End Property
    ''' <summary>
    ''' Gets the <see cref="User.Picture"/> property as a Base64 encoded string.
    ''' </summary>
    ''' <value>The base64 string.</value>
    <DisplayName(Nothing)> _
    Public ReadOnly Property PictureImageBase64 As String
        Get
            ' This is Base64 of the stored PNG bytes, which makes it about 4/3 of their size. For
            ' example, 3000 bytes give 4000 characters. It is Nothing when there is no picture.
            Return If(_PictureBytes Is Nothing, Nothing, Convert.ToBase64String(_PictureBytes))
        End Get
    End Property
    ''' <summary>
    ''' Gets or sets whether or not the User is an independent contractor.
    ''' </summary>
    ''' <value><c>true</c> if subcontractor; otherwise, <c>false</c>.</value>
    <DisplayName("Is Subcontractor")> _
    Public Property IsSubcontractor As Boolean
    ''' <summary>
    ''' Gets or sets whether the User is an employee.
    ''' </summary>
    ''' <value><c>true</c> if employee; otherwise, <c>false</c>.</value>
    <DisplayName("Is Employee")> _
    Public Property IsEmployee As Boolean
    ''' <summary>
    ''' Gets or sets whether or not a User represents a company.  For example, businesses with an employee
    ''' designated as the main point of contact would set <see cref="User.IsCompany"/> to <c>true</c>.
    ''' Pay structures do not apply to the business User, unless billing commission.
    ''' </summary>
    ''' <value><c>true</c> if company; otherwise, <c>false</c>.</value>
    <DisplayName("Is Company")> _
    Public Property IsCompany As Boolean
    ''' <summary>
    ''' Gets or sets the name of the company that the employee works for.
    ''' </summary>
    ''' <value>The name of the company.</value>
    <DisplayName("Company Name")> _
    Public Property CompanyName As String
    ''' <summary>
    ''' Gets or sets the date that the User was hired.
    ''' </summary>
    ''' <value>The hired date.</value>
    <DisplayName("Hired Date")> _
    Public Property HiredDate As Date
    ''' <summary>
    ''' Gets or sets the social security number of the User.
    ''' </summary>
    ''' <value>The SSN.</value>
    Public Property SSN As String
    ''' <summary>
    ''' Gets or sets the Employer Identification Number for a company or Tax Identification Number.
    ''' Sometimes this is the same as the User's SSN if an employee is registered as a sole-proprietor
    ''' and filing as an individual taxpayer.
    ''' </summary>
    ''' <value>The EIN.</value>
    Public Property EIN As String
    ''' <summary>
    ''' Gets or sets whether or not the User is logged in as a dispatcher.
    ''' </summary>
    ''' <value><c>true</c> if logged in as a dispatcher; otherwise, <c>false</c>.</value>
    <DisplayName("Logged In as Dispatcher")> _
    Public Property LoggedInAsDispatcher As Boolean
    ''' <summary>
    ''' Gets or sets whether or not a User is currently logged in as a driver.
    ''' </summary>
    ''' <value><c>true</c> if logged in as driver; otherwise, <c>false</c>.</value>
    <DisplayName("Logged In as Driver")> _
    Public Property LoggedInAsDriver As Boolean
    ''' <summary>
    ''' Gets or sets the mobile number for updates.  Often the same as <see cref="User.SMSNumber"/>.
    ''' </summary>
    ''' <value>The mobile number.</value>
    <DisplayName("Mobile Number")> _
    Public Property MobileNumber As String
    ''' <summary>
    ''' Gets or sets the SMS number.
    ''' </summary>
    ''' <value>The SMS number.</value>
    <DisplayName("SMS Number")> _
    Public Property SMSNumber As String
    ''' <summary>
    ''' Gets or sets the last known location of the driver.  This is only stored on the server's database.
    ''' </summary>
    ''' <value>The <see cref="Location" /> identifier.</value>
    <DisplayName("Driver Last Location")> _
    Public Property DriverLastLocation As Guid
    ''' <summary>
    ''' Gets or sets the last time that the Driver synchronized with the server.
    ''' </summary>
    ''' <value>The last synchronization time.</value>
    <DisplayName("Driver Last Sync")> _
    Public Property DriverLastSync As Date
    ''' <summary>
    ''' Gets or sets whether or not a User is capable of delivering orders.
    ''' </summary>
    ''' <value><c>true</c> if a driver; otherwise, <c>false</c>.</value>
    <DisplayName("Is Driver")> _
    Public Property IsDriver As Boolean
    ''' <summary>
    ''' Gets or sets whether or not a User is capable of dispatching.
    ''' </summary>
    ''' <value><c>true</c> if a dispatcher; otherwise, <c>false</c>.</value>
    <DisplayName("Is Dispatcher")> _
    Public Property IsDispatcher As Boolean
    ''' <summary>
    ''' Gets or sets whether or not a User is an administrator.  This will enable functions such
    ''' as creating other Users.
    ''' </summary>
    ''' <value><c>true</c> if an administrator; otherwise, <c>false</c>.</value>
    <DisplayName("Is Administrator")> _
    Public Property IsAdministrator As Boolean
    ''' <summary>
    ''' Gets or sets whether or not a User accepts SMS (simple text) updates.
    ''' </summary>
    ''' <value><c>true</c> if SMS updates are allowed; otherwise, <c>false</c>.</value>
    <DisplayName("Allow SMS Updates")> _
    Public Property AllowSMSUpdates As Boolean
    ' Pay
    ' This doesn't (at the moment) seem congruent with the rest of the structure
    ''' <summary>
    ''' Gets or sets the rate that the dispatcher is paid.  The rate unit is the same
    ''' as that used in the <see cref="User.Compensation.DispatcherTimeRate"/> property.
    ''' </summary>
    ''' <value>The dispatcher hourly rate.</value>
    <DisplayName("Dispatcher Hourly Rate")> _
    Public Property DispatcherHourlyRate As Decimal
    ''' <summary>
    ''' Gets or sets the rate that the dispatcher is paid per package dispatched.
    ''' </summary>
    ''' <value>The dispatcher package rate.</value>
    <DisplayName("Dispatcher Package Rate")> _
    Public Property DispatcherPackageRate As Decimal
    ''' <summary>
    ''' Gets or sets the rate at which a driver is paid per hour.  The rate unit is
    ''' the same as <see cref="User.Compensation.DriverTimeRate"/>.
    ''' </summary>
    ''' <value>The driver hourly rate.</value>
    <DisplayName("Driver Hourly Rate")> _
    Public Property DriverHourlyRate As Decimal
    ''' <summary>
    ''' Gets or sets the rate at which a driver is paid per mile traveled rate.
    ''' </summary>
    ''' <value>The mileage rate.</value>
    <DisplayName("Mileage Rate")> _
    Public Property MileageRate As Decimal
    ''' <summary>
    ''' Gets or sets the rate at which the driver is paid per package.
    ''' </summary>
    ''' <value>The driver package rate.</value>
    <DisplayName("Driver Package Rate")> _
    Public Property DriverPackageRate As Decimal
    ''' <summary>
    ''' Gets or sets the rate of commission that is paid for a company.
    ''' </summary>
    ''' <value>The gross commission rate.</value>
    <DisplayName("Gross Commission Rate")> _
    Public Property GrossCommissionRate As Decimal
    ''' <summary>
    ''' Gets or sets the price set.  Commission that is paid to a company is determined based
    ''' on the total cost of all orders it pays commission on.  If the order has a price set, the
    ''' commission is based on the total of that price set as opposed to the regular order price.
    ''' </summary>
    ''' <value>The price set.</value>
    <DisplayName("Price Set")> _
    Public Property PriceSet As Guid

    ' Modification tracking
    ''' <summary>
    ''' Gets or sets the last modified date.
    ''' </summary>
    ''' <value>The date on which the object was last modified.</value>
    <DisplayName("Last Modified")> _
    Public Property LastModified As Date
    ''' <summary>
    ''' Gets or sets the <see cref="User"/> that last modified the object.
    ''' </summary>
    ''' <value>The modifier.</value>
    <DisplayName(Nothing)> _
    Public Property LastModifiedBy As Guid
    ''' <summary>
    ''' Gets or sets the synchronization version that the object was server at.  This is used during
    ''' synchronization to determine what objects need to be passed to the client.
    ''' </summary>
    ''' <value>The synchronization version.</value>
    <DisplayName(Nothing)> _
    Public Property SyncVersion As Long
    ''' <summary>
    ''' Gets or sets the date that the object was created.
    ''' </summary>
    ''' <value>The date on which the object was originally created.</value>
    <DisplayName("Creation Date")> _
    Public Property CreationDate As Date
    ''' <summary>
    ''' Gets or sets whether an object is archived.  An archived object is no longer active but is maintained in the
    ''' database for historical reasons.  It is good practice not to delete objects from the database unless you have
    ''' to, so it may be prudent to archive unused objects instead.
    ''' </summary>
    ''' <value><c>true</c> if archived; otherwise, <c>false</c>.</value>
    ''' <remarks>This functionality is a placeholder for a 3.x release.</remarks>
    Public Property Archived As Boolean

    ' Sessions
    ''' <summary>
    ''' Represents all the sessions that a User has been actively logged in to, such as working on
    ''' a computer after logging in or logging in on a mobile app.  Sessions are used mainly for driver
    ''' compensation as well as data security.
    ''' </summary>
    ''' <value>The current user sessions.</value>
    ''' <remarks>Not to be confused with the <see cref="System.Web.SessionState.HttpSessionState"/> class, though related.</remarks>
    Public Property Sessions As List(Of UserSession)

    '' Time Zone
    ''' <summary>
    ''' Gets or sets the time zone that the user is physically located in.  This is necessary for accurate timestamps and time-sensitive
    ''' databases, especially when connecting from remote devices such as a mobile phone.  Inaccurate time zone information can result
    ''' in inaccurate compensation data, which creates larger issues down the happy chain of production.
    ''' </summary>
    ''' <value>The time zone.</value>
    Public Property TimeZone As String

    '' Visibility
    ''' <summary>
    ''' Gets or sets whether the User can access only a portion of the screens available in the application.
    ''' This is to restrict data to the least privileged User necessary.
    ''' </summary>
    ''' <value><c>true</c> if a limited User account; otherwise, <c>false</c>.</value>
    <DisplayName("Limited User Account")> _
    Public Property LimitedUserAccount As Boolean

    '' Notes
    ''' <summary>
    ''' Gets or sets the comments on the object.
    ''' </summary>
    ''' <value>The comments.</value>
    Public Property Comments As String

    '' Options (e.g. for mobile app or driver options)
    ''' <summary>
    ''' Gets or sets the mobile options.  These are a string representation of user-set
    ''' options for the mobile device.
    ''' </summary>
    ''' <value>The mobile options.</value>
    <DisplayName("Mobile Options")> _
    Public Property MobileOptions As String

    '' Permissions
    ''' <summary>
    ''' Gets or sets what permissions the user has associated with it.
    ''' </summary>
    ''' <value>The permissions.</value>
    ''' <remarks>These are just a string representation of the list.</remarks>
    Public Property Permissions As String
    ''' <summary>
    ''' Gets or sets the list of permissions that the user has been allowed to use.
    ''' </summary>
    ''' <value>The permissions list.</value>
    Public Property PermissionsList As New Dictionary(Of PermissionType, Boolean)(DefaultPermissionsList)
    ''' <summary>
    ''' Gets the default permissions for new users.
    ''' </summary>
    ''' <value>The default permissions list.</value>
    Public Shared ReadOnly Property DefaultPermissionsList As Dictionary(Of PermissionType, Boolean)
        Get
            ' A new dictionary is built on every read. This lets the PermissionsList initializer
            ' take its own copy, and editing one user's permissions can never change the defaults
            ' or another user. It holds one entry for each PermissionType member from 1 to 14. A
            ' member added to the enum but not listed here is absent for new users, and reading it
            ' through the indexer throws a KeyNotFoundException.
            Return New Dictionary(Of PermissionType, Boolean) From
            {
                {PermissionType.CreateOrder, True},
                {PermissionType.EditOrder, True},
                {PermissionType.DeleteOrder, True},
                {PermissionType.DalraBexAccountInformation, True},
                {PermissionType.CreateUser, True},
                {PermissionType.EditUser, True},
                {PermissionType.DeleteUser, True},
                {PermissionType.ViewCustomerCreditCardInformation, False},
                {PermissionType.UpdateCustomerCreditCardInformation, True},
                {PermissionType.ProcessCustomerPayments, True},
                {PermissionType.ViewUserPasswords, False},
                {PermissionType.ViewCustomerPasswords, False},
                {PermissionType.CreateUserSessions, False},
                {PermissionType.ModifyUserSessions, True}
            }
        End Get
    End Property

    ''' <summary>
    ''' Every member has an explicit value from 1 to 14, and none uses 0, so an uninitialised
    ''' PermissionType matches no member. Reordering the members keeps their numbers, but changing a
    ''' number changes which permission that number means.
    ''' </summary>
    Public Enum PermissionType
        ''' <summary>
        ''' User can create an order.  This should generally be enabled for everyone.
        ''' </summary>
        CreateOrder = 1
        ''' <summary>
        ''' User can edit an order.  If the user can edit an order, they may still not
        ''' be able to for certain orders depending on order state or the permissions
        ''' on the specific order.
        ''' </summary>
        EditOrder = 2
        ''' <summary>
        ''' User can delete an order.  If someone cannot delete an order, they should at
        ''' the least be able to archive it so it can no long be seen as an active order.
        ''' Sometimes there may be exceptions.
        ''' </summary>
        DeleteOrder = 3
        ''' <summary>
        ''' User can see billing and service information on the account.  For example, a
        ''' company needs to be able to change the main account holder (User) as well as
        ''' make payments on behalf of its customers or new employees.
        ''' </summary>
        DalraBexAccountInformation = 4
        ''' <summary>
        ''' An individual User, generally an employee, can create other User's.  This is
        ''' most commonly administrative.
        ''' </summary>
        CreateUser = 5
        ''' <summary>
        ''' An individual user can edit the data associated with another user.  This, in
        ''' addition to <see cref="PermissionType.DalraBexAccountInformation"/> permission,
        ''' can enable a company to make the best use of their resources in an efficient
        ''' manner.
        ''' </summary>
        EditUser = 6
        ''' <summary>
        ''' A user can delete another User in the system.  The impact of this should not be
        ''' underestimated as it is very difficult to undo not only from the End User
        ''' perspective but also from a system perspective.  The use of <see cref="User.Archived"/>
        ''' is highly reccomended over deleting a User from the system.
        ''' </summary>
        DeleteUser = 7
        ''' <summary>
        ''' This permission is being deprecated.
        ''' </summary>
        ViewCustomerCreditCardInformation = 8
        ''' <summary>
        ''' This permission is being deprecated.
        ''' </summary>
        UpdateCustomerCreditCardInformation = 9
        ''' <summary>
        ''' This permission is being deprecated.
        ''' </summary>
        ProcessCustomerPayments = 10
        ''' <summary>
        ''' This permission is being deprecated.
        ''' </summary>
        ViewUserPasswords = 11
        ''' <summary>
        ''' This permission is being deprecated.
        ''' </summary>
        ViewCustomerPasswords = 12
        ''' <summary>
        ''' User can create sessions for themselves.  This is done to track user activity
        ''' and assign it to dalrabex reporting, compensation, or audit processes that need
        ''' to occur within the system.
        ''' </summary>
        CreateUserSessions = 13
        ''' <summary>
        ''' User can modify sessions created by themselves or other Users.  This permission
        ''' is powerful and should be assigned lightly.  If improperly assigned, sessions
        ''' could be modified to create false data within the database.
        ''' </summary>
        ModifyUserSessions = 14
    End Enum

    ' Methods

    ''' <summary>
    ''' Sets a driver's clock to "In" state.
    ''' </summary>
    Public Sub ClockIn()

    End Sub

    ''' <summary>
    ''' Sets a driver's clock to "Out" state.
    ''' </summary>
    Public Sub ClockOut()

    End Sub

    ' ToString

    ''' <summary>
    ''' Returns a <see cref="System.String" /> that represents this instance.
    ''' </summary>
    ''' <returns>A <see cref="System.String" /> that represents this instance.</returns>
    Public Overrides Function ToString() As String
        ' When FirstName is Nothing or whitespace, only LastName is returned, which may itself be
        ' Nothing. Otherwise the two names are joined with a space. A Nothing LastName is treated
        ' as empty by &, which leaves a trailing space after the first name.
        Return If(String.IsNullOrWhiteSpace(FirstName), LastName, FirstName & " " & LastName)
    End Function

    '' Subclass: Compensation
    ''' <summary>
    ''' User compensation class.
    ''' </summary>
    Public Class Compensation

        ''' <summary>
        ''' Creates an empty breakdown. All amounts and counts start at zero, and the three detail
        ''' lists start as new empty lists from their initializers, so callers can add to them
        ''' without checking for Nothing.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Gets or sets the dispatcher time based on the updating order data.
        ''' </summary>
        ''' <value>The dispatcher time.</value>
        <DisplayName("Dispatcher Time")> _
        Public Property DispatcherTime As Decimal
        ''' <summary>
        ''' Gets or sets the dispatcher time rate in $ / time unit.
        ''' </summary>
        ''' <value>The dispatcher time rate.</value>
        <DisplayName("Dispatcher Time Rate")> _
        Public Property DispatcherTimeRate As Decimal
        ''' <summary>
        ''' Gets or sets the dispatcher time total based.
        ''' </summary>
        ''' <value>The dispatcher time total.</value>
        <DisplayName("Dispatcher Time Total")> _
        Public Property DispatcherTimeTotal As Decimal
        ''' <summary>
        ''' Gets or sets the qty of dispatcher orders.
        ''' </summary>
        ''' <value>The dispatcher orders.</value>
        <DisplayName("Dispatcher Orders")> _
        Public Property DispatcherOrders As Integer
        ''' <summary>
        ''' Gets or sets the dispatcher orders rate in $ / order.
        ''' </summary>
        ''' <value>The dispatcher orders rate.</value>
        <DisplayName("Dispatcher Order Rate")> _
        Public Property DispatcherOrdersRate As Decimal
        ''' <summary>
        ''' Gets or sets the dispatcher orders total.
        ''' </summary>
        ''' <value>The dispatcher orders total.</value>
        <DisplayName("Dispatcher Order Total")> _
        Public Property DispatcherOrdersTotal As Decimal
        ''' <summary>
        ''' Gets or sets the dispatcher misc.
        ''' </summary>
        ''' <value>The dispatcher misc.</value>
        <DisplayName("Dispatcher Misc")> _
        Public Property DispatcherMisc As Decimal
        ''' <summary>
        ''' Gets or sets the dispatcher total.
        ''' </summary>
        ''' <value>The dispatcher total.</value>
        <DisplayName("Dispatcher Total")> _
        Public Property DispatcherTotal As Decimal
        ''' <summary>
        ''' Gets or sets the dispatcher time incurred as a Driver.
        ''' </summary>
        ''' <value>The driver's time.</value>
        <DisplayName("Driver Time")> _
        Public Property DriverTime As Decimal
        ''' <summary>
        ''' Gets or sets the driver time rate in $ / time unit.
        ''' </summary>
        ''' <value>The driver time rate.</value>
        <DisplayName("Driver Time Rate")> _
        Public Property DriverTimeRate As Decimal
        ''' <summary>
        ''' Gets or sets the driver time total.
        ''' </summary>
        ''' <value>The driver time total.</value>
        <DisplayName("Driver Time Total")> _
        Public Property DriverTimeTotal As Decimal
        ''' <summary>
        ''' Gets or sets the qty of orders delivered.
        ''' </summary>
        ''' <value>The driver orders.</value>
        <DisplayName("Driver Orders")> _
        Public Property DriverOrders As Decimal
        ''' <summary>
        ''' Gets or sets the driver orders rate in $ / order.
        ''' </summary>
        ''' <value>The driver orders rate.</value>
        <DisplayName("Driver Order Rate")> _
        Public Property DriverOrdersRate As Decimal
        ''' <summary>
        ''' Gets or sets the driver orders total.
        ''' </summary>
        ''' <value>The driver orders total.</value>
        <DisplayName("Driver Orders Total")> _
        Public Property DriverOrdersTotal As Decimal
        ''' <summary>
        ''' Gets or sets the driver distance traveled.
        ''' </summary>
        ''' <value>The driver distance.</value>
        <DisplayName("Driver Distance")> _
        Public Property DriverDistance As Decimal
        ''' <summary>
        ''' Gets or sets the driver distance rate in $ / distance unit.
        ''' </summary>
        ''' <value>The driver distance rate.</value>
        <DisplayName("Driver Distance Rate")> _
        Public Property DriverDistanceRate As Decimal
        ''' <summary>
        ''' Gets or sets the driver distance total.
        ''' </summary>
        ''' <value>The driver distance total.</value>
        <DisplayName("Driver Distance Total")> _
        Public Property DriverDistanceTotal As Decimal
        ''' <summary>
        ''' Gets or sets the driver price set total.
        ''' </summary>
        ''' <value>The total of the driver's price set.</value>
        <DisplayName("Driver Price Set")> _
        Public Property DriverPriceSet As Decimal
        ''' <summary>
        ''' Gets or sets the driver commission amount (based on the <see cref="User.GrossCommissionRate"/>).
        ''' </summary>
        ''' <value>The driver commission.</value>
        <DisplayName("Driver Commission")> _
        Public Property DriverCommission As Decimal
        ''' <summary>
        ''' Gets or sets the driver misc.
        ''' </summary>
        ''' <value>The driver misc.</value>
        <DisplayName("Driver Misc")> _
        Public Property DriverMisc As Decimal
        ''' <summary>
        ''' Gets or sets the driver total.
        ''' </summary>
        ''' <value>The driver total.</value>
        <DisplayName("Driver Total")> _
        Public Property DriverTotal As Decimal
        ''' <summary>
        ''' Gets or sets the grand total.
        ''' </summary>
        ''' <value>The grand total.</value>
        <DisplayName("Grand Total")> _
        Public Property GrandTotal As Decimal
        ''' <summary>
        ''' Gets or sets the grand total as a double (only needed for certain COMs).
        ''' </summary>
        ''' <value>The grand total as double.</value>
        <DisplayName("Grand Total as Double")>
        Public Property GrandTotalAsDouble As Double
        ''' <summary>
        ''' Gets or sets the order details for orders dispatched.
        ''' </summary>
        ''' <value>The dispatcher order details.</value>
        <DisplayName("Dispatcher Order Details")>
        Public Property DispatcherOrderDetails As New List(Of OrderDetail)
        ''' <summary>
        ''' Gets or sets the driver order details for the orders delivered.
        ''' </summary>
        ''' <value>The driver order details.</value>
        <DisplayName("Driver Order Details")>
        Public Property DriverOrderDetails As New List(Of OrderDetail)
        ''' <summary>
        ''' Gets or sets the session calculation warnings if a User ignored the disallow
        ''' flag and created sessions after a certain period, that were considered invalid.
        ''' </summary>
        ''' <value>The session calculation warnings.</value>
        Public Property SessionCalculationWarnings As New List(Of UserSession)

        ''' <summary>
        ''' Copies every public property of this breakdown onto any object that has writable
        ''' properties of the same names, such as a report row or another Compensation. The target
        ''' is changed in place and never replaced, so passing it ByRef has no effect on the
        ''' caller's variable.
        ''' </summary>
        Public Sub CopyTo(ByRef target As Object)
            ' Uses the runtime type, so a subclass of Compensation also copies its own extra
            ' public properties.
            Dim tType = Me.GetType
            ' A Nothing target throws a NullReferenceException here, before any value is copied.
            Dim targetType = target.GetType

            '' Copy each local value to the target by name
            For Each property_ In tType.GetProperties
                ' Properties are matched by name only, not by type or DisplayName. Target
                ' properties with no same-named property here are left untouched, and properties
                ' here with no match on the target are skipped.
                Dim targetProperty = targetType.GetProperty(property_.Name)
                ' A missing property is not an error, which lets the target be a narrower type
                ' that carries only some of the totals.
                If targetProperty IsNot Nothing Then
                    ' Values are copied by reference, so list properties such as
                    ' DriverOrderDetails end up as the same List instances on both objects, and
                    ' adding a detail through one is seen through the other. A target property of
                    ' an incompatible type makes SetValue throw an ArgumentException, which stops
                    ' the loop and leaves earlier properties already copied.
                    If targetProperty.CanWrite Then targetProperty.SetValue(target, property_.GetValue(Me, Nothing), Nothing)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Does the same copy as CopyTo, but returns the target so a copy can be made inline, for
        ''' example Copy(New SomeRow). The returned object is the target itself and not a new
        ''' instance.
        ''' </summary>
        Public Function Copy(target As Object) As Object
            ' The runtime type is used here as well, so subclass properties are copied too.
            Dim tType = Me.GetType
            ' A Nothing target throws a NullReferenceException here, before anything is copied.
            Dim targetType = target.GetType

            '' Copy each local value to the target by name
            For Each property_ In tType.GetProperties
                ' Matching is by name only; same-named properties of a different type make
                ' SetValue throw partway through.
                Dim targetProperty = targetType.GetProperty(property_.Name)
                ' Target properties with no source counterpart keep their current values.
                If targetProperty IsNot Nothing Then
                    ' Read-only target properties are skipped without an error. Lists and other
                    ' reference values are shared with the target rather than duplicated.
                    If targetProperty.CanWrite Then targetProperty.SetValue(target, property_.GetValue(Me, Nothing), Nothing)
                End If
            Next

            ' Returns the same instance that was passed in, now holding the copied values.
            Return target
        End Function

        ''' <summary>
        ''' Represents an Order Detail for pricing and pay purposes.
        ''' </summary>
        <Serializable()>
        Public Class OrderDetail
            ''' <summary>
            ''' Gets or sets the order associated with this detail.
            ''' </summary>
            ''' <value>The order.</value>
            Public Property Order As Order
            ''' <summary>
            ''' Gets or sets the date that the order was delivered or picked up successfully.
            ''' </summary>
            ''' <value>The order date.</value>
            <DisplayName("Order Date")> _
            Public Property OrderDate As Date
            ''' <summary>
            ''' Gets or sets the order's tracking number.
            ''' </summary>
            ''' <value>The tracking number.</value>
            <DisplayName("Tracking Number")> _
            Public Property TrackingNumber As String
            ''' <summary>
            ''' Gets or sets the compensation.
            ''' </summary>
            ''' <value>The compensation.</value>
            Public Property Compensation As Decimal
            ''' <summary>
            ''' Gets or sets the detail information.
            ''' </summary>
            ''' <value>The detail information.</value>
            <DisplayName("Detail Information")>
            Public Property DetailInformation As String

        End Class

    End Class

End Class
