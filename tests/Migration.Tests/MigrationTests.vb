Imports System.Data.SqlServerCe
Imports System.IO
Imports DalraBex.DataUtilities
Imports DalraBex.Framework.ClientDataAccess
Imports Xunit
Imports DataMigration = DalraBex.DataUtilities.Migration
Imports Engine = DalraBex.Framework.ClientDataAccess.DataFileMaintenance.DataFileEngine

''' <summary>
''' The collection this joins runs its tests one at a time, because OldDataFiles.Create repoints the
''' shared connection strings of ConnectionPool and Connection, and two tests running at once would
''' read and write each other's files.
''' </summary>
<Collection(OldDataFiles.CollectionName)>
Public Class MigrationTests

    <Fact>
    Public Async Function MigratesOldCompanyDataFileIntoNewSQLiteFile() As Task
        OldDataFiles.Create()
        ' These two IDs are kept to look the customers up after the move; the third customer is
        ' archived, so two of the three rows count as active.
        Dim acme As Guid = Guid.NewGuid, bolt As Guid = Guid.NewGuid
        ' AddTable builds the table from every column of the schema, but each row sets only the
        ' columns it names, so the rest are left to the table's defaults.
        OldDataFiles.AddTable(ConnectionPool.ConnectionString, "Customers",
                              {"ID", acme, "Company", "Acme Freight", "Name", "Ann Lee", "Archived", False},
                              {"ID", bolt, "Company", "Bolt Couriers", "Name", "Bo Ray", "Archived", False},
                              {"ID", Guid.NewGuid, "Company", "Cargo Ltd", "Name", "Cy Fox", "Archived", True})
        ' The date is stored as text here and must come back through CompanyArchiveDate as the
        ' same day, typed as a Date.
        OldDataFiles.AddTable(ConnectionPool.ConnectionString, "CompanySettings",
                              {"ID", Guid.NewGuid, "Name", "ArchiveDate", "Value", "2020-03-01", "Archived", False})
        ' This LocalSettings row has no ID pair, unlike the two tables above.
        OldDataFiles.AddTable(ConnectionPool.ConnectionString, "LocalSettings", {"Name", "LastUser", "Value", "ann"})
        ' A table of an older layout, without columns of the new one, is left out; the tables read after it still move.
        Using cn As New SqlCeConnection(ConnectionPool.ConnectionString), command As New SqlCeCommand("CREATE TABLE CompanyNames (ID UNIQUEIDENTIFIER)", cn)
            cn.Open()
            command.ExecuteNonQuery()
        End Using

        ' The migration runs as a task whose Integer result is compared with the State enumeration
        ' below.
        Dim migrating As Task(Of Integer) = DataMigration.MigrateDataFileAsync(Engine.SQLCE, Engine.SQLite)
        ' WhenAny against a two-minute delay works as a timeout: if the migration hangs, the delay
        ' finishes first and Assert.Same fails instead of the test waiting forever.
        Assert.Same(migrating, Await Task.WhenAny(migrating, Task.Delay(TimeSpan.FromMinutes(2))))

        ' Result is read only after the task is known to have finished, so this line does not
        ' block.
        Assert.Equal(CInt(DataMigration.State.Completed), migrating.Result)
        Assert.Equal("Acme Freight, Ann Lee", Customers.GetCompanyAndContact(acme))
        Assert.Equal("Bolt Couriers", Customers.GetCompany(bolt))
        Assert.Equal(2L, Customers.ActiveCustomerCount())
        Assert.Equal(#3/1/2020#, DataFileMaintenance.CompanyArchiveDate)
        Assert.Equal("ann", LocalSettings.LoadSetting("LastUser"))
        ' The old SQL Server Compact file must be gone from its local path once its data has
        ' moved.
        Assert.False(File.Exists(DataFileMaintenance.GetLocalPath(Engine.SQLCE)))
        Assert.False(DataMigration.IsMigrationRequired)
    End Function

    ' A second company's old file, opened in the same session, migrates as the first did.
    <Fact>
    Public Async Function TwoOldCompanyDataFilesMigrateOneAfterTheOther() As Task
        ' Each pass calls Create, which makes a new folder and repoints the connection strings, so
        ' the second migration runs in the same process after the first has finished.
        For Each company As String In {"Acme Freight", "Bolt Couriers"}
            OldDataFiles.Create()
            Dim id As Guid = Guid.NewGuid
            OldDataFiles.AddTable(ConnectionPool.ConnectionString, "Customers", {"ID", id, "Company", company, "Name", "Ann Lee", "Archived", False})

            Dim migrating As Task(Of Integer) = DataMigration.MigrateDataFileAsync(Engine.SQLCE, Engine.SQLite)
            Assert.Same(migrating, Await Task.WhenAny(migrating, Task.Delay(TimeSpan.FromMinutes(2))))

            Assert.Equal(CInt(DataMigration.State.Completed), migrating.Result)
            Assert.Equal(company, Customers.GetCompany(id))
        Next
    End Function

    <Fact>
    Public Sub OldReportFilesMigrateAndReportSuccess()
        OldDataFiles.Create()
        ' Both old report files are put in the local reports folder under the names the migration
        ' looks for.
        Dim oldPaths As String() = {Path.Combine(ReportsDataFileMaintenance.LocalReportsPath(), "ReportTemplateModifications.sdf"),
                                    Path.Combine(ReportsDataFileMaintenance.LocalReportsPath(), "Reports.sdf")}
        For Each oldPath As String In oldPaths
            Using cn As New SqlCeConnection("Data Source=" & oldPath), command As New SqlCeCommand("CREATE TABLE Reports (ID UNIQUEIDENTIFIER NOT NULL PRIMARY KEY, Name NVARCHAR(100), Contents IMAGE, Created DATETIME, Version INT, ReportType INT, LastModifiedBy UNIQUEIDENTIFIER)", cn)
                cn.Open()
                command.ExecuteNonQuery()
                ' Only ID, Name and Contents are filled in; the other columns stay NULL.
                command.CommandText = "INSERT INTO Reports (ID, Name, Contents) VALUES (@ID, @Name, @Contents)"
                command.Parameters.AddWithValue("@ID", Guid.NewGuid)
                ' Each report is named after its file, so the assertions below can tell which
                ' target each file's row reached.
                command.Parameters.AddWithValue("@Name", Path.GetFileNameWithoutExtension(oldPath))
                command.Parameters.AddWithValue("@Contents", New Byte() {1})
                command.ExecuteNonQuery()
            End Using
        Next

        ' Unlike the company file, report files migrate synchronously and return a Boolean for
        ' success.
        Assert.True(DataMigration.MigrateReportDataFiles(Engine.SQLCE, Engine.SQLite))

        Assert.Equal("ReportTemplateModifications", LocalReportStorage.GetReports(LocalReportStorage.DBConnections.TemplateModifications).Values.Single())
        Assert.Equal("Reports", LocalReportStorage.GetReports(LocalReportStorage.DBConnections.CustomReports).Values.Single())
        Assert.False(oldPaths.Any(AddressOf File.Exists))
    End Sub

    <Fact>
    Public Sub LoginMigrationIsRequiredUntilItsDateIsRecorded()
        OldDataFiles.Create()
        ' The company file and the login file are given different settings, so reading LastCompany
        ' for the login proves the value came from the old login file.
        OldDataFiles.AddTable(ConnectionPool.ConnectionString, "LocalSettings", {"Name", "Theme", "Value", "Dark"})
        OldDataFiles.AddTable(ConnectionPool.SharedLoginConnectionString, "LocalSettings", {"Name", "LastCompany", "Value", "Dalra Couriers"})
        ' A new SQLite login file already exists, yet login migration is still required: the file
        ' alone does not settle it.
        DataFileMaintenance.CreateLoginDataFile(Engine.SQLite)
        Assert.True(DataMigration.IsLoginMigrationRequired)
        Assert.True(DataMigration.IsMigrationRequired)

        Assert.True(DataMigration.MigrateLoginDataFile(Engine.SQLCE, Engine.SQLite))

        Assert.Equal("Dalra Couriers", LocalSettings.LoadSettingForLogin("LastCompany"))
        Assert.False(DataMigration.IsLoginMigrationRequired)
        ' Migration as a whole is still required, because the company data file has not been
        ' moved.
        Assert.True(DataMigration.IsMigrationRequired)
        ' An old login file that turns up again is not migrated a second time: the date says it was.
        Dim oldLoginPath As String = DataFileMaintenance.GetLoginPath(Engine.SQLCE)
        ' After migrating, the old login file sits beside its old path with ".deprecated"
        ' appended; copying it back restores an old login file where one is looked for.
        File.Copy(oldLoginPath & ".deprecated", oldLoginPath)
        Assert.False(DataMigration.IsLoginMigrationRequired)
        ' With the date recorded, migrating again returns False.
        Assert.False(DataMigration.MigrateLoginDataFile(Engine.SQLCE, Engine.SQLite))
    End Sub

    <Fact>
    Public Sub DamagedOldDataFileIsRefusedAndLeftInPlace()
        Dim folder As String = OldDataFiles.Create()
        ' This is the company path that Create put in ConnectionPool.ConnectionString.
        Dim oldPath As String = Path.Combine(folder, "Company.sdf")
        File.WriteAllText(oldPath, "This file was cut short while it was being copied from the old computer.")

        ' A Sub lambda discards the returned task, so this passes only if the refusal is thrown by
        ' the call itself, not carried in a faulted task.
        Dim refused As IOException = Assert.Throws(Of IOException)(Sub() DataMigration.MigrateDataFileAsync(Engine.SQLCE, Engine.SQLite))

        Assert.Equal("Failed to connect to SQLCE data file.", refused.Message)
        ' On refusal the damaged file is left where it was and migration stays required.
        Assert.True(File.Exists(oldPath))
        Assert.True(DataMigration.IsMigrationRequired)
    End Sub

End Class
