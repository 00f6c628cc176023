' Represents a chargeable order option and prices it from order values that callers copy in
' beforehand. FillWithValues sets the order fields on one item, and FillGroupItemsWithValues
' pushes this item's values down to every member of a group. GetCost then builds a base amount
' from Calculation, gated by IsInRange and optionally taken from a Tier chosen by the Input field.
' It scales that amount by the Multiplier field, applies a customer adjustment and the
' commissionable share, and rounds to the installed UI culture's currency digits. The nested Tier
' type holds one priced range and converts tier lists to and from pipe-separated text and
' tab-separated clipboard rows. Option Compare Text makes the = operator on strings
' case-insensitive throughout, which matters for the ID match in GetTypeLinkValue.
Option Compare Text

Imports System.ComponentModel
Imports DalraBex.Framework.CompilerExtensions

''' <summary>
''' A serializable charge definition that also carries the current order's input values. The handler
''' field is excluded from serialization. CompareTo at the end of the class orders items by Name.
''' </summary>
<Serializable> _
Public Class AccessorialItem
    Implements IComparable(Of AccessorialItem), IComparableObject

#Region "Constants"

    Public Const SYMBOL_RANGE_LOWER_INCLUSIVE As String = ">="
    Public Const SYMBOL_RANGE_LOWER_EXCLUSIVE As String = ">"
    Public Const SYMBOL_RANGE_UPPER_INCLUSIVE As String = "<="
    Public Const SYMBOL_RANGE_UPPER_EXCLUSIVE As String = "<"

#End Region

#Region "Enumerations"

    ''' <summary>
    ''' The Description attributes supply display text for each initial selection state.
    ''' </summary>
    Public Enum InitialState
        <Description("Not Selected by Default")> None
        <Description("Selected by Default")> Selected
        <Description("Required (Always Selected)")> Required
    End Enum

    ''' <summary>
    ''' GetCost gives AdHocCharge special handling: it always costs Value, skips the calculation
    ''' step and is not changed by the customer adjustment. Tax is also left out of the customer
    ''' adjustment.
    ''' </summary>
    Public Enum AccessorialTypes
        <Description("General Option")> Other = 0
        <Description("Signature Capture (Delivery)")> SignatureCapture = 1
        <Description("Collect On Delivery (C.O.D.)")> CashOnDelivery = 2
        <Description("Distance Base Price")> Mileage = 3
        <Description("Custom Write-In Charge")> AdHocCharge = 4
        <Description("Tax")> Tax = 5
        <Description("Signature Capture (Collection)")> SignatureCaptureOnPickup = 6
        <Description("User-Defined Custom Input")> UserDefinedCustomInput = 7
    End Enum

    ''' <summary>
    ''' Flag values: Both is Desktop and CustomerWebPortal combined (1 + 2 = 3), while Model is a
    ''' separate bit (4).
    ''' </summary>
    <Flags()> _
    Public Enum AccessorialVisibility
        Desktop = 1
        CustomerWebPortal = 2
        Both = 3
        Model = 4
    End Enum

    ''' <summary>
    ''' Selects which order value feeds the range check, tier lookup and incremental steps (Input)
    ''' and the final scaling (Multiplier). GetFieldValue returns 0 for None, ZoneLookupTable,
    ''' VehicleType and PackageType. For Multiplier, the last three each have their own lookup in
    ''' GetCost.
    ''' </summary>
    Public Enum InputField
        <Description("None")> None = -1
        <Description("Weight")> Weight = 0
        <Description("Quantity")> Quantity = 1
        <Description("Distance")> Mileage = 2
        <Description("Cubic Dimensions")> Dimensions = 3
        <Description("Custom Amount")> Custom = 4
        <Description("Declared Value")> DeclaredValue = 5
        <Description("Base Price")> BasePrice = 6
        <Description("Height")> Height = 7
        <Description("Width")> Width = 8
        <Description("Length")> Depth = 9
        <Description("Zone Lookup Table")> ZoneLookupTable = 10
        <Description("Collection Wait Time (Seconds)")> CollectionDuration = 11
        <Description("Delivery Wait Time (Seconds)")> DeliveryDuration = 12
        <Description("Vehicle Type")> VehicleType = 13
        <Description("Package Type")> PackageType = 14
    End Enum

    ''' <summary>
    ''' The first ten members take the implicit values 0 to 9, and the group types start at 100.
    ''' Only a group item reads the Group values, and a group with any other Calculation combines
    ''' its members as GroupLargestValue does.
    ''' </summary>
    Public Enum CalculationTypes
        <Description("Fixed Amount")> FlatAmount
        <Description("Fixed Percent")> FlatPercentage
        <Description("Fixed Overage Amount")> FlatOverageAmount
        <Description("Fixed Overage Percent")> FlatOveragePercentage
        <Description("Incremental Overage Amount")> IncrementalOverageAmount
        <Description("Incremental Overage Percent")> IncrementalOveragePercentage
        <Description("Tiered Fixed Overage Amount")> TieredFlatOverageAmount
        <Description("Tiered Fixed Overage Percent")> TieredFlatOveragePercentage
        <Description("Tiered Incremental Overage Amount")> TieredIncrementalOverageAmount
        <Description("Tiered Incremental Overage Percent")> TieredIncrementalOveragePercentage

        <Description("Group by Largest Value")> GroupLargestValue = 100
        <Description("Group by Smallest Value")> GroupSmallestValue = 101
        <Description("Group by Sum")> GroupSum = 102
    End Enum

    ''' <summary>
    ''' A range is one lower bit combined with one upper bit. BothInclusive is 5, BothExclusive 10,
    ''' InclusiveExclusive 9 and ExclusiveInclusive 6. Discrete is another name for 5.
    ''' </summary>
    <Flags(), Serializable()> _
    Public Enum RangeBehavior
        Undefined = 0
        LowerInclusive = 1
        LowerExclusive = 2
        UpperInclusive = 4
        UpperExclusive = 8
        BothInclusive = LowerInclusive + UpperInclusive
        BothExclusive = LowerExclusive + UpperExclusive
        InclusiveExclusive = LowerInclusive + UpperExclusive
        ExclusiveInclusive = LowerExclusive + UpperInclusive
        ''' <summary>
        ''' Discrete values: both bounds belong to the range.
        ''' </summary>
        Discrete = BothInclusive
    End Enum

    ''' <summary>
    ''' PickupAndDelivery is the combination of the Pickup and Delivery bits (1 + 2 = 3).
    ''' </summary>
    Public Enum EndPoint
        None = 0
        Pickup = 1
        Delivery = 2
        PickupAndDelivery = 3
    End Enum

#End Region

#Region "Private Members"

    ''' <summary>
    ''' Together with _ApplicableRangeUpper, this bounds the Input field value in IsInRange. Leaving
    ''' both at 0 switches the range check off.
    ''' </summary>
    Private _ApplicableRangeLower As Double
    Private _ApplicableRangeUpper As Double
    Private _Archived As Boolean
    Private _BasePrice As Double
    Private _BasePriceForFlatPercentage As String
    Private _CachedPrice As Double
    ''' <summary>
    ''' In incremental overage pricing this amount is subtracted from the field value before
    ''' counting steps. For Dimensions input it is used as a divisor instead, with 0 read as 1.
    ''' </summary>
    Private _CalculatedThreshold As Double
    Private _Calculation As CalculationTypes
    Private _CalculationIndex As Integer
    Private _Category As PriceSetTypes.PriceSetType
    Private _CollectionDuration As Integer
    ''' <summary>
    ''' The percentage of the cost returned when GetCost is asked for the commissionable amount. The
    ''' default of 100 passes the whole cost through.
    ''' </summary>
    Private _Commissionable As Double = 100.00
    Private _CustomInput As Double
    ''' <summary>
    ''' Maps an accessorial item ID to a custom input amount. FillWithValues copies the entry for
    ''' the item's own ID into CustomInput.
    ''' </summary>
    Private _CustomInputList As New Dictionary(Of Guid, Double)
    Private _DeclaredValue As Double
    Private _DeliveryDuration As Integer
    Private _Depth As Double
    Private _Description As String
    Private _FlatCompensation As Double
    Private _PercentCompensation As Double
    Private _GroupItems As New List(Of AccessorialItem)
    Private _Height As Double
    Private _ID As Guid
    ''' <summary>
    ''' The step size for incremental overage counts. GetCost reads a value of 0 as 1, so the
    ''' division never fails.
    ''' </summary>
    Private _IncrementalStep As Double = 1
    Private _Input As InputField = InputField.None
    Private _InternalName As String
    Private _IsGroup As Boolean
    Private _LastModified As DateTime
    Private _LastModifiedBy As Guid
    Private _LinkArchived As Boolean = False
    Private _LinkID As Guid
    Private _Mileage As Double
    Private _Multiplier As InputField = InputField.None
    Private _Name As String
    Private _Notes As String
    Private _OrderPackageType As PackageType
    Private _OrderVehicleType As VehicleType
    Private _OriginalVersion As Object
    Private _PackageTypeLinkValues As String
    Private _Quantity As Integer
    ''' <summary>
    ''' The default lets the lower bound count and the upper bound not: with a range of 10 to 20, a
    ''' value of 10 applies and a value of 20 does not.
    ''' </summary>
    Private _RangeType As RangeBehavior = RangeBehavior.InclusiveExclusive
    Private _Required As Boolean
    Private _Selected As Boolean
    Private _SelectedEndPoint As EndPoint
    Private _SyncVersion As Long
    ''' <summary>
    ''' The Tiers property never hands this out as Nothing; it substitutes an empty array.
    ''' </summary>
    Private _Tiers() As Tier
    Private _TotalVolume As Double
    Private _Type As AccessorialTypes
    Private _Value As Double
    Private _VehicleTypeLinkValues As String
    Private _Visibility As AccessorialVisibility
    Private _Weight As Double
    Private _Width As Double
    ''' <summary>
    ''' Starts as an empty table. GetCost reads this field directly rather than the ZoneLookupTable
    ''' property, so pricing does not raise the lookup request.
    ''' </summary>
    Private _ZoneLookupTable As New ZoneBasedLookupTable
    Private _ZoneLookupTableDefaultValue As Nullable(Of Decimal)
    Private _ZoneLookupTableID As Guid
    Private _Zones As ZonePair
    ''' <summary>
    ''' Set on the first read of ZoneLookupTable, whether or not a handler was attached, so the
    ''' request event is raised at most once per instance.
    ''' </summary>
    Private zoneLookupTableInitialized As Boolean = False
    ''' <summary>
    ''' Marked NonSerialized, so a serialized copy carries no subscriber and raising the request
    ''' does nothing until a handler is attached again.
    ''' </summary>
    <NonSerialized()> _
    Private handler As EventHandler(Of ZLTEventArgs)

