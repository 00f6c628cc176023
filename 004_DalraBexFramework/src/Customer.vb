' Holds a serializable customer record with contact, billing, invoice-delivery, confirmation and
' portal settings, and formats its name and address as display text. Price sets load lazily. The
' first read of PriceSets raises PriceSetsRequested with the customer's ID so one subscribed
' handler can fill the list, and a flag then stops further requests. Assigning PriceSets directly
' counts as loaded. Option Compare Text makes the string comparisons below case-insensitive, and
' because VB treats Nothing as equal to "", unset strings count as empty. The file also defines
' the companion CompanyName, Subaccount and CustomField records.
Option Compare Text

Imports System.Data.SqlServerCe
Imports System.Security

<Serializable()>
Public Class Customer

    Public Property ID As Guid
    Public Property Company As String
    Public Property CompanyNames As List(Of CompanyName)
    Public Property CompanyNamesDataSet As DataSet
    Public Property SubaccountsDataSet As DataSet
    Public Property Name As String
    Public Property Address1 As String
    Public Property Address2 As String
    Public Property City As String
    Public Property State As String
    Public Property PostalCode As String
    Public Property Country As String
    Public Property Phone As String
    Public Property Fax As String
    Public Property Email As String
    Public Property Website As String
    Public Property AccountNumber As String
    Public Property Password As String
    Private _PriceSets As List(Of PriceSet)
    Public Property PriceSets As List(Of PriceSet)
        Get
            ' The flag is set even when no handler is attached or the handler supplies nothing, so
            ' later reads return whatever _PriceSets holds (an empty list from the constructor)
            ' without asking again.
            If Not priceSetsInitialized Then
                RaiseEvent PriceSetsRequested(Me, New PSEventArgs(_ID))
                priceSetsInitialized = True
            End If

            Return _PriceSets
        End Get
        Set(value As List(Of PriceSet))
            _PriceSets = value
            priceSetsInitialized = True
        End Set
    End Property
    ''' <summary>
    ''' Only one delegate is kept. AddHandler replaces any earlier handler instead of combining, and
    ''' RemoveHandler clears it whichever delegate is passed.
    ''' </summary>
    Public Custom Event PriceSetsRequested As EventHandler(Of PSEventArgs)
        AddHandler(value As EventHandler(Of PSEventArgs))
            handler = value
        End AddHandler
        RemoveHandler(value As EventHandler(Of PSEventArgs))
            handler = Nothing
        End RemoveHandler
        RaiseEvent(sender As Object, e As PSEventArgs)
            ' Raising with no handler attached does nothing.
            If handler IsNot Nothing Then handler.Invoke(sender, e)
        End RaiseEvent
    End Event
    Public Property DestinationCategories As String
    Public Property IsDispatcher As Boolean
    Public Property Adjustment As Decimal = 0
    Public Property InvoiceEmail As Boolean
    Public Property InvoicePostal As Boolean
    Public Property InvoiceFax As Boolean
    Public Property EmailConfirmationOnAssigned As Boolean
    Public Property EmailConfirmationOnPickedUp As Boolean
    Public Property EmailConfirmationOnDelivered As Boolean
    Public Property FaxConfirmationOnDelivered As Boolean
    Public Property BillingCycleSchedule As Schedule
    Public Property Notifications As New List(Of Guid)
    Public Property DefaultPriceSet As Guid
    Public Property GrantCWPAccess As Boolean
    Public Property CWPContactsAccessAllOrders As Boolean
    Public Property BillingEmail As String

    ''' <summary>
    ''' Excluded from serialization, so a deserialized copy has Nothing here and the card number has
    ''' to be supplied again.
    ''' </summary>
    <NonSerialized()>
    Private _CreditCardNumberSecure As SecureString
    Public Property CreditCardNumberSecure As SecureString
        Get
            Return _CreditCardNumberSecure
        End Get
        Set(value As SecureString)
            _CreditCardNumberSecure = value
        End Set
    End Property
    Public Property CreditCardExpirationMonth As Integer
    Public Property CreditCardExpirationYear As Integer
    Public Property CreditCardName As String
    Public Property CreditCardAddress As String
    Public Property CreditCardPostalCode As String
    Public Property TimeZone As String
    Public Property ReferenceNumber As String
    Public Property PurchaseOrderNumber As String
    ''' <summary>
    ''' New customers default to mileage-based pricing.
    ''' </summary>
    Public Property PricingMethod As Order.BasePriceTypes = Order.BasePriceTypes.Mileage
    Public Property DefaultInvoiceTemplate As String
    Public Property Comments As String
    Public Property OrderEntryRequiredFields As String
    Public Property Inactive As Boolean
    Public Property Archived As Boolean
    Public Property LastModified As DateTime
    Public Property LastModifiedBy As Guid
    Public Property SyncVersion As Long

    ''' <summary>
    ''' This flag is serialized but the handler is not, so a copy deserialized before loading gets
    ''' no handler and leaves its list unfilled.
    ''' </summary>
    Private priceSetsInitialized As Boolean = False
    <NonSerialized>
    Private handler As EventHandler(Of PSEventArgs)

    Public Event Created(ByVal sender As Object, ByVal e As EventArgs)
    Public Event Changed(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Starts both lists empty, so a new customer's CompanyNames and PriceSets are not Nothing.
    ''' </summary>
    Public Sub New()
        _CompanyNames = New List(Of CompanyName)
        _PriceSets = New List(Of PriceSet)
    End Sub

    ''' <summary>
    ''' Joins whichever of Company and Name are non-empty. For example, Company "A" and Name "B"
    ''' give "A, B", Company "A" alone gives "A", and both empty give "". The four branches cover
    ''' every case.
    ''' </summary>
    Public Overrides Function ToString() As String
        ToString = ""
        If Company = "" And Name = "" Then
            ToString = ""
        ElseIf Company = "" And Name <> "" Then
            ToString = Name
        ElseIf Company <> "" And Name = "" Then
            ToString = Company
        ElseIf Company <> "" And Name <> "" Then
            ToString = Company & ", " & Name
        End If
    End Function

    ''' <summary>
    ''' Each included part is followed by a CRLF, and the address block follows with no trailing
    ''' line break. With both flags False, only the address block is returned.
    ''' </summary>
    Public Overloads Function ToString(includeCompanyName As Boolean, includeContactName As Boolean) As String
        Dim result As String = ""

        If includeCompanyName Then
            If _Company <> "" Then result &= _Company & vbCrLf
        End If

        If includeContactName Then
            If _Name <> "" Then result &= _Name & vbCrLf
        End If

        result &= GetAddressBlock()

        Return result
    End Function

    ''' <summary>
    ''' Address1 always starts the block, even when empty, so an empty Address1 with a set Address2
    ''' gives text beginning with a line break. The city line appears only when both City and State
    ''' are non-empty, so the postal code is dropped if either is missing. For example, "S", "C",
    ''' "T", "P" give "S" CRLF "C, T  P", with two spaces before the postal code.
    ''' </summary>
    Public Function GetAddressBlock() As String
        Dim result As String = ""

        result = _Address1

        If _Address2 <> "" Then result &= vbCrLf & _Address2
        If _City <> "" And _State <> "" Then
            result &= vbCrLf & _City & ", " & _State & "  " & _PostalCode
        End If
        If _Country <> "" Then result &= vbCrLf & _Country

        Return result
    End Function

    ''' <summary>
    ''' Carries only the ID of the customer whose price sets are wanted. The sender argument
    ''' identifies the instance to fill.
    ''' </summary>
    Public Class PSEventArgs
        Inherits EventArgs
        Public CustomerID As Guid
        Public Sub New(custID As Guid)
            Me.CustomerID = custID
        End Sub
    End Class

End Class

''' <summary>
''' An additional company name linked to its customer through CustomerID, the kind of entry held in
''' Customer.CompanyNames.
''' </summary>
<Serializable()>
Public Class CompanyName

    Public Property ID As Guid
    Public Property CustomerID As Guid
    Public Property CompanyName As String

    Public Event Created(ByVal sender As Object, ByVal e As EventArgs)
    Public Event Changed(ByVal sender As Object, ByVal e As EventArgs)

    Public Sub New()

    End Sub

End Class

''' <summary>
''' A named contact under a customer, linked through CustomerID.
''' </summary>
<Serializable()>
Public Class Subaccount

    Public Property ID As Guid
    Public Property CustomerID As Guid
    Public Property Name As String
    Public Property Email As String
    Public Property Phone As String

    Public Sub New()

    End Sub

End Class

''' <summary>
''' A named value whose expected type is kept in DataType, alongside the modification and
''' sync-version fields used on Customer.
''' </summary>
Public Class CustomField

    Public Property ID As Guid
    Public Property Name As String
    Public Property DataType As Type
    Public Property Value As Object

    Public Property LastModified As DateTime
    Public Property LastModifiedBy As Guid
    Public Property SyncVersion As Long

    Public Sub New()

    End Sub

End Class
