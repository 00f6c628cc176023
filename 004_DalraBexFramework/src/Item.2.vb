' Two serializable records describe a shipment piece. Item carries identity, tracking, size,
' weight and audit fields. ItemState carries the pickup and arrival times, the assigned driver,
' the accessorial charges, the location and the time until due. ItemState creates its Location
' eagerly but leaves Accessorials and AssignedDriver as Nothing. Item gives none of its strings an
' initial value. Neither class derives any field from another; every value is stored exactly as
' assigned.
Imports System.Data.SqlServerCe
Imports System.Data.SqlClient


''' <summary>
''' Every DateTime here starts at DateTime.MinValue, which is the only sign that a time was never
''' set. Serializing this class also requires User, AccessorialItem and Destination to be
''' serializable.
''' </summary>
<Serializable()> _
Public Class ItemState

    Private _PreferredPickupTime As DateTime
    Public Property PreferredPickupTime() As DateTime
        Get
            Return _PreferredPickupTime
        End Get
        Set(ByVal value As DateTime)
            _PreferredPickupTime = value
        End Set
    End Property

    Private _ActualPickupTime As DateTime
    Public Property ActualPickupTime() As DateTime
        Get
            Return _ActualPickupTime
        End Get
        Set(ByVal value As DateTime)
            _ActualPickupTime = value
        End Set
    End Property

    Private _ActualDeliveryTime As DateTime
    Public Property ActualDeliveryTime() As DateTime
        Get
            Return _ActualDeliveryTime
        End Get
        Set(ByVal value As DateTime)
            _ActualDeliveryTime = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing until a driver is assigned, so readers must check for Nothing before using it.
    ''' </summary>
    Private _AssignedDriver As User
    Public Property AssignedDriver() As User
        Get
            Return _AssignedDriver
        End Get
        Set(ByVal value As User)
            _AssignedDriver = value
        End Set
    End Property

    ''' <summary>
    ''' Earliest, latest and preferred arrival are separate values with no checks between them, so
    ''' any ordering among them is up to the caller.
    ''' </summary>
    Private _EarliestArrivalTime As DateTime
    Public Property EarliestArrivalTime() As DateTime
        Get
            Return _EarliestArrivalTime
        End Get
        Set(ByVal value As DateTime)
            _EarliestArrivalTime = value
        End Set
    End Property

    Private _LatestArrivalTime As DateTime
    Public Property LatestArrivalTime() As DateTime
        Get
            Return _LatestArrivalTime
        End Get
        Set(ByVal value As DateTime)
            _LatestArrivalTime = value
        End Set
    End Property

    Private _PreferredArrivalTime As DateTime
    Public Property PreferredArrivalTime() As DateTime
        Get
            Return _PreferredArrivalTime
        End Get
        Set(ByVal value As DateTime)
            _PreferredArrivalTime = value
        End Set
    End Property

    ''' <summary>
    ''' This field has no initializer, so it is Nothing on a new ItemState. A caller must assign a
    ''' list before adding to it.
    ''' </summary>
    Private _Accessorials As List(Of AccessorialItem)
    Public Property Accessorials() As List(Of AccessorialItem)
        Get
            Return _Accessorials
        End Get
        Set(ByVal value As List(Of AccessorialItem))
            _Accessorials = value
        End Set
    End Property

    ''' <summary>
    ''' Created eagerly. The new Destination starts with "" in every string field, so its formatting
    ''' methods work on an untouched ItemState.
    ''' </summary>
    Private _Location As New Destination
    Public Property Location() As Destination
        Get
            Return _Location
        End Get
        Set(ByVal value As Destination)
            _Location = value
        End Set
    End Property

    ''' <summary>
    ''' Stored, not computed from the arrival or pickup times. It stays TimeSpan.Zero until
    ''' assigned.
    ''' </summary>
    Private _TimeUntilDue As TimeSpan
    Public Property TimeUntilDue() As TimeSpan
        Get
            Return _TimeUntilDue
        End Get
        Set(ByVal value As TimeSpan)
            _TimeUntilDue = value
        End Set
    End Property

End Class

