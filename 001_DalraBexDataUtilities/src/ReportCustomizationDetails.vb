Namespace DalraBex.DataUtilities

''' <summary>
''' One customized report template, as the Reports table of the local template file and the
''' server's report template lists hold it.
''' </summary>
Public Class ReportCustomizationDetails

	Public Property ID As Guid
	Public Property Name As String
	Public Property ReportType As LocalReportStorage.ReportType
	Public Property Version As Integer
	Public Property Contents As Byte()
	Public Property LastModified As Date
	Public Property LastModifiedBy As Guid

	''' <summary>
	''' Reads the rows of the first table of a server reply. The columns are those of the Reports
	''' table (ID, Name, ReportType, Version, Contents, Created, LastModifiedBy); a column the reply
	''' leaves out, or a DBNull, leaves that property at its default. No table gives an empty list.
	''' </summary>
	Public Shared Function ParseList(ds As DataSet) As List(Of ReportCustomizationDetails)
		Dim reports As New List(Of ReportCustomizationDetails)
		If ds Is Nothing OrElse ds.Tables.Count = 0 Then Return reports

		Dim table As DataTable = ds.Tables(0)
		For Each row As DataRow In table.Rows
			Dim report As New ReportCustomizationDetails()
			If HasValue(row, "ID") Then report.ID = CType(row("ID"), Guid)
			If HasValue(row, "Name") Then report.Name = CStr(row("Name"))
			If HasValue(row, "ReportType") Then report.ReportType = CType(CInt(row("ReportType")), LocalReportStorage.ReportType)
			If HasValue(row, "Version") Then report.Version = CInt(row("Version"))
			If HasValue(row, "Contents") Then report.Contents = CType(row("Contents"), Byte())
			If HasValue(row, "Created") Then report.LastModified = CDate(row("Created"))
			If HasValue(row, "LastModifiedBy") Then report.LastModifiedBy = CType(row("LastModifiedBy"), Guid)
			reports.Add(report)
		Next

		Return reports
	End Function

	Private Shared Function HasValue(row As DataRow, columnName As String) As Boolean
		Return row.Table.Columns.Contains(columnName) AndAlso Not row.IsNull(columnName)
	End Function

End Class

End Namespace
