''' <summary>
''' Serializable record of one login session: the user, the log-in and log-out times, the vehicle by
''' Guid and by fleet number, its mileage at start and end, and change-tracking fields. It has no
''' logic, and each property reads and writes its backing field directly. Any ordering between the
''' two times or the two mileages must therefore be kept by the code that fills it.
''' </summary>
<Serializable()> Public Class UserSession

#Region " Constructor "

#End Region

#Region " Fields "

    Private _ID As Guid
    Private _LogInType As Int32
    ''' <summary>
    ''' Date is a value type and cannot be Nothing, so until assigned both times hold Date.MinValue
    ''' rather than an absent value.
    ''' </summary>
    Private _LogInTime As Date
    Private _LogOutTime As Date
    Private _UserID As Guid
    Private _VehicleID As Guid
    ''' <summary>
    ''' Kept as text alongside the Guid VehicleID, and nothing in this class keeps the two in step.
    ''' </summary>
    Private _VehicleFleetID As String
    Private _StartMileage As Int32
    Private _EndMileage As Int32
    ''' <summary>
    ''' LastModified, LastModifiedBy and SyncVersion form the same trio that Vehicle,
    ''' VehicleMaintenance and VehicleType also carry.
    ''' </summary>
    Private _LastModified As DateTime
    Private _LastModifiedBy As Guid
    Private _SyncVersion As Int64

#End Region

#Region " Methods "

#End Region

#Region " Properties "

    Public Property ID() As Guid
        Get
            Return _ID
        End Get
        Set(ByVal Value As Guid)
            _ID = Value
        End Set
    End Property

    Public Property LogInType() As Int32
        Get
            Return _LogInType
        End Get
        Set(ByVal Value As Int32)
            _LogInType = Value
        End Set
    End Property

    Public Property LogInTime() As Date
        Get
            Return _LogInTime
        End Get
        Set(ByVal Value As Date)
            _LogInTime = Value
        End Set
    End Property

    Public Property LogOutTime() As Date
        Get
            Return _LogOutTime
        End Get
        Set(ByVal Value As Date)
            _LogOutTime = Value
        End Set
    End Property

    Public Property UserID() As Guid
        Get
            Return _UserID
        End Get
        Set(ByVal Value As Guid)
            _UserID = Value
        End Set
    End Property

    Public Property VehicleID() As Guid
        Get
            Return _VehicleID
        End Get
        Set(ByVal Value As Guid)
            _VehicleID = Value
        End Set
    End Property

    Public Property VehicleFleetID() As String
        Get
            Return _VehicleFleetID
        End Get
        Set(ByVal Value As String)
            _VehicleFleetID = Value
        End Set
    End Property

    Public Property StartMileage() As Int32
        Get
            Return _StartMileage
        End Get
        Set(ByVal Value As Int32)
            _StartMileage = Value
        End Set
    End Property

    Public Property EndMileage() As Int32
        Get
            Return _EndMileage
        End Get
        Set(ByVal Value As Int32)
            _EndMileage = Value
        End Set
    End Property

    ''' <summary>
    ''' Uses the short Set form, in which VB supplies an implicit Value parameter of the property's
    ''' type.
    ''' </summary>
    Public Property LastModified As DateTime
        Get
            Return _LastModified
        End Get
        Set
            _LastModified = Value
        End Set
    End Property

    Public Property LastModifiedBy As Guid
        Get
            Return _LastModifiedBy
        End Get
        Set
            _LastModifiedBy = Value
        End Set
    End Property

    Public Property SyncVersion As Int64
        Get
            Return _SyncVersion
        End Get
        Set
            _SyncVersion = Value
        End Set
    End Property

#End Region

#Region " Events "

#End Region

End Class
