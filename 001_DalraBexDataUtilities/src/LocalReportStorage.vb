' Keeps report templates in a local data file that holds one Reports table, and maps report names
' or report class types to ReportType values. Connection helpers build the file path under the
' local reports folder and compose the connection string. For SQLite they create the file and
' table on first use, and then open a connection. Each add, update, rename, delete and read goes
' through such a connection; the overloads that take a connection let a caller reuse one. Add,
' edit and delete operations first check user permissions and return without writing when denied.
' Synchronize sends the newest local date per report name to a web service and writes back the
' rows it returns, updating by name or ID and inserting when nothing matched. Option Compare Text
' makes the = and <> string operators in this module case-insensitive.
Option Compare Text

Imports DalraBex.Framework
Imports DalraBex.Framework.ClientDataAccess
Imports DalraBex.DataUtilities.CompilerExtensions

Namespace DalraBex.DataUtilities
Public Module LocalReportStorage

#Region "Module Variables"

	''' <summary>
	''' Names beginning with this prefix, in any letter case, are classed as InvoiceUserDefined by
	''' both GetReportType overloads.
	''' </summary>
	Public Const REPORT_NAME_PREFIX_USER_DEFINED As String = "rptUDI_"

	''' <summary>
	''' GetDataFileName picks .sdf for the SQL CE engine and .sdfx for any other engine; for
	''' example, SQLite with TemplateModifications gives "ReportTemplateModifications.sdfx".
	''' </summary>
	Public Const EXTENSION_DATA_FILE_SQLCE As String = ".sdf"
	Public Const EXTENSION_DATA_FILE_SQLCE_BACKUP As String = ".otrb"
	Public Const EXTENSION_DATA_FILE_SQLITE As String = ".sdfx"
	''' <summary>
	''' A file dialog filter in the "description|pattern" form, limited to the backup extension
	''' above.
	''' </summary>
	Public Const FILE_DIALOG_FILTER_SQLCE_BACKUP As String = "DalraBex Report Template Backup File (*.otrb)|*.otrb"

	Public Const LocalSetting_DateTime_LastCustomReportsMigration As String = "LocalCustomReportsMigrationDate"
	Public Const LocalSetting_DateTime_LastReportTemplatesMigration As String = "LocalReportTemplatesMigrationDate"

	''' <summary>
	''' Selects the data file: TemplateModifications uses the ReportTemplateModifications file, and
	''' every other value falls through to the Reports file in GetDataFileName.
	''' </summary>
	Public Enum DBConnections
		TemplateModifications = 0
		CustomReports = 1
	End Enum

	''' <summary>
	''' The integer values are stored in the Reports.ReportType column and sent to the web service
	''' as integers, so changing a number changes how stored rows are read back. RouteOptimization
	''' shares the value 22 with PriceQuote, so a stored 22 cannot tell the two apart.
	''' </summary>
	Public Enum ReportType
		Custom = -1
		Undefined = 0
		ShippingLabel = 1
		Waybill = 2
		BillOfLading = 3
		InvoiceStandard = 4
		InvoiceSimplified = 5
		InvoiceUserDefined = 6
		BillingCycleDetail = 7
		SingleOrder = 8
		Worksheet = 9
		CustomerShipments = 10
		DriverAssignments = 11
		DriverAssignmentsCurrent = 12
		DriverActivity = 13
		DriverCompensation = 14
		DriverSettlement = 15
		DriverRoute = 16
		BillingDashboard = 17
		CompanyPerformance = 18
		PriceSetDetails = 19
		PriceSetUsage = 20
		PriceModifierUsage = 21
		PriceQuote = 22
		RouteOptimization = PriceQuote
		OrderList = 23
		OrderListAlternate = 24
		CustomerSettlement = 26
		CustomerSettlementPastDue = 27
	End Enum

#End Region

#Region "Module Methods"

	''' <summary>
	''' Lower-cases the name and compares it with fixed display names. Only the user-defined invoice
	''' check uses a prefix; every other branch needs an exact match. Because String.Equals is not
	''' affected by Option Compare Text, the ToLower calls are what make the match case-blind; for
	''' example, "ORDER: WAYBILL" becomes "order: waybill" and returns Waybill. Null, blank or
	''' unmatched names give Undefined.
	''' </summary>
	Public Function GetReportType(reportCustomizationName As String) As ReportType
		If (Not String.IsNullOrWhiteSpace(reportCustomizationName)) Then
			With reportCustomizationName.ToLower()
				' Either prefix is enough, so "Billing: User Defined Invoice 2" also returns
				' InvoiceUserDefined.
				If (.StartsWith(REPORT_NAME_PREFIX_USER_DEFINED.ToLower()) OrElse .StartsWith("Billing: User Defined Invoice".ToLower())) Then
					Return ReportType.InvoiceUserDefined
				ElseIf (.Equals("Billing: Billing Cycle Detail".ToLower())) Then
					Return ReportType.BillingCycleDetail
				ElseIf (.Equals("Order: Bill of Lading".ToLower())) Then
					Return ReportType.BillOfLading
				ElseIf (.Equals("User: Compensation Summary".ToLower())) Then
					Return ReportType.DriverCompensation
				ElseIf (.Equals("User: Current Assignments by Date Range".ToLower())) Then
					Return ReportType.DriverAssignmentsCurrent
				ElseIf (.Equals("Order: Worksheet".ToLower())) Then
					Return ReportType.Worksheet
				ElseIf (.Equals("Billing: Invoice (Standard)".ToLower())) Then
					Return ReportType.InvoiceStandard
				ElseIf (.Equals("Billing: Invoice (Simplified)".ToLower())) Then
					Return ReportType.InvoiceSimplified
				ElseIf (.Equals("Order: Shipping Label".ToLower())) Then
					Return ReportType.ShippingLabel
				ElseIf (.Equals("Customer: All Shipments by Date Range".ToLower())) Then
					Return ReportType.OrderListAlternate
				ElseIf (.Equals("Billing: Single Order Detail".ToLower())) Then
					Return ReportType.SingleOrder
				ElseIf (.Equals("User: Time and Activity".ToLower())) Then
					Return ReportType.DriverActivity
				ElseIf (.Equals("User: All Assignments by Date Range".ToLower())) Then
					Return ReportType.DriverAssignments
				ElseIf (.Equals("User: Driver Settlement".ToLower())) Then
					Return ReportType.DriverSettlement
				ElseIf (.Equals("Order: Waybill".ToLower())) Then
					Return ReportType.Waybill
				ElseIf (.Equals("".ToLower())) Then
					Return ReportType.DriverRoute
				ElseIf (.Equals("".ToLower())) Then
					Return ReportType.BillingDashboard
				ElseIf (.Equals("".ToLower())) Then
					Return ReportType.CompanyPerformance
				ElseIf (.Equals("".ToLower())) Then
					Return ReportType.OrderList
				ElseIf (.Equals("".ToLower())) Then
					Return ReportType.PriceModifierUsage
				ElseIf (.Equals("".ToLower())) Then
					Return ReportType.PriceQuote
				ElseIf (.Equals("".ToLower())) Then
					Return ReportType.PriceSetUsage
				ElseIf (.Equals("".ToLower())) Then
					Return ReportType.PriceSetUsage
				ElseIf (.Equals("".ToLower())) Then
					Return ReportType.PriceQuote
				ElseIf (.Equals("".ToLower())) Then
					Return ReportType.CustomerSettlement
				ElseIf (.Equals("".ToLower())) Then
					Return ReportType.CustomerSettlementPastDue
				End If
			End With
		End If

		' Reached for null or blank input and for any name that no branch matched.
		Return ReportType.Undefined
	End Function

	''' <summary>
	''' Classifies by the type's short Name, without its namespace, by testing suffixes in order, so
	''' the first matching branch wins. A Nothing type throws at the first line, before the blank
	''' check. For example, "rptInvoiceBasic" does not end with "rptinvoice", so it reaches its own
	''' branch and returns InvoiceSimplified.
	''' </summary>
	Public Function GetReportType(reportDataType As Type) As ReportType
		Dim reportDataTypeName As String = reportDataType.Name

		If (Not String.IsNullOrWhiteSpace(reportDataTypeName)) Then
			With reportDataTypeName.ToLower()
				If (.StartsWith(REPORT_NAME_PREFIX_USER_DEFINED.ToLower())) Then
					Return ReportType.InvoiceUserDefined
				ElseIf True = .EndsWith("DriverRoute".ToLower()) Then
					Return ReportType.DriverRoute
				ElseIf True = .EndsWith("rptBIDashboard".ToLower()) Then
					Return ReportType.BillingDashboard
				ElseIf True = .EndsWith("rptBillingCycle".ToLower()) Then
					Return ReportType.BillingCycleDetail
				ElseIf True = .EndsWith("rptBOL".ToLower()) Then
					Return ReportType.BillOfLading
				ElseIf True = .EndsWith("rptCompanyPerformance".ToLower()) Then
					Return ReportType.CompanyPerformance
				ElseIf True = .EndsWith("rptCompensationSummary".ToLower()) Then
					Return ReportType.DriverCompensation
				ElseIf True = .EndsWith("rptCurrentAssignments".ToLower()) Then
					Return ReportType.DriverAssignmentsCurrent
				ElseIf True = .EndsWith("rptInvoice".ToLower()) Then
					Return ReportType.InvoiceStandard
				ElseIf True = .EndsWith("rptInvoiceBasic".ToLower()) Then
					Return ReportType.InvoiceSimplified
				ElseIf True = .EndsWith("rptLargeBoxLabel".ToLower()) Then
					Return ReportType.ShippingLabel
				ElseIf True = .EndsWith("rptOrderList".ToLower()) Then
					Return ReportType.OrderList
				ElseIf True = .EndsWith("rptOrderList2".ToLower()) Then
					Return ReportType.OrderListAlternate
				ElseIf True = .EndsWith("rptPriceModifierUsage".ToLower()) Then
					Return ReportType.PriceModifierUsage
				ElseIf True = .EndsWith("rptPriceQuote".ToLower()) Then
					Return ReportType.PriceQuote
				ElseIf True = .EndsWith("rptPriceSetDetails".ToLower()) Then
					Return ReportType.PriceSetDetails
				ElseIf True = .EndsWith("rptPriceSetUsage".ToLower()) Then
					Return ReportType.PriceSetUsage
				ElseIf True = .EndsWith("rptRouteOptimization".ToLower()) Then
					' PriceQuote and RouteOptimization have the same value, so this result equals
					' RouteOptimization.
					Return ReportType.PriceQuote
				ElseIf True = .EndsWith("rptSingleOrder".ToLower()) Then
					Return ReportType.SingleOrder
				ElseIf True = .EndsWith("rptStatement".ToLower()) OrElse True = .Contains("rptCustomerSettlement".ToLower()) Then
					Return ReportType.CustomerSettlement
				ElseIf True = .EndsWith("rptStatementPastDue".ToLower()) Then
					Return ReportType.CustomerSettlementPastDue
				ElseIf True = .EndsWith("rptTimeActivitySummary".ToLower()) Then
					Return ReportType.DriverActivity
				ElseIf True = .EndsWith("rptUserOrderList".ToLower()) Then
					Return ReportType.DriverAssignments
				ElseIf True = .EndsWith("rptUserSettlement".ToLower()) Then
					Return ReportType.DriverSettlement
				ElseIf True = .EndsWith("rptWaybillStandard".ToLower()) Then
					Return ReportType.Waybill
				End If
			End With
		End If

		' Reached for a blank type name or one that no suffix matched.
		Return ReportType.Undefined
	End Function

