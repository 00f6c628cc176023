''' <summary>
''' Serializable vehicle record holding identity, description, odometer and a list of maintenance
''' history entries, plus archive and change-tracking fields. Most members only store values. The
''' computed member, MaintenanceDue, walks the history list and compares each entry's last-performed
''' mileage and date, advanced by its intervals, with the current Odometer and today's date. Because
''' that check reads Odometer, the list and the clock at call time, callers must set the first two
''' before asking. The answer can also change from one day to the next with no field changing.
''' </summary>
<Serializable()> Public Class Vehicle

#Region " Constructor "
#End Region

#Region " Fields "

    Private _ID As Guid
    Private _VehicleType As VehicleType
    Private _Capacity As String
    Private _FleetIDNumber As String
    ''' <summary>
    ''' MaintenanceDue compares this against MileageLastPerformed plus MileageInterval, widened to
    ''' Long.
    ''' </summary>
    Private _Odometer As Integer
    Private _VIN As String
    Private _LicensePlateNumber As String
    Private _Comments As String
    Private _Make As String
    Private _Model As String
    Private _Year As Integer
    Private _OwnedBy As String
    Private _IsCompanyVehicle As Boolean
    Private _Capabilities As String

    ''' <summary>
    ''' Starts as an empty list, so MaintenanceDue works on a new Vehicle; the setter replaces the
    ''' list outright, even with Nothing.
    ''' </summary>
    Private _MaintenanceHistory As List(Of VehicleMaintenanceHistory) = New List(Of VehicleMaintenanceHistory)

    Private _Archived As Boolean
    Private _LastModified As Date
    Private _Created As Date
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

    Public Property VehicleType() As VehicleType
        Get
            Return _VehicleType
        End Get
        Set(ByVal Value As VehicleType)
            _VehicleType = Value
        End Set
    End Property

    Public Property Capacity() As String
        Get
            Return _Capacity
        End Get
        Set(ByVal Value As String)
            _Capacity = Value
        End Set
    End Property

    Public Property FleetIDNumber() As String
        Get
            Return _FleetIDNumber
        End Get
        Set(ByVal Value As String)
            _FleetIDNumber = Value
        End Set
    End Property

    Public Property Odometer() As Integer
        Get
            Return _Odometer
        End Get
        Set(ByVal Value As Integer)
            _Odometer = Value
        End Set
    End Property

    Public Property VIN() As String
        Get
            Return _VIN
        End Get
        Set(ByVal Value As String)
            _VIN = Value
        End Set
    End Property

    Public Property LicensePlateNumber() As String
        Get
            Return _LicensePlateNumber
        End Get
        Set(ByVal Value As String)
            _LicensePlateNumber = Value
        End Set
    End Property

    Public Property Comments() As String
        Get
            Return _Comments
        End Get
        Set(ByVal Value As String)
            _Comments = Value
        End Set
    End Property

    Public Property Make() As String
        Get
            Return _Make
        End Get
        Set(ByVal Value As String)
            _Make = Value
        End Set
    End Property

    Public Property Model() As String
        Get
            Return _Model
        End Get
        Set(ByVal Value As String)
            _Model = Value
        End Set
    End Property

    Public Property Year() As Integer
        Get
            Return _Year
        End Get
        Set(ByVal Value As Integer)
            _Year = Value
        End Set
    End Property

    Public Property OwnedBy() As String
        Get
            Return _OwnedBy
        End Get
        Set(ByVal Value As String)
            _OwnedBy = Value
        End Set
    End Property

    Public Property IsCompanyVehicle() As Boolean
        Get
            Return _IsCompanyVehicle
        End Get
        Set(ByVal Value As Boolean)
            _IsCompanyVehicle = Value
        End Set
    End Property

    Public Property Capabilities() As String
        Get
            Return _Capabilities
        End Get
        Set(ByVal Value As String)
            _Capabilities = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the live list, so entries added or removed through it are seen by MaintenanceDue on
    ''' its next read.
    ''' </summary>
    Public Property MaintenanceHistory() As List(Of VehicleMaintenanceHistory)
        Get
            Return _MaintenanceHistory
        End Get
        Set(ByVal value As List(Of VehicleMaintenanceHistory))
            _MaintenanceHistory = value
        End Set
    End Property

    ''' <summary>
    ''' Builds a new list on every read, in history order, so changing the result leaves
    ''' MaintenanceHistory as it was; the entries themselves are the same objects.
    ''' </summary>
    Public ReadOnly Property MaintenanceDue() As List(Of VehicleMaintenanceHistory)
        Get

            Dim listMaintenanceDue As New List(Of VehicleMaintenanceHistory)

            ' Throws NullReferenceException if MaintenanceHistory was set to Nothing, and every
            ' entry is tested whatever its Archived flag.
            For Each itemCurrentMaintenanceItem As VehicleMaintenanceHistory In _MaintenanceHistory

                'Here, we need to determine if we should count the particular maintenance work order as due.
                Dim blnDue As Boolean = False

                'Mileage is due when the odometer has reached the mileage last performed plus the interval.
                'Date is due when today has reached the date last performed plus the interval.
                Dim blnMileageDue As Boolean = False
                Dim blnDateDue As Boolean = False

                ' Adds as Long, so a large last mileage plus interval cannot overflow Int32 before
                ' the compare. The mileage side counts as reached when the sum is not above
                ' Odometer: last 10000 plus interval 5000 is due at 15000 but not at 14999.
                If Not ((CType(itemCurrentMaintenanceItem.MileageLastPerformed, Long) + _
                CType(itemCurrentMaintenanceItem.MileageInterval, Long)) > _
                _Odometer) Then

                    blnMileageDue = True

                End If

                ' Date and DateTime are the same type, so the CType changes nothing. Today has no
                ' time part. A job done on 1 March at 15:00 with a 30-day interval reaches 31
                ' March 15:00, which is later than 31 March at midnight, so it becomes due only on
                ' 1 April. AddDays throws if the result leaves the Date range.
                If Not (CType(itemCurrentMaintenanceItem.DateLastPerformed, Date). _
                    AddDays(itemCurrentMaintenanceItem.DateInterval) > _
                    Today) Then

                    blnDateDue = True

                End If

                'If both are due, the item is due.
                'If only one is due, the item is due only when whichever comes first is flagged.

                If blnMileageDue = True And blnDateDue = True Then

                    'Both are due
                    blnDue = True

                ElseIf blnMileageDue = True Or blnDateDue = True Then

                    ' WhicheverComesFirst comes from VehicleMaintenance. With mileage reached but
                    ' date not, the item is due only when this flag is True. When neither side is
                    ' reached, this branch is skipped and blnDue stays False.
                    If itemCurrentMaintenanceItem.WhicheverComesFirst = True Then

                        'One is due and whichever comes first is flagged
                        blnDue = True

                    Else

                        'Flag not flagged
                        'Both need to be due, one is not so it is not due!
                        blnDue = False

                    End If

                End If

                'Now, after all that, if blnDue is true, show, otherwise hide.
                If blnDue = True Then

                    ' Adds the same object held in the history list, not a copy.
                    listMaintenanceDue.Add(itemCurrentMaintenanceItem)

                End If

            Next


            'Keep the return value
            Return listMaintenanceDue

        End Get

    End Property

    Public Property Archived() As Boolean
        Get
            Return _Archived
        End Get
        Set(ByVal Value As Boolean)
            _Archived = Value
        End Set
    End Property

    Public Property LastModified() As Date
        Get
            Return _LastModified
        End Get
        Set(ByVal Value As Date)
            _LastModified = Value
        End Set
    End Property

    Public Property CreationDate() As Date
        Get
            Return _Created
        End Get
        Set(ByVal Value As Date)
            _Created = Value
        End Set
    End Property

    Public Property LastModifiedBy() As Guid
        Get
            Return _LastModifiedBy
        End Get
        Set(ByVal Value As Guid)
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

    ''' <summary>
    ''' VB lets only the declaring class raise these events, through RaiseEvent; handlers use the
    ''' usual sender and EventArgs pair.
    ''' </summary>
    Public Event Created(ByVal sender As Object, ByVal e As EventArgs)
    Public Event Changed(ByVal sender As Object, ByVal e As EventArgs)

#End Region


End Class
