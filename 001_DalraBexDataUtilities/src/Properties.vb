' Declares the private backing fields used by the other part of this partial module, along with
' the remaining session state. That state covers the current company and user, sync settings and
' progress counters, fonts and the web service client. Most members are auto-properties with no
' validation. A few forward to UserPermissions instead of keeping their own storage. Initializers
' such as AppFont run once, when the module's shared fields are initialized.
Namespace DalraBex.DataUtilities
Partial Public Module Properties


#Region " Private Fields "

	Private _IsSynchronizing As Boolean

	''' <summary>
	''' Stays Nothing until MaxSyncVersions is first read, which creates it.
	''' </summary>
	Private s_maxSyncVersions As Dictionary(Of String, Long)
	Private s_syncTableNames As HashSet(Of String)
	Private s_tableNames As HashSet(Of String)

#End Region


#Region " Public Fields "
	''' <summary>
	''' Handles the imports of application specific functionality accessed via the assembly
	''' </summary>
	Public Property HostApplication As Host.IDataUtilities

	''' <summary>
	''' Backing fields for the connection string properties, which write them only when the new
	''' value differs ordinally.
	''' </summary>
	Private s_localDataConnectionString As String
	Private s_loginDataConnectionString As String
	Friend CustomerDirectoryCredentials As New Net.NetworkCredential("<user>", "<password>", "<domain>")

#End Region


#Region " Synchronizer "

	''' <summary>
	''' Readable everywhere but settable only within this assembly.
	''' </summary>
	Public Property IsSynchronizing As Boolean
		Get
			Return _IsSynchronizing
		End Get
		Friend Set(value As Boolean)
			_IsSynchronizing = value
		End Set
	End Property

	''' <summary>
	''' Gets an indication if the current operating state is explicitly set to the "OFFLINE"
	''' state via Tools..Preferences..Synchronization
	''' </summary>
	Public Property IsOffline As Boolean
		Get
			' Kept in UserPermissions, so that class sees the same offline state. Unlike
			' IsRebuilding, the setter is public.
			Return DalraBex.Framework.ClientDataAccess.UserPermissions.IsOffline
		End Get
		Set(value As Boolean)
			DalraBex.Framework.ClientDataAccess.UserPermissions.IsOffline = value
		End Set
	End Property

#End Region


Public Property AccountActive As Boolean

Public Property AccountReadOnly As Boolean

Public Property CurrentCompanyAccountID As Guid

Public Property CurrentCompanyID As String

Public Property CurrentSyncType As Synchronizer.SyncType

Public Property CurrentUserAuthorizedBranches As String

Public Property CurrentUserClockedIn As Boolean

Public Property CurrentUserName As String

Public Property CurrentUserPassword As String

Public Property CurrentVersionNumber As Integer

''' <summary>
''' Like CurrentUserPermissions below, the value lives in UserPermissions and this property keeps no
''' copy.
''' </summary>
Public Property CurrentUserID As Guid
	Get
		Return DalraBex.Framework.ClientDataAccess.UserPermissions.CurrentUserID
	End Get
	Set(value As Guid)
		DalraBex.Framework.ClientDataAccess.UserPermissions.CurrentUserID = value
	End Set
End Property

Public Property CurrentUserPermissions As String
	Get
		Return DalraBex.Framework.ClientDataAccess.UserPermissions.CurrentUserPermissions
	End Get
	Set(value As String)
		DalraBex.Framework.ClientDataAccess.UserPermissions.CurrentUserPermissions = value
	End Set
End Property

''' <summary>
''' Computed once. If Segoe UI is missing, both this and AppFontBold come from the fallback in
''' GetAppFont.
''' </summary>
Public Property AppFont As System.Drawing.Font = GetAppFont(FontStyle.Regular)

Public Property AppFontBold As System.Drawing.Font = GetAppFont(FontStyle.Bold)

Public Property AppName As String = "DalraBex"

Public Property DialogFont As System.Drawing.Font = SystemFonts.DialogFont

Public Property DPIScalingFactor As Single = 1

Public Property IsImporting As Boolean

Public Property LastReportsSyncContainsError As Boolean
Public Property LastSyncStats As String

Public Property ReportsSyncTotalSteps As Integer

''' <summary>
''' Read by SchemaUpdateProgressPercentage. Leaving the total at 0 makes that percentage 0.
''' </summary>
Public Property SchemaUpdateProgress As Integer

Public Property SchemaUpdateProgressTotal As Integer

Public Property SyncConflictHandling As String

Public Property SyncCurrentTypeVerification As Boolean

Public Property SyncPacketSize As String

''' <summary>
''' Read by SyncProgressPercentage, which caps the result at 99.
''' </summary>
Public Property SyncProgress As Integer

Public Property SyncProgressTotal As Integer

Public Property UseSoundsEffects As Boolean

Public Property WebServiceURL As String

Public Property WS As DalraBexMS.CompanyAdminService

End Module
End Namespace
