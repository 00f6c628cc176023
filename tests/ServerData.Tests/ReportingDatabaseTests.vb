Imports System.IO
Imports DalraBex.DataUtilities
Imports DalraBex.Framework.ClientDataAccess
Imports Xunit

''' <summary>
''' Job U8, as far as it runs here: the copy to the reporting database goes through OLE DB and the
''' Access engine (ACE), which Mono lacks.
''' </summary>
<Collection(TestDataFile.CollectionName)>
Public Class ReportingDatabaseTests

    ' The reporting database is this company's Access file in the reports folder; Sync clears the
    ' last error mark and stops at its connection to that file, before the first table.
    <Fact>
    Public Sub TheCopyStopsAtTheAccessConnection()
        Dim folder As String = TestDataFile.Create()
        Properties.CurrentCompanyID = "ACME"
        Properties.LastReportsSyncContainsError = True
        Dim manager As New ReportsSyncManager()
        Dim steps As Integer = 0
        AddHandler manager.SyncStepProgress, Sub() steps += 1

        Assert.Equal("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=""" & Path.Combine(ReportsDataFileMaintenance.LocalReportsPath(), "ACMEReports.accdb") & """",
                     New ReportsDataFileMaintenance().ReportServerDatabaseConnectionString)
        Assert.ThrowsAny(Of Exception)(AddressOf manager.Sync)
        Assert.False(Properties.LastReportsSyncContainsError)
        Assert.Equal(0, steps)
        Connection.ClearAllPools()
        Directory.Delete(folder, True)
    End Sub

End Class
