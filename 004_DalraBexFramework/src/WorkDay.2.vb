''' <summary>
''' Serializable per-date record of dispatcher time, driver time and mileage, with a flag marking
''' the day as having errors. Values are stored as given, with no totals or rules linking the
''' fields.
''' </summary>
<Serializable()> Public Class WorkDay

#Region " Constructor "

#End Region

#Region " Fields "

    Private _WorkDate As Date
    ''' <summary>
    ''' Stored as Double, so fractional amounts are kept; this class fixes no unit.
    ''' </summary>
    Private _DispatcherTime As Double
    Private _DriverTime As Double
    Private _Mileage As Double
    ''' <summary>
    ''' Stays False until a caller sets it.
    ''' </summary>
    Private _HasErrors As Boolean

#End Region

#Region " Methods "

#End Region

#Region " Properties "

    Public Property WorkDate() As Date
        Get
            Return _WorkDate
        End Get
        Set(ByVal Value As Date)
            _WorkDate = Value
        End Set
    End Property

    Public Property DispatcherTime() As Double
        Get
            Return _DispatcherTime
        End Get
        Set(ByVal Value As Double)
            _DispatcherTime = Value
        End Set
    End Property

    Public Property DriverTime() As Double
        Get
            Return _DriverTime
        End Get
        Set(ByVal Value As Double)
            _DriverTime = Value
        End Set
    End Property

    Public Property Mileage() As Double
        Get
            Return _Mileage
        End Get
        Set(ByVal Value As Double)
            _Mileage = Value
        End Set
    End Property

    Public Property HasErrors() As Boolean
        Get
            Return _HasErrors
        End Get
        Set(ByVal Value As Boolean)
            _HasErrors = Value
        End Set
    End Property

#End Region

#Region " Events "

#End Region

End Class
