Imports System.IO
Imports DalraBex.Framework.ClientDataAccess

Namespace DalraBex.DataUtilities

''' <summary>
''' Where the report files live: the local report template files (LocalReportStorage) and the
''' company's reporting database that ReportsSyncManager fills through OLE DB.
''' </summary>
Public Class ReportsDataFileMaintenance

	''' <summary>
	''' The reporting database is an Access file in the reports folder, one per company, opened
	''' through the Microsoft ACE OLE DB provider (see Microsoft.ACE.CheckIfExists).
	''' </summary>
	Public ReadOnly Property ReportServerDatabaseConnectionString As String
		Get
			Dim filePath As String = Path.Combine(LocalReportsPath(), Properties.CurrentCompanyID & "Reports.accdb")
			Return "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=""" & filePath & """"
		End Get
	End Property

	''' <summary>
	''' The Reports folder inside the local data file directory; it is created when missing.
	''' </summary>
	Public Shared Function LocalReportsPath() As String
		Dim store As String = Path.Combine(DataFileMaintenance.LocalDataFileDirectory, "Reports")
		Directory.CreateDirectory(store)
		Return store
	End Function

End Class

End Namespace
