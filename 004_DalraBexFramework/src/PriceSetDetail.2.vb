''' <summary>
''' Holds one price entry of a price set: the price from one zone to another, the ID of the owning
''' set and an archived flag. PriceSet keeps a list of these, and nothing here enforces that
''' PriceSetID matches the ID of the set holding it.
''' </summary>
<Serializable()> _
Public Class PriceSetDetail

    Public Sub New()

    End Sub

    Public Property ID() As Guid
        Get
            Return _ID
        End Get
        Set(ByVal value As Guid)
            _ID = value
        End Set
    End Property
    Private _ID As Guid

    ''' <summary>
    ''' Holds whole Zone objects rather than IDs, so a detail row carries the zones' names and
    ''' postal codes along with it.
    ''' </summary>
    Public Property FromPriceSetLocation() As Zone
        Get
            Return _FromPriceSetLocation
        End Get
        Set(ByVal value As Zone)
            _FromPriceSetLocation = value
        End Set
    End Property
    Private _FromPriceSetLocation As Zone

    Public Property ToPriceSetLocation() As Zone
        Get
            Return _ToPriceSetLocation
        End Get
        Set(ByVal value As Zone)
            _ToPriceSetLocation = value
        End Set
    End Property
    Private _ToPriceSetLocation As Zone


    Public Property Price() As Double
        Get
            Return _Price
        End Get
        Set(ByVal value As Double)
            _Price = value
        End Set
    End Property
    Private _Price As Double

    Public Property PriceSetID() As Guid
        Get
            Return _PriceSetID
        End Get
        Set(ByVal value As Guid)
            _PriceSetID = value
        End Set
    End Property
    Private _PriceSetID As Guid

    Public Property Archived() As Boolean
        Get
            Return _Archived
        End Get
        Set(ByVal value As Boolean)
            _Archived = value
        End Set
    End Property
    Private _Archived As Boolean

End Class
