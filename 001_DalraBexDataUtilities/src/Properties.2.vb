' Holds process-wide settings and state for the data utilities: connection strings, table name
' lists, sync and schema-update progress, host application identity and font helpers. Members are
' shared, so a value set by one caller is seen by all. Percentages are computed on each read from
' counters declared in the other part of this partial module. Some flags are not stored here but
' forwarded to UserPermissions. Option Compare Text makes plain string = comparisons in this file
' case-insensitive.
Option Compare Text

Namespace DalraBex.DataUtilities
Partial Public Module Properties
 
	Public Property LocalDataConnectionString() As String
		Get
			Return s_localDataConnectionString
		End Get
		Set(value As String)
			' This comparison is ordinal, so it ignores Option Compare Text. A new value that differs
			' only in letter case is stored.
			If Not String.Equals(s_localDataConnectionString, value, StringComparison.Ordinal) Then
				s_localDataConnectionString = value
			End If
		End Set
	End Property

	Public Property LoginDataConnectionString() As String
		Get
			Return s_loginDataConnectionString
		End Get
		Set(value As String)
			If Not String.Equals(s_loginDataConnectionString, value, StringComparison.Ordinal) Then
				s_loginDataConnectionString = value
			End If
		End Set
	End Property


	Public ReadOnly Property Is64BitProcess As Boolean
		Get
			' IntPtr is pointer-sized: 8 bytes in a 64-bit process, 4 in a 32-bit one.
			Return IntPtr.Size() = 8%
		End Get
	End Property


	Public ReadOnly Property MaxSyncVersions As Dictionary(Of String, Long)
		Get
			' Created on first read, so callers never get Nothing. The same instance is returned
			' afterwards, so entries callers add persist. Keys are case-sensitive.
			If s_maxSyncVersions Is Nothing Then
				s_maxSyncVersions = New Dictionary(Of String, Long)
			End If
			Return s_maxSyncVersions
		End Get
	End Property


	Public ReadOnly Property SchemaUpdateProgressPercentage As Integer
		Get
			' A total of zero or less returns 0, which avoids dividing by zero before the counters
			' are set.
			If SchemaUpdateProgressTotal > 0 Then
				' / on two Integers yields a Double. Scaling by 99 keeps a finished update at 99,
				' e.g. 1 of 3 gives 33 and 3 of 3 gives 99.
				Return CInt(SchemaUpdateProgress / SchemaUpdateProgressTotal * 99)
			End If
			Return 0
		End Get
	End Property

	Public ReadOnly Property SyncProgressPercentage As Integer
		Get
			If SyncProgressTotal > 0 Then
				' Scaled by 100 and then capped at 99. CInt rounds half to even, so 199 of 200
				' gives 99.5, which rounds to 100 and is capped back to 99.
				Return Math.Min(CInt(SyncProgress / SyncProgressTotal * 100%), 99%)
			Else
				Return 0
			End If
		End Get
	End Property

	''' <summary>
	''' All ten names also appear in SyncTables.
	''' </summary>
	Public ReadOnly Property ArchiveDateTables As String() = {
		"HandoffLog", "OrderStatusChanges", "OrdersBilled", "OrdersUsersMiscCompensation", "Tracking", "TrackingItems", "TrackingModifiers", "TrackingModifiersCustomInput", "UserFields", "UserSessions"
	}

	Public ReadOnly Property DeprecatedSchemaColumns As String() = {
		"Tracking.SignatureImage", "Tracking.PickupSignatureImage"
	}

	Public ReadOnly Property SyncTables As String() = {
		"Actions", "BillingExtensionExports", "BillingSchedules", "Branches", "CompanyNames", "CompanySettings", "Customers", "CustomersBranchesLink", "CustomerSubaccounts", "Destinations", "DestinationsBranchesLink", "DestinationsCustomersLink", "EventProcessing", "EventSubscriptions", "HandoffLog", "Invoices", "LogEvents", "Messages", "ModifierGroups", "Modifiers", "ModifiersPriceSetsLink", "OrdersBilled", "OrderStatusChanges", "OrdersUsersMiscCompensation", "PackageType", "PartnerAccounts", "Payments", "PriceSetDetails", "PriceSetLocations", "PriceSets", "PriceSetSelectedZones", "RouteItems", "Routes", "RouteStopItems", "RouteStops", "StatusList", "Terms", "Tracking", "TrackingBranchesLink", "TrackingItems", "TrackingModifiers", "TrackingModifiersCustomInput", "UserFields", "UserFieldsSetup", "Users", "UsersBranchesLink", "UserSessions", "VehicleMaintenance", "VehicleMaintenanceLink", "Vehicles", "VehiclesBranchesLink", "VehicleType", "ZoneLookupTables"
	}

	''' <summary>
	''' Only the field reference is read-only; the set's contents can still change. Its default
	''' comparer is case-sensitive regardless of Option Compare Text. It holds LocalSettings and
	''' TrackingUserViews, which are in Tables but not SyncTables.
	''' </summary>
	Public ReadOnly SyncTablesPriority As New HashSet(Of String)({"LocalSettings", "CompanySettings", "TrackingUserViews",
		"Branches", "CustomersBranchesLink", "DestinationsBranchesLink", "TrackingBranchesLink", "VehiclesBranchesLink", "UsersBranchesLink",
		"PartnerAccounts", "PriceSetLocations", "Destinations", "ModifiersPriceSetsLink", "Modifiers", "PriceSets", "Actions", "EventProcessing",
		"VehicleType", "Vehicles", "CompanyNames", "CustomerSubaccounts", "OrdersBilled", "OrdersUsersMiscCompensation", "StatusList",
		"UserFieldsSetup", "UserFields", "TrackingItems", "TrackingModifiers", "TrackingModifiersCustomInput", "Customers"})

	''' <summary>
	''' Every name in SyncTables plus LocalSettings, MobileApplicationSignInLog and
	''' TrackingUserViews.
	''' </summary>
	Public ReadOnly Property Tables As String() = {"Actions", "BillingExtensionExports", "BillingSchedules", "Branches", "CompanyNames",
		"CompanySettings", "Customers", "CustomersBranchesLink", "CustomerSubaccounts", "Destinations", "DestinationsBranchesLink",
		"DestinationsCustomersLink", "EventProcessing", "EventSubscriptions", "HandoffLog", "Invoices", "LocalSettings", "LogEvents",
		"Messages", "MobileApplicationSignInLog", "ModifierGroups", "Modifiers", "ModifiersPriceSetsLink", "OrdersBilled",
		"OrderStatusChanges", "OrdersUsersMiscCompensation", "PackageType", "PartnerAccounts", "Payments", "PriceSetDetails",
		"PriceSetLocations", "PriceSets", "PriceSetSelectedZones", "RouteItems", "Routes", "RouteStopItems", "RouteStops", "StatusList",
		"Terms", "Tracking", "TrackingBranchesLink", "TrackingItems", "TrackingModifiers", "TrackingModifiersCustomInput",
		"TrackingUserViews", "UserFields", "UserFieldsSetup", "Users", "UsersBranchesLink", "UserSessions", "VehicleMaintenance",
		"VehicleMaintenanceLink", "Vehicles", "VehiclesBranchesLink", "VehicleType", "ZoneLookupTables"}

	Public ReadOnly Property LoginTables As String() = {"LocalSettings"}

	Public ReadOnly Property ReportsTables As String() = {"Reports"}

	Public Enum HostApplications
		Dispatch = 0
		ManagementSuite = 1
	End Enum

	Public Function HostApplicationTypeName() As String
		' HostApplicationType defaults to 0, which is Dispatch. A value outside the enum falls to
		' Case Else and gets the Management Suite name.
		Select Case HostApplicationType
			Case HostApplications.ManagementSuite
				Return "DalraBex Management Suite"
			Case HostApplications.Dispatch
				Return "DalraBex Dispatch"
			Case Else
				Return "DalraBex Management Suite"
		End Select
	End Function

	Public Function GetAppFont(style As FontStyle) As System.Drawing.Font
		Dim appFont As New System.Drawing.Font("Segoe UI", 9, style)
		' When the family isn't installed, GDI+ substitutes another one, so Name no longer
		' matches. Under Option Compare Text this check ignores case.
		If appFont.Name = "Segoe UI" Then
			Return appFont
		Else
			Return SystemFonts.IconTitleFont
		End If
	End Function

	Public Property HostApplicationType As HostApplications

	Public Property IsRebuilding As Boolean
		Get
			' Lives in UserPermissions, so both read one flag. Only this assembly can set it.
			Return DalraBex.Framework.ClientDataAccess.UserPermissions.IsRebuilding
		End Get
		Friend Set(value As Boolean)
			DalraBex.Framework.ClientDataAccess.UserPermissions.IsRebuilding = value
		End Set
	End Property

	Public Function IsAfterArchiveDate(dt As Date) As Boolean
		' Inclusive: a date equal to CompanyArchiveDate counts as after it.
		Return dt >= DataFileMaintenance.CompanyArchiveDate
	End Function


	Public Delegate Sub SetThemeOnControlDelegate(container As System.Windows.Forms.Control)

	Public Property SetThemeOnControl As SetThemeOnControlDelegate

End Module
End Namespace
