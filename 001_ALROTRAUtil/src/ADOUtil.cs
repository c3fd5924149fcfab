using System;
using System.Data;

namespace ALROTRA.Util
{
	public class ADOUtil
	{
		/// <summary>
		/// Gives every column that allows no nulls and has no default of its own the empty value of
		/// its type (today for a date), so that a new row can be added before all its fields are filled. Identity
		/// columns are left to the database.
		/// </summary>
		public static void SetDefaultValues(DataTable table)
		{
			foreach(DataColumn column in table.Columns)
			{
				if (column.AllowDBNull || column.AutoIncrement || column.DefaultValue != DBNull.Value)
					continue;
				if (column.DataType == typeof(string))
					column.DefaultValue = string.Empty;
				else if (column.DataType == typeof(DateTime))
					column.DefaultValue = DateTime.Today;
				else if (column.DataType.IsValueType)
					column.DefaultValue = Activator.CreateInstance(column.DataType);
			}
		}
	}
}