#Region " Construct and Establish Connection to Report Data Store "

	''' <summary>
	''' The TemplateModifications value gives the "ReportTemplateModifications" base name, and every
	''' other value gives "Reports". The engine only chooses the extension.
	''' </summary>
	Private Function GetDataFileName(engine As DataFileMaintenance.DataFileEngine, dbType As DBConnections) As String
		Select Case dbType
			Case DBConnections.TemplateModifications
				Return "ReportTemplateModifications" & If(engine = DataFileMaintenance.DataFileEngine.SQLCE, EXTENSION_DATA_FILE_SQLCE, EXTENSION_DATA_FILE_SQLITE)
		End Select

		Return "Reports" & If(engine = DataFileMaintenance.DataFileEngine.SQLCE, EXTENSION_DATA_FILE_SQLCE, EXTENSION_DATA_FILE_SQLITE)
	End Function

	''' <summary>
	''' Always resolves the SQLite file, whatever engine the stored data uses.
	''' </summary>
	Friend Function GetDataFilePath(dbType As DBConnections) As String
		Return IO.Path.Combine(ReportsDataFileMaintenance.LocalReportsPath(), GetDataFileName(DataFileMaintenance.DataFileEngine.SQLite, dbType))
	End Function

	Friend Function GetDataFilePath(engine As DataFileMaintenance.DataFileEngine, dbType As DBConnections) As String
		Return IO.Path.Combine(ReportsDataFileMaintenance.LocalReportsPath(), GetDataFileName(engine, dbType))
	End Function

	Friend Function GetConnectionString(engine As DataFileMaintenance.DataFileEngine, dbType As DBConnections) As String
		Return GetConnectionString(engine, dbType, GetDataFilePath(engine, dbType))
	End Function

	''' <summary>
	''' Builds an engine-specific connection string and tests it. For SQLCE the path is quoted by
	''' hand. For SQLite the builder sets ticks for dates, WAL journaling, pooling and full
	''' synchronous writes. For any other engine the string stays empty. A failed test only shows a
	''' message box; the string is still returned.
	''' </summary>
	Friend Function GetConnectionString(engine As DataFileMaintenance.DataFileEngine, dbType As DBConnections, filePath As String) As String
		Dim connectionString As String = String.Empty

		Select Case engine
			Case DataFileMaintenance.DataFileEngine.SQLCE
				With New System.Text.StringBuilder()
					.Append("Data Source=""").Append(filePath).Append("""; ")
					.Append("Max Database Size=4091")
					connectionString = .ToString()
				End With
			Case DataFileMaintenance.DataFileEngine.SQLite
				With New SQLite.SQLiteConnectionStringBuilder()
					.DataSource = filePath
					.DateTimeFormat = SQLite.SQLiteDateFormats.Ticks
					.JournalMode = SQLite.SQLiteJournalModeEnum.Wal
					.Pooling = True
					.SyncMode = SQLite.SynchronizationModes.Full
					connectionString = .ToString()
				End With

				' Runs before the connection test so the test opens a file that already exists on
				' first use. CreateDataFile resolves the default path for dbType, not the filePath
				' argument. Its inner call chain, CreateDatabase to GetConnection to this method,
				' reaches CreateDataFile again only after the file exists, so the recursion stops.
				CreateDataFile(DataFileMaintenance.DataFileEngine.SQLite, dbType)
		End Select

		' The test runs on every call, including the calls made from GetConnection.
		If (Not DataFileMaintenance.TestConnection(engine, connectionString)) Then
			System.Windows.Forms.MessageBox.Show("There was an error opening the report database file.",
											Properties.AppName, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
		End If

		Return (connectionString)
	End Function

	''' <summary>
	''' Acts only when the file is missing; an existing file is left as it is. Only SQLite can be
	''' created. Any other engine throws NotSupportedException, which lands in the handler below
	''' like any other error.
	''' </summary>
	Friend Sub CreateDataFile(engine As DataFileMaintenance.DataFileEngine, dbType As DBConnections)
		Dim dataFilePath As String = GetDataFilePath(engine, dbType)

		Try
			If Not IO.File.Exists(dataFilePath) Then
				Select Case engine
					Case DataFileMaintenance.DataFileEngine.SQLite
						SQLite.SQLiteConnection.CreateFile(dataFilePath)
					Case Else
						Throw New NotSupportedException(String.Format("{0} does not support the following engine: '{1}'", NameOf(CreateDataFile), engine))
				End Select

				' Must follow CreateFile, because CreateDatabase opens the file through
				' GetConnection, and that path calls this method again; the file now exists, so
				' nothing is created twice.
				CreateDatabase(engine, dbType)
			End If
		Catch ex As Exception
			System.Windows.Forms.MessageBox.Show("The reports data file could not be initialized. Please restart the program and try again." & vbNewLine & vbNewLine & "Details: " & ex.Message,
											Properties.AppName, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
			' After the message, the exception still reaches the caller, so a failed first-run
			' setup stops the operation that triggered it.
			Throw ex
		End Try
	End Sub

	''' <summary>
	''' Adds the ReportType and LastModifiedBy columns through DataFileMaintenance.CreateColumn,
	''' because the queries below read and write both. Synchronize calls it before it touches the
	''' table.
	''' </summary>
	Private Sub RepairDatabase(engine As DataFileMaintenance.DataFileEngine, dbType As DBConnections)
		Select Case engine
			Case DataFileMaintenance.DataFileEngine.SQLite
				Using connection As SQLite.SQLiteConnection = GetConnection(DataFileMaintenance.DataFileEngine.SQLite, dbType)
					Using command As SQLite.SQLiteCommand = connection.CreateCommand()
						DataFileMaintenance.CreateColumn(command, "Reports", "ReportType", GetType(Integer))
						DataFileMaintenance.CreateColumn(command, "Reports", "LastModifiedBy", GetType(Guid))
					End Using
				End Using

			Case Else
				Throw New NotSupportedException(String.Format("{0} does not support the following engine: '{1}'", NameOf(RepairDatabase), engine))
		End Select
	End Sub

	''' <summary>
	''' Creates the single Reports table. Contents may be NULL; DeleteReport and placeholder inserts
	''' rely on that, and every listing query skips NULL-content rows. The Created column holds the
	''' last-change time and is read back as LastModified.
	''' </summary>
	Private Sub CreateDatabase(engine As DataFileMaintenance.DataFileEngine, dbType As DBConnections)
		Select Case engine
			Case DataFileMaintenance.DataFileEngine.SQLite
				Using connection As SQLite.SQLiteConnection = GetConnection(DataFileMaintenance.DataFileEngine.SQLite, dbType)
					Using command = New SQLite.SQLiteCommand("
						CREATE TABLE Reports (
							ID GUID NOT NULL PRIMARY KEY, 
							Name TEXT NULL, 
							Contents BLOB NULL, 
							Created DATE NULL, 
							Version INTEGER NULL,
							ReportType INTEGER NULL,
							LastModifiedBy GUID NULL
						)", connection)
						command.ExecuteNonQuery()
					End Using
				End Using

			Case Else
				Throw New NotSupportedException(String.Format("{0} does not support the following engine: '{1}'", NameOf(CreateDatabase), engine))
		End Select
	End Sub

	''' <summary>
	''' Always opens the SQLite store. The caller owns the returned connection and must dispose it,
	''' as every method here does with Using.
	''' </summary>
	Public Function GetConnection(dbType As DBConnections) As IDbConnection
		Return GetConnection(DataFileMaintenance.DataFileEngine.SQLite, dbType)
	End Function

	''' <summary>
	''' For SQLCE the connection is opened here. For SQLite the string is handed to the framework's
	''' Connection.GetConnection, and building that string also creates the file and table when
	''' missing.
	''' </summary>
	Friend Function GetConnection(engine As DataFileMaintenance.DataFileEngine, dbType As DBConnections) As IDbConnection
		Select Case engine
			Case DataFileMaintenance.DataFileEngine.SQLCE
				Dim connection = New SqlServerCe.SqlCeConnection(GetConnectionString(DataFileMaintenance.DataFileEngine.SQLCE, dbType))
				connection.Open()
				Return (connection)

			Case DataFileMaintenance.DataFileEngine.SQLite
				Return Framework.ClientDataAccess.Connection.GetConnection(GetConnectionString(DataFileMaintenance.DataFileEngine.SQLite, dbType))

			Case Else
				Throw New NotSupportedException(String.Format("{0} does not support the following data file engine: '{1}'", NameOf(GetConnection), engine))
		End Select
	End Function

#End Region

#Region " Adding or Updating Report Data "

	''' <summary>
	''' Pooling is turned on in the SQLite connection string. This obtains one connection for the
	''' given store and hands it to the framework's ClearPool, then disposes it.
	''' </summary>
	Friend Sub CloseConnections(type As DBConnections)
		Using connection As IDbConnection = GetConnection(type)
			Framework.ClientDataAccess.Connection.ClearPool(connection)
		End Using
	End Sub

	Public Sub AddOrUpdateReport(id As Guid, name As String, type As ReportType, version As Integer, contents As Byte(), lastModified As Date, Optional dbType As DBConnections = DBConnections.TemplateModifications)
		Using connection As SQLite.SQLiteConnection = GetConnection(dbType)
			Using cmd As SQLite.SQLiteCommand = connection.CreateCommand
				' A zero count from the update leads to an insert under the same id when no row has
				' it, so a denied edit of an existing report changes nothing. Note that the insert
				' stamps the current time, not lastModified.
				If (UpdateReport(connection, id, name, type, version, contents, lastModified) = 0) AndAlso GetReportData(id, dbType).ID = Nothing Then
					AddReport(connection, id, name, type, version, contents)
				End If
			End Using
		End Using
	End Sub

	''' <summary>
	''' Passes no ID, so AddReport generates a new Guid.
	''' </summary>
	Public Sub AddReport(name As String, type As ReportType, version As Integer, contents As Byte(), Optional dbType As DBConnections = DBConnections.TemplateModifications)
		Using connection As SQLite.SQLiteConnection = GetConnection(dbType)
			AddReport(connection, Nothing, name, type, version, contents)
		End Using
	End Sub

	Public Sub AddReport(ByRef connection As SQLite.SQLiteConnection, name As String, type As ReportType, version As Integer, contents As Byte())
		AddReport(connection, Nothing, name, type, version, contents)
	End Sub

	''' <summary>
	''' Inserts one row and returns without writing when the add permission is denied. An empty Guid
	''' is replaced by a new one. Nothing for contents is stored as NULL, which makes the row a
	''' placeholder that GetReports and GetAllReportData skip. Created is stamped with the current
	''' UTC time, and LastModifiedBy with the current user.
	''' </summary>
	Public Sub AddReport(ByRef connection As SQLite.SQLiteConnection, id As Guid, name As String, type As ReportType, version As Integer, contents As Byte())
		If (UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.AddReportCustomization)) Then Return

		Using cmd As SQLite.SQLiteCommand = connection.CreateCommand
			cmd.CommandText = "INSERT INTO Reports (ID, Name, Contents, Created, Version, ReportType, LastModifiedBy) VALUES (@ID, @Name, @Contents, @Created, @Version, @ReportType, @LastModifiedBy)"
			' Comparing a Guid with Nothing tests for Guid.Empty.
			cmd.Parameters.AddWithValue("@ID", If(id = Nothing, Guid.NewGuid(), id))
			cmd.Parameters.AddWithValue("@Name", name)
			If (contents Is Nothing) Then cmd.Parameters.AddWithValue("@Contents", DBNull.Value) Else cmd.Parameters.AddWithValue("@Contents", contents)
			cmd.Parameters.AddWithValue("@Created", Date.UtcNow)
			cmd.Parameters.AddWithValue("@Version", version)
			cmd.Parameters.AddWithValue("@ReportType", type)
			cmd.Parameters.AddWithValue("@LastModifiedBy", Properties.CurrentUserID)
			cmd.ExecuteNonQuery()
		End Using
	End Sub

	''' <summary>
	''' Returns the number of rows changed: 0 when editing is denied or no row has the ID, otherwise
	''' 1 because ID is the primary key.
	''' </summary>
	Public Function UpdateReport(reportData As ReportCustomizationDetails, Optional dbType As DBConnections = DBConnections.TemplateModifications) As Integer
		Using connection As SQLite.SQLiteConnection = GetConnection(dbType)
			Return UpdateReport(connection, reportData.ID, reportData.Name, reportData.ReportType, reportData.Version, reportData.Contents, reportData.LastModified)
		End Using
	End Function

	Public Function UpdateReport(id As Guid, name As String, reportType As ReportType, version As Integer, contents As Byte(), lastModified As Date, Optional dbType As DBConnections = DBConnections.TemplateModifications) As Integer
		Using connection As SQLite.SQLiteConnection = GetConnection(dbType)
			Return UpdateReport(connection, id, name, reportType, version, contents, lastModified)
		End Using
	End Function

	''' <summary>
	''' Overwrites every field of the row with the given ID. The caller's lastModified goes into the
	''' Created column rather than the current time, and LastModifiedBy becomes the current user. A
	''' 0 result is what AddOrUpdateReport uses to decide whether to insert.
	''' </summary>
	Public Function UpdateReport(ByRef connection As SQLite.SQLiteConnection, id As Guid, name As String, reportType As ReportType, version As Integer, contents As Byte(), lastModified As Date) As Integer
		If (UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.EditReportCustomization)) Then Return (0)

		Using cmd As SQLite.SQLiteCommand = connection.CreateCommand
			cmd.CommandText = "UPDATE Reports SET Name = @Name, Contents = @Contents, ReportType = @ReportType, Version = @Version, Created = @Created, LastModifiedBy = @LastModifiedBy WHERE ID = @ID"
			cmd.Parameters.AddWithValue("@ID", id)
			cmd.Parameters.AddWithValue("@Name", name)
			cmd.Parameters.AddWithValue("@Contents", contents)
			cmd.Parameters.AddWithValue("@ReportType", reportType)
			cmd.Parameters.AddWithValue("@Version", version)
			cmd.Parameters.AddWithValue("@Created", lastModified)
			cmd.Parameters.AddWithValue("@LastModifiedBy", Properties.CurrentUserID)
			Return cmd.ExecuteNonQuery()
		End Using
	End Function

	''' <summary>
	''' Changes only the name, the timestamp and the user; Contents and Version stay as they are. An
	''' unknown ID changes no row and raises no error.
	''' </summary>
	Public Sub RenameReport(itemID As Guid, reportName As String, Optional dbType As DBConnections = DBConnections.TemplateModifications)
		If (UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.EditReportCustomization)) Then Return

		Using connection As SQLite.SQLiteConnection = GetConnection(dbType)
			Using cmd As SQLite.SQLiteCommand = connection.CreateCommand
				cmd.CommandText = "UPDATE Reports SET Name = @Name, Created = @Created, LastModifiedBy = @LastModifiedBy WHERE ID = @ID"
				cmd.Parameters.AddWithValue("@ID", itemID)
				cmd.Parameters.AddWithValue("@Name", reportName)
				cmd.Parameters.AddWithValue("@Created", Date.UtcNow)
				cmd.Parameters.AddWithValue("@LastModifiedBy", Properties.CurrentUserID)
				cmd.ExecuteNonQuery()
			End Using
		End Using
	End Sub

#End Region

#Region " Removing Report Template "

	Public Sub DeleteReport(itemID As Guid, Optional dbType As DBConnections = DBConnections.TemplateModifications)
		Using connection As SQLite.SQLiteConnection = GetConnection(dbType)
			DeleteReport(connection, itemID)
		End Using
	End Sub

	''' <summary>
	''' Marks the report deleted by setting Contents to NULL and stamping Created. The row and its
	''' ID remain, so a lookup by ID still finds it, and a later update with the same ID fills it
	''' again. LastModifiedBy is not changed.
	''' </summary>
	Public Sub DeleteReport(ByRef connection As SQLite.SQLiteConnection, itemID As Guid)
		If (UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.DeleteReportCustomization)) Then Return

		Using cmd As SQLite.SQLiteCommand = connection.CreateCommand
			cmd.CommandText = "UPDATE Reports SET Contents = NULL, Created = @Created WHERE ID = @ID"
			cmd.Parameters.AddWithValue("@ID", itemID)
			cmd.Parameters.AddWithValue("@Created", Date.UtcNow)
			cmd.ExecuteNonQuery()
		End Using
	End Sub

