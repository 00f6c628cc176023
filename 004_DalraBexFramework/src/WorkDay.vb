''' <summary>
''' Holds the totals for one date: dispatcher time, driver time and mileage, plus an error flag. The
''' class only stores values that callers set and computes nothing itself.
''' </summary>
<Serializable()> _
Public Class WorkDay
    ''' <summary>
    ''' No time-of-day part is stripped here, so two entries for the same day can differ if callers
    ''' include a time.
    ''' </summary>
    Private _WorkDate As Date
    Private _DispatcherTime As Double
    Private _DriverTime As Double
    Private _Mileage As Double
    ''' <summary>
    ''' Nothing in this class sets this flag; callers decide when it is raised.
    ''' </summary>
    Private _HasErrors As Boolean

    Public Property WorkDate As Date
        Get
            Return _WorkDate
        End Get
        Set(value As Date)
            _WorkDate = value
        End Set
    End Property

    Public Property DispatcherTime As Double
        Get
            Return _DispatcherTime
        End Get
        Set(value As Double)
            _DispatcherTime = value
        End Set
    End Property

    Public Property DriverTime As Double
        Get
            Return _DriverTime
        End Get
        Set(value As Double)
            _DriverTime = value
        End Set
    End Property

    Public Property Mileage As Double
        Get
            Return _Mileage
        End Get
        Set(value As Double)
            _Mileage = value
        End Set
    End Property

    Public Property HasErrors As Boolean
        Get
            Return _HasErrors
        End Get
        Set(value As Boolean)
            _HasErrors = value
        End Set
    End Property
End Class
