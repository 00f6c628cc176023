''' <summary>
''' Records the last time a maintenance item was done on a vehicle: the date and the mileage at that
''' time. The interval settings that Vehicle.MaintenanceDue adds to these values come from the
''' inherited VehicleMaintenance. MaintenanceItemID and VehicleID link the record to its item and
''' its vehicle.
''' </summary>
<Serializable()> _
Public Class VehicleMaintenanceHistory
    Inherits VehicleMaintenance

    Private _ID As Guid
    Private _MaintenanceItemID As Guid
    Private _VehicleID As Guid
    ''' <summary>
    ''' Held as an Integer; Vehicle widens it to Long before adding the interval.
    ''' </summary>
    Private _MileageLastPerformed As Integer
    ''' <summary>
    ''' Its time of day matters, because MaintenanceDue adds whole days to it and then compares the
    ''' result with midnight today.
    ''' </summary>
    Private _DateLastPerformed As DateTime
    ''' <summary>
    ''' Starts empty rather than Nothing, so it can be used as a string without a null check.
    ''' </summary>
    Private _Notes As String = ""
    Private _Archived As Boolean

    Public Property ID As Guid
        Get
            Return _ID
        End Get
        Set(value As Guid)
            _ID = value
        End Set
    End Property
    Public Property MaintenanceItemID As Guid
        Get
            Return _MaintenanceItemID
        End Get
        Set(value As Guid)
            _MaintenanceItemID = value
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
    Public Property MileageLastPerformed As Integer
        Get
            Return _MileageLastPerformed
        End Get
        Set(value As Integer)
            _MileageLastPerformed = value
        End Set
    End Property
    Public Property DateLastPerformed As Date
        Get
            Return _DateLastPerformed
        End Get
        Set(value As Date)
            _DateLastPerformed = value
        End Set
    End Property
    Public Property Notes As String
        Get
            Return _Notes
        End Get
        Set(value As String)
            _Notes = value
        End Set
    End Property
    ''' <summary>
    ''' Because it is declared Overloads, this hides any base Archived with the same signature
    ''' instead of overriding it; code that holds a VehicleMaintenance reference reaches the base
    ''' member.
    ''' </summary>
    Public Overloads Property Archived As Boolean
        Get
            Return _Archived
        End Get
        Set(value As Boolean)
            _Archived = value
        End Set
    End Property
End Class
