''' <summary>
''' Serializable definition of a maintenance task: a name, a mileage interval, a day interval and a
''' flag deciding whether reaching one limit is enough, plus archive and change-tracking fields.
''' VehicleMaintenanceHistory inherits it, and Vehicle.MaintenanceDue reads the intervals and the
''' flag from those history entries. This class computes nothing itself.
''' </summary>
<Serializable()> Public Class VehicleMaintenance

#Region " Constructor "

#End Region

#Region " Fields "

	Private _ID As Guid
	Private _Name As String
	''' <summary>
	''' Miles added to the last-performed mileage, with the sum widened to Long in
	''' Vehicle.MaintenanceDue.
	''' </summary>
	Private _MileageInterval As Int32
	''' <summary>
	''' Counted in days and passed to AddDays on the last-performed date.
	''' </summary>
	Private _DateInterval As Int32
	''' <summary>
	''' When False, an item is due only once both limits are reached.
	''' </summary>
	Private _WhicheverComesFirst As Boolean

	Private _LastModified As DateTime
	Private _LastModifiedBy As Guid
	Private _SyncVersion As Int64
	''' <summary>
	''' VehicleMaintenanceHistory declares its own Archived by the same name, which hides this one.
	''' </summary>
	Private _Archived As Boolean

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

	Public Property Name() As String
		Get
			Return _Name
		End Get
		Set(ByVal Value As String)
			_Name = Value
		End Set
	End Property

	Public Property MileageInterval() As Int32
		Get
			Return _MileageInterval
		End Get
		Set(ByVal Value As Int32)
			_MileageInterval = Value
		End Set
	End Property

	Public Property DateInterval() As Int32
		Get
			Return _DateInterval
		End Get
		Set(ByVal Value As Int32)
			_DateInterval = Value
		End Set
	End Property

	Public Property WhicheverComesFirst() As Boolean
		Get
			Return _WhicheverComesFirst
		End Get
		Set(ByVal Value As Boolean)
			_WhicheverComesFirst = Value
		End Set
	End Property

	Public Property LastModified() As DateTime
		Get
			Return _LastModified
		End Get
		Set(ByVal Value As DateTime)
			_LastModified = Value
		End Set
	End Property

	Public Property Archived() As Boolean
		Get
			Return _Archived
		End Get
		Set(ByVal Value As Boolean)
			_Archived = Value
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

	Public Event Created(ByVal sender As Object, ByVal e As EventArgs)
	Public Event Changed(ByVal sender As Object, ByVal e As EventArgs)

#End Region

End Class
