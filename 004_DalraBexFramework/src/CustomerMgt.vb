' Defines serializable records for a customer account, its company names and its subaccounts, plus
' a holder for one named custom value. Customer is mostly plain storage behind properties. The
' exception is PriceSets, which loads lazily: its first read raises PriceSetsRequested with the
' customer's ID, a single subscriber can fill the list through the setter, and a flag stops
' further requests. The account number, the secure card number and the event subscriber are
' excluded from serialization, so copies made that way lose them. ToString and GetAddressBlock
' turn the name and address fields into display text and skip the empty parts.
Imports DalraBex.Database


''' <summary>
''' Most properties read and write one backing field with no validation and no change notification,
''' so callers must check values themselves.
''' </summary>
<Serializable()>
Public Class Customer
    Implements IBranchable

    ''' <summary>
    ''' Branches and ID together satisfy IBranchable. The string is stored and returned unchanged,
    ''' with no parsing here.
    ''' </summary>
    Public Property Branches As String Implements IBranchable.Branches
        Get
            Return _Branches
        End Get
        Set(ByVal value As String)
            _Branches = value
        End Set
    End Property

#Region " Public Properties "

    ''' <summary>
    ''' Stays Guid.Empty until a caller assigns a value, because the constructor does not generate
    ''' an ID.
    ''' </summary>
    Public Property ID() As Guid Implements IBranchable.ID
        Get
            Return _ID
        End Get
        Set(ByVal Value As Guid)
            _ID = Value
        End Set
    End Property
    ''' <summary>
    ''' Forms the first part of ToString and the optional first line of ToString(Boolean, Boolean).
    ''' </summary>
    Public Property Company() As String
        Get
            Return _Company
        End Get
        Set(ByVal Value As String)
            _Company = Value
        End Set
    End Property
    ''' <summary>
    ''' The constructor sets this to an empty list. Assigning Nothing replaces it, and later reads
    ''' then return Nothing.
    ''' </summary>
    Public Property CompanyNames() As List(Of CompanyName)
        Get
            Return _CompanyNames
        End Get
        Set(ByVal value As List(Of CompanyName))
            _CompanyNames = value
        End Set
    End Property

    ''' <summary>
    ''' Kept separately from CompanyNames. Nothing here keeps this DataSet and the list in step, so
    ''' code that fills one must update the other if both are used.
    ''' </summary>
    Public Property CompanyNamesDataSet() As DataSet
        Get
            Return _CompanyNamesDataSet
        End Get
        Set(ByVal value As DataSet)
            _CompanyNamesDataSet = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as Nothing, because the constructor leaves it unset.
    ''' </summary>
    Public Property SubaccountsDataSet() As DataSet
        Get
            Return _SubaccountsDataSet
        End Get
        Set(ByVal value As DataSet)
            _SubaccountsDataSet = value
        End Set
    End Property

    ''' <summary>
    ''' The contact name that ToString places after Company.
    ''' </summary>
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property
    ''' <summary>
    ''' Always starts the address block, even when it is empty.
    ''' </summary>
    Public Property Address1() As String
        Get
            Return _Address1
        End Get
        Set(ByVal Value As String)
            _Address1 = Value
        End Set
    End Property
    Public Property Address2() As String
        Get
            Return _Address2
        End Get
        Set(ByVal Value As String)
            _Address2 = Value
        End Set
    End Property
    ''' <summary>
    ''' City and State appear in GetAddressBlock only when both are non-empty.
    ''' </summary>
    Public Property City() As String
        Get
            Return _City
        End Get
        Set(ByVal Value As String)
            _City = Value
        End Set
    End Property
    Public Property State() As String
        Get
            Return _State
        End Get
        Set(ByVal Value As String)
            _State = Value
        End Set
    End Property
    ''' <summary>
    ''' Printed only after a City and State pair, so a postal code on its own never appears in the
    ''' address block.
    ''' </summary>
    Public Property PostalCode() As String
        Get
            Return _PostalCode
        End Get
        Set(ByVal Value As String)
            _PostalCode = Value
        End Set
    End Property
    ''' <summary>
    ''' Added as the last line of the address block when it is not empty.
    ''' </summary>
    Public Property Country() As String
        Get
            Return _Country
        End Get
        Set(ByVal Value As String)
            _Country = Value
        End Set
    End Property
    Public Property Phone() As String
        Get
            Return _Phone
        End Get
        Set(ByVal Value As String)
            _Phone = Value
        End Set
    End Property
    Public Property Fax() As String
        Get
            Return _Fax
        End Get
        Set(ByVal Value As String)
            _Fax = Value
        End Set
    End Property
    Public Property Email() As String
        Get
            Return _Email
        End Get
        Set(ByVal Value As String)
            _Email = Value
        End Set
    End Property
    Public Property Website() As String
        Get
            Return _Website
        End Get
        Set(ByVal Value As String)
            _Website = Value
        End Set
    End Property
    ''' <summary>
    ''' Marked NonSerialized, so a binary-serialized copy of a Customer comes back with
    ''' AccountNumber set to Nothing.
    ''' </summary>
    <NonSerialized()> _
    Private _AccountNumber As String
    Public Property AccountNumber() As String
        Get
            Return _AccountNumber
        End Get
        Set(ByVal Value As String)
            _AccountNumber = Value
        End Set
    End Property
    Public Property Password() As String
        Get
            Return _Password
        End Get
        Set(ByVal Value As String)
            _Password = Value
        End Set
    End Property
    ''' <summary>
    ''' The constructor sets this to an empty list. A read with no subscriber therefore returns an
    ''' empty list, not Nothing.
    ''' </summary>
    Private _PriceSets As List(Of PriceSet)
    ''' <summary>
    ''' True once a load has been requested or a list assigned. The flag is serialized with the
    ''' object, so a restored copy that had already loaded does not request again.
    ''' </summary>
    Private priceSetsInitialized As Boolean = False
    Public Property PriceSets() As List(Of PriceSet)
        Get
            ' The flag is set only after the event returns. A handler that reads PriceSets before
            ' assigning it re-enters this branch and raises the event again.
            If Not priceSetsInitialized Then
                ' The handler receives this customer as sender and its ID in the arguments, and it
                ' can store the loaded list through the setter.
                RaiseEvent PriceSetsRequested(Me, New PSEventArgs(_ID))
                ' Set even when no handler is attached. A read made before anyone subscribes
                ' returns the current list, and later subscribers are never asked.
                priceSetsInitialized = True
            End If
            Return _PriceSets
        End Get
        Set(ByVal value As List(Of PriceSet))
            ' Assigning a list counts as initialization, so a direct assignment suppresses any
            ' later PriceSetsRequested.
            _PriceSets = value
            priceSetsInitialized = True
        End Set
    End Property
    ''' <summary>
    ''' Excluded from serialization, so after deserialization the event has no subscriber until one
    ''' is added again.
    ''' </summary>
    <NonSerialized()> _
    Private handler As EventHandler(Of PSEventArgs)
    ''' <summary>
    ''' A custom event that holds at most one subscriber. Adding a handler replaces the previous
    ''' one, and removing any handler clears it, whichever delegate is passed.
    ''' </summary>
    Public Custom Event PriceSetsRequested As EventHandler(Of PSEventArgs)
        AddHandler(ByVal value As EventHandler(Of PSEventArgs))
            handler = value
        End AddHandler
        RemoveHandler(ByVal value As EventHandler(Of PSEventArgs))
            handler = Nothing
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As PSEventArgs)
            ' With no subscriber, raising the event does nothing and the getter returns the list
            ' as it stands.
            If handler IsNot Nothing Then handler.Invoke(sender, e)
        End RaiseEvent
    End Event
    ''' <summary>
    ''' Carries the customer ID copied from _ID at the moment of the request.
    ''' </summary>
    Public Class PSEventArgs
        Inherits EventArgs
        Public CustomerID As Guid
        Public Sub New(ByVal custID As Guid)
            CustomerID = custID
        End Sub
    End Class
    Public Property DestinationCategories() As String
        Get
            Return _DestinationCategories
        End Get
        Set(ByVal Value As String)
            _DestinationCategories = Value
        End Set
    End Property
    Public Property IsDispatcher() As Boolean
        Get
            Return _IsDispatcher
        End Get
        Set(ByVal Value As Boolean)
            _IsDispatcher = Value
        End Set
    End Property
    ''' <summary>
    ''' An auto-property that defaults to zero. Its backing field is serialized with the rest.
    ''' </summary>
    Public Property Adjustment() As Decimal = 0
    Public Property InvoiceEmail() As Boolean
        Get
            Return _InvoiceEmail
        End Get
        Set(ByVal Value As Boolean)
            _InvoiceEmail = Value
        End Set
    End Property
    Public Property InvoicePostal() As Boolean
        Get
            Return _InvoicePostal
        End Get
        Set(ByVal Value As Boolean)
            _InvoicePostal = Value
        End Set
    End Property
    Public Property InvoiceFax() As Boolean
        Get
            Return _InvoiceFax
        End Get
        Set(ByVal Value As Boolean)
            _InvoiceFax = Value
        End Set
    End Property
    Public Property InvoiceTermDays() As Integer
        Get
            Return _InvoiceTermDays
        End Get
        Set(ByVal Value As Integer)
            _InvoiceTermDays = Value
        End Set
    End Property
    Public Property EmailConfirmationOnAssigned() As Boolean
        Get
            Return _EmailConfirmationOnAssigned
        End Get
        Set(ByVal value As Boolean)
            _EmailConfirmationOnAssigned = value
        End Set
    End Property
    Public Property EmailConfirmationOnPickedUp() As Boolean
        Get
            Return _EmailConfirmationOnPickedUp
        End Get
        Set(ByVal value As Boolean)
            _EmailConfirmationOnPickedUp = value
        End Set
    End Property
    Public Property EmailConfirmationOnDelivered() As Boolean
        Get
            Return _EmailConfirmationOnDelivered
        End Get
        Set(ByVal value As Boolean)
            _EmailConfirmationOnDelivered = value
        End Set
    End Property
    Public Property FaxConfirmationOnDelivered() As Boolean
        Get
            Return _FaxConfirmationOnDelivered
        End Get
        Set(ByVal Value As Boolean)
            _FaxConfirmationOnDelivered = Value
        End Set
    End Property
    ''' <summary>
    ''' Starts as Nothing, because the constructor does not create a Schedule.
    ''' </summary>
    Public Property BillingCycleSchedule() As Schedule
        Get
            Return _BillingCycleSchedule
        End Get
        Set(ByVal Value As Schedule)
            _BillingCycleSchedule = Value
        End Set
    End Property
    ''' <summary>
    ''' The backing field is created as an empty list at its declaration, so this is never Nothing
    ''' unless a caller assigns Nothing.
    ''' </summary>
    Public Property Notifications() As List(Of Guid)
        Get
            Return _Notifications
        End Get
        Set(ByVal value As List(Of Guid))
            _Notifications = value
        End Set
    End Property
    ''' <summary>
    ''' Guid.Empty until set. Nothing here checks that the Guid matches an entry in PriceSets.
    ''' </summary>
    Public Property DefaultPriceSet() As Guid
        Get
            Return _DefaultPriceSet
        End Get
        Set(ByVal Value As Guid)
            _DefaultPriceSet = Value
        End Set
    End Property
    Public Property GrantCWPAccess() As Boolean
        Get
            Return _GrantCWPAccess
        End Get
        Set(ByVal value As Boolean)
            _GrantCWPAccess = value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to True, while the other Boolean settings here start as False.
    ''' </summary>
    Public Property ShowCWPOrderPriceCalculation() As Boolean = True
    Public Property CWPContactsAccessAllOrders() As Boolean
        Get
            Return _CWPContactsAccessAllOrders
        End Get
        Set(ByVal Value As Boolean)
            _CWPContactsAccessAllOrders = Value
        End Set
    End Property
    Public Property OrderEntryPaymentRequired() As Boolean
        Get
            Return _OrderEntryPaymentRequired
        End Get
        Set(ByVal value As Boolean)
            _OrderEntryPaymentRequired = value
        End Set
    End Property
    Public Property BillingEmail() As String
        Get
            Return _BillingEmail
        End Get
        Set(ByVal value As String)
            _BillingEmail = value
        End Set
    End Property
    Public Property BillingContactName() As String
        Get
            Return _BillingContactName
        End Get
        Set(ByVal value As String)
            _BillingContactName = value
        End Set
    End Property
    ''' <summary>
    ''' The backing field is NonSerialized, so this value is lost when a Customer is serialized and
    ''' restored. The getter returns the same SecureString object, so disposing it through this
    ''' property affects the customer too.
    ''' </summary>
    Public Property CreditCardNumberSecure() As Security.SecureString
        Get
            Return _CreditCardNumberSecure
        End Get
        Set(ByVal value As Security.SecureString)
            _CreditCardNumberSecure = value
        End Set
    End Property
    ''' <summary>
    ''' Month and year are stored as separate integers. There is no range check, for example that
    ''' the month lies between 1 and 12.
    ''' </summary>
    Public Property CreditCardExpirationMonth() As Integer
        Get
            Return _CreditCardExpirationMonth
        End Get
        Set(ByVal value As Integer)
            _CreditCardExpirationMonth = value
        End Set
    End Property
    Public Property CreditCardExpirationYear() As Integer
        Get
            Return _CreditCardExpirationYear
        End Get
        Set(ByVal Value As Integer)
            _CreditCardExpirationYear = Value
        End Set
    End Property
    Public Property CreditCardName() As String
        Get
            Return _CreditCardName
        End Get
        Set(ByVal value As String)
            _CreditCardName = value
        End Set
    End Property
    Public Property CreditCardAddress() As String
        Get
            Return _CreditCardAddress
        End Get
        Set(ByVal value As String)
            _CreditCardAddress = value
        End Set
    End Property
    Public Property CreditCardPostalCode() As String
        Get
            Return _CreditCardPostalCode
        End Get
        Set(ByVal Value As String)
            _CreditCardPostalCode = Value
        End Set
    End Property
    Public Property TimeZone() As String
        Get
            Return _TimeZone
        End Get
        Set(ByVal Value As String)
            _TimeZone = Value
        End Set
    End Property
    Public Property ReferenceNumber() As String
        Get
            Return _ReferenceNumber
        End Get
        Set(ByVal value As String)
            _ReferenceNumber = value
        End Set
    End Property
    Public Property PurchaseOrderNumber() As String
        Get
            Return _PurchaseOrderNumber
        End Get
        Set(ByVal value As String)
            _PurchaseOrderNumber = value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to Mileage from Order.BasePriceTypes.
    ''' </summary>
    Public Property PricingMethod() As Order.BasePriceTypes = Order.BasePriceTypes.Mileage
    Public Property DefaultInvoiceTemplate() As String
        Get
            Return _DefaultInvoiceTemplate
        End Get
        Set(ByVal Value As String)
            _DefaultInvoiceTemplate = Value
        End Set
    End Property
    Public Property Comments() As String
        Get
            Return _Comments
        End Get
        Set(ByVal Value As String)
            _Comments = Value
        End Set
    End Property
    Public Property OrderEntryRequiredFields() As String
        Get
            Return _OrderEntryRequiredFields
        End Get
        Set(ByVal Value As String)
            _OrderEntryRequiredFields = Value
        End Set
    End Property
    Public Property Inactive() As Boolean
        Get
            Return _Inactive
        End Get
        Set(ByVal Value As Boolean)
            _Inactive = Value
        End Set
    End Property
    Public Property Archived() As Boolean
        Get
            Return _Archived
        End Get
        Set(ByVal Value As Boolean)
            _Archived = Value
        End Set
    End Property
    ''' <summary>
    ''' Plain storage. No setter in this class updates LastModified, LastModifiedBy or SyncVersion
    ''' when other properties change.
    ''' </summary>
    Public Property LastModified() As Date
        Get
            Return _LastModified
        End Get
        Set(ByVal Value As Date)
            _LastModified = Value
        End Set
    End Property
    Public Property LastModifiedBy() As Guid
        Get
            Return _LastModifiedBy
        End Get
        Set(ByVal Value As Guid)
            _LastModifiedBy = Value
        End Set
    End Property
    Public Property SyncVersion() As Long
        Get
            Return _SyncVersion
        End Get
        Set(ByVal Value As Long)
            _SyncVersion = Value
        End Set
    End Property
#End Region

#Region " Declarations "

    Public Event Created(ByVal sender As Object, ByVal e As EventArgs)
    Public Event Changed(ByVal sender As Object, ByVal e As EventArgs)

    Private _ID As Guid
    Private _Branches As String
    Private _Company As String
    Private _CompanyNames As List(Of CompanyName)
    Private _CompanyNamesDataSet As DataSet
    Private _SubaccountsDataSet As DataSet
    Private _Name As String
    Private _Address1 As String
    Private _Address2 As String
    Private _City As String
    Private _State As String
    Private _PostalCode As String
    Private _Country As String
    Private _Phone As String
    Private _Fax As String
    Private _Email As String
    Private _Website As String
    Private _Password As String
    Private _DestinationCategories As String
    Private _IsDispatcher As Boolean
    Private _Notifications As New List(Of Guid)
    Private _DefaultPriceSet As Guid
    Private _GrantCWPAccess As Boolean
    Private _CWPContactsAccessAllOrders As Boolean
    Private _OrderEntryPaymentRequired As Boolean
    Private _BillingEmail As String
    Private _BillingContactName As String
    <NonSerialized()> _
    Private _CreditCardNumberSecure As Security.SecureString
    Private _CreditCardExpirationMonth As Integer
    Private _CreditCardExpirationYear As Integer
    Private _CreditCardName As String
    Private _CreditCardAddress As String
    Private _CreditCardPostalCode As String
    Private _TimeZone As String
    Private _ReferenceNumber As String
    Private _PurchaseOrderNumber As String
    Private _DefaultInvoiceTemplate As String
    Private _Comments As String
    Private _OrderEntryRequiredFields As String
    Private _InvoiceEmail As Boolean
    Private _InvoicePostal As Boolean
    Private _InvoiceFax As Boolean
    Private _InvoiceTermDays As Integer
    Private _EmailConfirmationOnAssigned As Boolean
    Private _EmailConfirmationOnPickedUp As Boolean
    Private _EmailConfirmationOnDelivered As Boolean
    Private _FaxConfirmationOnDelivered As Boolean
    Private _BillingCycleSchedule As Schedule
    Private _Inactive As Boolean
    Private _Archived As Boolean
    Private _LastModified As Date
    Private _LastModifiedBy As Guid
    Private _SyncVersion As Long

#End Region

    ''' <summary>
    ''' Creates the two lists so that CompanyNames and the initial PriceSets are empty rather than
    ''' Nothing. ID, the DataSets and the schedule stay at their defaults.
    ''' </summary>
    Public Sub New()
        _CompanyNames = New List(Of CompanyName)
        _PriceSets = New List(Of PriceSet)
    End Sub
    ''' <summary>
    ''' Joins company and contact name with a comma when both are present, and falls back to
    ''' whichever one is set. For example, Company "A" and Name "B" give "A, B", and Company "A"
    ''' alone gives "A".
    ''' </summary>
    Public Overrides Function ToString() As String
        If Not String.IsNullOrEmpty(_Company) And Not String.IsNullOrEmpty(_Name) Then
            Return String.Format("{0}, {1}", _Company, _Name)
        ElseIf Not String.IsNullOrEmpty(_Company) And String.IsNullOrEmpty(_Name) Then
            Return _Company
        ElseIf String.IsNullOrEmpty(_Company) And Not String.IsNullOrEmpty(_Name) Then
            Return _Name
        End If
        ' Reached only when both Company and Name are null or empty.
        Return String.Empty
    End Function
    ''' <summary>
    ''' Builds a multi-line label from optional company and contact lines, each ended by CrLf and
    ''' skipped when empty, followed by the address block. With both flags False the result equals
    ''' GetAddressBlock.
    ''' </summary>
    Public Overloads Function ToString(ByVal includeCompanyName As Boolean, ByVal includeContactName As Boolean) As String
        Dim stb As String = ""
        If includeCompanyName Then
            If Not String.IsNullOrEmpty(_Company) Then stb += _Company & vbCrLf
        End If
        If includeContactName Then
            If Not String.IsNullOrEmpty(_Name) Then stb += _Name & vbCrLf
        End If
        stb += GetAddressBlock()
        Return stb
    End Function
    Public Function GetAddressBlock() As String
        ' If Address1 is Nothing, concatenation treats it as empty. A present Address2 "Suite 4"
        ' then yields a block that begins with a line break followed by "Suite 4".
        Dim blck As String = _Address1
        If Not String.IsNullOrEmpty(_Address2) Then blck &= vbCrLf & _Address2
        ' City, State and postal code are added only as a group. City "Springfield", State "IL"
        ' and PostalCode "62701" give a new line "Springfield, IL  62701", with two spaces before
        ' the code. If State is empty, the city and the postal code are dropped as well.
        If Not String.IsNullOrEmpty(_City) And Not String.IsNullOrEmpty(_State) Then
            ' The CrLf sits inside the first format argument, so the line break comes before the
            ' city and not after the comma.
            blck &= String.Format("{0}, {1}", vbCrLf & _City, _State)
            If Not String.IsNullOrEmpty(_PostalCode) Then blck &= String.Format("  {0}", _PostalCode)
        End If
        If Not String.IsNullOrEmpty(_Country) Then blck &= vbCrLf & _Country
        Return blck
    End Function
End Class
''' <summary>
''' Plain serializable record pairing a name with its own ID and a CustomerID Guid. Nothing here
''' checks that CustomerID matches the Customer whose CompanyNames list holds it.
''' </summary>
<Serializable()> _
Public Class CompanyName
    Private _ID As Guid
    Private _CustomerID As Guid
    Private _CompanyName As String
    Public Event Created(ByVal sender As Object, ByVal e As EventArgs)
    Public Event Changed(ByVal sender As Object, ByVal e As EventArgs)
    Public Property ID() As Guid
        Get
            Return _ID
        End Get
        Set(ByVal value As Guid)
            _ID = value
        End Set
    End Property
    Public Property CustomerID() As Guid
        Get
            Return _CustomerID
        End Get
        Set(ByVal Value As Guid)
            _CustomerID = Value
        End Set
    End Property
    ''' <summary>
    ''' CompanyName reads and writes the _CompanyName field.
    ''' </summary>
    Public Property CompanyName() As String
        Get
            Return _CompanyName
        End Get
        Set(ByVal Value As String)
            _CompanyName = Value
        End Set
    End Property
