''' <summary>
''' Records an order's cash-on-delivery details as an accessorial item: how much to collect, at
''' which stop, and in what form of payment. The properties pass values straight to private fields
''' with no checks, so zero or negative amounts are accepted.
''' </summary>
<Serializable()>
Public Class CashOnDelivery
    Inherits AccessorialItem

    Enum CODLocation
        None = 0
        OnPickUp
        OnDelivery
    End Enum

    Enum CODCollectionType
        ''' <summary>
        ''' None is -1, so a new instance's zero-initialized field reports Cash rather than None
        ''' until CollectionType is set. LocationToCollect, by contrast, starts at None (0).
        ''' </summary>
        None = -1
        Cash = 0
        Check
        CreditCard
    End Enum

#Region " Private Members "

    Private _AmountToCollect As Double
    Private _LocationToCollect As CODLocation
    Private _CollectionType As CODCollectionType

#End Region

#Region " Public Properties "

    Public Property AmountToCollect() As Double
        Get
            Return Me._AmountToCollect
        End Get
        Set(ByVal Value As Double)
            Me._AmountToCollect = Value
        End Set
    End Property

    Public Property LocationToCollect() As CODLocation
        Get
            Return Me._LocationToCollect
        End Get
        Set(ByVal Value As CODLocation)
            Me._LocationToCollect = Value
        End Set
    End Property

    Public Property CollectionType() As CODCollectionType
        Get
            Return Me._CollectionType
        End Get
        Set(ByVal Value As CODCollectionType)
            Me._CollectionType = Value
        End Set
    End Property

#End Region

End Class