#End Region

#Region "Computed Properties"

    ''' <summary>
    ''' True only for the four tiered calculation types, and only when Input names a numeric order
    ''' value. Table and type lookups cannot be bracketed into tiers.
    ''' </summary>
    Public ReadOnly Property AllowValueTiers As Boolean
        Get
            Select Case Calculation
                Case CalculationTypes.TieredFlatOverageAmount, CalculationTypes.TieredFlatOveragePercentage, _
                     CalculationTypes.TieredIncrementalOverageAmount, CalculationTypes.TieredIncrementalOveragePercentage
                    Select Case Input
                        Case InputField.None, InputField.ZoneLookupTable, InputField.VehicleType, InputField.PackageType
                            Return False
                        Case Else
                            Return True
                    End Select
                Case Else
                    Return False
            End Select
        End Get
    End Property

    Public ReadOnly Property HasValueTiers As Boolean
        Get
            If AllowValueTiers Then
                ' Tiers never returns Nothing, so this comes down to whether at least one tier
                ' exists.
                Return Tiers?.Length > 0
            End If
            Return False
        End Get
    End Property

#End Region

#Region "Properties"

    ''' <summary> ID of the AccessorialItem. </summary>
    Public Property ID As Guid
        Get
            Return _ID
        End Get
        Set(value As Guid)
            _ID = value
        End Set
    End Property

    ''' <summary> Contains original property values from a version control model. </summary>
    <ComparisonIgnore()> _
    Public Property OriginalVersion As Object Implements IComparableObject.OriginalVersion
        Get
            Return _OriginalVersion
        End Get
        Set(value As Object)
            _OriginalVersion = value
        End Set
    End Property

    Public Property LinkID As Guid
        Get
            Return _LinkID
        End Get
        Set(value As Guid)
            _LinkID = value
        End Set
    End Property

    Public Property LinkArchived As Boolean
        Get
            Return _LinkArchived
        End Get
        Set(value As Boolean)
            _LinkArchived = value
        End Set
    End Property

    Public Property Name As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
        End Set
    End Property

    Public Property InternalName As String
        Get
            ' Falls back to Name when no internal name has been set, so an empty string also
            ' yields Name.
            Return If(Not String.IsNullOrEmpty(_InternalName), _InternalName, _Name)
        End Get
        Set(value As String)
            _InternalName = value
        End Set
    End Property

    Public Property Description As String
        Get
            Return _Description
        End Get
        Set(value As String)
            _Description = value
        End Set
    End Property

    Public Property Notes As String
        Get
            Return _Notes
        End Get
        Set(value As String)
            _Notes = value
        End Set
    End Property

    Public Property Selected As Boolean
        Get
            Return _Selected
        End Get
        Set(value As Boolean)
            _Selected = value
        End Set
    End Property

    Public Property Required As Boolean
        Get
            Return _Required
        End Get
        Set(value As Boolean)
            _Required = value
        End Set
    End Property

    Public Property Type As AccessorialTypes
        Get
            Return _Type
        End Get
        Set(value As AccessorialTypes)
            _Type = value
        End Set
    End Property

    Public Property Visibility As AccessorialVisibility
        Get
            Return _Visibility
        End Get
        Set(value As AccessorialVisibility)
            _Visibility = value
        End Set
    End Property

    Public Property SelectedEndPoint As EndPoint
        Get
            Return _SelectedEndPoint
        End Get
        Set(value As EndPoint)
            _SelectedEndPoint = value
        End Set
    End Property

    Public Property RangeType As RangeBehavior
        Get
            Return _RangeType
        End Get
        Set(value As RangeBehavior)
            _RangeType = value
        End Set
    End Property

    Public Property ApplicableRangeLower As Double
        Get
            Return _ApplicableRangeLower
        End Get
        Set(value As Double)
            _ApplicableRangeLower = value
        End Set
    End Property

    Public Property ApplicableRangeUpper As Double
        Get
            Return _ApplicableRangeUpper
        End Get
        Set(value As Double)
            _ApplicableRangeUpper = value
        End Set
    End Property

    Public Property CalculatedThreshold As Double
        Get
            Return _CalculatedThreshold
        End Get
        Set(value As Double)
            _CalculatedThreshold = value
        End Set
    End Property

    Public Property Value As Double
        Get
            Return _Value
        End Get
        Set(value As Double)
            _Value = value
        End Set
    End Property

    ''' <summary>
    ''' Both accessors replace Nothing with an empty array, so callers can use Length and LINQ on
    ''' Tiers without a null check.
    ''' </summary>
    Public Property Tiers As Tier()
        Get
            If _Tiers Is Nothing Then
                _Tiers = New Tier() {}
            End If
            Return _Tiers
        End Get
        Set(value As Tier())
            If value Is Nothing Then
                _Tiers = New Tier() {}
            Else
                _Tiers = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The link strings and the per-order values below carry ComparisonIgnore. The configuration
    ''' properties do not.
    ''' </summary>
    <ComparisonIgnore()> _
    Public Property VehicleTypeLinkValues As String
        Get
            Return _VehicleTypeLinkValues
        End Get
        Set(value As String)
            _VehicleTypeLinkValues = value
        End Set
    End Property

    <ComparisonIgnore()> _
    Public Property PackageTypeLinkValues As String
        Get
            Return _PackageTypeLinkValues
        End Get
        Set(value As String)
            _PackageTypeLinkValues = value
        End Set
    End Property

    Public Property Calculation As CalculationTypes
        Get
            Return _Calculation
        End Get
        Set(value As CalculationTypes)
            _Calculation = value
        End Set
    End Property

    Public Property IncrementalStep As Double
        Get
            Return _IncrementalStep
        End Get
        Set(value As Double)
            _IncrementalStep = value
        End Set
    End Property

    Public Property Input As InputField
        Get
            Return _Input
        End Get
        Set(value As InputField)
            _Input = value
        End Set
    End Property

    Public Property Multiplier As InputField
        Get
            Return _Multiplier
        End Get
        Set(value As InputField)
            _Multiplier = value
        End Set
    End Property

    ''' <summary> The assigned PriceSet for the item. </summary>
    Public Property Category As PriceSetTypes.PriceSetType
        Get
            Return _Category
        End Get
        Set(value As PriceSetTypes.PriceSetType)
            _Category = value
        End Set
    End Property

    ''' <summary>
    ''' The order values from here to OrderPackageType are filled per order by FillWithValues and
    ''' read by GetFieldValue and by the multiplier step.
    ''' </summary>
    <ComparisonIgnore()> _
    Public Property Quantity As Integer
        Get
            Return _Quantity
        End Get
        Set(value As Integer)
            _Quantity = value
        End Set
    End Property

    <ComparisonIgnore()> _
    Public Property Weight As Double
        Get
            Return _Weight
        End Get
        Set(value As Double)
            _Weight = value
        End Set
    End Property

    <ComparisonIgnore()> _
    Public Property Mileage As Double
        Get
            Return _Mileage
        End Get
        Set(value As Double)
            _Mileage = value
        End Set
    End Property

    <ComparisonIgnore()> _
    Public Property DeclaredValue As Double
        Get
            Return _DeclaredValue
        End Get
        Set(value As Double)
            _DeclaredValue = value
        End Set
    End Property

    <ComparisonIgnore()> _
    Public Property Height As Double
        Get
            Return _Height
        End Get
        Set(value As Double)
            _Height = value
        End Set
    End Property

    <ComparisonIgnore()> _
    Public Property Width As Double
        Get
            Return _Width
        End Get
        Set(value As Double)
            _Width = value
        End Set
    End Property

    <ComparisonIgnore()> _
    Public Property Depth As Double
        Get
            Return _Depth
        End Get
        Set(value As Double)
            _Depth = value
        End Set
    End Property

    ''' <summary>
    ''' FillWithValues assigns the caller's dictionary by reference, so a group and all its members
    ''' end up sharing one dictionary instance.
    ''' </summary>
    Public Property CustomInputList As Dictionary(Of Guid, Double)
        Get
            Return _CustomInputList
        End Get
        Set(value As Dictionary(Of Guid, Double))
            _CustomInputList = value
        End Set
    End Property

    <ComparisonIgnore()> _
    Public Property TotalVolume As Double
        Get
            Return _TotalVolume
        End Get
        Set(value As Double)
            _TotalVolume = value
        End Set
    End Property

    <ComparisonIgnore()> _
    Public Property CollectionDuration As Integer
        Get
            Return _CollectionDuration
        End Get
        Set(value As Integer)
            _CollectionDuration = value
        End Set
    End Property

    <ComparisonIgnore()> _
    Public Property DeliveryDuration As Integer
        Get
            Return _DeliveryDuration
        End Get
        Set(value As Integer)
            _DeliveryDuration = value
        End Set
    End Property

    <ComparisonIgnore()> _
    Public Property OrderVehicleType As VehicleType
        Get
            Return _OrderVehicleType
        End Get
        Set(value As VehicleType)
            _OrderVehicleType = value
        End Set
    End Property

    <ComparisonIgnore()> _
    Public Property OrderPackageType As PackageType
        Get
            Return _OrderPackageType
        End Get
        Set(value As PackageType)
            _OrderPackageType = value
        End Set
    End Property

    Public Property CustomInput As Double
        Get
            Return _CustomInput
        End Get
        Set(value As Double)
            _CustomInput = value
        End Set
    End Property

    <ComparisonIgnore()> _
    Public Property BasePrice As Double
        Get
            Return _BasePrice
        End Get
        Set(value As Double)
            _BasePrice = value
        End Set
    End Property

    Public Property Archived As Boolean
        Get
            Return _Archived
        End Get
        Set(value As Boolean)
            _Archived = value
        End Set
    End Property

    Public Property IsGroup As Boolean
        Get
            Return _IsGroup
        End Get
        Set(value As Boolean)
            _IsGroup = value
        End Set
    End Property

    Public Property GroupItems() As List(Of AccessorialItem)
        Get
            Return _GroupItems
        End Get
        Set(value As List(Of AccessorialItem))
            _GroupItems = value
        End Set
    End Property

    Public Property Commissionable As Double
        Get
            Return _Commissionable
        End Get
        Set(value As Double)
            _Commissionable = value
        End Set
    End Property

    Public Property FlatCompensation As Double
        Get
            Return _FlatCompensation
        End Get
        Set(value As Double)
            _FlatCompensation = value
        End Set
    End Property

    Public Property PercentCompensation As Double
        Get
            Return _PercentCompensation
        End Get
        Set(value As Double)
            _PercentCompensation = value
        End Set
    End Property

    ''' <summary>
    ''' Returned by GetCost when useCachedPrice is set, except for ad hoc charges, which return
    ''' Value.
    ''' </summary>
    Public Property CachedPrice As Double
        Get
            Return _CachedPrice
        End Get
        Set(value As Double)
            _CachedPrice = value
        End Set
    End Property

    Public Property BasePriceForFlatPercentage As String
        Get
            Return _BasePriceForFlatPercentage
        End Get
        Set(value As String)
            _BasePriceForFlatPercentage = value
        End Set
    End Property

    Public Property CalculationIndex As Integer
        Get
            Return _CalculationIndex
        End Get
        Set(value As Integer)
            _CalculationIndex = value
        End Set
    End Property

    Public Property ZoneLookupTableID As Guid
        Get
            Return _ZoneLookupTableID
        End Get
        Set(value As Guid)
            _ZoneLookupTableID = value
        End Set
    End Property

    ''' <summary>
    ''' On the first read, raises ZoneLookupTableRequested with the stored table ID so a subscriber
    ''' can supply the table, for example through the setter. It then returns whatever
    ''' _ZoneLookupTable holds. Later reads return the field without asking again.
    ''' </summary>
    Public Property ZoneLookupTable As ZoneBasedLookupTable
        Get
            If zoneLookupTableInitialized = False Then
                RaiseEvent ZoneLookupTableRequested(Me, New ZLTEventArgs(_ZoneLookupTableID))
                zoneLookupTableInitialized = True
            End If
            Return _ZoneLookupTable
        End Get
        Set(value As ZoneBasedLookupTable)
            _ZoneLookupTable = value
        End Set
    End Property

    ''' <summary>
    ''' Keeps a single subscriber. AddHandler replaces any earlier delegate, and RemoveHandler
    ''' clears the slot whichever delegate is passed.
    ''' </summary>
    Public Custom Event ZoneLookupTableRequested As EventHandler(Of ZLTEventArgs)
        AddHandler(value As EventHandler(Of ZLTEventArgs))
            handler = value
        End AddHandler
        RemoveHandler(value As EventHandler(Of ZLTEventArgs))
            handler = Nothing
        End RemoveHandler
        RaiseEvent(sender As Object, e As ZLTEventArgs)
            If handler IsNot Nothing Then handler.Invoke(sender, e)
        End RaiseEvent
    End Event

    <ComparisonIgnore()> _
    Public Property Zones As ZonePair
        Get
            Return _Zones
        End Get
        Set(value As ZonePair)
            _Zones = value
        End Set
    End Property

    Public Property ZoneLookupTableDefaultValue As Nullable(Of Decimal)
        Get
            Return _ZoneLookupTableDefaultValue
        End Get
        Set(value As Nullable(Of Decimal))
            _ZoneLookupTableDefaultValue = value
        End Set
    End Property

    ''' <summary> Gets or sets the datetime the AccessorialItem was last modified on. </summary>
    Public Property LastModified As DateTime
        Get
            Return _LastModified
        End Get
        Set(value As DateTime)
            _LastModified = value
        End Set
    End Property

    ''' <summary> Gets or sets the UserID of the user who last modified the AccessorialItem. </summary>
    Public Property LastModifiedBy As Guid
        Get
            Return _LastModifiedBy
        End Get
        Set(value As Guid)
            _LastModifiedBy = value
        End Set
    End Property

    ''' <summary> Gets or sets the sync version of the AccessorialItem. </summary>
    Public Property SyncVersion As Long
        Get
            Return _SyncVersion
        End Get
        Set(value As Long)
            _SyncVersion = value
        End Set
    End Property

    ''' <summary> Indicates whether or not the AccessorialItem applies to the order's value in its applicable range. </summary>
    Public ReadOnly Property IsInRange() As Boolean
        Get
            ' Zero on both bounds means no range has been configured, so the item applies. Bounds
            ' with the lower above the upper are also treated as applying.
            If ApplicableRangeLower = 0.0 AndAlso ApplicableRangeUpper = 0.0 Then Return True
            If ApplicableRangeLower > ApplicableRangeUpper Then Return True
            If ApplicableRangeUpper < ApplicableRangeLower Then Return True

            ' Select the field value from the appropriate field
            Dim rangeFieldValue As Decimal
            ' Only the four non-tiered overage calculations are range-checked. Flat, percentage,
            ' tiered and group calculations fall to Case Else and always count as in range.
            Select Case _Calculation
                Case CalculationTypes.FlatOverageAmount, CalculationTypes.FlatOveragePercentage, CalculationTypes.IncrementalOverageAmount, CalculationTypes.IncrementalOveragePercentage
                    rangeFieldValue = GetFieldValue(_Input)

                    ' Does the accessorial item match the order
                    If RangeType.HasFlag(RangeBehavior.LowerInclusive) Then
                        If rangeFieldValue >= ApplicableRangeLower Then
                            If RangeType.HasFlag(RangeBehavior.UpperInclusive) Then
                                If rangeFieldValue <= ApplicableRangeUpper Then Return True
                            Else
                                If rangeFieldValue < ApplicableRangeUpper Then Return True
                            End If
                        End If
                    Else
                        If rangeFieldValue > ApplicableRangeLower Then
                            If RangeType.HasFlag(RangeBehavior.UpperInclusive) Then
                                If rangeFieldValue <= ApplicableRangeUpper Then Return True
                            Else
                                If rangeFieldValue < ApplicableRangeUpper Then Return True
                            End If
                        End If
                    End If

                Case Else
                    Return True
            End Select

            Return False
        End Get
    End Property

