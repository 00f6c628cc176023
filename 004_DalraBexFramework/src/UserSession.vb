''' <summary>
''' Represents when a driver logs in and out of the system
''' </summary>
''' <remarks>Users can log in multiple times throughout the day
''' The idea is to create one instance of this object for each
''' time they log in. A table will keep track of when they log out.</remarks>
<Serializable()> _
Public Class UserSession
    
    Private _ID As Guid
    ''' <summary>
    ''' Held as a raw Integer, so any number is accepted and the meaning of each code is left to
    ''' callers.
    ''' </summary>
    Private _LogInType As Integer
    Private _LogInTime As Date
    ''' <summary>
    ''' Until it is set, this keeps the Date default (Date.MinValue).
    ''' </summary>
    Private _LogOutTime As Date
    Private _UserID As Guid
    Private _VehicleID As Guid
    ''' <summary>
    ''' Stored separately from _VehicleID, so nothing in this class keeps the two consistent.
    ''' </summary>
    Private _VehicleFleetID As String
    Private _StartMileage As Double
    Private _EndMileage As Double
    Private _LastModified As Date
    Private _LastModifiedBy As Guid
    Private _SyncVersion As Long

    ''' <summary>
    ''' Creates an empty session: Guids start as Guid.Empty, dates as Date.MinValue, numbers as zero
    ''' and VehicleFleetID as Nothing.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Property ID As Guid
        Get
            Return _ID
        End Get
        Set(value As Guid)
            _ID = value
        End Set
    End Property


    Public Property LogInType As Integer
        Get
            Return _LogInType
        End Get
        Set(value As Integer)
            _LogInType = value
        End Set
    End Property

    ''' <summary>
    ''' DateTime and Date are the same type in VB, so this matches the Date field without
    ''' conversion.
    ''' </summary>
    Public Property LogInTime As DateTime
        Get
            Return _LogInTime
        End Get
        Set(value As DateTime)
            _LogInTime = value
        End Set
    End Property

    ''' <summary>
    ''' A session whose logout has not been recorded still reads Date.MinValue here.
    ''' </summary>
    Public Property LogOutTime As Date
        Get
            Return _LogOutTime
        End Get
        Set(value As Date)
            _LogOutTime = value
        End Set
    End Property

    Public Property UserID As Guid
        Get
            Return _UserID
        End Get
        Set(value As Guid)
            _UserID = value
        End Set
    End Property

    Public Property VehicleID As Guid
        Get
            Return _VehicleID
        End Get
        Set(value As Guid)
            _VehicleID = value
        End Set
    End Property

    Public Property VehicleFleetID As String
        Get
            Return _VehicleFleetID
        End Get
        Set(value As String)
            _VehicleFleetID = value
        End Set
    End Property

    ''' <summary>
    ''' The start and end readings are independent values; no rule here requires EndMileage to be at
    ''' least StartMileage.
    ''' </summary>
    Public Property StartMileage As Double
        Get
            Return _StartMileage
        End Get
        Set(value As Double)
            _StartMileage = value
        End Set
    End Property

    Public Property EndMileage As Double
        Get
            Return _EndMileage
        End Get
        Set(value As Double)
            _EndMileage = value
        End Set
    End Property

    ''' <summary>
    ''' Setting other properties does not update LastModified or LastModifiedBy; callers must keep
    ''' them current.
    ''' </summary>
    Public Property LastModified As Date
        Get
            Return _LastModified
        End Get
        Set(value As Date)
            _LastModified = value
        End Set
    End Property
    Public Property LastModifiedBy As Guid
        Get
            Return _LastModifiedBy
        End Get
        Set(value As Guid)
            _LastModifiedBy = value
        End Set
    End Property
    ''' <summary>
    ''' This class never changes SyncVersion itself; callers must assign it.
    ''' </summary>
    Public Property SyncVersion As Long
        Get
            Return _SyncVersion
        End Get
        Set(value As Long)
            _SyncVersion = value
        End Set
    End Property
End Class
