''' <summary>
''' Serializable record of one time a maintenance task was done on a vehicle: which task, which
''' vehicle, the mileage and date, and notes. It inherits the intervals and WhicheverComesFirst from
''' VehicleMaintenance, so Vehicle.MaintenanceDue reads limits and last-performed values from one
''' entry.
''' </summary>
<Serializable()> Public Class VehicleMaintenanceHistory
	Inherits VehicleMaintenance

#Region " Constructor "

#End Region

#Region " Fields "

	Private _ID As Guid
	Private _MaintenanceItemID As Guid
	Private _VehicleID As Guid
	Private _MileageLastPerformed As Int32
	Private _DateLastPerformed As DateTime
	Private _Notes As String = "" 'Default value
	Private _Archived As Boolean

#End Region

#Region " Methods "

#End Region

#Region " Properties "

	''' <summary>
	''' Hides the inherited ID by name, so each object holds two IDs. Code holding it as
	''' VehicleMaintenance reads the base ID, while code holding it as this type reads this one.
	''' </summary>
	Public Property ID() As Guid
		Get
			Return _ID
		End Get
		Set(ByVal Value As Guid)
			_ID = Value
		End Set
	End Property

	Public Property MaintenanceItemID() As Guid
		Get
			Return _MaintenanceItemID
		End Get
		Set(ByVal Value As Guid)
			_MaintenanceItemID = Value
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

	Public Property MileageLastPerformed() As Int32
		Get
			Return _MileageLastPerformed
		End Get
		Set(ByVal Value As Int32)
			_MileageLastPerformed = Value
		End Set
	End Property

	Public Property DateLastPerformed() As DateTime
		Get
			Return _DateLastPerformed
		End Get
		Set(ByVal Value As DateTime)
			_DateLastPerformed = Value
		End Set
	End Property

	Public Property Notes() As String
		Get
			Return _Notes
		End Get
		Set(ByVal Value As String)
			_Notes = Value
		End Set
	End Property

	''' <summary>
	''' Hides the inherited Archived in the same way, so the two flags can differ.
	''' </summary>
	Public Property Archived() As Boolean
		Get
			Return _Archived
		End Get
		Set(ByVal Value As Boolean)
			_Archived = Value
		End Set
	End Property

#End Region

#Region " Events "

#End Region

End Class
