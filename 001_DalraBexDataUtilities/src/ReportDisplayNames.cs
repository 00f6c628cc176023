/*
 * Turns a report type name into a display caption. After any namespace is removed, known report
 * names are matched case-insensitively to fixed captions. Any other name is returned as-is, minus
 * a leading rpt prefix.
 */
using System;


using DalraBex.Framework.CompilerExtensions;

namespace DalraBex.DataUtilities
{
	public class ReportDisplayNames
	{
		public ReportDisplayNames()
		{
		}
		public static string GetDisplayName(string reportTypeName)
		{
			reportTypeName = reportTypeName.RemoveNamespace();
			string result;
			// The null-coalesced copy is used only for the comparisons below. string.Compare with
			// CurrentCultureIgnoreCase returns 0 on a match, so rptInvoice and RPTINVOICE both
			// give "Invoice (Standard)".
			string key = reportTypeName ?? "";
			if (string.Compare(key, "rptBOL", StringComparison.CurrentCultureIgnoreCase) == 0)
			{
				result = "Bill of Lading";
			}
			else if (string.Compare(key, "rptWaybillStandard", StringComparison.CurrentCultureIgnoreCase) == 0)
			{
				result = "Waybill";
			}
			else if (string.Compare(key, "rptCurrentAssignments", StringComparison.CurrentCultureIgnoreCase) == 0)
			{
				result = "Current Assignments";
			}
			else if (string.Compare(key, "rptInvoice", StringComparison.CurrentCultureIgnoreCase) == 0)
			{
				result = "Invoice (Standard)";
			}
			else if (string.Compare(key, "rptInvoiceBasic", StringComparison.CurrentCultureIgnoreCase) == 0)
			{
				result = "Invoice (Basic)";
			}
			else if (string.Compare(key, "rptLargeBoxLabel", StringComparison.CurrentCultureIgnoreCase) == 0)
			{
				result = "Shipping Label";
			}
			else if (string.Compare(key, "rptPriceSetDetails", StringComparison.CurrentCultureIgnoreCase) == 0)
			{
				result = "Price Set Details";
			}
			else if (string.Compare(key, "rptBillingCycle", StringComparison.CurrentCultureIgnoreCase) == 0)
			{
				result = "Billing Cycle";
			}
			else if (string.Compare(key, "rptCompensationSummary", StringComparison.CurrentCultureIgnoreCase) == 0)
			{
				result = "Compensation Summary";
			}
			else if (string.Compare(key, "rptSingleOrder", StringComparison.CurrentCultureIgnoreCase) == 0)
			{
				result = "Single Order";
			}
			else if (string.Compare(key, "rptTimeActivitySummary", StringComparison.CurrentCultureIgnoreCase) == 0)
			{
				result = "Time and Activity (Summary/Detail)";
			}
			else
			{
				// StartsWith here is case-sensitive, so rptRouteMap becomes RouteMap, while
				// RptRouteMap is returned unchanged.
				if ( reportTypeName.StartsWith( "rpt" ) )
					reportTypeName = reportTypeName.Substring(3);
				result = reportTypeName;
			}
			return result;
		}
	}
}