#End Region

#Region "Member Functions"

    ''' <summary> Gets seleted field value </summary>
    Private Function GetFieldValue(field As InputField) As Decimal
        ' Converts the order value named by field to Decimal for range checks, tier lookups and
        ' step counts. Dimensions uses the total volume. Fields with no numeric order value give
        ' 0. The Decimal(Double) constructor throws OverflowException for NaN, infinity or values
        ' beyond the Decimal range.
        Dim result As Decimal
        Select Case field
            Case InputField.BasePrice
                result = New Decimal(_BasePrice)
            Case InputField.Custom
                result = New Decimal(_CustomInput)
            Case InputField.DeclaredValue
                result = New Decimal(_DeclaredValue)
            Case InputField.Depth
                result = New Decimal(_Depth)
            Case InputField.Dimensions
                result = New Decimal(Volume())
            Case InputField.Height
                result = New Decimal(_Height)
            Case InputField.Mileage
                result = New Decimal(_Mileage)
            Case InputField.Quantity
                result = New Decimal(_Quantity)
            Case InputField.Weight
                result = New Decimal(_Weight)
            Case InputField.Width
                result = New Decimal(_Width)
            Case InputField.CollectionDuration
                result = New Decimal(_CollectionDuration)
            Case InputField.DeliveryDuration
                result = New Decimal(_DeliveryDuration)
            Case Else '= InputField.None
                result = 0.0D
        End Select
        Return result
    End Function

    ''' <summary> Gets the total fees attributed to the AccessorialItem based on the provided Order parameters. </summary>
    ''' <param name="useCachedPrice"> A boolean indicating whether or the cached price should be used, if cached pricing has been applied on this item. </param>
    ''' <param name="returnCommissionableAmount"> Indicates if the customer compensation amount should be returned rather than the item cost.</param>
    ''' <param name="customerAdjustmentPercentage">Adjustment percentage value from customer information</param>
    ''' <param name="allowNegativeModifiersInUserCompensation">Flag value indicating if negative modifers in the accessorials should be considered during compensation calculations.</param>
    ''' <returns>A decimal value representing the total fee.</returns>
    Public Function GetCost(ByVal useCachedPrice As Boolean, _
                            Optional ByVal returnCommissionableAmount As Boolean = False, _
                            Optional customerAdjustmentPercentage As Decimal = 0, _
                            Optional allowNegativeModifiersInUserCompensation As Boolean = False) As Double
        ' Works in Decimal throughout and returns a Double. The stages are: a cached or computed
        ' base amount, the multiplier, the customer adjustment, the commissionable share and then
        ' rounding. The cached path skips the multiplier and the adjustment but still passes
        ' through the commissionable share and rounding.
        Dim cost As Decimal = 0.0

        ' Ad hoc charges have no separate cached figure, so their entered Value is used in both
        ' modes.
        If useCachedPrice = True Then
            ' Return cached price
            If Me.Type = AccessorialTypes.AdHocCharge Then
                cost = Me.Value.ToDecimal
            Else
                cost = CachedPrice.ToDecimal
            End If
        Else
            ' Accessorial item is a group -> delegate the price calculation to all its member
            If _IsGroup = True Then
                ' Amount processed by current group item
                Dim groupItemAmount As Decimal
                ' If there is at least one visible group item -> defined if entire group is visible
                Dim groupIsVisible As Boolean = True

                ' Fill items with order values
                FillGroupItemsWithValues(Me, _CustomInputList)

                ' Iterate through items in group
                For Each groupItem In _GroupItems
                    ' The first in-range member's cost seeds the total, and each later in-range
                    ' member is combined with it by Calculation. For member costs 5, 8 and 3,
                    ' largest gives 8, smallest 3 and sum 16. Out-of-range members are skipped,
                    ' and with none in range the group costs 0. Members receive a zero customer
                    ' adjustment, so the group's own adjustment is applied once to the combined
                    ' amount, while each member applies and rounds its own commissionable share.
                    If groupIsVisible Then
                        ' 1st group item
                        If groupItem.IsInRange Then
                            cost = groupItem.GetCost(useCachedPrice, returnCommissionableAmount, 0, allowNegativeModifiersInUserCompensation).ToDecimal
                            groupIsVisible = False
                        End If
                    Else
                        ' Every other group item
                        If groupItem.IsInRange Then
                            groupItemAmount = groupItem.GetCost(useCachedPrice, returnCommissionableAmount, 0, allowNegativeModifiersInUserCompensation).ToDecimal

                            ' Any non-group Calculation on a group falls back to keeping the
                            ' largest member cost.
                            Select Case _Calculation
                                Case CalculationTypes.GroupLargestValue
                                    If groupItemAmount > cost Then cost = groupItemAmount
                                Case CalculationTypes.GroupSmallestValue
                                    If groupItemAmount < cost Then cost = groupItemAmount
                                Case CalculationTypes.GroupSum
                                    cost += groupItemAmount
                                Case Else
                                    If groupItemAmount > cost Then cost = groupItemAmount
                            End Select
                        End If
                    End If
                Next

            Else
                ' Accessorial item is a single item -> calculate cost
                '--- START MAIN PRICE LOGIC ---

                ' For adhoc charges, only calculate the quantity
                If Me.Type = AccessorialTypes.AdHocCharge Then
                    cost = Me.Value.ToDecimal
                    GoTo QuantityCalculation
                End If

                ' Calculations not listed here, including the group types on a non-group item,
                ' leave the base cost at 0.
                Select Case Calculation
                    Case CalculationTypes.FlatAmount
                        cost = Value.ToDecimal
                    ' With ZoneLookupTable as Input, the empty case leaves the base cost at 0 and
                    ' the multiplier step then scales that 0.
                    Case CalculationTypes.FlatOverageAmount, CalculationTypes.TieredFlatOverageAmount
                        Select Case Input
                            Case InputField.ZoneLookupTable

                            Case Else
                                If IsInRange Then
                                    If HasValueTiers Then
                                        ' The first tier in array order whose FitsValue accepts
                                        ' the value wins, and Value is the fallback when none
                                        ' fits. With tiers [0,10)=5 and [10,20)=8, a weight of 12
                                        ' costs 8, while a weight of 25 costs Value.
                                        Dim val As Decimal = GetFieldValue(Input)
                                        ' Assign amount according to tier table
                                        cost = If(Tiers.FirstOrDefault(Function(x) x.FitsValue(val))?.Value, _Value.ToDecimal)
                                    Else
                                        cost = Value.ToDecimal
                                    End If
                                End If
                        End Select
                    Case CalculationTypes.FlatOveragePercentage, CalculationTypes.TieredFlatOveragePercentage
                        Select Case Input
                            Case InputField.ZoneLookupTable

                            Case Else
                                If IsInRange Then
                                    If HasValueTiers Then
                                        ' A tier holds a percent, like Value below: tier 15 on a
                                        ' base price of 200 gives 30.
                                        Dim val As Decimal = GetFieldValue(Input)
                                        ' Assign amount according to tier table
                                        cost = If(Tiers.FirstOrDefault(Function(x) x.FitsValue(val))?.Value, _Value.ToDecimal) / 100 * BasePrice.ToDecimal
                                    Else
                                        ' Value is a percent of the base price: Value 10 on a base
                                        ' price of 250 gives 25.
                                        cost = Value.ToDecimal / 100 * BasePrice.ToDecimal
                                    End If
                                End If
                        End Select
                    Case CalculationTypes.FlatPercentage
                        ' Unlike FlatOveragePercentage, this type has no range check or tiers; it
                        ' is always Value percent of the base price.
                        cost = Value.ToDecimal / 100 * BasePrice.ToDecimal
                    Case CalculationTypes.IncrementalOverageAmount, CalculationTypes.TieredIncrementalOverageAmount
                        ' The base cost is Value times the number of whole steps above the
                        ' threshold, rounded up. With Value 2, weight 23, threshold 10 and step 5:
                        ' (23 − 10) / 5 = 2.6, rounded up to 3, giving 6. A field value below the
                        ' threshold yields a zero or negative step count.
                        Dim fieldValue As Decimal = GetFieldValue(Input)
                        If IsInRange Then
                            ' On the tiered path the matching tier's value replaces Value as the
                            ' amount per step, and the step count is computed the same way.
                            If HasValueTiers Then
                                ' Assign amount according to tier table
                                cost = If(Tiers.FirstOrDefault(Function(x) x.FitsValue(fieldValue))?.Value, _Value.ToDecimal) * Math.Ceiling(((fieldValue - CalculatedThreshold.ToDecimal) / If(_IncrementalStep = 0, 1, _IncrementalStep.ToDecimal)))
                            Else
                                Select Case Input
                                    ' For volume, the threshold acts as a divisor rather than a
                                    ' subtrahend. With Value 3, volume 7000, threshold 5000 and
                                    ' step 1, the ratio 1.4 rounds up to 2, giving 6.
                                    Case InputField.Dimensions
                                        ' Calculate amount
                                        cost = Value.ToDecimal * Math.Ceiling((fieldValue / If(CalculatedThreshold.ToDecimal <> 0, CalculatedThreshold.ToDecimal, 1) / If(_IncrementalStep = 0, 1, _IncrementalStep.ToDecimal)))
                                    Case Else
                                        ' Calculate amount
                                        cost = Value.ToDecimal * Math.Ceiling(((fieldValue - CalculatedThreshold.ToDecimal) / If(_IncrementalStep = 0, 1, _IncrementalStep.ToDecimal)))
                                End Select
                            End If
                        End If
                    Case CalculationTypes.IncrementalOveragePercentage, _
                         CalculationTypes.TieredIncrementalOveragePercentage
                        ' The non-tiered paths take Value percent of the base price for each step.
                        ' With Value 5, weight 23, threshold 10, step 5 and base price 200: 3
                        ' steps × 5% × 200 = 30. The tiered path instead divides the tier value by
                        ' the step without rounding up or subtracting the threshold: tier 12, step
                        ' 2, base 100 gives 6.
                        Dim fieldValue As Decimal = GetFieldValue(Input)
                        If IsInRange Then
                            If HasValueTiers Then
                                ' Assign amount according to tier table
                                cost = If(Tiers.FirstOrDefault(Function(x) x.FitsValue(fieldValue))?.Value, _Value.ToDecimal) / If(_IncrementalStep = 0, 1, _IncrementalStep.ToDecimal) / 100 * BasePrice.ToDecimal
                            Else
                                Select Case Input
                                    Case InputField.Dimensions
                                        ' Calculate amount
                                        cost = Value.ToDecimal * Math.Ceiling((fieldValue / If(CalculatedThreshold.ToDecimal <> 0, CalculatedThreshold.ToDecimal, 1) / If(_IncrementalStep = 0, 1, _IncrementalStep.ToDecimal))) / 100 * BasePrice.ToDecimal
                                    Case Else
                                        ' Calculate amount
                                        cost = Value.ToDecimal * Math.Ceiling(((fieldValue - CalculatedThreshold.ToDecimal) / If(_IncrementalStep = 0, 1, _IncrementalStep.ToDecimal))) / 100 * BasePrice.ToDecimal
                                End Select
                            End If
                        End If
                End Select

            End If

' Scales the base cost by the order value that Multiplier names. A zero order value leaves the
' cost unchanged rather than zeroing it, so a cost of 4 with Quantity 3 becomes 12, but with
' Quantity 0 it stays 4.
QuantityCalculation:
            ' Calculate amount based on the passed in quantity.
            Select Case Multiplier
                Case InputField.Quantity
                    If Quantity <> 0 Then
                        cost *= Quantity
                    End If
                Case InputField.BasePrice
                    If BasePrice <> 0 Then
                        cost *= BasePrice.ToDecimal
                    End If
                Case InputField.Custom
                    If CustomInput <> 0 Then
                        cost *= CustomInput.ToDecimal
                    End If
                Case InputField.DeclaredValue
                    If DeclaredValue <> 0 Then
                        cost *= DeclaredValue.ToDecimal
                    End If
                Case InputField.Depth
                    If Depth <> 0 Then
                        cost *= Depth.ToDecimal
                    End If
                Case InputField.Dimensions
                    If Volume() <> 0 Then
                        cost *= Volume().ToDecimal
                    End If
                Case InputField.Height
                    If Height <> 0 Then
                        cost *= Height.ToDecimal
                    End If
                Case InputField.Mileage
                    If Mileage <> 0 Then
                        cost *= Mileage.ToDecimal
                    End If
                Case InputField.Weight
                    If Weight <> 0 Then
                        cost *= Weight.ToDecimal
                    End If
                Case InputField.Width
                    If Width <> 0 Then
                        cost *= Width.ToDecimal
                    End If
                Case InputField.CollectionDuration
                    If CollectionDuration <> 0 Then
                        cost *= CDec(CollectionDuration)
                    End If
                Case InputField.DeliveryDuration
                    If DeliveryDuration <> 0 Then
                        cost *= CDec(DeliveryDuration)
                    End If
                Case InputField.VehicleType
                    ' Looks up the factor stored for the order's vehicle type in the link text. A
                    ' missing order type or an unmatched ID gives 0, which leaves the cost
                    ' unchanged.
                    Dim typeMultiplier As Decimal = GetTypeLinkValue(VehicleTypeLinkValues, OrderVehicleType?.ID)
                    If typeMultiplier <> 0 Then
                        cost *= typeMultiplier
                    End If
                Case InputField.PackageType
                    Dim typeMultiplier As Decimal = GetTypeLinkValue(PackageTypeLinkValues, OrderPackageType?.ID)
                    If typeMultiplier <> 0 Then
                        cost *= typeMultiplier
                    End If
                ' The row amount multiplies the base cost, so a FlatAmount item with Value 1 costs
                ' exactly the table amount for its zone pair. With no zone pair set, or no table
                ' loaded, the cost is left as is.
                Case InputField.ZoneLookupTable
                    ' Handle amount as the zone lookup table if the option is selected
                    If _Zones IsNot Nothing Then
                        ' On Guid, comparing with Nothing tests against Guid.Empty, so both zones
                        ' must be set before a table row is searched.
                        If _Zones.StartZone <> Nothing And _Zones.EndZone <> Nothing Then

                            If _ZoneLookupTable IsNot Nothing Then
                                Dim item As ZoneBasedLookupTable.Item
                                ' Finds the first row whose origin matches StartZone and whose
                                ' destination matches EndZone. Direction matters, so a row stored
                                ' for the reverse trip does not match.
                                item = _ZoneLookupTable.Items.Find(Function(i) i.OriginZone = _Zones.StartZone And i.DestinationZone = _Zones.EndZone)

                                If item IsNot Nothing Then
                                    ' Amount for the zone pair was found
                                    cost *= item.Amount.ToDecimal
                                Else
                                    ' An unmatched pair falls back to the configured default
                                    ' amount, and without a default the cost becomes 0.
                                    If _ZoneLookupTableDefaultValue IsNot Nothing Then
                                        cost *= CType(_ZoneLookupTableDefaultValue, Decimal)
                                    Else
                                        ' No row was found matching the criteria, so set cost to 0
                                        cost *= 0
                                    End If
                                End If
                            End If

                        Else
                            ' With only one zone known, no row can be looked up, so the default
                            ' amount or 0 applies.
                            If _ZoneLookupTableDefaultValue IsNot Nothing Then
                                cost *= CType(_ZoneLookupTableDefaultValue, Decimal)
                            Else
                                cost *= 0
                            End If
                        End If
                    End If
            End Select
        End If

        ' Adds the customer percentage to computed prices: a cost of 50 with an adjustment of 10
        ' becomes 55, and with −20 becomes 40. Cached prices, write-in charges and taxes are not
        ' adjusted.
        If Not useCachedPrice AndAlso customerAdjustmentPercentage <> 0 Then
            Select Case _Type
                Case AccessorialTypes.AdHocCharge, AccessorialTypes.Tax
                    'Do not adjust write-in charges and taxes
                Case Else
                    cost += (cost * (customerAdjustmentPercentage / 100))
            End Select
        End If

        ' Returns the commissionable share instead of the full cost. A cost of 80 with
        ' Commissionable 25 gives 20. A zero share gives 0, and a non-positive cost gives 0 unless
        ' negative modifiers are allowed.
        If returnCommissionableAmount Then
            If _Commissionable = 0 Then
                cost = 0
            Else
                If allowNegativeModifiersInUserCompensation OrElse cost > 0 Then
                    cost *= (_Commissionable.ToDecimal / 100)
                Else
                    cost = 0
                End If
            End If
        End If
        ' Rounds to the currency digits of the machine's installed UI culture, with midpoints away
        ' from zero. With 2 digits, 12.345 becomes 12.35, so results can differ between machines
        ' with different cultures.
        cost = Math.Round(cost, My.Computer.Info.InstalledUICulture.NumberFormat.CurrencyDecimalDigits, MidpointRounding.AwayFromZero)
        Return cost
    End Function

    ''' <summary>
    ''' For a group, copies the order values down and then sums the flat compensation of every
    ''' in-range member, recursing into nested groups. Unlike GetCost, Calculation is not used here.
    ''' A single item returns its rounded FlatCompensation when in range and 0 otherwise.
    ''' </summary>
    Public Function GetFlatCompensationCost() As Decimal
        If _IsGroup Then
            Dim cost As Decimal = 0

            ' Fill items with order values
            FillGroupItemsWithValues(Me, _CustomInputList)

            ' Iterate through items in group
            For Each groupItem In _GroupItems
                If groupItem.IsInRange Then
                    cost += groupItem.GetFlatCompensationCost()
                End If
            Next
            Return cost
        End If

        If IsInRange Then
            Return Math.Round(_FlatCompensation.ToDecimal, My.Computer.Info.InstalledUICulture.NumberFormat.CurrencyDecimalDigits, MidpointRounding.AwayFromZero)
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Built the same way as GetFlatCompensationCost, summing members of a group. A single in-range
    ''' item returns PercentCompensation percent of a freshly computed, non-cached GetCost with
    ''' default arguments: 10 percent of 45 gives 4.5.
    ''' </summary>
    Public Function GetPercentCompensationCost() As Decimal
        If _IsGroup Then
            Dim cost As Decimal = 0

            ' Fill items with order values
            FillGroupItemsWithValues(Me, _CustomInputList)

            ' Iterate through items in group
            For Each groupItem In _GroupItems
                If groupItem.IsInRange Then
                    cost += groupItem.GetPercentCompensationCost()
                End If
            Next
            Return cost
        End If

        If IsInRange Then
            Return Math.Round((_PercentCompensation.ToDecimal / 100 * Me.GetCost(useCachedPrice:=False).ToDecimal), My.Computer.Info.InstalledUICulture.NumberFormat.CurrencyDecimalDigits, MidpointRounding.AwayFromZero)
        Else
            Return 0
        End If
    End Function

    ' Returns the total volume of the order packages
    Private Function Volume() As Double
        Return TotalVolume
    End Function

    ''' <summary>
    ''' Every member at every depth receives the order values of the instance this is called on, not
    ''' of the intermediate group. A whole nested tree therefore prices against the top item's
    ''' order. Members that are not groups end the recursion.
    ''' </summary>
    Public Sub FillGroupItemsWithValues(ByRef accItem As AccessorialItem, ByVal customInputValues As Dictionary(Of Guid, Double))
        If accItem.IsGroup Then
            For Each a In accItem.GroupItems
                ' Fill accessorial item with basic information
                FillWithValues(a, Weight, Mileage, Quantity, Height, Width, Depth, DeclaredValue, BasePrice, Zones, TotalVolume, CollectionDuration, DeliveryDuration, OrderVehicleType, OrderPackageType, customInputValues)

                ' Fill accessorial item with item group information
                FillGroupItemsWithValues(a, customInputValues)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Overwrites every order field on the item and shares the given dictionary with it.
    ''' CustomInput is set only when the dictionary has an entry for the item's own ID; otherwise it
    ''' keeps its previous value.
    ''' </summary>
    Public Shared Sub FillWithValues(ByRef accItem As AccessorialItem, weight As Double, mileage As Double, quantity As Integer, height As Double, width As Double, depth As Double, declaredValue As Double, basePrice As Double, zones As ZonePair, totalVolume As Double, collectionWaitTime As Integer, deliveryWaitTime As Integer, vehicleType As VehicleType, packageType As PackageType, customInputValues As Dictionary(Of Guid, Double))
        ' Fill accessorial item with basic information
        With accItem
            .Weight = weight
            .Mileage = mileage
            .Quantity = quantity
            .Height = height
            .Width = width
            .Depth = depth
            .DeclaredValue = declaredValue
            .BasePrice = basePrice
            .Zones = zones
            .TotalVolume = totalVolume
            .CollectionDuration = collectionWaitTime
            .DeliveryDuration = deliveryWaitTime
            .OrderVehicleType = vehicleType
            .OrderPackageType = packageType
            .CustomInputList = customInputValues
        End With

        ' Take care of packages that have special fields
        If customInputValues IsNot Nothing Then
            ' Dictionary keys are unique, so at most one entry can match the item's ID.
            For Each customInputAmount In customInputValues
                If customInputAmount.Key = accItem.ID Then
                    accItem.CustomInput = customInputAmount.Value
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' The link text is a pipe-separated list of "id,factor" pairs. The first pair whose ID text
    ''' equals the Guid's string, compared case-insensitively under Option Compare Text, supplies
    ''' the factor. No ID, no link text or no match returns 0.
    ''' </summary>
    Public Shared Function GetTypeLinkValue(typeLinkValues As String, id As Guid?) As Decimal
        If Not id.HasValue OrElse typeLinkValues.IsNullOrEmpty Then Return 0.0D ' No Value
        Dim valueString As String = id.Value.ToString
        For Each combo As String In typeLinkValues.Split("|"c)
            Dim comboArray = combo.Split(","c)
            If valueString = comboArray.First Then
                Dim result As Decimal
                ' A factor that does not parse under the current culture leaves result at 0, and 0
                ' is returned without an error.
                Decimal.TryParse(comboArray.Last, result)
                Return result
            End If
        Next

        Return 0
    End Function

    ''' <summary>
    ''' Sorts by Start and joins each tier's ToString with "|", the same separator ParseArray splits
    ''' on. Tiers [10,20)=8 and [0,10)=5 give "[0,10),5|[10,20),8".
    ''' </summary>
    Public Function ToTiersString() As String
        Return String.Join("|", Tiers.OrderBy(Function(x) x.Start).Select(Function(x) x.ToString()))
    End Function

    Public Overrides Function ToString() As String
        Return _Name
    End Function

