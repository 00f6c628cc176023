Imports System.IO
Imports System.Reflection
Imports DalraBex.DataUtilities
Imports DalraBex.Framework.ClientDataAccess
Imports Xunit

''' <summary>
''' The copy to the reporting database, as far as it runs here: it goes through OLE DB and the
''' Access engine (ACE), which Mono lacks, so it is followed up to the rows it reads for copying.
''' </summary>
<Collection(TestDataFile.CollectionName)>
Public Class ReportingDatabaseTests

    ' Each pass of the copy reads the local rows newer than the reporting copy's highest
    ' SyncVersion, and those changed here since, lowest version first.
    <Fact>
    Public Sub TheCopyReadsTheRowsNewerThanTheReportingCopyOrChangedHere()
        Dim folder As String = TestDataFile.Create()
        For Each row As Object() In {New Object() {7L, False}, New Object() {3L, False}, New Object() {1L, True}}
            Local("INSERT INTO Customers (ID, SyncVersion, ClientChanged) VALUES (@p0, @p1, @p2)", Guid.NewGuid, row(0), row(1))
        Next
        Dim getTableData As MethodInfo = GetType(ReportsSyncManager).GetMethod("GetTableData", BindingFlags.NonPublic Or BindingFlags.Static)

        Dim read As DataSet = getTableData.Invoke(Nothing, New Object() {"Customers", 5L, 1000})

        Assert.Equal({1L, 7L}, read.Tables("Customers").Rows.Cast(Of DataRow).Select(Function(r) CLng(r("SyncVersion"))))
        Connection.ClearAllPools()
        Directory.Delete(folder, True)
    End Sub

End Class