#End Region

#Region " Retrieveing Report Template "

	''' <summary>
	''' Maps ID to Name for rows that still have contents. Dictionary.Add would throw on a repeated
	''' key, but ID is the table's primary key.
	''' </summary>
	Public Function GetReports(Optional dbType As DBConnections = DBConnections.TemplateModifications) As Dictionary(Of Guid, String)
		Dim reports As New Dictionary(Of Guid, String)

		Using connection As SQLite.SQLiteConnection = GetConnection(dbType)
			Using cmd As SQLite.SQLiteCommand = connection.CreateCommand
				cmd.CommandText = "SELECT ID, Name FROM Reports WHERE Contents IS NOT NULL"

				Using reader As SQLite.SQLiteDataReader = cmd.ExecuteReader()
					While (reader.Read())
						Dim itemID As Guid = reader.GetGuid("ID")
						Dim name As String = reader.GetStringOrDefault("Name")
						reports.Add(itemID, name)
					End While
				End Using
			End Using
		End Using

		Return (reports)
	End Function

	''' <summary>
	''' Reads full details of every row that has contents; the Created column fills LastModified.
	''' </summary>
	Public Function GetAllReportData(Optional dbType As DBConnections = DBConnections.TemplateModifications) As List(Of ReportCustomizationDetails)
		Dim reports As New List(Of ReportCustomizationDetails)

		Using connection As SQLite.SQLiteConnection = GetConnection(dbType)
			Using cmd As SQLite.SQLiteCommand = connection.CreateCommand
				cmd.CommandText = "SELECT * FROM Reports WHERE Contents IS NOT NULL"

				Using reader As SQLite.SQLiteDataReader = cmd.ExecuteReader()
					While (reader.Read())
						Dim report As New ReportCustomizationDetails()
						With reader
							report.ID = .GetGuidOrDefault("ID")
							report.Name = .GetStringOrDefault("Name")
							report.ReportType = .GetEnumOrDefault(Of ReportType)("ReportType")
							report.Version = .GetIntegerOrDefault("Version")
							report.Contents = .GetBlobOrDefault("Contents")
							report.LastModified = .GetDateTimeOrDefault("Created")
							report.LastModifiedBy = .GetGuidOrDefault("LastModifiedBy")
						End With

						reports.Add(report)
					End While
				End Using
			End Using
		End Using

		Return (reports)
	End Function

	''' <summary>
	''' Builds the table of name and newest date that Synchronize sends to the service. The caller
	''' supplies the connection and keeps ownership of it.
	''' </summary>
	Public Function GetAllReportPublishDatesDataSet(connection As SQLite.SQLiteConnection) As DataSet
		Dim ds As New DataSet
		Dim alreadyMappedTemplates As New List(Of String)

		Using cmd As SQLite.SQLiteCommand = connection.CreateCommand
			cmd.CommandText = "SELECT Name, Created FROM Reports WHERE Contents IS NOT NULL ORDER BY Created DESC"
			Using dataAdapter As New SQLite.SQLiteDataAdapter(cmd)
				' Creates the Reports table with the Name and Created columns of the query without
				' loading any rows; the rows are added by hand below.
				dataAdapter.FillSchema(ds, SchemaType.Source, "Reports")
				DataSetDateTimeMode.SetDateTimeMode(ds, DataSetDateTime.Utc)
			End Using

			' Rows arrive newest first, so the first row seen for a name carries its latest date.
			' For example, rows "A" at time 5 and "A" at time 3 yield only the time-5 row.
			Using reader As SQLite.SQLiteDataReader = cmd.ExecuteReader()

				While reader.Read()
					Dim name As String = reader.GetStringOrDefault("Name")
					Dim created As Date = reader.GetDateTimeOrDefault("Created")

					' List.Contains compares names ordinally, so names that differ only in letter
					' case are kept as separate entries.
					If Not alreadyMappedTemplates.Contains(name) Then
						alreadyMappedTemplates.Add(name)
						' The value order must match the schema's column order, which follows the
						' SELECT: Name, then Created.
						ds.Tables(0).Rows.Add(New Object() {name, created})
					End If
				End While

				' Marks the added rows as unchanged.
				ds.AcceptChanges()
			End Using
		End Using

		Return ds
	End Function

	Public Function GetOrAddReportTemplateID(reportDataType As Type, reportDisplayName As String) As Guid
		Using connection As SQLite.SQLiteConnection = GetConnection(DBConnections.TemplateModifications)
			Return GetOrAddReportTemplateID(connection, reportDataType, reportDisplayName)
		End Using
	End Function

	''' <summary>
	''' Looks up a template ID by namespace-qualified type name first, then by display name. When
	''' neither is found and adding is allowed, it inserts a placeholder row and looks again.
	''' </summary>
	Public Function GetOrAddReportTemplateID(ByRef connection As SQLite.SQLiteConnection, reportDataType As Type, reportDisplayName As String) As Guid
		Using cmd As SQLite.SQLiteCommand = connection.CreateCommand
			' Handle the backwards compatibility support for old names
			If (reportDataType.Name <> "rptCurrentAssignments" OrElse reportDisplayName <> "User: Current Assignments by Date Range") Then
				' Note: even though we might later detect the new name, we should still search for the namespace-qualified type name.

				cmd.CommandText = "SELECT ID FROM Reports WHERE Name LIKE @Name COLLATE NOCASE"
				' The pattern "%." plus the type name matches a stored name ending in a dot and
				' that name. In LIKE an underscore in the type name is a one-character wildcard.
				cmd.Parameters.AddWithValue("@Name", String.Format("%.{0}", reportDataType.Name))
				Using reader As SQLite.SQLiteDataReader = cmd.ExecuteReader()
					If (reader.Read()) Then Return reader.GetGuidOrDefault("ID")
				End Using
			End If

			' Removes the @Name value from the first query, so the reused command does not carry
			' two @Name parameters.
			cmd.Parameters.Clear()

			cmd.CommandText = "SELECT ID FROM Reports WHERE Name = @Name COLLATE NOCASE"
			cmd.Parameters.AddWithValue("@Name", reportDisplayName)
			Using reader As SQLite.SQLiteDataReader = cmd.ExecuteReader()
				If (reader.Read()) Then Return reader.GetGuidOrDefault("ID")
			End Using

			' Can't find the report - add it with no template.
			If (Not UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.AddReportCustomization)) Then
				AddReport(connection, reportDisplayName, GetReportType(reportDataType), Properties.CurrentVersionNumber, Nothing)
				' Calls the overload that opens a second connection while this command is still in
				' use. The new row is found by display name on that pass.
				Return (GetOrAddReportTemplateID(reportDataType, reportDisplayName))
			End If
		End Using

		' Nothing for a Guid is Guid.Empty, which callers get when the report is missing and
		' adding is denied.
		Return (Nothing)
	End Function

	''' <summary>
	''' Does not filter on Contents, so a deleted row is still returned. When no row matches, the
	''' new object comes back with no fields set.
	''' </summary>
	Public Function GetReportData(itemID As Guid, Optional dbType As DBConnections = DBConnections.TemplateModifications) As ReportCustomizationDetails
		Dim report As New ReportCustomizationDetails()

		Using connection As SQLite.SQLiteConnection = GetConnection(dbType)
			Using cmd As SQLite.SQLiteCommand = connection.CreateCommand
				cmd.CommandText = "SELECT * FROM Reports WHERE ID = @ID"
				cmd.Parameters.AddWithValue("@ID", itemID)

				Using reader As SQLite.SQLiteDataReader = cmd.ExecuteReader()
					If (reader.Read()) Then
						With reader
							report.ID = .GetGuidOrDefault("ID")
							report.Name = .GetStringOrDefault("Name")
							report.Version = .GetIntegerOrDefault("Version")
							report.ReportType = .GetEnumOrDefault(Of ReportType)("ReportType")
							report.Contents = .GetBlobOrDefault("Contents")
							report.LastModified = .GetDateTimeOrDefault("Created")
							report.LastModifiedBy = .GetGuidOrDefault("LastModifiedBy")
						End With
					End If
				End Using
			End Using
		End Using

		Return (report)
	End Function

	''' <summary>
	''' Matches the customization name or either namespace form of the type name. Each Replace swaps
	''' one prefix for the other, so a row saved under either namespace is found. Only the newest
	''' matching row is read. A Nothing reportTypeName throws at Replace.
	''' </summary>
	Public Function GetReportData(reportTypeName As String, reportCustomizationName As String, Optional dbType As DBConnections = DBConnections.TemplateModifications) As ReportCustomizationDetails
		Dim report As New ReportCustomizationDetails()

		Using connection As SQLite.SQLiteConnection = GetConnection(dbType)
			Using cmd As SQLite.SQLiteCommand = connection.CreateCommand
				cmd.CommandText = "SELECT * FROM Reports WHERE (Name = @ReportCustomizationName OR Name = @ReportTypeName_Reports OR Name = @ReportTypeName_OTMS) COLLATE NOCASE ORDER BY Created DESC "
				cmd.Parameters.AddWithValue("@ReportCustomizationName", reportCustomizationName)
				cmd.Parameters.AddWithValue("@ReportTypeName_Reports", reportTypeName.Replace("DalraBex.ManagementSuite", "DalraBex.Reports"))
				cmd.Parameters.AddWithValue("@ReportTypeName_OTMS", reportTypeName.Replace("DalraBex.Reports", "DalraBex.ManagementSuite"))

				Using reader As SQLite.SQLiteDataReader = cmd.ExecuteReader()
					If (reader.Read()) Then
						With reader
							report.ID = .GetGuidOrDefault("ID")
							report.Name = .GetStringOrDefault("Name")
							report.Version = .GetIntegerOrDefault("Version")
							report.ReportType = .GetEnumOrDefault(Of ReportType)("ReportType")
							report.Contents = .GetBlobOrDefault("Contents")
							report.LastModified = .GetDateTimeOrDefault("Created")
							report.LastModifiedBy = .GetGuidOrDefault("LastModifiedBy")
						End With
					End If
				End Using
			End Using
		End Using

		Return (report)
	End Function

	''' <summary>
	''' Falls back to a fixed default name when no row has the ID. A deleted row still gives its
	''' stored name.
	''' </summary>
	Public Function GetReportName(itemID As Guid, Optional dbType As DBConnections = DBConnections.TemplateModifications) As String
		Using connection As SQLite.SQLiteConnection = GetConnection(dbType)
			Using cmd As SQLite.SQLiteCommand = connection.CreateCommand
				cmd.CommandText = "SELECT Name FROM Reports WHERE ID = @ID"
				cmd.Parameters.AddWithValue("@ID", itemID)
				Using reader As SQLite.SQLiteDataReader = cmd.ExecuteReader()
					If (reader.Read()) Then
						Return reader.GetStringOrDefault("Name")
					End If
				End Using
			End Using
		End Using

		Return ("DalraBex Report")
	End Function