''' <summary>
''' Unlike Destination, this class gives no initial value to TrackingID, Description or Comments.
''' They are Nothing until set, and string methods called on them will throw.
''' </summary>
<Serializable()> _
Public Class Item

#Region " Properties "

    Private _ID As Guid

    Public Property ID() As Guid
        Get
            Return _ID
        End Get
        Set(ByVal Value As Guid)
            _ID = Value
        End Set
    End Property

    ''' <summary>
    ''' Nothing on a new Item until a tracking value is assigned.
    ''' </summary>
    Private _TrackingID As String

    Public Property TrackingID() As String
        Get
            Return _TrackingID
        End Get
        Set(ByVal Value As String)
            _TrackingID = Value
        End Set
    End Property

    Private _OrderID As Guid

    Public Property OrderID() As Guid
        Get
            Return _OrderID
        End Get
        Set(ByVal Value As Guid)
            _OrderID = Value
        End Set
    End Property

    Private _Weight As Double

    Public Property Weight() As Double
        Get
            Return _Weight
        End Get
        Set(ByVal Value As Double)
            _Weight = Value
        End Set
    End Property

    Private _WeightMeasurement As Measurements.Weight

    Public Property WeightMeasurement() As Measurements.Weight
        Get
            Return _WeightMeasurement
        End Get
        Set(ByVal Value As Measurements.Weight)
            _WeightMeasurement = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored independently. Nothing here recomputes it when Height, Width, Depth or Weight change.
    ''' </summary>
    Private _DimensionalWeight As Double

    Public Property DimensionalWeight() As Double
        Get
            Return _DimensionalWeight
        End Get
        Set(ByVal Value As Double)
            _DimensionalWeight = Value
        End Set
    End Property

    Private _Description As String

    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set(ByVal Value As String)
            _Description = Value
        End Set
    End Property

    Private _Comments As String

    Public Property Comments() As String
        Get
            Return _Comments
        End Get
        Set(ByVal Value As String)
            _Comments = Value
        End Set
    End Property

    ''' <summary>
    ''' Height, Width and Depth start at 0 and are not checked for negative values.
    ''' </summary>
    Private _Height As Double

    Public Property Height() As Double
        Get
            Return _Height
        End Get
        Set(ByVal Value As Double)
            _Height = Value
        End Set
    End Property

    Private _Width As Double

    Public Property Width() As Double
        Get
            Return _Width
        End Get
        Set(ByVal Value As Double)
            _Width = Value
        End Set
    End Property

    Private _Depth As Double

    Public Property Depth() As Double
        Get
            Return _Depth
        End Get
        Set(ByVal Value As Double)
            _Depth = Value
        End Set
    End Property

    ''' <summary>
    ''' A plain flag; setting it deletes nothing and changes no other field.
    ''' </summary>
    Private _Archived As Boolean

    Public Property Archived() As Boolean
        Get
            Return _Archived
        End Get
        Set(ByVal Value As Boolean)
            _Archived = Value
        End Set
    End Property

    Private _LastModified As DateTime

    Public Property LastModified() As DateTime
        Get
            Return _LastModified
        End Get
        Set(ByVal Value As DateTime)
            _LastModified = Value
        End Set
    End Property

    Private _LastModifiedBy As Guid

    Public Property LastModifiedBy() As Guid
        Get
            Return _LastModifiedBy
        End Get
        Set(ByVal Value As Guid)
            _LastModifiedBy = Value
        End Set
    End Property

    ''' <summary>
    ''' Starts at 0. Nothing in this class changes it, so whatever assigns LastModified must update
    ''' it as well.
    ''' </summary>
    Private _SyncVersion As Long
    Public Property SyncVersion() As Long
        Get
            Return _SyncVersion
        End Get
        Set(ByVal value As Long)
            _SyncVersion = value
        End Set
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' Leaves every field at its type default: Guid.Empty for the IDs, 0 for the numbers,
    ''' DateTime.MinValue for the dates, and Nothing for the strings.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Returns Description as stored, which is Nothing on a new Item. A caller who calls a string
    ''' method on the result must allow for that.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.Description
    End Function

#End Region

End Class
