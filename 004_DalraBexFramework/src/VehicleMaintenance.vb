''' <summary>
''' A service item repeated every MileageInterval miles and/or DateInterval days.
''' </summary>
<Serializable()> _
Public Class VehicleMaintenance

    ''' <summary>
    ''' Each private field backs the public property of the same name, and each property reads and
    ''' writes only its own field.
    ''' </summary>
    Private _ID As Guid
    Private _Name As String
    Private _MileageInterval As Integer
    Private _DateInterval As Integer
    ''' <summary>
    ''' Defaults to False, so an item whose flag is never set falls under the both-limits rule.
    ''' </summary>
    Private _WhicheverComesFirst As Boolean
    Private _LastModified As DateTime
    Private _LastModifiedBy As Guid
    Private _SyncVersion As Long
    Private _Archived As Boolean

    Public Event Created(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event Changed(ByVal sender As Object, ByVal e As System.EventArgs)

    Public Property ID As Guid
        Get
            Return _ID
        End Get
        Set(value As Guid)
            _ID = value
        End Set
    End Property
    Public Property Name As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
        End Set
    End Property
    Public Property MileageInterval As Integer
        Get
            Return _MileageInterval
        End Get
        Set(value As Integer)
            ' Stored unchecked, so a zero or negative mileage interval is kept exactly as given.
            _MileageInterval = value
        End Set
    End Property
    ''' <summary>
    ''' Counted in days; MaintenanceDue adds it with AddDays to DateLastPerformed.
    ''' </summary>
    Public Property DateInterval As Integer
        Get
            Return _DateInterval
        End Get
        Set(value As Integer)
            ' Stored unchecked like MileageInterval, so any day count, negative included, is
            ' accepted.
            _DateInterval = value
        End Set
    End Property
    ''' <summary>
    ''' When True an item is due once either limit is passed; when False both limits must be passed.
    ''' </summary>
    Public Property WhicheverComesFirst As Boolean
        Get
            Return _WhicheverComesFirst
        End Get
        Set(value As Boolean)
            _WhicheverComesFirst = value
        End Set
    End Property
    ''' <summary>
    ''' Date is the Visual Basic keyword for System.DateTime, so this property reads and writes the
    ''' DateTime field with no conversion.
    ''' </summary>
    Public Property LastModified As Date
        Get
            Return _LastModified
        End Get
        Set(value As Date)
            _LastModified = value
        End Set
    End Property
    Public Property Archived As Boolean
        Get
            Return _Archived
        End Get
        Set(value As Boolean)
            ' Setting Archived changes only this flag and leaves the intervals, name and sync
            ' fields untouched.
            _Archived = value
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
    Public Property SyncVersion As Long
        Get
            Return _SyncVersion
        End Get
        Set(value As Long)
            ' Stored as given; nothing in this class increments the version when other properties
            ' change.
            _SyncVersion = value
        End Set
    End Property
End Class