#End Region

    ''' <summary>
    ''' Carries the stored table ID to the subscriber of ZoneLookupTableRequested.
    ''' </summary>
    Public Class ZLTEventArgs
        Inherits EventArgs

        Public ZoneLookupTableID As Guid

        Sub New(zltID As Guid)
            ZoneLookupTableID = zltID
        End Sub
    End Class

    ''' <summary>
    ''' One priced range from Start to End, with Behavior deciding whether each bound belongs to it
    ''' and Value as the tier's amount or percent. Each tier has a bracketed text form, "[0,10),5",
    ''' and a tab-separated clipboard row.
    ''' </summary>
    <Serializable>
    Public Class Tier
        Implements IEquatable(Of Tier), IComparable(Of Tier)

#Region "Private Members"

        ''' <summary>
        ''' The nine slots are: lower bracket, tab, start, tab, end, tab, upper bracket, tab, value.
        ''' Numbers are written with up to four decimals.
        ''' </summary>
        Private Const FORMAT_CLIPBOARD As String = "{0}{1}{2:0.####}{3}{4:0.####}{5}{6}{7}{8:0.####}"
        Private Const SYMBOL_EXCLUSIVE_LOWER As Char = "("c
        Private Const SYMBOL_EXCLUSIVE_UPPER As Char = ")"c
        Private Const SYMBOL_INCLUSIVE_LOWER As Char = "["c
        Private Const SYMBOL_INCLUSIVE_UPPER As Char = "]"c

