' Prices one accessorial charge from shipment measurements. Callers first copy weight, mileage,
' quantity, dimensions, zones and custom inputs onto the item with FillWithValues
' (FillGroupItemsWithValues does this for nested children), then call GetCost. GetCost picks a
' formula from Calculation, or, for a group, combines its children's costs. It then applies the
' Multiplier input, the customer adjustment and the commissionable share, and rounds the result.
' The zone table is loaded lazily: the first read of ZoneLookupTable raises
' ZoneLookupTableRequested to a single stored handler.
Imports System.ComponentModel
Imports DalraBex.Framework.CompilerExtensions

''' <summary>
''' Instances sort by Name through CompareTo. The handler field is NonSerialized, so a deserialized
''' copy has no ZoneLookupTableRequested subscriber until one is attached again.
''' </summary>
<Serializable>
Public Class AccessorialItem
	Implements IComparable(Of AccessorialItem), IComparableObject

	Public Property ID As Guid
	<ComparisonIgnore()>
	Public Property OriginalVersion As Object Implements IComparableObject.OriginalVersion
	Public Property LinkID As Guid
	Public Property LinkArchived As Boolean = False
	Public Property Name As String
	Public Property Selected As Boolean
	Public Property Required As Boolean
	Public Property Type As AccessorialTypes
	Public Property SelectedEndPoint As EndPoint
	''' <summary>
	''' Both range bounds are exclusive. For example, with lower 10 and upper 50, a weight of
	''' exactly 10 or 50 is out of range and gives no overage charge.
	''' </summary>
	Public Property ApplicableRangeLower As Double
	Public Property ApplicableRangeUpper As Double
	''' <summary>
	''' In incremental calculations this is subtracted from the input before dividing by
	''' IncrementalStep. For Dimensions it is instead a divisor of the volume, and 0 is treated as
	''' 1.
	''' </summary>
	Public Property CalculatedThreshold As Double
	''' <summary>
	''' Depending on Calculation, this is a flat amount, a percentage of BasePrice, or an amount per
	''' step. For AdHocCharge items GetCost returns it unchanged.
	''' </summary>
	Public Property Value As Double
	Public Property Calculation As CalculationTypes
	''' <summary>
	''' Defaults to 1. GetCost treats 0 as 1, so the step division can never divide by zero.
	''' </summary>
	Public Property IncrementalStep As Double = 1
	Public Property Input As InputField

	''' <summary>
	''' Defaults to None, which matches no case in GetCost's multiplier block, so the computed cost
	''' is left as it is.
	''' </summary>
	Public Property Multiplier As InputField = InputField.None

	Public Property Category As PriceSetTypes.PriceSetType

	<ComparisonIgnore()>
	Public Property Quantity As Integer
	<ComparisonIgnore()>
	Public Property Weight As Double
	<ComparisonIgnore()>
	Public Property Mileage As Double
	<ComparisonIgnore()>
	Public Property DeclaredValue As Double
	<ComparisonIgnore()>
	Public Property Height As Double
	<ComparisonIgnore()>
	Public Property Width As Double
	<ComparisonIgnore()>
	Public Property Depth As Double


	''' <summary>
	''' FillWithValues replaces this with the caller's dictionary reference, so every item in a
	''' filled group shares one dictionary. Each item reads only the entry keyed by its own ID.
	''' </summary>
	Public Property CustomInputList As Dictionary(Of Guid, Double) = New Dictionary(Of Guid, Double)

	<ComparisonIgnore()>
	Public Property TotalVolume As Double

	Public Property CustomInput As Double
	<ComparisonIgnore()>
	Public Property BasePrice As Double
	Public Property Archived As Boolean
	Public Property IsGroup As Boolean
	''' <summary>
	''' Read only when IsGroup is true. Children may be groups themselves; they are filled and
	''' priced recursively.
	''' </summary>
	Public Property GroupItems As List(Of AccessorialItem) = New List(Of AccessorialItem)

	''' <summary>
	''' Percentage of a positive cost kept when ReturnCommissionableAmount is set. The default of
	''' 100 leaves the cost unchanged.
	''' </summary>
	Public Property Commissionable As Double = 100
	''' <summary>
	''' Returned by GetCost(True) for every type except AdHocCharge. After that only the commission
	''' share and rounding are applied.
	''' </summary>
	Public Property CachedPrice As Double

	Public Property BasePriceForFlatPercentage As String

	Public Property CalculationIndex As Integer

	Public Property ZoneLookupTableID As Guid

	''' <summary>
	''' Starts as an empty table, so the getter returns Nothing only if Nothing is assigned through
	''' the setter.
	''' </summary>
	Private _ZoneLookupTable As New ZoneBasedLookupTable
	''' <summary>
	''' Set after the first read whether or not a handler is attached. The table is requested at
	''' most once per instance, so attach the handler before the first read.
	''' </summary>
	Private zoneLookupTableInitialized As Boolean = False

	<NonSerialized()>
	Private handler As EventHandler(Of ZLTEventArgs)

	''' <summary>
	''' The first read raises ZoneLookupTableRequested with the stored ZoneLookupTableID. The
	''' handler gets this item as sender, and whatever it assigns through the setter is what the
	''' getter then returns.
	''' </summary>
	Public Property ZoneLookupTable As ZoneBasedLookupTable
		Get
			If Not zoneLookupTableInitialized Then
				RaiseEvent ZoneLookupTableRequested(Me, New ZLTEventArgs(_ZoneLookupTableID))
				zoneLookupTableInitialized = True
			End If

			Return _ZoneLookupTable
		End Get
		Set(ByVal value As ZoneBasedLookupTable)
			_ZoneLookupTable = value
		End Set
	End Property

	''' <summary>
	''' Holds one subscriber only. AddHandler replaces any earlier handler, and RemoveHandler clears
	''' the stored handler whichever delegate is passed.
	''' </summary>
	Public Custom Event ZoneLookupTableRequested As EventHandler(Of ZLTEventArgs)
		AddHandler(ByVal value As EventHandler(Of ZLTEventArgs))
			handler = value
		End AddHandler
		RemoveHandler(ByVal value As EventHandler(Of ZLTEventArgs))
			handler = Nothing
		End RemoveHandler
		RaiseEvent(ByVal sender As Object, ByVal e As ZLTEventArgs)
			If handler IsNot Nothing Then
				handler.Invoke(sender, e)
			End If
		End RaiseEvent
	End Event

	''' <summary>
	''' Carries the ID of the wanted zone table to the handler, because the table object itself is
	''' not loaded yet.
	''' </summary>
	Public Class ZLTEventArgs
		Inherits EventArgs

		Public ZoneLookupTableID As Guid
		Public Sub New(ByVal zltID As Guid)
			ZoneLookupTableID = zltID
		End Sub
	End Class

	''' <summary>
	''' Origin and destination zones matched against the lookup table when Multiplier is
	''' ZoneLookupTable.
	''' </summary>
	<ComparisonIgnore()>
	Public Property Zones As ZonePair

	'If the value is set then GetCost will use the value of this property
	'in case a value is not found in the lookup table
	Public Property ZoneLookupTableDefaultValue As Nullable(Of Decimal)

	Public Property LastModified As DateTime
	Public Property LastModifiedBy As Guid
	Public Property SyncVersion As Int64

	''' <summary>
	''' Only the four overage calculations are limited by range; every other calculation applies.
	''' The group path in GetCost uses this to skip children. For example, with Input Weight and
	''' range 0 to 100, a weight of 100 does not apply. With Input None the field value is 0, so the
	''' item applies only when lower &lt; 0 &lt; upper.
	''' </summary>
	<ComparisonIgnore()>
	Public ReadOnly Property Applies() As Boolean
		Get

			Select Case Calculation
				Case CalculationTypes.IncrementalOverageAmount, CalculationTypes.IncrementalOveragePercentage, CalculationTypes.FlatOverageAmount, CalculationTypes.FlatOveragePercentage
					If GetFieldValue(Input) > ApplicableRangeLower And GetFieldValue(Input) < ApplicableRangeUpper Then
						Return True
					End If
					Return False
				Case Else
					Return True
			End Select

		End Get
	End Property

	''' <summary>
	''' Maps an InputField to the matching measurement. Dimensions reads TotalVolume through Volume.
	''' ZoneLookupTable, None and any other value give 0.
	''' </summary>
	Private Function GetFieldValue(ByVal input As InputField) As Double
		Select Case input
			Case InputField.BasePrice
				Return Me.BasePrice
			Case InputField.Custom
				Return Me.CustomInput
			Case InputField.DeclaredValue
				Return Me.DeclaredValue
			Case InputField.Depth
				Return Me.Depth
			Case InputField.Dimensions
				Return Me.Volume
			Case InputField.Height
				Return Me.Height
			Case InputField.Mileage
				Return Me.Mileage
			Case InputField.Quantity
				Return Me.Quantity
			Case InputField.Weight
				Return Me.Weight
			Case InputField.Width
				Return Me.Width
			Case Else
				Return 0
		End Select
	End Function

	''' <summary>
	''' Uses Decimal arithmetic throughout and returns a rounded Double. Order of steps: base cost
	''' (cached, group or formula), then Multiplier, then the customer adjustment percentage, then
	''' the commissionable share, then rounding.
	''' </summary>
	Public Function GetCost(ByVal UseCachedPrice As Boolean, Optional ByVal ReturnCommissionableAmount As Boolean = False, Optional ByVal CustomerAdjustmentPercentage As Decimal = 0) As Double
		Dim returnValue As Decimal = 0

		' The cached path skips the formula, the multiplier and the customer adjustment; only
		' commission and rounding follow.
		If UseCachedPrice Then
			If Me.Type = AccessorialTypes.AdHocCharge Then
				returnValue = Me.Value.ToDecimal()
			Else
				returnValue = Me.CachedPrice.ToDecimal()
			End If
		Else

			' Children first receive this item's measurements. The first applicable child sets the
			' starting value and later applicable children are combined with it by Calculation; an
			' unrecognised calculation acts as largest. For example, child costs 5, 8 and 3 give 8
			' for largest, 3 for smallest and 16 for sum. If no child applies, the result is 0.
			If IsGroup Then
				Dim firstItemInGroup As Boolean = True
				Dim tempValue As Decimal

				Dim iAccItem As AccessorialItem = Me

				FillGroupItemsWithValues(iAccItem, Me._CustomInputList)

				For Each AccItem In Me._GroupItems
					If firstItemInGroup Then
						If AccItem.Applies Then
							' Children are priced without the customer adjustment, so it is
							' applied once, to the combined group value, further down. Each
							' child's result is already rounded before it is combined.
							returnValue = AccItem.GetCost(UseCachedPrice, ReturnCommissionableAmount).ToDecimal()
							firstItemInGroup = False
						End If
					Else
						If AccItem.Applies Then
							tempValue = AccItem.GetCost(UseCachedPrice, ReturnCommissionableAmount).ToDecimal()

							Select Case _Calculation
								Case CalculationTypes.GroupLargestValue
									If tempValue > returnValue Then
										returnValue = tempValue
									End If
								Case CalculationTypes.GroupSmallestValue
									If tempValue < returnValue Then
										returnValue = tempValue
									End If
								Case CalculationTypes.GroupSum
									returnValue += tempValue
								Case Else
									If tempValue > returnValue Then
										returnValue = tempValue
									End If
							End Select
						End If
					End If
				Next

			Else
				' AdHocCharge ignores Calculation and ranges and always yields Value.
				If Me.Type = AccessorialTypes.AdHocCharge Then
					returnValue = Me.Value.ToDecimal()
				Else
					' In the overage branches the charge is Value only while the chosen input lies
					' strictly inside the range, otherwise 0. An Input not listed, such as None or
					' ZoneLookupTable, also leaves 0.
					Select Case Me.Calculation
						Case CalculationTypes.FlatAmount
							returnValue = Me.Value.ToDecimal()
						Case CalculationTypes.FlatOverageAmount
							Select Case Me.Input
								Case InputField.Quantity
									If Me.Quantity > Me.ApplicableRangeLower And Me.Quantity < Me.ApplicableRangeUpper Then
										returnValue = Me.Value.ToDecimal()
									End If
								Case InputField.Weight
									If Me.Weight > Me.ApplicableRangeLower And Me.Weight < Me.ApplicableRangeUpper Then
										returnValue = Me.Value.ToDecimal()
									End If
								Case InputField.Mileage
									If Me.Mileage > Me.ApplicableRangeLower And Me.Mileage < Me.ApplicableRangeUpper Then
										returnValue = Me.Value.ToDecimal()
									End If
								Case InputField.DeclaredValue
									If Me.DeclaredValue > Me.ApplicableRangeLower And Me.DeclaredValue < Me.ApplicableRangeUpper Then
										returnValue = Me.Value.ToDecimal()
									End If
								Case InputField.BasePrice
									If Me.BasePrice > Me.ApplicableRangeLower And Me.BasePrice < Me.ApplicableRangeUpper Then
										returnValue = Me.Value.ToDecimal()
									End If
								Case InputField.Height
									If Me.Height > Me.ApplicableRangeLower And Me.Height < Me.ApplicableRangeUpper Then
										returnValue = Me.Value.ToDecimal()
									End If
								Case InputField.Width
									If Me.Width > Me.ApplicableRangeLower And Me.Width < Me.ApplicableRangeUpper Then
										returnValue = Me.Value.ToDecimal()
									End If
								Case InputField.Depth
									If Me.Depth > Me.ApplicableRangeLower And Me.Depth < Me.ApplicableRangeUpper Then
										returnValue = Me.Value.ToDecimal()
									End If
								Case InputField.Dimensions
									If Me.Volume > Me.ApplicableRangeLower And Me.Volume < Me.ApplicableRangeUpper Then
										returnValue = Me.Value.ToDecimal()
									End If
								Case InputField.Custom
									If Me._CustomInput > Me.ApplicableRangeLower And Me._CustomInput < Me.ApplicableRangeUpper Then
										returnValue = Me.Value.ToDecimal()
									End If
							End Select
						' Charges Value percent of BasePrice when in range. For example, Value 10
						' and BasePrice 200 give 20.
						Case CalculationTypes.FlatOveragePercentage
							Select Case Me.Input
								Case InputField.Quantity
									If Me.Quantity > Me.ApplicableRangeLower And Me.Quantity < Me.ApplicableRangeUpper Then
										returnValue = Me.Value.ToDecimal() / 100 * Me.BasePrice.ToDecimal()
									End If
								Case InputField.Weight
									If Me.Weight > Me.ApplicableRangeLower And Me.Weight < Me.ApplicableRangeUpper Then
										returnValue = Me.Value.ToDecimal() / 100 * Me.BasePrice.ToDecimal()
									End If
								Case InputField.Mileage
									If Me.Mileage > Me.ApplicableRangeLower And Me.Mileage < Me.ApplicableRangeUpper Then
										returnValue = Me.Value.ToDecimal() / 100 * Me.BasePrice.ToDecimal()
									End If
								Case InputField.DeclaredValue
									If Me.DeclaredValue > Me.ApplicableRangeLower And Me.DeclaredValue < Me.ApplicableRangeUpper Then
										returnValue = Me.Value.ToDecimal() / 100 * Me.BasePrice.ToDecimal()
									End If
								Case InputField.BasePrice
									If Me.BasePrice > Me.ApplicableRangeLower And Me.BasePrice < Me.ApplicableRangeUpper Then
										returnValue = Me.Value.ToDecimal() / 100 * Me.BasePrice.ToDecimal()
									End If
								Case InputField.Height
									If Me.Height > Me.ApplicableRangeLower And Me.Height < Me.ApplicableRangeUpper Then
										returnValue = Me.Value.ToDecimal() / 100 * Me.BasePrice.ToDecimal()
									End If
								Case InputField.Width
									If Me.Width > Me.ApplicableRangeLower And Me.Width < Me.ApplicableRangeUpper Then
										returnValue = Me.Value.ToDecimal() / 100 * Me.BasePrice.ToDecimal()
									End If
								Case InputField.Depth
									If Me.Depth > Me.ApplicableRangeLower And Me.Depth < Me.ApplicableRangeUpper Then
										returnValue = Me.Value.ToDecimal() / 100 * Me.BasePrice.ToDecimal()
									End If
								Case InputField.Dimensions
									If Me.Volume > Me.ApplicableRangeLower And Me.Volume < Me.ApplicableRangeUpper Then
										returnValue = Me.Value.ToDecimal() / 100 * Me.BasePrice.ToDecimal()
									End If
								Case InputField.Custom
									If Me._CustomInput > Me.ApplicableRangeLower And Me._CustomInput < Me.ApplicableRangeUpper Then
										returnValue = Me.Value.ToDecimal() / 100 * Me.BasePrice.ToDecimal()
									End If
							End Select
						' No range check here; the percentage of BasePrice always applies.
						Case CalculationTypes.FlatPercentage
							returnValue = Me.Value.ToDecimal() / 100 * Me.BasePrice.ToDecimal()


						' Charge is Value × ceiling((input − threshold) / step). For example,
						' Value 2, weight 23, threshold 10 and step 5 give 13 / 5 = 2.6, rounded
						' up to 3 steps, so 6.
						Case CalculationTypes.IncrementalOverageAmount
							Dim calcStepValueDec = If(IncrementalStep = 0, 1, IncrementalStep.ToDecimal())

							Select Case Me.Input
								Case InputField.Quantity
									If Me.Quantity > Me.ApplicableRangeLower And Me.Quantity < Me.ApplicableRangeUpper Then
										returnValue = Me.Value.ToDecimal() * Math.Ceiling((CDec(Me.Quantity) - Me.CalculatedThreshold.ToDecimal()) / calcStepValueDec)
									End If
								Case InputField.Weight
									If Me.Weight > Me.ApplicableRangeLower And Me.Weight < Me.ApplicableRangeUpper Then
										returnValue = Me.Value.ToDecimal() * Math.Ceiling((Me.Weight.ToDecimal() - Me.CalculatedThreshold.ToDecimal()) / calcStepValueDec)
									End If
								Case InputField.Mileage
									If Me.Mileage > Me.ApplicableRangeLower And Me.Mileage < Me.ApplicableRangeUpper Then
										returnValue = Me.Value.ToDecimal() * Math.Ceiling((Me.Mileage.ToDecimal() - Me.CalculatedThreshold.ToDecimal()) / calcStepValueDec)
									End If
								Case InputField.DeclaredValue
									If Me.DeclaredValue > Me.ApplicableRangeLower And Me.DeclaredValue < Me.ApplicableRangeUpper Then
										returnValue = Me.Value.ToDecimal() * Math.Ceiling((Me.DeclaredValue.ToDecimal() - Me.CalculatedThreshold.ToDecimal()) / calcStepValueDec)
									End If
								Case InputField.BasePrice
									If Me.BasePrice > Me.ApplicableRangeLower And Me.BasePrice < Me.ApplicableRangeUpper Then
										returnValue = Me.Value.ToDecimal() * Math.Ceiling((Me.BasePrice.ToDecimal() - Me.CalculatedThreshold.ToDecimal()) / calcStepValueDec)
									End If
								Case InputField.Height
									If Me.Height > Me.ApplicableRangeLower And Me.Height < Me.ApplicableRangeUpper Then
										returnValue = Me.Value.ToDecimal() * Math.Ceiling((Me.Height.ToDecimal() - Me.CalculatedThreshold.ToDecimal()) / calcStepValueDec)
									End If
								Case InputField.Width
									If Me.Width > Me.ApplicableRangeLower And Me.Width < Me.ApplicableRangeUpper Then
										returnValue = Me.Value.ToDecimal() * Math.Ceiling((Me.Width.ToDecimal() - Me.CalculatedThreshold.ToDecimal()) / calcStepValueDec)
									End If
								Case InputField.Depth
									If Me.Depth > Me.ApplicableRangeLower And Me.Depth < Me.ApplicableRangeUpper Then
										returnValue = Me.Value.ToDecimal() * Math.Ceiling((Me.Depth.ToDecimal() - Me.CalculatedThreshold.ToDecimal()) / calcStepValueDec)
									End If
								Case InputField.Dimensions
									If Me.Volume > Me.ApplicableRangeLower And Me.Volume < Me.ApplicableRangeUpper Then
										' Volume is divided by the threshold instead of reduced by
										' it. For example, volume 30, threshold 12 and step 1 give
										' 2.5, rounded up to 3, so the charge is 3 × Value.
										returnValue = Me.Value.ToDecimal() * Math.Ceiling((Me.Volume().ToDecimal() / If(Me.CalculatedThreshold.ToDecimal() <> 0, Me.CalculatedThreshold.ToDecimal(), 1)) / calcStepValueDec)
									End If
								Case InputField.Custom
									If Me._CustomInput > Me.ApplicableRangeLower And Me._CustomInput < Me.ApplicableRangeUpper Then
										returnValue = Me.Value.ToDecimal() * Math.Ceiling((Me._CustomInput.ToDecimal() - Me.CalculatedThreshold.ToDecimal()) / calcStepValueDec)
									End If
							End Select
						' Same step count as the amount version, but each step is Value percent of
						' BasePrice. For example, Value 5, 3 steps and BasePrice 100 give 15.
						Case CalculationTypes.IncrementalOveragePercentage
							Dim calcStepValueDec = If(IncrementalStep = 0, 1, IncrementalStep.ToDecimal())

							Select Case Me.Input
								Case InputField.Quantity
									If Me.Quantity > Me.ApplicableRangeLower And Me.Quantity < Me.ApplicableRangeUpper Then
										returnValue = Me.Value.ToDecimal() * Math.Ceiling((CDec(Me.Quantity) - Me.CalculatedThreshold.ToDecimal()) / calcStepValueDec) / 100 * Me.BasePrice.ToDecimal()
									End If
								Case InputField.Weight
									If Me.Weight > Me.ApplicableRangeLower And Me.Weight < Me.ApplicableRangeUpper Then
										returnValue = Me.Value.ToDecimal() * Math.Ceiling((Me.Weight.ToDecimal() - Me.CalculatedThreshold.ToDecimal()) / calcStepValueDec) / 100 * Me.BasePrice.ToDecimal()
									End If
								Case InputField.Mileage
									If Me.Mileage > Me.ApplicableRangeLower And Me.Mileage < Me.ApplicableRangeUpper Then
										returnValue = Me.Value.ToDecimal() * Math.Ceiling((Me.Mileage.ToDecimal() - Me.CalculatedThreshold.ToDecimal()) / calcStepValueDec) / 100 * Me.BasePrice.ToDecimal()
									End If
								Case InputField.DeclaredValue
									If Me.DeclaredValue > Me.ApplicableRangeLower And Me.DeclaredValue < Me.ApplicableRangeUpper Then
										returnValue = Me.Value.ToDecimal() * Math.Ceiling((Me.DeclaredValue.ToDecimal() - Me.CalculatedThreshold.ToDecimal()) / calcStepValueDec) / 100 * Me.BasePrice.ToDecimal()
									End If
								Case InputField.BasePrice
									If Me.BasePrice > Me.ApplicableRangeLower And Me.BasePrice < Me.ApplicableRangeUpper Then
										returnValue = Me.Value.ToDecimal() * Math.Ceiling((Me.BasePrice.ToDecimal() - Me.CalculatedThreshold.ToDecimal()) / calcStepValueDec) / 100 * Me.BasePrice.ToDecimal()
									End If
								Case InputField.Height
									If Me.Height > Me.ApplicableRangeLower And Me.Height < Me.ApplicableRangeUpper Then
										returnValue = Me.Value.ToDecimal() * Math.Ceiling((Me.Height.ToDecimal() - Me.CalculatedThreshold.ToDecimal()) / calcStepValueDec) / 100 * Me.BasePrice.ToDecimal()
									End If
								Case InputField.Width
									If Me.Width > Me.ApplicableRangeLower And Me.Width < Me.ApplicableRangeUpper Then
										returnValue = Me.Value.ToDecimal() * Math.Ceiling((Me.Width.ToDecimal() - Me.CalculatedThreshold.ToDecimal()) / calcStepValueDec) / 100 * Me.BasePrice.ToDecimal()
									End If
								Case InputField.Depth
									If Me.Depth > Me.ApplicableRangeLower And Me.Depth < Me.ApplicableRangeUpper Then
										returnValue = Me.Value.ToDecimal() * Math.Ceiling((Me.Depth.ToDecimal() - Me.CalculatedThreshold.ToDecimal()) / calcStepValueDec) / 100 * Me.BasePrice.ToDecimal()
									End If
								Case InputField.Dimensions
									If Me.Volume > Me.ApplicableRangeLower And Me.Volume < Me.ApplicableRangeUpper Then
										returnValue = Me.Value.ToDecimal() * Math.Ceiling((Me.Volume().ToDecimal() / If(Me.CalculatedThreshold.ToDecimal() <> 0, Me.CalculatedThreshold.ToDecimal(), 1)) / calcStepValueDec) / 100 * Me.BasePrice.ToDecimal()
									End If
								Case InputField.Custom
									If Me._CustomInput > Me.ApplicableRangeLower And Me._CustomInput < Me.ApplicableRangeUpper Then
										returnValue = Me.Value.ToDecimal() * Math.Ceiling((Me._CustomInput.ToDecimal() - Me.CalculatedThreshold.ToDecimal()) / calcStepValueDec) / 100 * Me.BasePrice.ToDecimal()
									End If
							End Select
					End Select
				End If
			End If

			' Also applied to group and AdHocCharge results. A zero multiplier input leaves the
			' value unchanged instead of zeroing it. For example, a cost of 4 with Quantity 3
			' becomes 12, but with Quantity 0 it stays 4.
			Select Case Me.Multiplier
				Case InputField.Quantity
					If Me.Quantity = 0 Then
						'Do nothing, zero qty is not valid
					Else
						returnValue = returnValue * CDec(Me.Quantity)
					End If
				Case InputField.BasePrice
					If Me.BasePrice = 0 Then
						'Do nothing, 0 basePrice is not valid
					Else
						returnValue = returnValue * Me.BasePrice.ToDecimal()
					End If
				Case InputField.Custom
					If Me.CustomInput = 0 Then
						'Do nothing, 0 custom input is not valid
					Else
						returnValue = returnValue * Me.CustomInput.ToDecimal()
					End If
				Case InputField.DeclaredValue
					If Me.DeclaredValue = 0 Then
						'Do nothing, 0 declared value is not valid
					Else
						returnValue = returnValue * Me.DeclaredValue.ToDecimal()
					End If
				Case InputField.Depth
					If Me.Depth = 0 Then
						'Do nothing, 0 depth is not valid
					Else
						returnValue = returnValue * Me.Depth.ToDecimal()
					End If
				Case InputField.Dimensions
					If Me.Volume = 0 Then
						'Do nothing, 0 volume is not valid
					Else
						returnValue = returnValue * Me.Volume().ToDecimal()
					End If
				Case InputField.Height
					If Me.Height = 0 Then
						'Do nothing, 0 height is not valid
					Else
						returnValue = returnValue * Me.Height.ToDecimal()
					End If
				Case InputField.Mileage
					If Me.Mileage = 0 Then
						'Do nothing, 0 mileage is not valid
					Else
						returnValue = returnValue * Me.Mileage.ToDecimal()
					End If
				Case InputField.Weight
					If Me.Weight = 0 Then
						'Do nothing, 0 weight is not valid
					Else
						returnValue = returnValue * Me.Weight.ToDecimal()
					End If
				Case InputField.Width
					If Me.Width = 0 Then
						'Do nothing, 0 width is not valid
					Else
						returnValue = returnValue * Me.Width.ToDecimal()
					End If
				' Reads the _ZoneLookupTable field directly, so this never raises
				' ZoneLookupTableRequested. The table must already have been read through the
				' ZoneLookupTable property or assigned. If Zones or the table is Nothing, the
				' value is unchanged.
				Case InputField.ZoneLookupTable

					If Me._Zones IsNot Nothing Then
						' For Guid, comparing with Nothing tests against Guid.Empty. If either
						' zone is empty, only the default value can apply.
						If Me._Zones.StartZone <> Nothing And Me._Zones.EndZone <> Nothing Then

							If Me._ZoneLookupTable IsNot Nothing Then

								' Find returns the first item whose origin and destination both
								' match, so later duplicate pairs are ignored.
								Dim ZoneItem As ZoneBasedLookupTable.Item = Me._ZoneLookupTable.Items.Find(Function(i) i.OriginZone = Me._Zones.StartZone And i.DestinationZone = Me._Zones.EndZone)

								If ZoneItem IsNot Nothing Then
									returnValue = returnValue * ZoneItem.Amount.ToDecimal()
								Else
									If ZoneLookupTableDefaultValue.HasValue Then
										returnValue = returnValue * ZoneLookupTableDefaultValue.Value
									End If
								End If
							End If
						Else
							If ZoneLookupTableDefaultValue.HasValue Then
								returnValue = returnValue * ZoneLookupTableDefaultValue.Value
							End If
						End If
					End If

			End Select
		End If

		' Only the computed path is adjusted, and AdHocCharge and Tax are exempt. For example, 50
		' with 10 becomes 55, and with −20 becomes 40.
		If Not UseCachedPrice Then
			If CustomerAdjustmentPercentage <> 0D Then
				Select Case Me.Type
					Case AccessorialTypes.AdHocCharge, AccessorialTypes.Tax
						'Not affected by the customer adjustment
					Case Else
						returnValue = returnValue + (returnValue * (CustomerAdjustmentPercentage / 100))
				End Select
			End If
		End If

		' Only positive values are scaled. For example, 55 with Commissionable 40 gives 22, while
		' a negative or zero cost is returned whole.
		If ReturnCommissionableAmount Then
			If (returnValue > 0) Then
				returnValue = returnValue * (_Commissionable.ToDecimal() / 100)
			Else
				'Do nothing
			End If
		End If

		' The number of decimal places comes from the installed UI culture's currency format, so
		' results can differ between machines. With 2 digits, 2.345 rounds away from zero to 2.35.
		returnValue = Math.Round(returnValue, My.Computer.Info.InstalledUICulture.NumberFormat.CurrencyDecimalDigits, MidpointRounding.AwayFromZero)
		Return Convert.ToDouble(returnValue)
	End Function

	''' <summary>
	''' Returns the stored TotalVolume rather than computing it from Height, Width and Depth.
	''' </summary>
	Private Function Volume() As Double
		Return TotalVolume
	End Function

	''' <summary>
	''' Copies this instance's own measurements, not accItem's, into every child of accItem, then
	''' recurses. Every descendant therefore ends up with the top-level item's values.
	''' </summary>
	Public Sub FillGroupItemsWithValues(ByRef accItem As AccessorialItem, ByVal customInputValues As Dictionary(Of Guid, Double))
		If accItem.IsGroup Then
			For Each groupAccItem In accItem.GroupItems
				Dim iAccItem As AccessorialItem = groupAccItem

				AccessorialItem.FillWithValues(iAccItem, _Weight, _Mileage, _Quantity, _Height, _Width, _Depth, _DeclaredValue, _BasePrice, _Zones, _TotalVolume, customInputValues)

				FillGroupItemsWithValues(iAccItem, customInputValues)
			Next
		End If
	End Sub

	''' <summary>
	''' Overwrites every measurement on accItem. CustomInputList takes the same dictionary
	''' reference, not a copy. CustomInput changes only when the dictionary has a key equal to the
	''' item's ID; otherwise, or when the dictionary is Nothing, the previous CustomInput is kept.
	''' </summary>
	Public Shared Sub FillWithValues(ByRef accItem As AccessorialItem, ByVal weight As Double, ByVal mileage As Double, ByVal quantity As Integer, ByVal height As Double, ByVal width As Double, ByVal depth As Double, ByVal declaredValue As Double, ByVal basePrice As Double, ByVal zones As AccessorialItem.ZonePair,
												ByVal totalVolume As Double, ByVal customInputValues As Dictionary(Of Guid, Double))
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
			.CustomInputList = customInputValues
		End With

		If customInputValues IsNot Nothing Then
			' Dictionary keys are unique, so at most one entry matches the item's ID.
			For Each customInput As KeyValuePair(Of Guid, Double) In customInputValues
				If customInput.Key = accItem.ID Then
					accItem.CustomInput = customInput.Value
				End If
			Next
		End If
	End Sub

	Public Overrides Function ToString() As String
		Return _Name
	End Function

	Public Enum AccessorialTypes
		Other
		SignatureCapture
		CashOnDelivery
		Mileage
		AdHocCharge
		Tax
	End Enum

	''' <summary>
	''' Group calculations start at 100, apart from the single-item formulas. They are read only in
	''' GetCost's group branch.
	''' </summary>
	Public Enum CalculationTypes
		FlatAmount
		FlatPercentage
		FlatOverageAmount
		FlatOveragePercentage
		IncrementalOverageAmount
		IncrementalOveragePercentage
		GroupLargestValue = 100
		GroupSmallestValue = 101
		GroupSum = 102
	End Enum

	Public Enum EndPoint
		None
		Pickup
		Delivery
		PickupAndDelivery
	End Enum

	''' <summary>
	''' None is −1, so Weight is 0 and is the value an unassigned InputField property holds, such as
	''' Input on a new item.
	''' </summary>
	Public Enum InputField
		None = -1
		Weight
		Quantity
		Mileage
		Dimensions
		Custom
		DeclaredValue
		BasePrice
		Height
		Width
		Depth
		ZoneLookupTable
	End Enum

	Public Sub New()
	End Sub

	''' <summary>
	''' A list of origin, destination and amount rows used as the multiplier when Multiplier is
	''' ZoneLookupTable.
	''' </summary>
	<Serializable()>
	Public Class ZoneBasedLookupTable
		Private _Items As List(Of Item) = New List(Of Item)
		Public Property Items() As List(Of Item)
			Get
				Return _Items
			End Get
			Set(ByVal value As List(Of Item))
				_Items = value
			End Set
		End Property

		<Serializable()>
		Public Class Item
			Private _OriginZone As Guid
			Private _DestinationZone As Guid
			Private _Amount As Double

			''' <summary>
			''' PickupZone is stored as OriginZone and DeliveryZone as DestinationZone. GetCost
			''' matches these against ZonePair.StartZone and EndZone.
			''' </summary>
			Public Sub New(ByVal PickupZone As Guid, ByVal DeliveryZone As Guid, ByVal Amount As Double)
				_OriginZone = PickupZone
				_DestinationZone = DeliveryZone
				_Amount = Amount
			End Sub

			Public Property OriginZone() As Guid
				Get
					Return _OriginZone
				End Get
				Set(ByVal value As Guid)
					_OriginZone = value
				End Set
			End Property
			Public Property DestinationZone() As Guid
				Get
					Return _DestinationZone
				End Get
				Set(ByVal value As Guid)
					_DestinationZone = value
				End Set
			End Property
			Public Property Amount() As Double
				Get
					Return _Amount
				End Get
				Set(ByVal value As Double)
					_Amount = value
				End Set
			End Property
		End Class
	End Class

	<Serializable()>
	Public Class ZonePair
		Private _StartZone, _EndZone As Guid

		Public Sub New(ByVal StartZone As Guid, ByVal EndZone As Guid)
			_StartZone = StartZone
			_EndZone = EndZone
		End Sub

		Public Property StartZone() As Guid
			Get
				Return _StartZone
			End Get
			Set(ByVal value As Guid)
				_StartZone = value
			End Set
		End Property

		Public Property EndZone() As Guid
			Get
				Return _EndZone
			End Get
			Set(ByVal value As Guid)
				_EndZone = value
			End Set
		End Property
	End Class

	''' <summary>
	''' Uses the culture-sensitive String.CompareTo on Name. A Nothing Name on this item, or a
	''' Nothing other, raises NullReferenceException.
	''' </summary>
	Public Function CompareTo(ByVal other As AccessorialItem) As Integer Implements System.IComparable(Of AccessorialItem).CompareTo
		Return Me.Name.CompareTo(other.Name)
	End Function
End Class
