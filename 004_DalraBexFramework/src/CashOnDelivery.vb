''' <summary>
''' Cash-On-Delivery
''' </summary>
<Serializable()> _
Public Class CashOnDelivery
    Inherits AccessorialItem

    ''' <summary>
    ''' None is 0, so a new instance's LocationToCollect starts as None.
    ''' </summary>
    Public Enum CODLocation
        None
        OnPickUp
        OnDelivery
        PickupAndDelivery
    End Enum

    ''' <summary>
    ''' None is pinned to -1, which makes Cash 0, Check 1 and CreditCard 2. An unset _CollectionType
    ''' therefore reads as Cash, not None.
    ''' </summary>
    Public Enum CODCollectionType
        None = -1
        Cash
        Check
        CreditCard
    End Enum

    ''' <summary>
    ''' Stored exactly as given, with no check for negative or zero amounts.
    ''' </summary>
    Private _AmountToCollect As Double
    Public Property AmountToCollect() As Double
        Get
            Return _AmountToCollect
        End Get
        Set(ByVal Value As Double)
            _AmountToCollect = Value
        End Set
    End Property

    Private _LocationToCollect As CODLocation
    Public Property LocationToCollect() As CODLocation
        Get
            Return _LocationToCollect
        End Get
        Set(ByVal value As CODLocation)
            _LocationToCollect = value
        End Set
    End Property

    Private _CollectionType As CODCollectionType
    Public Property CollectionType() As CODCollectionType
        Get
            Return _CollectionType
        End Get
        Set(ByVal Value As CODCollectionType)
            _CollectionType = Value
        End Set
    End Property

End Class
