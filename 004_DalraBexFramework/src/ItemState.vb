''' <summary>
''' Tracks one item's timing and handling at a single Location: preferred, earliest, latest and
''' actual pickup and arrival times, the assigned driver, accessorial charges and the time left
''' until due. DateTime fields hold DateTime.MinValue until set, and WaitTime treats that value as
''' "not recorded". Location starts as a new Destination, while AssignedDriver and Accessorials
''' start as Nothing and must be assigned before their members are used.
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

    Private _AssignedDriver As User
    Public Property AssignedDriver() As User
        Get
            Return _AssignedDriver
        End Get
        Set(ByVal value As User)
            _AssignedDriver = value
        End Set
    End Property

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

    Private _Accessorials As List(Of AccessorialItem)
    Public Property Accessorials() As List(Of AccessorialItem)
        Get
            Return _Accessorials
        End Get
        Set(ByVal value As List(Of AccessorialItem))
            _Accessorials = value
        End Set
    End Property

    Private _Location As New Destination
    Public Property Location() As Destination
        Get
            Return _Location
        End Get
        Set(ByVal value As Destination)
            _Location = value
        End Set
    End Property

    Private _TimeUntilDue As TimeSpan
    Public Property TimeUntilDue() As TimeSpan
        Get
            Return _TimeUntilDue
        End Get
        Set(ByVal value As TimeSpan)
            _TimeUntilDue = value
        End Set
    End Property

    Private _WaitTimeStart As DateTime
    Public Property WaitTimeStart() As DateTime
        Get
            Return _WaitTimeStart
        End Get
        Set(ByVal value As DateTime)
            _WaitTimeStart = value
        End Set
    End Property

    Private _WaitTimeEnd As DateTime
    Public Property WaitTimeEnd() As DateTime
        Get
            Return _WaitTimeEnd
        End Get
        Set(ByVal value As DateTime)
            _WaitTimeEnd = value
        End Set
    End Property

    Public ReadOnly Property WaitTime() As TimeSpan
        Get
            ' Either end still at MinValue yields zero, so a wait that is started but not ended
            ' reports no time. Otherwise the result is end minus start. For example, 10:00 to
            ' 10:25 gives 25 minutes, and an end earlier than the start gives a negative span.
            If _WaitTimeStart = DateTime.MinValue OrElse _WaitTimeEnd = DateTime.MinValue Then
                Return TimeSpan.Zero
            Else : Return _WaitTimeEnd - _WaitTimeStart
            End If
        End Get
    End Property

End Class