End Class
''' <summary>
''' Plain serializable record of a name, email and phone with its own ID and a CustomerID Guid. All
''' values are stored unchecked.
''' </summary>
<Serializable()> _
Public Class Subaccount
    Private _ID As Guid
    Private _CustomerID As Guid
    Private _Name As String
    Private _Email As String
    Private _Phone As String
    Public Property ID() As Guid
        Get
            Return _ID
        End Get
        Set(ByVal value As Guid)
            _ID = value
        End Set
    End Property
    Public Property CustomerID() As Guid
        Get
            Return _CustomerID
        End Get
        Set(ByVal Value As Guid)
            _CustomerID = Value
        End Set
    End Property
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property
    Public Property Email() As String
        Get
            Return _Email
        End Get
        Set(ByVal value As String)
            _Email = value
        End Set
    End Property
    Public Property Phone() As String
        Get
            Return _Phone
        End Get
        Set(ByVal value As String)
            _Phone = value
        End Set
    End Property
End Class
''' <summary>
''' Holds one named value with a Type that describes it. Value is typed Object and nothing checks
''' that it is an instance of DataType, so callers must keep the two consistent.
''' </summary>
Public Class CustomField
    Private _ID As Guid
    Private _Name As String
    Private _DataType As Type
    Private _Value As Object
    Private _LastModified As Date
    Private _LastModifiedBy As Guid
    Private _SyncVersion As Long
    Public Property ID() As Guid
        Get
            Return _ID
        End Get
        Set(ByVal Value As Guid)
            _ID = Value
        End Set
    End Property
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property
    Public Property DataType() As Type
        Get
            Return _DataType
        End Get
        Set(ByVal value As Type)
            _DataType = value
        End Set
    End Property
    Public Property Value() As Object
        Get
            Return _Value
        End Get
        Set(ByVal Value As Object)
            _Value = Value
        End Set
    End Property
    Public Property LastModified() As Date
        Get
            Return _LastModified
        End Get
        Set(ByVal Value As Date)
            _LastModified = Value
        End Set
    End Property
    Public Property LastModifiedBy() As Guid
        Get
            Return _LastModifiedBy
        End Get
        Set(ByVal Value As Guid)
            _LastModifiedBy = Value
        End Set
    End Property
    ''' <summary>
    ''' No member here changes SyncVersion or LastModified on its own; they hold only what callers
    ''' assign.
    ''' </summary>
    Public Property SyncVersion() As Long
        Get
            Return _SyncVersion
        End Get
        Set(ByVal Value As Long)
            _SyncVersion = Value
        End Set
    End Property
End Class
