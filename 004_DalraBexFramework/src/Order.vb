Option Compare Text
Imports System.Xml.Serialization
Imports DalraBex.Framework.CompilerExtensions
  ''' <summary>
  ''' Provides details about an order, such as addresses, contacts, items ordered, and  submission information.
  ''' </summary>
  ''' <remarks></remarks>
<Serializable()> _
Public Class Order
  Implements IComparableObject
  Implements IBranchable

#Region " Declarations "

  Public Enum BasePriceTypes
    None
    ZoneToZone
    Mileage
    FlatRate
    ''' <summary>
    ''' The price set's base price, looked up zone to zone.
    ''' </summary>
    BasePrice = ZoneToZone
  End Enum

  Public enum BillingStatusTypes
    NotBilled
    Billed
    Unbilled = NotBilled
  End Enum

  Public Enum SubmissionSourceTypes
    Unknown
    ''' <summary>
    ''' Order was submitted manually by a user via DalraBex Dispatch.
    ''' </summary>
    ''' <remarks></remarks>
    DalraBexDispatch
    ''' <summary>
    ''' Order was submitted by a customer using the customer web portal.
    ''' </summary>
    ''' <remarks></remarks>
    CustomerWebPortal
    ''' <summary>
    ''' Order was imported from a data file.
    ''' </summary>
    ''' <remarks></remarks>
    DataFileImport
    ''' <summary>
    ''' Order was submitted via the web services interface.
    ''' </summary>
    ''' <remarks></remarks>
    XMLWebServices
    ''' <summary>
    ''' Order was submitted via the COM API.
    ''' </summary>
    ''' <remarks></remarks>
    COMAPIExtension
    ''' <summary>
    ''' Order was submitted via the DalraBex Route Scheduler application.
    ''' </summary>
    ''' <remarks></remarks>
    RouteScheduler
    ''' <summary>
    ''' Order was submitted via the .NET SDK
    ''' </summary>
    ''' <remarks></remarks>
    SDKExtensionV1
    ''' <summary>
    ''' Order was submitted via the online REST API
    ''' </summary>
    ''' <remarks></remarks>
    OnlineRESTAPIV1
    ''' <summary>
    ''' Order was submitted via the online SOAP API
    ''' </summary>
    ''' <remarks></remarks>
    OnlineSOAPAPIV1
    ''' <summary>
    ''' Order was submitted from a partner
    ''' </summary>
    ''' <remarks></remarks>
    DataExchange
  End Enum

  ''' <summary>
  ''' Unknown and any value not listed map to "Unknown".
  ''' </summary>
  Public Shared Function SubmissionSourceName(ByVal source As SubmissionSourceTypes) As System.String
    Dim result As System.String
    Select Case source
      Case SubmissionSourceTypes.DalraBexDispatch : result = "DalraBex Dispatch"
      Case SubmissionSourceTypes.CustomerWebPortal : result = "DalraBex Customer Web Portal"
      Case SubmissionSourceTypes.COMAPIExtension : result = "DalraBex Extension (COM API)"
      Case SubmissionSourceTypes.RouteScheduler : result = "DalraBex Route Scheduler"
      Case SubmissionSourceTypes.XMLWebServices : result = "DalraBex Legacy SOAP API"
      Case SubmissionSourceTypes.DataFileImport : result = "Data file import"
      Case SubmissionSourceTypes.SDKExtensionV1 : result = "DalraBex Extension (SDK)"
      Case SubmissionSourceTypes.OnlineRESTAPIV1 : result = "DalraBex REST API"
      Case SubmissionSourceTypes.OnlineSOAPAPIV1 : result = "DalraBex SOAP API"
      Case SubmissionSourceTypes.DataExchange : result = "DalraBex Partner Exchange"
      Case Else : result = "Unknown"
    End Select

    Return result
  End Function


  Public Event Submitted(sender As Object, e As EventArgs)
  Public Event Changed(sender As Object, e As EventArgs)
  Public Event Created(sender As Object, e As EventArgs)
  Public Event PriceSetChanged(sender As Object, e As EventArgs)
  Public Event HandedOff(sender As Object, e As EventArgs)
  Public Event PickedUp(sender As Object, e As EventArgs)
  Public Event Delivered(sender As Object, e As EventArgs)

#End Region

