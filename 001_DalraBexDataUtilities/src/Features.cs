/*
 * Holds the process-wide set of purchased features, answers whether a requested feature is
 * enabled, and gives a display label for single feature values. AvailableFeatures is a shared
 * static flags value that starts as None. Available reads it on every call, so its answers follow
 * whatever value was last assigned. FeatureDisplayName depends only on its argument and keeps no
 * state.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.VisualBasic.ApplicationServices;
using System.Diagnostics;
namespace DalraBex.DataUtilities
{
    [StandardModule()]
    public sealed class Features
    {
        /// <summary>
        /// Shared by all callers in the process; changing it immediately changes every later
        /// Available result.
        /// </summary>
        public static PurchasedFeatures AvailableFeatures = PurchasedFeatures.None;
        /// <summary>
        /// Everything grants any request regardless of bits. Otherwise the test needs all of the
        /// feature's bits to be set in AvailableFeatures. Asking for two combined features
        /// therefore succeeds only if both are held; if AvailableFeatures holds just one of them,
        /// the answer is false.
        /// </summary>
        public static bool Available(PurchasedFeatures feature)
        {
            if (AvailableFeatures == PurchasedFeatures.Everything)
                return true;
            else if ((AvailableFeatures & feature) == feature)
                return true;
            else
                return false;
        }
        /// <summary>
        /// Maps one enum value to its user-facing label by exact match. A combination of several
        /// flags, or any value not listed, matches no case and yields an empty string instead of
        /// throwing.
        /// </summary>
        public static string FeatureDisplayName(PurchasedFeatures item)
        {
            string tmpString;
            switch (item)
            {
                case PurchasedFeatures.None:
                    {
                        tmpString = "Basic Access to Order Tracking";
                        break;
                    }
                case PurchasedFeatures.Everything:
                    {
                        tmpString = "Complete Access to All Features";
                        break;
                    }
                case PurchasedFeatures.ServerReporting:
                    {
                        tmpString = "Server Reporting";
                        break;
                    }
                case PurchasedFeatures.MobileAccess:
                    {
                        tmpString = "Access to DalraBex Mobile for Windows Mobile";
                        break;
                    }
                case PurchasedFeatures.CustomerWebPortal:
                    {
                        tmpString = "DalraBex Customer Web Portal";
                        break;
                    }
                case PurchasedFeatures.VehicleMaintenance:
                    {
                        tmpString = "Vehicle Maintenance";
                        break;
                    }
                case PurchasedFeatures.Navigation:
                    {
                        tmpString = "Routing and Driver Scheduling";
                        break;
                    }
                case PurchasedFeatures.EmployeeActivity:
                    {
                        tmpString = "Employee and Subcontractor Activity Tracking";
                        break;
                    }
                case PurchasedFeatures.EmployeePay:
                    {
                        tmpString = "Employee and Subcontractor Compensation";
                        break;
                    }
                case PurchasedFeatures.Billing:
                    {
                        tmpString = "Customer Billing";
                        break;
                    }
                case PurchasedFeatures.UnlimitedUsers:
                    {
                        tmpString = "User Account Creation";
                        break;
                    }
                case PurchasedFeatures.DynamicDataDownload:
                    {
                        tmpString = "Dynamic Data Download";
                        break;
                    }
                case PurchasedFeatures.Extensions:
                    {
                        tmpString = "Extensions";
                        break;
                    }
                case PurchasedFeatures.DriverPositionHistory:
                    {
                        tmpString = "Driver Position History";
                        break;
                    }
                case PurchasedFeatures.WhiteLabeling:
                    {
                        tmpString = "White Labeling";
                        break;
                    }
                default:
                    {
                        tmpString = "";
                        break;
                    }
            }
            return tmpString;
        }
    }
}
