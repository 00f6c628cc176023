/*
 * Sets the DateTimeMode of every DateTime column, in every table of the DataSet, to the given
 * mode.
 */
using System;
using System.Data;

namespace DalraBex.DataUtilities
{
	public class DataSetDateTimeMode
	{
		public DataSetDateTimeMode()
		{
		}
		public static void SetDateTimeMode(ref DataSet ds, DataSetDateTime dtMode)
		{
			foreach (DataTable tbl in ds.Tables) {
				foreach (DataColumn col in tbl.Columns) {
					if (col.DataType == typeof(DateTime))
						col.DateTimeMode = dtMode;
				}
			}
		}
	}
}
