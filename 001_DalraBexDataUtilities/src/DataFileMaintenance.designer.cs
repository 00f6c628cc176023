using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlServerCe;
using System.IO;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using DalraBex.Framework.ClientDataAccess;
namespace DalraBex.DataUtilities
{
    public class DataFileMaintenance
    {
        public const string CompanyDataFileRebuildDateSettingName = "CompanyDataFileRebuildDate";
        public const string LocalDataFileRebuildDateSettingName = "LocalDataFileRebuildDate";
        public DataFileMaintenance()
        {
        }
        private void CreateDataFile(string localDataConnectionString)
        {
            using (SqlCeEngine engine = new SqlCeEngine())
            {
                engine.LocalConnectionString = localDataConnectionString;
                engine.CreateDatabase();
            }
            if (Properties.HostApplication != null)
                Properties.HostApplication.FirstRunOrNewDataFile = true;
            var sm = new SyncManager();
            sm.InitNewDatabase(localDataConnectionString);
        }
        public string LocalDataConnectionString()
        {
            string LocalDataFilePath = this.LocalDataFilePath();
            string LocalDataConStr = "Data Source=\"" + LocalDataFilePath + "\"; Max Database Size=4091; Max Buffer Size=262140";
            if (!File.Exists(LocalDataFilePath))
            {
                try
                {
                    this.CreateDataFile(LocalDataConStr);
                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    Exception OleDbError1 = ex;
                    string ExInner = "";
                    string ExStackInner = "";
                    if (OleDbError1.InnerException != null)
                    {
                        ExInner = OleDbError1.InnerException.Message;
                        ExStackInner = OleDbError1.InnerException.StackTrace.ToString();
                    }
                    using (frmUnhandledException frmUnhandled = new frmUnhandledException(Properties.AppName, Properties.CurrentUserName, Properties.CurrentCompanyID, OleDbError1.Message, OleDbError1.StackTrace, OleDbError1.GetType().ToString(), OleDbError1.Source.ToString(), OleDbError1.TargetSite.ToString(), ExInner, ExStackInner, null))
                    {
                        OleDbError1 = null;
                        frmUnhandled.ShowDialog();
                    }
                    ProjectData.ClearProjectError();
                    return "";
                }
            }
            using (SqlCeConnection localcon = new SqlCeConnection(LocalDataConStr))
            {
                try
                {
                    localcon.Open();
                    localcon.Close();
                }
                catch (SqlCeException OleDbError2)
                {
                    ProjectData.SetProjectError(OleDbError2);
                    if (OleDbError2.NativeError == 25046)
                        LocalDataConStr = "";
                    else
                    {
                        try
                        {
                            using (SqlCeEngine engine = new SqlCeEngine(LocalDataConStr))
                            {
                                engine.Upgrade();
                            }
                        }
                        catch (Exception ex)
                            {
                            ProjectData.SetProjectError(ex);
                            ProjectData.ClearProjectError();
                        }
                    }
                    ProjectData.ClearProjectError();
                }
                catch (Exception ex)
                    {
                    ProjectData.SetProjectError(ex);
                    ProjectData.ClearProjectError();
                }
            }
            return LocalDataConStr;
        }
        public string LocalDataPath_Old()
        {
            string store = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Dratelor Studios");
            store = System.IO.Path.Combine(store, "DalraBex Management Suite");
            Directory.CreateDirectory(store);
            return store;
        }
        public string LocalDataPath()
        {
            string store = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Dratelor Studios");
            store = System.IO.Path.Combine(store, "DalraBex");
            Directory.CreateDirectory(store);
            return store;
        }
        public string LocalDataFilePath_Old()
        {
            return System.IO.Path.Combine(this.LocalDataPath_Old(), Properties.CurrentCompanyID + "DB.otd");
        }
        public string LocalDataFilePath()
        {
            string newpath = System.IO.Path.Combine(this.LocalDataPath(), Properties.CurrentCompanyID + "DB.otd");
            return newpath;
        }
        public string ReportServerDatabaseConnectionString()
        {
            return "Provider=Microsoft.SQLSERVER.CE.OLEDB.4.0;Data Source=\"" + LocalDataFilePath() + "\"; ssce:Max Database Size=4091; ssce:Max Buffer Size=262140";
        }
        public void RebuildDatabase(bool RunSyncWhenFinished)
        {
            string LocalDataFilePath = this.LocalDataFilePath();
            if (!File.Exists(LocalDataFilePath))
                throw new System.Exception("Data file does not exist. Please check your Company ID.");
            string LocalDataConStr = this.LocalDataConnectionString();
            var settings = new Dictionary<string, string>();
            using (SqlCeConnection localcon = new SqlCeConnection(LocalDataConStr))
            {
                using (SqlCeCommand cmd = new SqlCeCommand("SELECT * FROM TrackingUserViews", localcon))
                {
                    using (DataSet ds = new DataSet())
                    {
                        using (SqlCeDataAdapter da = new SqlCeDataAdapter(cmd))
                        {
                            try
                            {
                                da.Fill(ds, "TrackingUserViews");
                            }
                            catch (Exception ex)
                            {
                                ProjectData.SetProjectError(ex);
                                ProjectData.ClearProjectError();
                            }
                        }
                        if (Operators.CompareString(DalraBex.Framework.ClientDataAccess.ConnectionPool.ConnectionString, "", true) == 0)
                            DalraBex.Framework.ClientDataAccess.ConnectionPool.ConnectionString = LocalDataConStr;
                        var sm = new SyncManager();
                        sm.ResetMaxSyncVersion(LocalDataConStr);
                        cmd.CommandText = "SELECT Name, Value FROM LocalSettings";
                        localcon.Open();
                        SqlCeDataReader reader = null;
                        try
                        {
                            reader = cmd.ExecuteReader();
                            while (reader.Read())
                                settings.Add(reader["Name"].ToString(), reader["Value"].ToString());
                        }
                        catch (Exception ex)
                        {
                            ProjectData.SetProjectError(ex);
                            ProjectData.ClearProjectError();
                        }
                        finally
                        {
                            if (reader != null)
                            {
                                reader.Close();
                                reader.Dispose();
                            }
                        }
                        localcon.Close();
                        DalraBex.Framework.ClientDataAccess.ConnectionPool.CloseAllThreadConnections();
                        Application.DoEvents();
                        if (File.Exists(LocalDataFilePath))
                        {
                            System.IO.File.Copy(LocalDataFilePath, LocalDataFilePath + "c", true);
                            File.Delete(LocalDataFilePath);
                        }
                        else
                        {
                            throw new IOException("Existing data file could not be found.");
                        }
                        LocalDataConStr = this.LocalDataConnectionString();
                        cmd.CommandText = "CREATE TABLE TrackingUserViews (ID uniqueidentifier NOT NULL PRIMARY KEY, Name nvarchar(250) NULL, Contents image NULL, Modified datetime NULL, ModifiedBy uniqueidentifier NULL)";
                        localcon.Open();
                        cmd.ExecuteNonQuery();
                        if (ds.Tables.Count > 0)
                        {
                            foreach (DataRow row in ds.Tables[0].Rows)
                            {
                                cmd.CommandText = "INSERT INTO TrackingUserViews (ID, Name, Contents, Modified, ModifiedBy) VALUES (@ID, @Name, @Contents, @Modified, @ModifiedBy)";
                                cmd.Parameters.Clear();
                                cmd.Parameters.AddWithValue("@ID", RuntimeHelpers.GetObjectValue(row["ID"]));
                                cmd.Parameters.AddWithValue("@Name", RuntimeHelpers.GetObjectValue(row["Name"]));
                                SqlCeParameter SqlParam = new SqlCeParameter("@Contents", SqlDbType.Image);
                                SqlParam.Value = RuntimeHelpers.GetObjectValue(row["Contents"]);
                                cmd.Parameters.Add(SqlParam);
                                cmd.Parameters.AddWithValue("@Modified", RuntimeHelpers.GetObjectValue(row["Modified"]));
                                cmd.Parameters.AddWithValue("@ModifiedBy", RuntimeHelpers.GetObjectValue(row["ModifiedBy"]));
                                cmd.ExecuteNonQuery();
                            }
                        }
                        localcon.Close();
                    }
                }
            }
            foreach (KeyValuePair<string, string> pair in settings)
                DalraBex.Framework.ClientDataAccess.LocalSettings.SaveSetting(pair.Key, pair.Value, LocalDataConStr);
            DalraBex.Framework.ClientDataAccess.LocalSettings.SaveSetting("DataFileCompanyID", Properties.CurrentCompanyID, LocalDataConStr);
            DalraBex.Framework.ClientDataAccess.LocalSettings.SaveSetting(LocalDataFileRebuildDateSettingName, Conversions.ToString(DateTime.UtcNow), "");
            if (File.Exists(LocalDataFilePath + "c"))
                My.MyProject.Computer.FileSystem.DeleteFile(LocalDataFilePath + "c", Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin);
            if (RunSyncWhenFinished)
                if (Properties.HostApplication != null)
                    Properties.HostApplication.StartSync();
        }
        public void RepairDatabase()
        {
            SqlCeEngine engine = new SqlCeEngine();
            string localDataConnectionString = this.LocalDataConnectionString();
            engine.LocalConnectionString = localDataConnectionString;
            engine.Repair(localDataConnectionString, RepairOption.RecoverCorruptedRows);
        }
        public void CompactDatabase()
        {
            SqlCeEngine engine = new SqlCeEngine();
            engine.LocalConnectionString = this.LocalDataConnectionString();
            engine.Shrink();
        }
        public void BackupDatabase(string dataFilePath, string destFileName)
        {
            string DataBakPath = dataFilePath.Replace(".otd", ".otdbak");
            if (File.Exists(DataBakPath))
            {
                try
                {
                    File.Delete(DataBakPath);
                }
                catch (Exception ex)
                    {
                    ProjectData.SetProjectError(ex);
                    ProjectData.ClearProjectError();
                }
            }
            File.Copy(dataFilePath, DataBakPath, true);
            DalraBex.Framework.Compression compression = new DalraBex.Framework.Compression();
            compression.CompressFile(DataBakPath, destFileName);
            File.Delete(DataBakPath);
        }
        public void RestoreDatabase(string dataFilePath, string sourceFileName)
        {
            SqlCeEngine engine = new SqlCeEngine();
            engine.LocalConnectionString = this.LocalDataConnectionString();
            DalraBex.Framework.Compression compression = new DalraBex.Framework.Compression();
            compression.DecompressFile(sourceFileName, dataFilePath);
        }
        public void RemoveOlderRows(DateTime markerDate)
        {
            var tablesWithCreationDate = new List<string>();
            {
                var withBlock = tablesWithCreationDate;
                withBlock.Add("HandoffLog");
                withBlock.Add("Messages");
                withBlock.Add("MobileApplicationSignInLog");
                withBlock.Add("Tracking");
                withBlock.Add("TrackingModifiers");
                withBlock.Add("TrackingModifiersCustomInput");
                withBlock.Add("UserFields");
                withBlock.Add("UserSessions");
            }
            using (SqlCeConnection localcon = new SqlCeConnection(this.LocalDataConnectionString()))
            {
                using (SqlCeCommand cmd = new SqlCeCommand("", localcon))
                {
                    cmd.Parameters.AddWithValue("@CreationDate", markerDate);
                    localcon.Open();
                    foreach (string tableName in tablesWithCreationDate)
                    {
                        cmd.CommandText = string.Format("DELETE FROM {0} WHERE (CreationDate < @CreationDate)", tableName);
                        cmd.ExecuteNonQuery();
                    }
                    localcon.Close();
                }
            }
        }
        public string LogInDatabaseConnectionString()
        {
            string LocalDataFilePath = this.LocalDataPath();
            LocalDataFilePath = System.IO.Path.Combine(LocalDataFilePath, "DalraBex.login");
            string LocalDataConStr = "Data Source=\"" + LocalDataFilePath + "\";";
            if (!File.Exists(LocalDataFilePath))
            {
                using (SqlCeEngine engine = new SqlCeEngine())
                {
                    engine.LocalConnectionString = LocalDataConStr;
                    engine.CreateDatabase();
                }
                try
                {
                    using (SqlCeConnection localcon = new SqlCeConnection(LocalDataConStr))
                    {
                        using (SqlCeCommand command = new SqlCeCommand("CREATE TABLE LocalSettings (Name nvarchar(100) NOT NULL, Value nvarchar(1000))", localcon))
                        {
                            localcon.Open();
                            command.ExecuteNonQuery();
                            localcon.Close();
                        }
                    }
                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    Exception ex1 = ex;
                    Interaction.MsgBox(ex1.Message, MsgBoxStyle.OkOnly, null);
                    ProjectData.ClearProjectError();
                }
            }
            return LocalDataConStr;
        }
        public bool DataFileMatchesAccount(string conString)
        {
            bool tmpTF;
            string DataFileCompanyID = DalraBex.Framework.ClientDataAccess.LocalSettings.LoadSetting("DataFileCompanyID", conString);
            if (Operators.CompareString(DataFileCompanyID, "", true) == 0)
            {
                DalraBex.Framework.ClientDataAccess.LocalSettings.SaveSetting("DataFileCompanyID", Properties.CurrentCompanyID, conString);
                tmpTF = true;
            }
            else
            {
                if (Operators.CompareString(DataFileCompanyID, Properties.CurrentCompanyID, true) == 0)
                    tmpTF = true;
                else
                {
                    tmpTF = false;
                }
            }
            return tmpTF;
        }
        public void CheckLocalDatabaseSettingsTable(string localDataConnectionString)
        {
            using (SqlCeCommand SqlCmd = new SqlCeCommand("LocalSettings", DalraBex.Framework.ClientDataAccess.ConnectionPool.Connection))
            {
                SqlCmd.CommandType = CommandType.TableDirect;
                SqlCeDataReader dr = null;
                try
                {
                    dr = SqlCmd.ExecuteReader();
                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    Exception ex1 = ex;
                    SyncManager sm = new SyncManager();
                    sm.UpdateDatabase(localDataConnectionString);
                    ProjectData.ClearProjectError();
                }
                if (dr != null)
                {
                    dr.Close();
                    dr.Dispose();
                }
            }
        }
        public static void NotifyCompanyDataFileRebuild()
        {
            DalraBex.Framework.ClientDataAccess.CompanySettings.SaveSetting(CompanyDataFileRebuildDateSettingName, Conversions.ToString(DateTime.UtcNow), "", false);
        }
        public static bool RebuildRequired()
        {
            DateTime CompanyDate;
            if (!DateTime.TryParse(DalraBex.Framework.ClientDataAccess.CompanySettings.LoadSetting(CompanyDataFileRebuildDateSettingName, "", false), out CompanyDate))
                CompanyDate = DateTime.MinValue;
            DateTime LocalDate;
            if (!DateTime.TryParse(DalraBex.Framework.ClientDataAccess.LocalSettings.LoadSetting(LocalDataFileRebuildDateSettingName, ""), out LocalDate))
                LocalDate = DateTime.MinValue;
            return DateTime.Compare(CompanyDate, LocalDate) > 0;
        }
    }
}