#End Region

#Region " Synchronization "

	''' <summary>
	''' Any failure, including being unable to reach the service, returns Nothing instead of
	''' throwing, so callers must tell Nothing (failure) apart from an empty list.
	''' </summary>
	Public Function GetPublishDatesUTC() As List(Of ReportCustomizationDetails)
		Try
			Dim ds As DataSet = Properties.WS.GetClientReportTemplatesLastPublished()
			Return (ReportCustomizationDetails.ParseList(ds))

		Catch ex As Exception
			Return (Nothing)
		End Try
	End Function

	''' <summary>
	''' Sends the report with the current UTC time as its publish date and returns the list the
	''' service sends back. It returns Nothing when publishing is denied or the ID is empty.
	''' </summary>
	Public Function Publish(reportData As ReportCustomizationDetails) As List(Of ReportCustomizationDetails)
		If (Not UserPermissions.IsPermissionDenied(Nothing, User.PermissionType.PublishReportCustomization)) Then
			If (reportData.ID <> System.Guid.Empty) Then
				Dim reports = Properties.WS.PublishClientReportTemplate(reportData.ID, reportData.Name, CType(reportData.ReportType, Integer), reportData.Version, Date.UtcNow, reportData.LastModifiedBy, reportData.Contents)
				Return (ReportCustomizationDetails.ParseList(reports))
			End If
		End If

		Return (Nothing)
	End Function

	''' <summary>
	''' Runs only when online and when the startup setting, which defaults to True, allows it. The
	''' columns are repaired first because the writes below set ReportType.
	''' </summary>
	Public Sub Synchronize()
		If (Properties.IsOffline) Then Return
		Dim syncReportTemplates As Boolean = LocalSettings.LoadSetting(Of Boolean)("StartupSyncReportTemplates", True)
		If (Not syncReportTemplates) Then Return

		RepairDatabase(DataFileMaintenance.DataFileEngine.SQLite, DBConnections.TemplateModifications)

		Using ws As New DalraBexMS.CompanyAdminService(Properties.WS.Url)
			' The client timeout is in milliseconds.
			ws.Timeout = 100000 ' Set to 100 seconds
			Using connection = GetConnection(DBConnections.TemplateModifications)
				Dim oldData = GetAllReportPublishDatesDataSet(connection)
				Dim data = ws.GetClientReportTemplates(oldData)
				' Nothing for an Integer is 0, so both counters start at zero.
				Dim updateCount As Integer = Nothing, addCount As Integer = Nothing

				Using cmd = DirectCast(connection.CreateCommand, SQLite.SQLiteCommand)
					For Each row In data.Tables(0).Rows
						Dim name As String = If(row("Name"), DBNull.Value)

						' Matches by name or by ID, so a server row replaces a local row with the
						' same name even when the IDs differ. The local ID is kept: for example, a
						' local row with ID A and name "X" that meets a server row with ID B and
						' name "X" is updated and keeps ID A. LastModifiedBy is not written.
						cmd.CommandText = "UPDATE Reports SET Name = @Name, ReportType = @ReportType, Contents = @Contents, Version = @Version, Created = @LastModified WHERE (Name = @Name OR ID = @ID)"
						cmd.Parameters.Clear()
						cmd.Parameters.AddWithValue("@ID", CType(row("ID"), Guid))
						cmd.Parameters.AddWithValue("@Name", name)
						cmd.Parameters.AddWithValue("@ReportType", If(row("ReportType"), DBNull.Value))
						cmd.Parameters.AddWithValue("@Contents", If(row("Contents"), DBNull.Value))
						cmd.Parameters.AddWithValue("@Version", If(row("Version"), DBNull.Value))
						cmd.Parameters.AddWithValue("@LastModified", If(row("Created"), DBNull.Value))
						Dim updated As Integer = cmd.ExecuteNonQuery

						If updated = 0 Then
							' Reuses the parameters already bound for the update, so the inserted
							' row gets the server's ID, name, type, contents, version and date,
							' with the date stored in Created.
							cmd.CommandText = "INSERT INTO Reports (ID, Name, ReportType, Contents, Created, Version) VALUES (@ID, @Name, @ReportType, @Contents, @LastModified, @Version)"
							addCount += cmd.ExecuteNonQuery
						Else
							updateCount += updated
						End If
					Next
				End Using
			End Using
		End Using
	End Sub

#End Region

#End Region

End Module
End Namespace