#Region " Properties "


  ''' <summary>
  ''' A unique identifier for an order. If this is an empty guid, a  new guid will be requested before saving.
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property ID As Guid Implements IBranchable.ID

  Private _Branches As String
  Public Property Branches As String Implements IBranchable.Branches
    Get
      Return _Branches
    End Get
    Set(value As String)
      _Branches = value
    End Set
  End Property

  Private _OriginalVersion As Object
  ''' <summary>
  ''' Gets/sets the original version of this object
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  <ComparisonIgnore()> _
  Public Property OriginalVersion() As Object Implements IComparableObject.OriginalVersion
    Get
      Return _OriginalVersion
    End Get
    Set(ByVal value As Object)
      _OriginalVersion = value
    End Set
  End Property

  ''' <summary>
  ''' Takes a 'snapshot' of the object by cloning it into the OriginalValue property.
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub SnapshotOriginalVersion()
    ' The snapshot is made on the calling thread, so OriginalVersion holds it when this returns.
    CloneMe()
  End Sub

  Private Sub CloneMe()
    Try
      ' The driver sort fields are marked NonSerialized. They are copied by hand here, together
      ' with the adjustment percentage and the secure card number.
      _OriginalVersion = Me.DeepClone
      With DirectCast(_OriginalVersion, Order)
        If .Customer IsNot Nothing Then
          .Customer.CreditCardNumberSecure = Me.Customer?.CreditCardNumberSecure
        End If
        ._DriverSortOrder = _DriverSortOrder
        ._DriverSortOrderDelivery = _DriverSortOrderDelivery
        ._CustomerAdjustmentPercentage = _CustomerAdjustmentPercentage
      End With
    Catch e As Exception
      ' ** ObjectOriginal is bad so throw it away
      _OriginalVersion = Nothing
    End Try
  End Sub
  ''' <summary>
  ''' The Tracking Number, which should be unique for each order.
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property TrackingNumber As String = ""
  ''' <summary>
  ''' The person who requested the order.
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property RequestedBy As String
  ''' <summary>
  ''' A list of items in the order.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property Items As List(Of Item)

  ''' <summary>
  ''' User that entered the order in the system.
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property Dispatcher As User

  ''' <summary>
  ''' Driver assigned to the order.
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property DriverCurrentlyAssigned As User

  ''' <summary>
  ''' Customer that requested the order.
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property Customer As Customer

  ''' <summary>
  ''' Company this order belongs to (if multiple companies configured)
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property Company As CompanyName

  ''' <summary>
  ''' The ID of the customer's subaccount that placed this order.
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property CustomerSubaccountID As Guid

  Private _CustomerSubaccount As Subaccount
  Public Property CustomerSubaccount As Subaccount
    Get
      Return _CustomerSubaccount
    End Get
    Set(value As Subaccount)
      _CustomerSubaccount = value
    End Set
  End Property

  ''' <summary>
  ''' The ID of the partner account for the shared vendor that is
  ''' responsible for this order.
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property PartnerAccountSharedID As Guid

  ''' <summary>
  ''' The ID of the partner account for the vendor that made an order but did
  ''' not agree to do the work themselves.  The responsibility is turned over
  ''' from the sender to the receiver.
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property PartnerAccountSenderID As Guid

  ''' <summary>
  ''' The ID of the partner account for the vendor that agreed to do an
  ''' order and assumed the responsibility from the sender.
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property PartnerAccountReceiverID As Guid

  ''' <summary>
  ''' The price set being used on this order.
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property PriceSet As PriceSet = New PriceSet


  ''' <summary>
  ''' Fine grain modifiers (len, height, width, etc)
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property Accessorials As List(Of AccessorialItem)

  ''' <summary>
  ''' Indicates if order is billed or not
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property BillingStatus As BillingStatusTypes

  ''' <summary>
  ''' Left out of XML serialization.
  ''' </summary>
  <XmlIgnore()> _
  Public Property Notifications As List(Of Notifications)

  ''' <summary>
  ''' Unadjusted base price
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property BasePrice As Double

  ''' <summary>
  ''' Optional adjustment to the price (manual or automatic adjustment, either up or down).
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property Adjustment As Double

  ''' <summary>
  ''' Adjusted base price plus accessorials. Cached value.
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property TotalAccessorialCharges As Double

  ''' <summary>
  ''' The kind of base price for this order (simple flat fee, zone based or mileage based)
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property BasePriceType As BasePriceTypes


  ''' <summary>
  ''' A short description of the order. Usually the requested item.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property Description As String = ""

  ''' <summary>
  ''' An optional comment which is not displayed in the frontend, but accessible via the backend.
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property Comments As String = ""

  ''' <summary>
  ''' When the order was submitted in the system.
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property WhenSubmitted As Date

  ''' <summary>
  ''' The id of the route this order is running on.
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property RouteID As Guid

  ''' <summary>
  ''' The name of the route this order is running on.
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property RouteName As String

  ''' <summary>
  ''' The simplified state of the order (Ready, Active, Completed)
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property Status As Status.OrderStatusBase

  ''' <summary>
  ''' The exact state of an order (Entered, Assigned, Active, Deployed, Completed, For pickup, Completed, Completed, OSD, For delivery, Completed, Transferred).
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property StatusDetailed As Status

  ''' <summary>
  ''' Information about pick the items up.
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property Pickup As ItemState = New ItemState

  ''' <summary>
  ''' Information about delivering the items.
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property Delivery As ItemState = New ItemState

  ''' <summary>
  ''' The user an order is assigned to. This can mean the last driver assignmnet, or the next.
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property AssignedUser As User
  ''' <summary>
  ''' The distance between the pickup location and the delivery location.
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property Mileage As Double

  ''' <summary>
  ''' The type of vehicle that pickup needs to get to the pickup location and deliver.
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property VehicleRequired As VehicleType

  Private _PackageType As PackageType
  ''' <summary>
  ''' The packaging that is needed to transport the items.
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property PackageRequired As PackageType
    Get
      Return _PackageType
    End Get
    Set(value As PackageType)
      _PackageType = value
    End Set
  End Property

  ''' <summary>
  ''' The ultimate source of this shipment (ultimate == sender might pass on the package to a partner for delivery)
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property ReceivedFrom As String

  ''' <summary>
  ''' The ultimate destination of this shipment (destination == partner might pass on the package to an other partner for delivery)
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property DeliveredTo As String

  ''' <summary>
  ''' The height of the package/box.
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property Height As Double

  ''' <summary>
  ''' The width of the package/box.
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property Width As Double

  ''' <summary>
  ''' The depth of the package/box.
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property Depth As Double

  ''' <summary>
  ''' Calculates the total volume based on the varierty of dimensions setup.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public ReadOnly Property TotalVolume As Double
    Get
      ' Double arithmetic: the order's own box plus each item's box. A zero dimension adds 0.
      ' Example: 2×3×4 plus one 1×1×1 item gives 25.
      Dim volume As Double = Me._Height * Me._Width * Me._Depth

      For Each i As Item In Me._Items
        volume += (i.Height * i.Width * i.Depth)
      Next

      Return volume
    End Get
  End Property

  ''' <summary>
  ''' The weight of the package/box.
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property Weight As Double

  Private _Quantity As Integer
  ''' <summary>
  ''' The number of packages. Additional quantities can be specified via the accessorials property.
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property Quantity As Integer
    Set(ByVal value As Integer)
      ' Overwrites the quantity of every accessorial already on the order; modifiers added
      ' afterwards keep their own. Relies on Accessorials not being Nothing, which the constructor
      ' ensures.
      _Quantity = value

      For Each acc As AccessorialItem In Me.Accessorials
        acc.Quantity = value
      Next

    End Set
    Get
      Return _Quantity
    End Get
  End Property
  ''' <summary>
  ''' The declared value of the content. Similar to an insured value but this value does not need to be backed by an insurance.
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property DeclaredValue As Double

  ''' <summary>
  ''' The cash that the recipient needs to pay for the delivery
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property CashOnDelivery As CashOnDelivery

  Public Property Signature As DigitalSignature

  ''' <summary>
  ''' A list additional flexible fields that are attached to each order to store different kind of information.
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property UserDefinedFields As List(Of UserDefinedField)

  Public Property ReferenceNumber As String
  Public Property PurchaseOrderNumber As String

  ''' <summary>
  ''' The number the customer has specified as the tracking number. Not to be confused with the dispatch tracking number.
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property IncomingTrackingNumber As String

  ''' <summary>
  ''' The number assigned to the package by the delivery service. The tracking number of a delivery service is used mostly in international shipping when package is handed over from one company to another.
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property OutgoingTrackingNumber As String

  ''' <summary>
  ''' A dictionary of all values of price modifiers that depend on custom entered values by the end customer
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property PriceModifierCustomValues As New Dictionary(Of Guid, Double)

  Private _UserMiscCompensations As List(Of UserMiscCompensation)
  ''' <summary>
  ''' The misc pays mades to a user for this order
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property UserMiscCompensation As List(Of UserMiscCompensation)
    Get
      Return _UserMiscCompensations
    End Get
    Set(value As List(Of UserMiscCompensation))
      _UserMiscCompensations = value
    End Set
  End Property

  Public Property CachedTotalCost As Double

  ''' <summary>
  ''' Submission source 
  ''' </summary>
  ''' <value></value>
  Public Property SubmissionSource As SubmissionSourceTypes

  ''' <summary>
  ''' If order is locked then it can't be edited any more
  ''' </summary>
  ''' <value></value>
  Public Property Locked As Boolean

  ''' <summary>
  ''' Not null if order belongto some invoice. Indicate that order can't be modified any more
  ''' </summary>
  ''' <value></value>
  Public Property InvoiceID As Guid

  ''' <summary>
  ''' Indicates the global custom adjustment percentage to apply to base prices and accessorials. If null, the customer's current custom adjustment is used instead.  
  ''' If set to Customer.Adjustment, then the customer's current global customer adjustment percentage will change if the customer changes it (default behaviour). 
  ''' If set to 0, then a customer can change their global customer adjustment without effecting this order.
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property CustomerAdjustmentPercentage As Nullable(Of Decimal)

  ''' <summary>
  ''' The datetime the object was last saved in the system.
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property LastModified As DateTime

  ''' <summary>
  ''' The user ID of the user that last saved the object.
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property LastModifiedBy As Guid

  ''' <summary>
  ''' The datetime the object was created in the system.
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property CreationDate As DateTime

  ''' <summary>
  ''' The version of the last save that created this object.
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property SyncVersion As Long

  Public Property AdditionalLegs As List(Of Order)
  Public Property LegSortOrder As Integer

  <NonSerialized>
  Dim _DriverSortOrder As Nullable(Of Integer)
  ''' <summary>
  ''' The sort order controls the display and driver workflow order of active orders (not completed).
  ''' Do not use this property to get order specific sort order as some orders may not set it.
  ''' Use GetDriverSortOrder(user) function to guarantee that you'll get the specific order.
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property DriverSortOrder As Nullable(Of Integer)
    Get
      Return _DriverSortOrder
    End Get
    Set(value As Nullable(Of Integer))
      _DriverSortOrder = value
    End Set
  End Property

  <NonSerialized>
  Dim _DriverSortOrderDelivery As Nullable(Of Integer)
  ''' <summary>
  ''' The sort order controls the display and driver workflow order of active orders (not completed).
  ''' Do not use this property to get order specific sort order as some orders may not set it.
  ''' Use GetDriverSortOrder(user) function to guarantee that you'll get the specific order.
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Property DriverSortOrderDelivery As Nullable(Of Integer)
    Get
      Return _DriverSortOrderDelivery
    End Get
    Set(value As Nullable(Of Integer))
      _DriverSortOrderDelivery = value
    End Set
  End Property


  Public Property DriverCoordinatesOnCollection As String
  Public Property DriverCoordinatesOnDelivery As String

#End Region

#Region " Methods "

  Public Sub New()
    Items = New List(Of Item)
    Accessorials = New List(Of AccessorialItem)
    Notifications = New List(Of Notifications)
  End Sub

  ''' <summary>
  ''' Gets the base price of the order in either a zone to zone or mileage based format.
  ''' </summary>
  ''' <param name="type">Format.</param>
  ''' <param name="useCustomerAdjustment">Use the adjustment.</param>
  ''' <returns></returns>
  ''' <remarks>An exception may be thrown. A zone must be set on both pickup and delivery addresses.</remarks>
  Public Function GetBasePrice(ByVal type As BasePriceTypes, ByVal useCustomerAdjustment As Boolean, ByVal provider As PriceSet.DataProviders, ByVal connectionString As String, ByVal useCachedPrice As Boolean, Optional ByVal returnCommissionableAmount As Boolean = False) As Double
    ' Returns the base price for the given type, optionally with the customer adjustment and
    ' reduced to the commissionable share. Every step rounds to the currency digits of the
    ' installed UI culture, away from zero. With 2 digits, 12.345 becomes 12.35.
    ' BasePriceTypes.None matches no case and gives 0 unless the cached price is used.
    Dim retVal As Decimal = 0d

    ' The cached BasePrice is taken unrounded and for any type. The customer adjustment and
    ' commission steps below still apply to it.
    If useCachedPrice Then
      retVal = _BasePrice.ToDecimal
    Else
      Select Case type
        Case BasePriceTypes.ZoneToZone
          retVal = 0d

          If Me.PriceSet IsNot Nothing Then
            Try
              ' A missing pickup or delivery location or zone is passed on as Nothing, and
              ' PriceSet.GetPrice decides how to handle it.
              retVal = Me.PriceSet.GetPrice(Me.Pickup?.Location?.Zone, Me.Delivery?.Location?.Zone, provider, connectionString).ToDecimal
              retVal = Math.Round(retVal, My.Computer.Info.InstalledUICulture.NumberFormat.CurrencyDecimalDigits, MidpointRounding.AwayFromZero)
            Catch ex As Exception
              ' Without a user interface the error is passed on. Otherwise errors from showing the
              ' message are swallowed, so a failed zone lookup ends with a base of 0.
              If Not Environment.UserInteractive Then Throw
              Try
                MsgBox("Price calculation may be incomplete because of an error. Contact Customer Service for additional assistance." & vbNewLine & vbNewLine & "Error: PS-Z4" & vbNewLine & vbNewLine & "Details: " & ex.Message)
              Catch
              End Try

              retVal = 0d
            End Try

            ' A zone price of 0, whether found or caused by an error, falls back to distance
            ' pricing when the price set allows it. The customer adjustment is passed as False so
            ' that this outer call applies it only once.
            If retVal = 0 And Me.PriceSet.UseDistanceBaseIfZoneDoesNotApply Then
              retVal = GetBasePrice(BasePriceTypes.Mileage, False, provider, connectionString, useCachedPrice, False).ToDecimal
            End If

          End If

        Case BasePriceTypes.Mileage

          retVal = 0d
          If _PriceSet IsNot Nothing Then
            If _PriceSet.SelectedModifiers IsNot Nothing Then
              For Each ai As AccessorialItem In _PriceSet.SelectedModifiers
                ' Only the first selected Mileage modifier in the price set's own category prices
                ' the base, because of the Exit For below. If none matches, the base is 0.
                If ai.Type = AccessorialItem.AccessorialTypes.Mileage And ai.Category = Me.PriceSet.PriceSetType Then
                  Dim pickupZoneID, deliveryZoneID As Guid
                  If _Pickup.Location IsNot Nothing Then
                    If _Pickup.Location.Zone IsNot Nothing Then
                      pickupZoneID = _Pickup.Location.Zone.ID
                    End If
                  End If
                  If _Delivery.Location IsNot Nothing Then
                    If _Delivery.Location.Zone IsNot Nothing Then
                      deliveryZoneID = _Delivery.Location.Zone.ID
                    End If
                  End If

                  ' The stored BasePrice is given as the modifier's base input. A modifier that
                  ' reads it would feed on itself, which the check below rejects.
                  AccessorialItem.FillWithValues(ai, _Weight, _Mileage, _Quantity, _Height, _Width, _Depth, _DeclaredValue, _BasePrice, New AccessorialItem.ZonePair(pickupZoneID, deliveryZoneID), TotalVolume, Me.Pickup.WaitTime.TotalSeconds, Me.Delivery.WaitTime.TotalSeconds, VehicleRequired, PackageRequired, PriceModifierCustomValues)

                  If ReferenceToBasePriceInBasePrice(ai) Then
                    Throw New Framework.PriceCalculationException("A problem was found in the way the base price for this order has been configured." & vbNewLine & vbNewLine & "A reference to the base price was found in the distance based price modifier being used to calculate the base price. This has resulted in a circular reference, causing price calculation to stop." & vbNewLine & vbNewLine & "Price set: " & _PriceSet.Name & vbNewLine & "Price modifier: " & ai.InternalName)
                  End If

                  ' No customer adjustment here; it is added once further down, after the type
                  ' switch.
                  retVal = ai.GetCost(False, False, 0, False).ToDecimal
                  retVal = Math.Round(retVal, My.Computer.Info.InstalledUICulture.NumberFormat.CurrencyDecimalDigits, MidpointRounding.AwayFromZero)
                  Exit For
                End If
              Next
            End If
          End If
        Case BasePriceTypes.FlatRate
          retVal = _BasePrice.ToDecimal
          retVal = Math.Round(retVal, My.Computer.Info.InstalledUICulture.NumberFormat.CurrencyDecimalDigits, MidpointRounding.AwayFromZero)
      End Select
    End If


    If useCustomerAdjustment Then
      ' Flat rates never get the customer adjustment, not even a cached flat rate.
      If type = BasePriceTypes.FlatRate Then
        'Don't Apply custom customer adjustment
      Else
        retVal += GetCustomerAdjustmentAmount(retVal).ToDecimal
        retVal = Math.Round(retVal, My.Computer.Info.InstalledUICulture.NumberFormat.CurrencyDecimalDigits, MidpointRounding.AwayFromZero)
      End If
    End If

    If returnCommissionableAmount Then
      ' Zero and negative amounts are returned unchanged. Example: 40.00 with Commissionable 25
      ' gives 10.00.
      If retVal > 0 Then
        retVal = retVal * (_PriceSet.Commissionable.ToDecimal / 100)
        retVal = Math.Round(retVal, My.Computer.Info.InstalledUICulture.NumberFormat.CurrencyDecimalDigits, MidpointRounding.AwayFromZero)
      End If
    End If

    Return retVal
  End Function

  ''' <summary>
  ''' Boolean used to track if base price is referenced in distance based price modifier that is being used as the base price.  This indicates a circular reference problem.
  ''' </summary>
  ''' <remarks></remarks>
  Private refInBasePrice As Boolean

  ''' <summary>
  ''' Checks if distance based price modifier refererences base price
  ''' </summary>
  ''' <param name="itm"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Private Function ReferenceToBasePriceInBasePrice(ByRef itm As AccessorialItem) As Boolean
    ' refInBasePrice collects the result of the recursive walk. It is cleared before the walk so
    ' that an earlier result cannot leak in, and cleared after it so that it never stays True.
    refInBasePrice = False

    CheckForReferenceToBasePriceInBasePrice(itm)

    Dim val As Boolean = refInBasePrice
    refInBasePrice = False

    Return val
  End Function

  ''' <summary>
  ''' Does the check for references to the base price in a distance based modifier we are using as the base price.  Recurrsive to account for sub accessorial items.
  ''' </summary>
  ''' <param name="itm"></param>
  ''' <remarks></remarks>
  Private Sub CheckForReferenceToBasePriceInBasePrice(ByRef itm As AccessorialItem)
    If itm.Input = AccessorialItem.InputField.BasePrice Then refInBasePrice = True
    If itm.Multiplier = AccessorialItem.InputField.BasePrice Then refInBasePrice = True


    If itm.IsGroup Then
      For Each ai As AccessorialItem In itm.GroupItems
        ' Group children using flat, flat-overage or incremental-overage percentage take the base
        ' price as their input, so inside the base-price modifier they count as a circular
        ' reference.
        If ai.Calculation = AccessorialItem.CalculationTypes.FlatPercentage Then refInBasePrice = True
        If ai.Calculation = AccessorialItem.CalculationTypes.FlatOveragePercentage Then refInBasePrice = True
        If ai.Calculation = AccessorialItem.CalculationTypes.IncrementalOveragePercentage Then refInBasePrice = True

        CheckForReferenceToBasePriceInBasePrice(ai)
      Next
    End If
  End Sub


  ''' <summary>
  ''' Returns the order adjustment amount
  ''' </summary>
  ''' <param name="baseAmount"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function GetCustomerAdjustmentAmount(ByVal baseAmount As Double) As Double
    ' The override is used when it has a value, but in both branches there is no adjustment when
    ' the order has no Customer. Example: base 50 at 10% gives 5; at -10% it gives -5.
    If CustomerAdjustmentPercentage.HasValue Then
      Return baseAmount.ToDecimal * ((If(_Customer Is Nothing, 0, CustomerAdjustmentPercentage.Value) / 100@))
    Else
      Return baseAmount.ToDecimal * ((If(_Customer Is Nothing, 0, _Customer.Adjustment) / 100@))
    End If
  End Function

  ''' <summary>
  ''' Shows the total accessorial cost of the order.
  ''' </summary>
  ''' <param name="useCustomerAdjustment">Use the adjustment.</param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function GetAccessorialTotal(ByVal useCustomerAdjustment As Boolean, ByVal useCachedPrice As Boolean, Optional ByVal returnCommissionableAmount As Boolean = False, Optional ByVal allowNegativeModifiersInUserCompensation As Boolean = False) As Double
    ' Cached costs are taken as stored, so the customer adjustment is never added on top of them.
    If useCachedPrice Then useCustomerAdjustment = False

    Dim accTotal As Decimal = 0d
    ' Nothing entries and link-archived modifiers add nothing to the total.
    For Each ai As AccessorialItem In Accessorials.FindAll(Function(accItem As AccessorialItem) accItem IsNot Nothing AndAlso Not accItem.LinkArchived)
      Dim pickupZoneID, deliveryZoneID As Guid
      If _Pickup.Location IsNot Nothing Then
        If _Pickup.Location.Zone IsNot Nothing Then
          pickupZoneID = _Pickup.Location.Zone.ID
        End If
      End If
      If _Delivery.Location IsNot Nothing Then
        If _Delivery.Location.Zone IsNot Nothing Then
          deliveryZoneID = _Delivery.Location.Zone.ID
        End If
      End If

      AccessorialItem.FillWithValues(ai, _Weight, _Mileage, _Quantity, _Height, _Width, _Depth, _DeclaredValue, BasePriceForAccessorial(ai), New AccessorialItem.ZonePair(pickupZoneID, deliveryZoneID), TotalVolume, Pickup.WaitTime.TotalSeconds, Delivery.WaitTime.TotalSeconds, VehicleRequired, PackageRequired, PriceModifierCustomValues)

      ' Nested group items have to be filled before GetCost, because the group's cost depends on
      ' them.
      ProcessNestedAccessorials(ai)
      ' The customer's current Adjustment is passed here, not the order's
      ' CustomerAdjustmentPercentage.
      Dim aiCost As Decimal = ai.GetCost(useCachedPrice, returnCommissionableAmount, If(useCustomerAdjustment, If(_Customer Is Nothing, 0, _Customer.Adjustment), 0), allowNegativeModifiersInUserCompensation).ToDecimal
      accTotal += aiCost
    Next


    Return accTotal
  End Function


  ''' <summary>
  ''' Process accessorials with sub accessorials
  ''' </summary>
  ''' <param name="item"></param>
  ''' <remarks></remarks>
  Public Sub ProcessNestedAccessorials(ByRef item As AccessorialItem)
    ' Fills every group item, at any depth, with the order's values and its own base amount. It
    ' recurses once for each nesting level.
    For Each ai As AccessorialItem In item.GroupItems
      Dim pickupZoneID, deliveryZoneID As Guid
      If _Pickup.Location IsNot Nothing Then
        If _Pickup.Location.Zone IsNot Nothing Then
          pickupZoneID = _Pickup.Location.Zone.ID
        End If
      End If
      If _Delivery.Location IsNot Nothing Then
        If _Delivery.Location.Zone IsNot Nothing Then
          deliveryZoneID = _Delivery.Location.Zone.ID
        End If
      End If

      AccessorialItem.FillWithValues(ai, _Weight, _Mileage, _Quantity, _Height, _Width, _Depth, _DeclaredValue, BasePriceForAccessorial(ai), New AccessorialItem.ZonePair(pickupZoneID, deliveryZoneID), TotalVolume, Pickup.WaitTime.TotalSeconds, Delivery.WaitTime.TotalSeconds, VehicleRequired, PackageRequired, PriceModifierCustomValues)

      ProcessNestedAccessorials(ai)
    Next
  End Sub

  ''' <summary>
  ''' Set by GetOrderTotal and GetOrderTotalDifference. Every other caller of BasePriceForAccessorial
  ''' gets the value left by the last such call, or 0 before any such call.
  ''' </summary>
  Private TempBasePriceWithoutAdjustment As Double

  ''' <summary>
  ''' Returns the amount a modifier calculates against. For percentage calculations this is the base
  ''' price, or the sum of the base and the linked modifiers listed in BasePriceForFlatPercentage.
  ''' The result is rounded to currency digits.
  ''' </summary>
  Public Function BasePriceForAccessorial(ByVal item As AccessorialItem, Optional ByVal basePriceForAccessorial_RecurrsionCount As Integer = 0) As Double
    ' The count grows only through linked modifiers that in turn link to others. Past 20 levels
    ' the chain is treated as a loop and contributes 0 rather than recursing without end.
    If basePriceForAccessorial_RecurrsionCount > 20 Then
      'There is a looping reference problem.  Do not call again
      Return 0#
    End If

    basePriceForAccessorial_RecurrsionCount += 1

    Dim retVal As Decimal = 0d
    Select Case item.Calculation
      Case AccessorialItem.CalculationTypes.FlatPercentage, AccessorialItem.CalculationTypes.FlatOveragePercentage, AccessorialItem.CalculationTypes.IncrementalOveragePercentage, AccessorialItem.CalculationTypes.TieredFlatOveragePercentage
        ' With no explicit list, the base is the unadjusted base price plus the customer
        ' adjustment. The adjustment is left out for AdHocCharge modifiers and for flat-rate
        ' orders. Example: base 100 at 10% gives 110; on a flat-rate order it gives 100.
        If String.IsNullOrEmpty(item.BasePriceForFlatPercentage) Then

          'Default to apply to the unajusted base price
          If item.Type = AccessorialItem.AccessorialTypes.AdHocCharge OrElse _BasePriceType = BasePriceTypes.FlatRate Then
            retVal = TempBasePriceWithoutAdjustment.ToDecimal
          Else
            retVal = TempBasePriceWithoutAdjustment.ToDecimal + GetCustomerAdjustmentAmount(TempBasePriceWithoutAdjustment).ToDecimal
          End If

        Else

          Dim combinedBasePriceAmounts As Decimal = 0d

          ' The list is comma separated. Entries that are not valid GUIDs are ignored, and an ID
          ' listed twice is added twice.
          Dim basePriceIDs() As String = item.BasePriceForFlatPercentage.Split(",")
          For Each strID As String In basePriceIDs
            Dim guidID As Guid
            If Guid.TryParse(strID, guidID) Then
              ' Guid.Empty in the list stands for the order's own base price, with the same
              ' adjustment rule as the default case.
              If guidID = Guid.Empty Then

                If item.Type = AccessorialItem.AccessorialTypes.AdHocCharge OrElse _BasePriceType = BasePriceTypes.FlatRate Then
                  combinedBasePriceAmounts += TempBasePriceWithoutAdjustment.ToDecimal
                Else
                  combinedBasePriceAmounts += TempBasePriceWithoutAdjustment.ToDecimal + GetCustomerAdjustmentAmount(TempBasePriceWithoutAdjustment).ToDecimal
                End If

              Else
                ' Only the first modifier with a matching ID is used. If that one is archived or
                ' link-archived it adds nothing, even when a later entry has the same ID.
                For Each ai As AccessorialItem In Accessorials
                  If ai.ID = guidID Then
                    If ai.Archived = False AndAlso ai.LinkArchived = False Then

                      Dim selectedAccessorialItem As AccessorialItem = ai
                      Dim pickupZoneID, deliveryZoneID As Guid
                      If _Pickup.Location IsNot Nothing Then
                        If _Pickup.Location.Zone IsNot Nothing Then
                          pickupZoneID = _Pickup.Location.Zone.ID
                        End If
                      End If
                      If _Delivery.Location IsNot Nothing Then
                        If _Delivery.Location.Zone IsNot Nothing Then
                          deliveryZoneID = _Delivery.Location.Zone.ID
                        End If
                      End If

                      ' The linked modifier is filled with its own base amount before its cost is
                      ' read. This nesting is what moves the recursion counter forward.
                      AccessorialItem.FillWithValues(selectedAccessorialItem, _Weight, _Mileage, _Quantity, _Height, _Width, _Depth, _DeclaredValue, Math.Round(BasePriceForAccessorial(selectedAccessorialItem, basePriceForAccessorial_RecurrsionCount), My.Computer.Info.InstalledUICulture.NumberFormat.CurrencyDecimalDigits, MidpointRounding.AwayFromZero), New AccessorialItem.ZonePair(pickupZoneID, deliveryZoneID), TotalVolume, Pickup.WaitTime.TotalSeconds, Delivery.WaitTime.TotalSeconds, VehicleRequired, PackageRequired, PriceModifierCustomValues)

                      ' The customer adjustment on a linked modifier's cost is left out when the
                      ' modifier being priced is AdHocCharge, and also when the linked one is Tax
                      ' or AdHocCharge.
                      If item.Type = AccessorialItem.AccessorialTypes.AdHocCharge Then
                        combinedBasePriceAmounts += selectedAccessorialItem.GetCost(False, False, 0, False).ToDecimal
                      Else
                        'Don't Apply custom customer adjustment for misc accessorials
                        If selectedAccessorialItem.Type = AccessorialItem.AccessorialTypes.Tax OrElse selectedAccessorialItem.Type = AccessorialItem.AccessorialTypes.AdHocCharge Then
                          combinedBasePriceAmounts += selectedAccessorialItem.GetCost(False, False, 0, False).ToDecimal
                        Else
                          combinedBasePriceAmounts += selectedAccessorialItem.GetCost(False, False, If(_Customer Is Nothing, 0, _Customer.Adjustment), False).ToDecimal
                        End If
                      End If

                    End If
                    Exit For
                  End If
                Next
              End If
            End If
          Next

          retVal = combinedBasePriceAmounts

        End If


      ' Calculations that are not percentage based get the same default base as an empty
      ' BasePriceForFlatPercentage list.
      Case Else
        'Default to apply to the unajusted base price
        If item.Type = AccessorialItem.AccessorialTypes.AdHocCharge OrElse _BasePriceType = BasePriceTypes.FlatRate Then
          retVal = TempBasePriceWithoutAdjustment.ToDecimal
        Else
          retVal = TempBasePriceWithoutAdjustment.ToDecimal + GetCustomerAdjustmentAmount(TempBasePriceWithoutAdjustment).ToDecimal
        End If

    End Select

    retVal = Math.Round(retVal, My.Computer.Info.InstalledUICulture.NumberFormat.CurrencyDecimalDigits, MidpointRounding.AwayFromZero)
    Return retVal
  End Function

  ''' <summary>
  ''' Show the total order cost, including the base price, the accessorial charges and the adjustment.
  ''' </summary>
  ''' <param name="type">Format.</param>
  ''' <param name="useCustomerAdjustment">Use adjustment.</param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function GetOrderTotal(ByVal type As BasePriceTypes, ByVal useCustomerAdjustment As Boolean, ByVal provider As PriceSet.DataProviders, ByVal connectionString As String, ByVal useCachedPrice As Boolean, Optional ByVal returnCommissionableAmount As Boolean = False, Optional ByVal allowNegativeModifiersInUserCompensation As Boolean = False) As Double
    ' This is True only for a cached total without customer adjustment. It is the one case where
    ' the unadjusted base behind the accessorials comes from the stored BasePrice and not from a
    ' fresh calculation.
    Dim useUncachedPriceForCustomerAdjustment As Boolean
    If useCachedPrice And Not useCustomerAdjustment Then
      useUncachedPriceForCustomerAdjustment = True
    Else
      useUncachedPriceForCustomerAdjustment = False
    End If

    ' TempBasePriceWithoutAdjustment has to be set before GetAccessorialTotal runs, because
    ' BasePriceForAccessorial reads it for every percentage modifier. It is priced without the
    ' customer adjustment. The cached BasePrice is used only when useCachedPrice is True and
    ' useCustomerAdjustment is False; in every other case the base is recalculated.
    ' returnCommissionableAmount is passed here as well, so percentage modifiers work from the
    ' commissionable share of the base.
    TempBasePriceWithoutAdjustment = GetBasePrice(type, False, provider, connectionString, useUncachedPriceForCustomerAdjustment, returnCommissionableAmount)

    ' Total = base price (adjusted when asked) + accessorials + the manual Adjustment. Example:
    ' base 100 with a 10% customer adjustment gives 110; with 25 of accessorials and an Adjustment
    ' of -5 the total is 130.
    Dim orderTotal As Decimal = GetBasePrice(type, useCustomerAdjustment, provider, connectionString, useCachedPrice, returnCommissionableAmount).ToDecimal + GetAccessorialTotal(useCustomerAdjustment, useCachedPrice, returnCommissionableAmount, allowNegativeModifiersInUserCompensation).ToDecimal + _Adjustment.ToDecimal

    orderTotal = Math.Round(orderTotal, My.Computer.Info.InstalledUICulture.NumberFormat.CurrencyDecimalDigits, MidpointRounding.AwayFromZero)

    Return orderTotal
  End Function

  ''' <summary>
  ''' Shows a list of differences from the price the system originally calculated and an attempt to calculate it now. This can be used as indicator that a pricing setting might have changed or a location zone changed.
  ''' </summary>
  ''' <param name="type"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function GetOrderTotalDifference(ByVal type As BasePriceTypes, ByVal useCustomerAdjustment As Boolean, ByVal provider As PriceSet.DataProviders, ByVal connectionString As String) As String
    Dim result As String = ""

    ' The old price is the cached one and the new price is recalculated. Both use the same type
    ' and adjustment flag, so only a change in pricing data or zones shows up.
    Dim oldBasePrice As Decimal = GetBasePrice(type, useCustomerAdjustment, provider, connectionString, True, False).ToDecimal
    Dim calculatedBasePrice As Decimal = GetBasePrice(type, useCustomerAdjustment, provider, connectionString, False, False).ToDecimal

    ' The comparison is on currency-formatted strings for the current culture. Differences smaller
    ' than the displayed precision are not reported.
    If FormatCurrency(oldBasePrice, , , , ) <> FormatCurrency(calculatedBasePrice, , , , ) Then result &= "  ●  Base price changed from " & FormatCurrency(oldBasePrice, , , , ) & " to " & FormatCurrency(calculatedBasePrice, , , , ) & vbNewLine


    ' Returns an empty string when nothing differs, and otherwise one bulleted line per changed
    ' price. Percentage modifiers read TempBasePriceWithoutAdjustment, recalculated here.
    TempBasePriceWithoutAdjustment = GetBasePrice(type, False, provider, connectionString, False, False)
    For Each ai As AccessorialItem In Accessorials.FindAll(Function(accItem) accItem.LinkArchived = False)
      Dim pickupZoneID, deliveryZoneID As Guid
      If _Pickup.Location IsNot Nothing Then
        If _Pickup.Location.Zone IsNot Nothing Then
          pickupZoneID = _Pickup.Location.Zone.ID
        End If
      End If
      If _Delivery.Location IsNot Nothing Then
        If _Delivery.Location.Zone IsNot Nothing Then
          deliveryZoneID = _Delivery.Location.Zone.ID
        End If
      End If

      AccessorialItem.FillWithValues(ai, _Weight, _Mileage, _Quantity, _Height, _Width, _Depth, _DeclaredValue, BasePriceForAccessorial(ai), New AccessorialItem.ZonePair(pickupZoneID, deliveryZoneID), TotalVolume, Pickup.WaitTime.TotalSeconds, Delivery.WaitTime.TotalSeconds, VehicleRequired, PackageRequired, PriceModifierCustomValues)

      ProcessNestedAccessorials(ai)

      ' The old cost is the stored cost without adjustment. The new cost is recalculated with the
      ' customer's current Adjustment.
      Dim oldCost As Decimal = ai.GetCost(True, False, 0, False).ToDecimal
      Dim newCost As Decimal = ai.GetCost(False, False, If(_Customer Is Nothing, 0, _Customer.Adjustment), False).ToDecimal

      If FormatCurrency(oldCost, , , , ) <> FormatCurrency(newCost, , , , ) Then result &= "  ●  " & ai.InternalName & " changed from " & FormatCurrency(oldCost, , , , ) & " to " & FormatCurrency(newCost, , , , ) & vbNewLine
    Next


    Return result
  End Function


  ''' <summary>
  ''' Calculates the weight of all the items combined
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function GetTotalWeight() As Double
    ' Summed in Decimal, like GetTotalCubicDimensions, but errors are not caught here.
    Dim totalWeight As Decimal = Me._Weight.ToDecimal
    For Each i As Item In Me._Items
      totalWeight += i.Weight.ToDecimal
    Next

    Return CDbl(totalWeight)
  End Function

  ''' <summary>
  ''' Calculates the cubic dimensions of all the items combined
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function GetTotalCubicDimensions() As Double
    Dim totalCubicDimensions As Decimal
    ' Any failure, such as a Decimal overflow while multiplying, gives 0 and not a partial sum.
    Try
      totalCubicDimensions = Me._Height.ToDecimal * Me._Width.ToDecimal * Me._Depth.ToDecimal
      For Each i As Item In Me._Items
        totalCubicDimensions += (i.Height.ToDecimal * i.Width.ToDecimal * i.Depth.ToDecimal)
      Next
    Catch ex As Exception
      totalCubicDimensions = 0d
    End Try

    Return CDbl(totalCubicDimensions)
  End Function

  ''' <summary>
  ''' Turns the order's dates, and those of its pickup and delivery states, from local time into
  ''' UTC before the order leaves this machine; ConvertDatePropertiesByTimeZone turns them back.
  ''' Unset dates (Nothing) stay unset, and dates already in UTC are left as they are.
  ''' </summary>
  Public Sub ConvertToUniversalDateTimes()
    Dim toUniversal = Function(value As Date) If(value = Nothing, value, value.ToUniversalTime)

    Me.WhenSubmitted = toUniversal(Me.WhenSubmitted)
    Me.LastModified = toUniversal(Me.LastModified)
    Me.CreationDate = toUniversal(Me.CreationDate)

    For Each state As ItemState In {Me.Pickup, Me.Delivery}
      If state Is Nothing Then Continue For
      state.PreferredPickupTime = toUniversal(state.PreferredPickupTime)
      state.ActualPickupTime = toUniversal(state.ActualPickupTime)
      state.ActualDeliveryTime = toUniversal(state.ActualDeliveryTime)
      state.EarliestArrivalTime = toUniversal(state.EarliestArrivalTime)
      state.LatestArrivalTime = toUniversal(state.LatestArrivalTime)
      state.PreferredArrivalTime = toUniversal(state.PreferredArrivalTime)
      state.WaitTimeStart = toUniversal(state.WaitTimeStart)
      state.WaitTimeEnd = toUniversal(state.WaitTimeEnd)
    Next
  End Sub


  ''' <summary>
  ''' Copies this order to the specified target order
  ''' </summary>
  ''' <param name="target"></param>
  ''' <remarks></remarks>
  Public Sub CopyTo(ByRef target As Object)
    Dim sourceType As System.Type = Me.GetType()
    Dim targetType As System.Type = target.GetType()

    'Loop through all properties of the source object
    For Each prop As System.Reflection.PropertyInfo In sourceType.GetProperties()
      'Get the output property from the target class
      Dim outputprop As System.Reflection.PropertyInfo = targetType.GetProperty(prop.Name)
      'Set at output
      If outputprop IsNot Nothing AndAlso outputprop.CanWrite Then
        ' Copies every writable public property by name.
        outputprop.SetValue(target, prop.GetValue(Me, Nothing), Nothing)
      End If
    Next

  End Sub

  ''' <summary>
  ''' Copies this order to the specified target order
  ''' </summary>
  ''' <param name="target"></param>
  ''' <remarks></remarks>
  Public Function Copy(target As Object) As Object
    ' Get the types of the source and destination objects
    Dim mytype As System.Type = Me.GetType()
    Dim targettype As System.Type = target.GetType()

    'Loop through all properties of the source object
    For Each prop As System.Reflection.PropertyInfo In mytype.GetProperties()
      'Get the output property from the target class
      Dim outputprop As System.Reflection.PropertyInfo = targettype.GetProperty(prop.Name)
      'Set at output
      If outputprop IsNot Nothing Then
        ' Read-only target properties are skipped. Values are assigned, not cloned, so lists and
        ' objects end up shared with the target.
        If outputprop.CanWrite Then
          outputprop.SetValue(target, prop.GetValue(Me, Nothing), Nothing)
        End If
      End If
    Next

    Return target
  End Function

  ''' <summary>
  ''' Changes the ByRef mask in place and also returns it. The result is cut to 50 characters and
  ''' padded with '#' up to four. Example: "ABC-#" becomes "ABC-####"; 49 characters with no '#' are
  ''' cut to 46 and padded to 50.
  ''' </summary>
  Public Shared Function GenerateValidMask(ByRef mask As String) As String

    If mask.Length > 50 Then
      mask = mask.Truncate(50)
    End If

    Dim hashCount As Integer = NumberOfCharInString("#"c, mask)

    If hashCount < 4 Then

      ' Truncates first so that the padding never pushes the mask past 50 characters.
      If (mask.Length + (4 - hashCount) > 50) Then
        mask = mask.Truncate(50 - (4 - hashCount))
      End If

      mask &= New String("#"c, 4 - hashCount)
    End If

    Return mask
  End Function


  Private Shared Function NumberOfCharInString(ByVal character As Char, ByVal str As String) As Integer
    Dim count As Integer = 0

    Dim chars() As Char = str.ToCharArray()

    For Each c As Char In chars
      If c = character Then
        count += 1
      End If
    Next

    Return count
  End Function


#End Region

End Class
