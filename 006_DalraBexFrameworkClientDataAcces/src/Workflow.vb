' Turns order events into queued rows in the EventProcessing table for the server to pick up.
' Process_OrderEvents asks QualifyingActions for the non-archived actions registered for the event
' type. When the AllowAutomaticRouteOptimization company setting is on, that list also gets two
' fixed route-optimization action IDs. Each action is then filtered through
' ActionShouldBeProcessed, which checks customer scope and subscriptions, while
' ProcessSpecificAction queues one given action with no filtering. AvailableFields supplies the
' field names each group exposes, and Option Compare Text makes its string comparisons
' case-insensitive.
Option Compare Text
Option Explicit On

Imports System.Linq
Imports System.Data.SQLite
Imports DalraBex.Framework
Imports DalraBex.Framework.Shared
Imports System.Diagnostics.CodeAnalysis

Public Class Workflow
	Inherits DataAccess

	''' <summary>
	''' These IDs are never read from the Actions table: QualifyingActions adds them directly and
	''' ActionShouldBeProcessed accepts them before any scope lookup, so they must stay distinct
	''' from stored action IDs.
	''' </summary>
	Public Const EVENT_ID_ROUTE_OPTIMIZATION_ASSIGN As String = "1B02C987-FE91-4C6B-873E-B343F977AA19"
	Public Const EVENT_ID_ROUTE_OPTIMIZATION_UNASSIGN As String = "AEDFFB99-D9E1-4AE4-8ED8-2E5D4DE41D31"

	''' <summary>
	''' Values are written as integers to Actions.EventType and matched there, so existing numbers
	''' must not be changed.
	''' </summary>
	Public Enum Events
		Submitted = 1
		AssignedToDriver = 2
		PickedUp = 3
		Delivered = 4
		PlacedInUnassignedQueue = 5
		UnassignedFromDriver = 6
		<Obsolete("Events.Canceled_Legacy has been deprecated. Use Events.Canceled or Events.CanceledBillable instead.")> Canceled_Legacy = 7
		Stored = 8
		Canceled = 9
		CanceledBillable = 10
		CustomerCreatedFromCWP = 20
		SubmittedFromCWP = 21
		TransferredToDriver = 22
		SubmittedFromRouteScheduler = 23

		ManualNoEvent = 1000
	End Enum

	Public Enum Actions
		Email = 1
		Fax = 2
		SMS = 3
		Webhook = 4
		PushNotifications = 5
	End Enum

	Public Enum Areas
		None = 0
		Orders = 1
		Customers = 2
	End Enum

	''' <summary>
	''' Compared against the integer Scope column in ActionShouldBeProcessed; only Customers
	''' triggers a subscription check, and any other value, including the 0 left when no row is
	''' found, counts as everyone.
	''' </summary>
	Public Enum Scope
		Everyone = 1
		Customers = 2
	End Enum

	Public Overrides ReadOnly Property ColumnMaxLengths As Dictionary(Of String, Integer)
		Get
			' A new empty dictionary is returned on each call, so this class declares no column
			' length limits.
			Return New Dictionary(Of String, Integer)
		End Get
	End Property

	''' <summary>
	''' Archived NULL is treated like 0, so actions never explicitly archived still qualify; the
	''' injected route-optimization ID comes after the IDs read from the table.
	''' </summary>
	Private Function QualifyingActions(eventNum As Events) As List(Of Guid)
		Dim result As New List(Of Guid)

		Using connection As SQLiteConnection = GetConnection()
			Using command As New SQLiteCommand("SELECT Actions.ID FROM Actions WHERE (Actions.Archived = 0 OR Actions.Archived IS NULL) AND (Actions.EventType = @EventType)", connection)
				command.Parameters.AddWithValue("@EventType", CInt(eventNum))
				Using reader As SQLiteDataReader = command.ExecuteReader()
					While reader.Read()
						result.Add(reader.GetGuid("ID"))
					End While
				End Using
			End Using
		End Using

		' Only AssignedToDriver and UnassignedFromDriver get an extra ID; for example, with the
		' setting on, an AssignedToDriver event with two active actions returns three IDs.
		If CompanySettings.LoadSetting(Of Boolean)("AllowAutomaticRouteOptimization", False) Then
			Select Case eventNum
				Case Events.AssignedToDriver
					result.Add(New Guid(EVENT_ID_ROUTE_OPTIMIZATION_ASSIGN))
				Case Events.UnassignedFromDriver
					result.Add(New Guid(EVENT_ID_ROUTE_OPTIMIZATION_UNASSIGN))
			End Select
		End If

		Return result
	End Function

	''' <summary>
	''' Writes one EventProcessing row per action that passes ActionShouldBeProcessed for
	''' e.CustomerID, and nothing when no action qualifies; rows are raised on the server only and
	''' marked ClientChanged = 1.
	''' </summary>
	Public Sub Process_OrderEvents(e As OrderEventArgs)
		Using connection As SQLiteConnection = GetConnection()
			Using command As New SQLiteCommand("", connection)
				command.CommandText = "INSERT INTO EventProcessing (ID, ActionID, param_OrderID, param_CustomerID, param_DispatcherID, param_DriverID, RaiseOnServer, HandledByServer, RaiseOnClient, HandledByClient, LastModified, ClientChanged) VALUES (@ID, @ActionID, @param_OrderID, @param_CustomerID, @param_DispatcherID, @param_DriverID, @RaiseOnServer, @HandledByServer, @RaiseOnClient, @HandledByClient, @LastModified, 1)"

				' The action list is fetched once before looping, and each ActionShouldBeProcessed
				' call opens its own connection while this one stays open.
				For Each current As Guid In QualifyingActions(e.EventType)
					If Not ActionShouldBeProcessed(current, e.CustomerID) Then
						Continue For
					End If

					' The same command is reused across iterations, so the previous parameters are
					' cleared; without this AddWithValue would add a second set alongside the old
					' ones.
					command.Parameters.Clear()
					' Each row gets a fresh ID, so several actions queued for the same event get
					' separate rows.
					command.Parameters.AddWithValue("@ID", Guid.NewGuid)
					command.Parameters.AddWithValue("@ActionID", current)
					command.Parameters.AddWithValue("@param_OrderID", e.OrderID)
					command.Parameters.AddWithValue("@param_CustomerID", e.CustomerID)
					command.Parameters.AddWithValue("@param_DispatcherID", e.DispatcherID)
					command.Parameters.AddWithValue("@param_DriverID", e.DriverID)
					command.Parameters.AddWithValue("@RaiseOnServer", True)
					command.Parameters.AddWithValue("@HandledByServer", False)
					command.Parameters.AddWithValue("@RaiseOnClient", False)
					command.Parameters.AddWithValue("@HandledByClient", False)

					' UTC keeps the timestamp independent of the machine's time zone.
					command.Parameters.AddWithValue("@LastModified", DateTime.UtcNow)

					command.ExecuteNonQuery()
				Next
			End Using
		End Using
	End Sub

	''' <summary>
	''' Unknown groups return an empty list; because of Option Compare Text, "shipment" or "DRIVER"
	''' match their cases just like the capitalized names.
	''' </summary>
	Public Function AvailableFields(group As String) As List(Of String)
		Dim result As New List(Of String)

		Select Case group
			Case "Shipper"
				result.Add("Account Number")
				result.Add("Billing Email")
				result.Add("City")
				result.Add("Comments")
				result.Add("Company")
				result.Add("Email")
				result.Add("Fax Number")
				result.Add("Name")
				result.Add("Phone Number")
				result.Add("Postal Code")
				result.Add("State")
				result.Add("Street Address Line 1")
				result.Add("Street Address Line 2")
				result.Add("Web Site")
			Case "Dispatcher", "Driver"
				result.Add("Company Name")
				result.Add("Email")
				result.Add("First Name")
				result.Add("Last Name")
				result.Add("Mobile Number")
				result.Add("SMS Address")
			Case "Shipment"
				result.Add("Acquired From")
				result.Add("Actual Delivery Date")
				result.Add("Actual Pickup Date")
				result.Add("Base Price")
				result.Add("Comments")
				result.Add("Date Created")
				result.Add("Declared Value")
				result.Add("Delivered To")
				result.Add("Delivery Location City")
				result.Add("Delivery Location Comments")
				result.Add("Delivery Location Contact")
				result.Add("Delivery Location Email")
				result.Add("Delivery Location Name")
				result.Add("Delivery Location Phone")
				result.Add("Delivery Location Postal Code")
				result.Add("Delivery Location State")
				result.Add("Delivery Location Street Address Line 1")
				result.Add("Delivery Location Street Address Line 2")
				result.Add("Delivery Location")
				result.Add("Delivery Zone")
				result.Add("Department")
				result.Add("Depth")
				result.Add("Description")
				result.Add("Detail Link")
				result.Add("Height")
				result.Add("Incoming Tracking Number")
				result.Add("Outgoing Tracking Number")
				result.Add("Pickup Location City")
				result.Add("Pickup Location Comments")
				result.Add("Pickup Location Contact")
				result.Add("Pickup Location Email")
				result.Add("Pickup Location Name")
				result.Add("Pickup Location Phone")
				result.Add("Pickup Location Postal Code")
				result.Add("Pickup Location State")
				result.Add("Pickup Location Street Address Line 1")
				result.Add("Pickup Location Street Address Line 2")
				result.Add("Pickup Location")
				result.Add("Pickup Zone")
				result.Add("Price Modifiers")
				result.Add("Purchase Order Number")
				result.Add("Quantity")
				result.Add("Reference Number")
				result.Add("Requested By")
				result.Add("Scheduled Delivery Date")
				result.Add("Scheduled Earliest Delivery Date")
				result.Add("Scheduled Earliest Pickup Date")
				result.Add("Scheduled Pickup Date")
				result.Add("Service Level")
				result.Add("Status")
				result.Add("Status Label")
				result.Add("Status Label Description")
				result.Add("Subaccount Contact Email")
				result.Add("Subaccount Contact Name")
				result.Add("Total Cost")
				result.Add("Tracking Number")
				result.Add("Weight")
				result.Add("Width")
		End Select

		' User-defined field labels are appended after the built-in names without a duplicate
		' check, so a label equal to a built-in name appears twice.
		If group = "Shipment" Then
			Dim objUDFs As New UserDefinedFields
			Dim tableUDFs As List(Of UserDefinedField) = objUDFs.GetColumnSetup(UserDefinedField.RecordTypes.Shipment, True)

			For Each u In tableUDFs
				result.Add(u.Label)
			Next
		End If

		Return result
	End Function

	''' <summary>
	''' Queues the given action directly: unlike Process_OrderEvents it skips QualifyingActions and
	''' the scope and subscription check, and ignores e.EventType.
	''' </summary>
	Public Sub ProcessSpecificAction(actionID As Guid, e As OrderEventArgs)
		Using connection As SQLiteConnection = GetConnection()
			Using command As New SQLiteCommand("", connection)
				command.CommandText = "INSERT INTO EventProcessing (ID, ActionID, param_OrderID, param_CustomerID, param_DispatcherID, param_DriverID, RaiseOnServer, HandledByServer, RaiseOnClient, HandledByClient, LastModified, ClientChanged) VALUES (@ID, @ActionID, @param_OrderID, @param_CustomerID, @param_DispatcherID, @param_DriverID, @RaiseOnServer, @HandledByServer, @RaiseOnClient, @HandledByClient, @LastModified, 1)"

				command.Parameters.AddWithValue("@ID", Guid.NewGuid)
				command.Parameters.AddWithValue("@ActionID", actionID)
				command.Parameters.AddWithValue("@param_OrderID", e.OrderID)
				command.Parameters.AddWithValue("@param_CustomerID", e.CustomerID)
				command.Parameters.AddWithValue("@param_DispatcherID", e.DispatcherID)
				command.Parameters.AddWithValue("@param_DriverID", e.DriverID)
				command.Parameters.AddWithValue("@RaiseOnServer", True)
				command.Parameters.AddWithValue("@HandledByServer", False)
				command.Parameters.AddWithValue("@RaiseOnClient", False)
				command.Parameters.AddWithValue("@HandledByClient", False)

				command.Parameters.AddWithValue("@LastModified", DateTime.UtcNow)

				command.ExecuteNonQuery()
			End Using
		End Using
	End Sub

	''' <summary>
	''' The two route-optimization IDs return True before any database lookup, so they are processed
	''' for every customer.
	''' </summary>
	Public Function ActionShouldBeProcessed(actionID As Guid, customerID As Guid) As Boolean
		Dim shouldBeProcessed As Boolean
		Dim actionScope As Integer

		If actionID = New Guid(EVENT_ID_ROUTE_OPTIMIZATION_ASSIGN) Then
			Return True
		ElseIf actionID = New Guid(EVENT_ID_ROUTE_OPTIMIZATION_UNASSIGN) Then
			Return True
		End If

		Using connection As SQLiteConnection = GetConnection()
			Using command As New SQLiteCommand("SELECT Scope FROM Actions WHERE (ID = @ID)", connection)
				command.Parameters.AddWithValue("@ID", actionID)
				Using reader As SQLiteDataReader = command.ExecuteReader()
					' If several rows match, the last one read wins; if none match, actionScope
					' keeps its default 0 and the action is treated as applying to everyone.
					While reader.Read()
						actionScope = reader.GetIntegerOrDefault("Scope")
					End While
				End Using

				If actionScope <> Scope.Customers Then
					' all other scopes apply to every customer
					shouldBeProcessed = True
				Else
					' if scope is for a specific customer we need to check if any are subscribed to this action for this customer
					command.CommandText = "SELECT ID FROM EventSubscriptions WHERE (ActionID = @ActionID) AND (CustomerID = @CustomerID) AND (Archived = 0 OR Archived IS NULL)"
					' The command is reused for the subscription query once the first reader is
					' closed, so its old @ID parameter is removed first.
					command.Parameters.Clear()
					command.Parameters.AddWithValue("@ActionID", actionID)
					command.Parameters.AddWithValue("@CustomerID", customerID)
					Using reader2 As SQLiteDataReader = command.ExecuteReader()
						' True if at least one non-archived subscription row exists; for example,
						' a Customers-scoped action with no row for this customer returns False,
						' and Process_OrderEvents writes nothing for it.
						shouldBeProcessed = False
						While reader2.Read()
							shouldBeProcessed = True
						End While
					End Using
				End If
			End Using
		End Using

		Return shouldBeProcessed
	End Function

End Class

Public Class WorkflowEventArgs

End Class


''' <summary>
''' Carries the event type that selects actions and the IDs copied into the param_ columns of each
''' EventProcessing row.
''' </summary>
Public Class OrderEventArgs
	Inherits EventArgs

	Public Property EventType As Workflow.Events

	Public Property OrderID As Guid
	Public Property DispatcherID As Guid
	Public Property DriverID As Guid

	Public Property CustomerID As Guid

End Class