#End Region

#Region "Constructors"

        ''' <summary>
        ''' New tiers default to the same half-open range as AccessorialItem's RangeType default.
        ''' Parse and ParseClipboard overwrite this default when they read a full row.
        ''' </summary>
        Public Sub New()
            Behavior = RangeBehavior.InclusiveExclusive
        End Sub

#End Region

#Region "Properties"

        Public Property Behavior As RangeBehavior
        Public Property Value As Decimal
        Public Property Start As Decimal
        Public Property [End] As Decimal

        ''' <summary>
        ''' The getter writes "(5)" for an exclusive lower bound and "[5]" otherwise. The setter
        ''' mirrors FormattedEnd's: it keeps the current upper flag, sets the lower one from the
        ''' opening bracket, and needs an upper flag already set. Bracketed text with no upper flag
        ''' falls to the plain-number case and fails there.
        ''' </summary>
        Public Property FormattedStart As String
            Get
                If Behavior.HasFlag(RangeBehavior.LowerExclusive) = True Then
                    Return String.Format("({0:0.####})", Start)
                End If

                Return String.Format("[{0:0.####}]", Start)
            End Get
            Set(value As String)
                Select Case True
                    Case value.StartsWith(SYMBOL_EXCLUSIVE_LOWER) AndAlso Not value.EndsWith(SYMBOL_INCLUSIVE_UPPER) AndAlso Behavior.HasFlag(RangeBehavior.UpperExclusive)
                        Start = Decimal.Parse(value.Substring(1, value.Length - 2), Globalization.CultureInfo.InvariantCulture)
                        Behavior = RangeBehavior.BothExclusive

                    Case value.StartsWith(SYMBOL_EXCLUSIVE_LOWER) AndAlso Not value.EndsWith(SYMBOL_INCLUSIVE_UPPER) AndAlso Behavior.HasFlag(RangeBehavior.UpperInclusive)
                        Start = Decimal.Parse(value.Substring(1, value.Length - 2), Globalization.CultureInfo.InvariantCulture)
                        Behavior = RangeBehavior.ExclusiveInclusive

                    Case value.StartsWith(SYMBOL_INCLUSIVE_LOWER) AndAlso Not value.EndsWith(SYMBOL_EXCLUSIVE_UPPER) AndAlso Behavior.HasFlag(RangeBehavior.UpperExclusive)
                        Start = Decimal.Parse(value.Substring(1, value.Length - 2), Globalization.CultureInfo.InvariantCulture)
                        Behavior = RangeBehavior.InclusiveExclusive

                    Case value.StartsWith(SYMBOL_INCLUSIVE_LOWER) AndAlso Not value.EndsWith(SYMBOL_EXCLUSIVE_UPPER) AndAlso Behavior.HasFlag(RangeBehavior.UpperInclusive)
                        Start = Decimal.Parse(value.Substring(1, value.Length - 2), Globalization.CultureInfo.InvariantCulture)
                        Behavior = RangeBehavior.BothInclusive

                    Case Else
                        Try
                            ' A plain number changes only Start, read with the invariant culture.
                            ' Any parse failure is reported as a FormatException that names Start.
                            Start = Decimal.Parse(value, Globalization.CultureInfo.InvariantCulture)
                        Catch
                            Throw New FormatException(String.Format("{0} value was malformed.", NameOf(Start)))
                        End Try
                End Select
            End Set
        End Property

        Public Property FormattedEnd As String
            Get
                If Behavior.HasFlag(RangeBehavior.UpperExclusive) = True Then
                    Return String.Format("({0:0.####})", [End])
                End If

                Return String.Format("[{0:0.####}]", [End])
            End Get
            Set(value As String)
                ' Takes the same "(20)" or "[20]" shapes as the getter writes: keeps the current lower
                ' flag and sets the upper one from the opening bracket, "(" exclusive and "["
                ' inclusive, and needs a lower flag already set. A plain number changes End only.
                Select Case True
                    Case value.StartsWith(SYMBOL_EXCLUSIVE_LOWER) AndAlso Not value.EndsWith(SYMBOL_INCLUSIVE_UPPER) AndAlso Behavior.HasFlag(RangeBehavior.LowerExclusive)
                        [End] = Decimal.Parse(value.Substring(1, value.Length - 2), Globalization.CultureInfo.InvariantCulture)
                        Behavior = RangeBehavior.BothExclusive

                    Case value.StartsWith(SYMBOL_EXCLUSIVE_LOWER) AndAlso Not value.EndsWith(SYMBOL_INCLUSIVE_UPPER) AndAlso Behavior.HasFlag(RangeBehavior.LowerInclusive)
                        [End] = Decimal.Parse(value.Substring(1, value.Length - 2), Globalization.CultureInfo.InvariantCulture)
                        Behavior = RangeBehavior.InclusiveExclusive

                    Case value.StartsWith(SYMBOL_INCLUSIVE_LOWER) AndAlso Not value.EndsWith(SYMBOL_EXCLUSIVE_UPPER) AndAlso Behavior.HasFlag(RangeBehavior.LowerExclusive)
                        [End] = Decimal.Parse(value.Substring(1, value.Length - 2), Globalization.CultureInfo.InvariantCulture)
                        Behavior = RangeBehavior.ExclusiveInclusive

                    Case value.StartsWith(SYMBOL_INCLUSIVE_LOWER) AndAlso Not value.EndsWith(SYMBOL_EXCLUSIVE_UPPER) AndAlso Behavior.HasFlag(RangeBehavior.LowerInclusive)
                        [End] = Decimal.Parse(value.Substring(1, value.Length - 2), Globalization.CultureInfo.InvariantCulture)
                        Behavior = RangeBehavior.BothInclusive

                    Case Else
                        Try
                            [End] = Decimal.Parse(value, Globalization.CultureInfo.InvariantCulture)
                        Catch
                            Throw New FormatException(String.Format("{0} value was malformed.", NameOf([End])))
                        End Try
                End Select
            End Set
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' Determines whether the value fits inside the tier.
        ''' </summary>
        Public Function FitsValue(ByVal value As Decimal) As Boolean
            ' Only the four two-sided behaviors have their own case. A single-flag or Undefined
            ' behavior falls to Case Else, where both bounds are strict. Tier [10,20) with
            ' behavior 9 accepts 10 but not 20.
            Select Case Behavior
                Case RangeBehavior.BothInclusive
                    Return Start <= value AndAlso value <= [End]
                Case RangeBehavior.InclusiveExclusive
                    Return Start <= value AndAlso value < [End]
                Case RangeBehavior.ExclusiveInclusive
                    Return Start < value AndAlso value <= [End]
                Case Else 'RangeBehavior.BothExclusive
                    Return Start < value AndAlso value < [End]
            End Select
        End Function

        ''' <summary>
        ''' Tests, if a tier array has no overlapping singular tiers.
        ''' </summary>
        Public Shared Function TryValidateArray(tiers As Tier()) As Boolean
            Try
                ValidateArray(tiers)
                Return True
            Catch
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Validates, if all tier values are not intersecting.
        ''' </summary>
        Public Shared Sub ValidateArray(tiers As Tier())
            ' Nothing or an empty array always passes validation.
            If tiers Is Nothing OrElse tiers.Length = 0 Then
                Return
            End If

            ' Every tier whose Start + End is positive must have Start below End and must not
            ' intersect any tier in the array. [0,10) and [10,20) pass, because the shared point
            ' 10 belongs only to the second tier. [0,10] and [10,20] fail, as do [0,10) and
            ' [5,15).
            If tiers.Any(Function(x) tiers.Any(Function(y) (y.Start + y.End) > 0 AndAlso (y.Start >= y.End OrElse y.Intersects(x)))) Then
                Throw New ArgumentException("'Starting' and 'Ending' values must not overlap.")
            End If
        End Sub

        ''' <summary>
        ''' Returns whether or not two objects intersect.
        ''' </summary>
        Public Function Intersects(tier As Tier) As Boolean
            ' Equals compares all four fields, so a tier is never tested against itself, and
            ' neither is an exact duplicate. A tier whose Start + End is 0, such as 0 to 0,
            ' reports no intersection.
            If tier Is Nothing OrElse Me.Equals(tier) Then Return False

            Dim me_lower As Decimal = Me.Start
            Dim me_upper As Decimal = Me.End
            Dim other_lower As Decimal = tier.Start
            Dim other_upper As Decimal = tier.End

            ' Filter null values
            If me_lower + me_upper = 0 Then Return False

            ' Two-sided ranges of the same kind need Start strictly below End; other behaviors
            ' also accept Start = End. An inverted tier reports an intersection, so ValidateArray
            ' rejects it.
            If Me.Behavior = RangeBehavior.BothExclusive OrElse Me.Behavior = RangeBehavior.BothInclusive Then
                If me_lower >= me_upper Then
                    Return True
                End If
            Else
                If me_lower > me_upper Then
                    Return True
                End If
            End If

            ' Each side is reduced to one flag: a side without its inclusive bit is treated as
            ' exclusive.
            Dim me_lower_behavior As RangeBehavior = If(Me.Behavior.HasFlag(RangeBehavior.LowerInclusive), RangeBehavior.LowerInclusive, RangeBehavior.LowerExclusive)
            Dim me_upper_behavior As RangeBehavior = If(Me.Behavior.HasFlag(RangeBehavior.UpperInclusive), RangeBehavior.UpperInclusive, RangeBehavior.UpperExclusive)
            Dim other_lower_behavior As RangeBehavior = If(tier.Behavior.HasFlag(RangeBehavior.LowerInclusive), RangeBehavior.LowerInclusive, RangeBehavior.LowerExclusive)
            Dim other_upper_behavior As RangeBehavior = If(tier.Behavior.HasFlag(RangeBehavior.UpperInclusive), RangeBehavior.UpperInclusive, RangeBehavior.UpperExclusive)

            Dim containsLowerAtUpper As Boolean = False

            ' Only the meeting point is tested. If this tier starts at or after the other's start,
            ' its lower bound is checked against the other's upper bound; otherwise its upper
            ' bound is checked against the other's lower bound. The touch counts as an
            ' intersection only when both touching bounds are inclusive.
            If Not me_lower < other_lower Then
                Select Case me_lower_behavior
                    Case RangeBehavior.LowerExclusive
                        containsLowerAtUpper = me_lower < other_upper
                    Case RangeBehavior.LowerInclusive
                        Select Case other_upper_behavior
                            Case RangeBehavior.UpperInclusive
                                containsLowerAtUpper = me_lower <= other_upper
                            Case RangeBehavior.UpperExclusive
                                containsLowerAtUpper = me_lower < other_upper
                        End Select
                End Select
            Else
                ' With me [0,10] and other [10,20], the upper bound 10 is inclusive and the
                ' other's lower bound 10 is inclusive, so 10 >= 10 reports an intersection. With
                ' me [0,10), the test 10 > 10 is false.
                Select Case me_upper_behavior
                    Case RangeBehavior.UpperExclusive
                        containsLowerAtUpper = me_upper > other_lower
                    Case RangeBehavior.UpperInclusive
                        Select Case other_lower_behavior
                            Case RangeBehavior.LowerInclusive
                                containsLowerAtUpper = me_upper >= other_lower
                            Case RangeBehavior.LowerExclusive
                                containsLowerAtUpper = me_upper > other_lower
                        End Select
                End Select
            End If

            Return containsLowerAtUpper
        End Function

        ''' <summary>
        ''' Parses a tier array from a string.
        ''' </summary>
        Public Shared Function ParseArray(value As String) As Tier()
            Dim tiers As New List(Of Tier)
            ' Empty segments are dropped, so an empty string or stray pipes yield fewer tiers
            ' rather than errors.
            For Each s As String In value.Split(New String() {"|"}, StringSplitOptions.RemoveEmptyEntries)
                tiers.Add(Parse(s))
            Next

            Return tiers.ToArray
        End Function

        ''' <summary>
        ''' Reads one "[start,end),value" item. The first part loses its leading bracket, the second
        ''' loses its closing bracket, and the brackets set Behavior. Any other part count returns a
        ''' default tier with zero bounds and value.
        ''' </summary>
        Public Shared Function Parse(value As String) As Tier
            Dim tier As New Tier()

            Dim values As String() = value.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries)
            If values.Length = 3 Then
                ' Numbers use the invariant culture with "." as the decimal point, which is why
                ' commas can serve as separators.
                tier.Start = Decimal.Parse(values(0).Substring(1, values(0).Length - 1), Globalization.CultureInfo.InvariantCulture)
                tier.End = Decimal.Parse(values(1).Substring(0, values(1).Length - 1), Globalization.CultureInfo.InvariantCulture)
                tier.Value = Decimal.Parse(values(2), Globalization.CultureInfo.InvariantCulture)

                ' A recognised lower bracket replaces the constructor's default behavior, and the
                ' upper bracket is then added with Or.
                Select Case True
                    Case values(0).StartsWith(SYMBOL_INCLUSIVE_LOWER)
                        tier.Behavior = RangeBehavior.LowerInclusive
                    Case values(0).StartsWith(SYMBOL_EXCLUSIVE_LOWER)
                        tier.Behavior = RangeBehavior.LowerExclusive
                End Select

                Select Case True
                    Case values(1).EndsWith(SYMBOL_INCLUSIVE_UPPER)
                        tier.Behavior = tier.Behavior Or RangeBehavior.UpperInclusive
                    Case values(1).EndsWith(SYMBOL_EXCLUSIVE_UPPER)
                        tier.Behavior = tier.Behavior Or RangeBehavior.UpperExclusive
                End Select
            End If

            Return tier
        End Function

        ''' <summary>
        ''' Reads one row of five tab-separated fields: lower bracket, start, end, upper bracket and
        ''' value. A lower "(" means exclusive and anything else inclusive; an upper "]" means
        ''' inclusive and anything else exclusive.
        ''' </summary>
        Public Shared Function ParseClipboard(clipboardText As String) As Tier
            Dim tier As New Tier()

            Dim values As String() = clipboardText.Split(New String() {vbTab}, StringSplitOptions.RemoveEmptyEntries)
            If values.Length = 5 Then
                ' Apply behavior
                tier.Behavior = If(values(0) = SYMBOL_EXCLUSIVE_LOWER, RangeBehavior.LowerExclusive, RangeBehavior.LowerInclusive)

                ' Apply values
                tier.Start = Decimal.Parse(values(1), Globalization.CultureInfo.InvariantCulture)
                ' Numbers are read with the invariant culture, as ToClipboardString writes
                ' them.
                tier.End = Decimal.Parse(values(2), Globalization.CultureInfo.InvariantCulture)

                ' Apply behavior
                tier.Behavior = tier.Behavior Or If(values(3) = SYMBOL_INCLUSIVE_UPPER, RangeBehavior.UpperInclusive, RangeBehavior.UpperExclusive)

                ' Apply values
                tier.Value = Decimal.Parse(values(4), Globalization.CultureInfo.InvariantCulture)
            Else
                ' Any row without exactly five non-empty fields is rejected.
                Throw New FormatException("clipboardText value was malformed")
            End If

            Return tier
        End Function

        ''' <summary>
        ''' Placeholder order: {0} is Value, {1} is Start and {2} is End. InclusiveExclusive with 0,
        ''' 10 and 5 gives "[0,10),5". Single-flag behaviors write "*" for the side that has no
        ''' flag.
        ''' </summary>
        Public Overrides Function ToString() As String
            Select Case Behavior
                Case RangeBehavior.LowerInclusive
                    Return String.Format(Globalization.CultureInfo.InvariantCulture, "[{1:0.####},*),{0:0.####}", Value, Start)
                Case RangeBehavior.LowerExclusive
                    Return String.Format(Globalization.CultureInfo.InvariantCulture, "({1:0.####},*),{0:0.####}", Value, Start)
                Case RangeBehavior.UpperInclusive
                    Return String.Format(Globalization.CultureInfo.InvariantCulture, "(*,{1:0.####}],{0:0.####}", Value, [End])
                Case RangeBehavior.UpperExclusive
                    Return String.Format(Globalization.CultureInfo.InvariantCulture, "(*,{1:0.####}),{0:0.####}", Value, [End])
                ' Undefined is written as a fully inclusive range.
                Case RangeBehavior.Undefined, RangeBehavior.BothInclusive
                    Return String.Format(Globalization.CultureInfo.InvariantCulture, "[{1:0.####},{2:0.####}],{0:0.####}", Value, Start, [End])
                Case RangeBehavior.BothExclusive
                    Return String.Format(Globalization.CultureInfo.InvariantCulture, "({1:0.####},{2:0.####}),{0:0.####}", Value, Start, [End])
                Case RangeBehavior.InclusiveExclusive
                    Return String.Format(Globalization.CultureInfo.InvariantCulture, "[{1:0.####},{2:0.####}),{0:0.####}", Value, Start, [End])
                Case RangeBehavior.ExclusiveInclusive
                    Return String.Format(Globalization.CultureInfo.InvariantCulture, "({1:0.####},{2:0.####}],{0:0.####}", Value, Start, [End])
            End Select

            ' Reached only for flag combinations without a case here, such as both lower bits set.
            Return Nothing
        End Function

        ''' <summary>
        ''' Always writes both brackets and both numbers, so the row fits ParseClipboard's five
        ''' fields. For single-flag behaviors, the side without a flag is filled in with a bracket:
        ''' LowerInclusive with 0, 10 and 5 gives "[", "0", "10", ")" and "5" joined by tabs.
        ''' </summary>
        Public Function ToClipboardString() As String
            Select Case Behavior
                Case RangeBehavior.LowerInclusive
                    Return String.Format(Globalization.CultureInfo.InvariantCulture, FORMAT_CLIPBOARD, SYMBOL_INCLUSIVE_LOWER, vbTab, Start, vbTab, [End], vbTab, SYMBOL_EXCLUSIVE_UPPER, vbTab, Value)
                Case RangeBehavior.LowerExclusive
                    Return String.Format(Globalization.CultureInfo.InvariantCulture, FORMAT_CLIPBOARD, SYMBOL_EXCLUSIVE_LOWER, vbTab, Start, vbTab, [End], vbTab, SYMBOL_EXCLUSIVE_UPPER, vbTab, Value)
                Case RangeBehavior.UpperInclusive
                    Return String.Format(Globalization.CultureInfo.InvariantCulture, FORMAT_CLIPBOARD, SYMBOL_EXCLUSIVE_LOWER, vbTab, Start, vbTab, [End], vbTab, SYMBOL_INCLUSIVE_UPPER, vbTab, Value)
                Case RangeBehavior.UpperExclusive
                    Return String.Format(Globalization.CultureInfo.InvariantCulture, FORMAT_CLIPBOARD, SYMBOL_EXCLUSIVE_LOWER, vbTab, Start, vbTab, [End], vbTab, SYMBOL_EXCLUSIVE_UPPER, vbTab, Value)
                Case RangeBehavior.Undefined, RangeBehavior.BothInclusive
                    Return String.Format(Globalization.CultureInfo.InvariantCulture, FORMAT_CLIPBOARD, SYMBOL_INCLUSIVE_LOWER, vbTab, Start, vbTab, [End], vbTab, SYMBOL_INCLUSIVE_UPPER, vbTab, Value)
                Case RangeBehavior.BothExclusive
                    Return String.Format(Globalization.CultureInfo.InvariantCulture, FORMAT_CLIPBOARD, SYMBOL_EXCLUSIVE_LOWER, vbTab, Start, vbTab, [End], vbTab, SYMBOL_EXCLUSIVE_UPPER, vbTab, Value)
                Case RangeBehavior.InclusiveExclusive
                    Return String.Format(Globalization.CultureInfo.InvariantCulture, FORMAT_CLIPBOARD, SYMBOL_INCLUSIVE_LOWER, vbTab, Start, vbTab, [End], vbTab, SYMBOL_EXCLUSIVE_UPPER, vbTab, Value)
                Case RangeBehavior.ExclusiveInclusive
                    Return String.Format(Globalization.CultureInfo.InvariantCulture, FORMAT_CLIPBOARD, SYMBOL_EXCLUSIVE_LOWER, vbTab, Start, vbTab, [End], vbTab, SYMBOL_INCLUSIVE_UPPER, vbTab, Value)
            End Select

            Return Nothing
        End Function

#End Region

#Region "IEquatable and IComparable Implementation"

        ''' <summary>
        ''' Value equality on all four fields. Intersects relies on it to skip a tier itself.
        ''' </summary>
        Public Overloads Function Equals(other As Tier) As Boolean Implements IEquatable(Of Tier).Equals
            With other
                Return Start = .Start AndAlso [End] = .End AndAlso Value = .Value AndAlso Behavior = .Behavior
            End With
        End Function

        ''' <summary>
        ''' Orders by Start alone, so two tiers with the same start compare as equal.
        ''' </summary>
        Public Function CompareTo(other As Tier) As Integer Implements IComparable(Of Tier).CompareTo
            Return Start.CompareTo(other.Start)
        End Function

#End Region

    End Class

#Region "Custom Types"

    ''' <summary>
    ''' Rows of zone pairs with their amounts. GetCost uses the first row whose origin and
    ''' destination match the order's zone pair.
    ''' </summary>
    <Serializable()> _
    Public Class ZoneBasedLookupTable
        Property Items As New List(Of Item)

        <Serializable()> _
        Public Class Item
            Public Sub New(PickupZone As Guid, DeliveryZone As Guid, Amount As Double)
                Me.OriginZone = PickupZone
                Me.DestinationZone = DeliveryZone
                Me.Amount = Amount
            End Sub

            Public Property OriginZone As Guid
            Public Property DestinationZone As Guid
            Public Property Amount As Double
        End Class
    End Class

    ''' <summary>
    ''' The order's start and end zones. GetCost treats Guid.Empty in either one as unset.
    ''' </summary>
    <Serializable()> _
    Public Class ZonePair
        Sub New(StartZone As Guid, EndZone As Guid)
            _StartZone = StartZone
            _EndZone = EndZone
        End Sub

        Public Property StartZone As Guid
        Public Property EndZone As Guid
    End Class

#End Region

    ''' <summary>
    ''' Orders items by Name with String.CompareTo, which uses culture rules. Option Compare Text
    ''' affects only the string operators, so it does not apply here.
    ''' </summary>
    Public Function CompareTo(other As AccessorialItem) As Integer Implements IComparable(Of AccessorialItem).CompareTo
        Return Me.Name.CompareTo(other.Name)
    End Function

End Class
