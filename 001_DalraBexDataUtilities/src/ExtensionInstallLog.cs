/*
 * Records an extension installation with a remote extension-directory web service without blocking
 * the caller. LogInstallAsync packs its arguments into a LogData object and queues LogInstall on
 * the thread pool, passing that object as the work-item state. LogInstall then calls the service
 * with the stored values and discards any exception it raises, so no failure escapes the pool
 * thread.
 */
using System;
using System.Threading;
using DalraBex.Framework.CompilerExtensions;
namespace DalraBex.DataUtilities
{
    public class ExtensionInstallLog
    {
        /// <summary>
        /// Carries the install details from the calling thread to the thread-pool work item; its
        /// fields hold the arguments as given, with no checks.
        /// </summary>
        public class LogData
        {
            public string CompanyID;
            public string UserName;
            public Guid ExtensionProductCode;
            public string ExtensionName;
            public string ExtensionVersion;
            public string VendorName;
        }
        public ExtensionInstallLog()
        {
        }
        public void LogInstallAsync(string CompanyID, string UserName, Guid ExtensionProductCode, string ExtensionName, string ExtensionVersion, string VendorName)
        {
            var data = new LogData();
            {
                var withBlock = data;
                withBlock.CompanyID = CompanyID;
                withBlock.UserName = UserName;
                withBlock.ExtensionProductCode = ExtensionProductCode;
                withBlock.ExtensionName = ExtensionName;
                withBlock.ExtensionVersion = ExtensionVersion;
                withBlock.VendorName = VendorName;
            }
            // Returns at once; the log call runs later on a pool thread, so the caller gets
            // neither a result nor an error from it.
            ThreadPool.QueueUserWorkItem((state) => LogInstall((LogData)state), data);
        }
        private void LogInstall(LogData data)
        {
            try
            {
                using (DalraBexExtensionDirectory.Extensions ws = new DalraBex.DataUtilities.DalraBexExtensionDirectory.Extensions())
                {
                    ws.Credentials = Properties.CustomerDirectoryCredentials;
                    ws.LogInstall("YOUR-EXTENSION-DIRECTORY-KEY", data.CompanyID.Truncate(50), data.UserName.Truncate(50), data.ExtensionProductCode, data.ExtensionName.Truncate(200), data.ExtensionVersion.Truncate(50), data.VendorName.Truncate(50));
                }
            }
            catch (Exception ex)
            {
                Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(ex);
                Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
            }
        }
    }
}
