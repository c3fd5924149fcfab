using System;
using System.Data;
using System.Data.SqlClient;
using System.Drawing;
using System.Text;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using ALROTRA.Util;

namespace ALROTRA.Util
{
	public class SqlUtil
	{
		////
		//// Copies a Command object
		////
		public static SqlCommand CloneCommand(SqlCommand source)
		{
			// The new command keeps the source's connection and transaction, so it runs in the
			// same scope as the builder-generated one.
			SqlCommand newCmd = new SqlCommand(source.CommandText, source.Connection, source.Transaction);
			SqlParameter[] arr = new SqlParameter[source.Parameters.Count];
			source.Parameters.CopyTo(arr, 0);
			// The source is emptied first because a SqlParameter may belong to only one collection
			// at a time; adding it to newCmd while still in source would throw.
			source.Parameters.Clear();
			foreach(System.Data.SqlClient.SqlParameter p in arr)
				newCmd.Parameters.Add(p);
			return newCmd;
		}

		public static SqlDataAdapter BuildUpdateAdapter(SqlCommand selectCommand, string tableName)
		{
			SqlDataAdapter adapt = new SqlDataAdapter(selectCommand);
			// AddWithKey loads the primary key into the schema, which the command builder needs to
			// generate update and delete statements.
			adapt.MissingSchemaAction = MissingSchemaAction.AddWithKey;

			SqlCommandBuilder bldr = new SqlCommandBuilder(adapt);
			adapt.UpdateCommand = CloneCommand(bldr.GetUpdateCommand());
			adapt.DeleteCommand = CloneCommand(bldr.GetDeleteCommand());
			adapt.InsertCommand = CloneCommand(bldr.GetInsertCommand());
			// Disposing the builder unhooks it from the adapter; the cloned commands stay assigned
			// and keep working without it.
			bldr.Dispose();

			return adapt;
		}

		public static SqlDataAdapter BuildUpdateAdapterWithIdentity(string selectCommandText, SqlConnection conn, string tableName, string primaryKeyFieldName)
		{
			SqlCommand selectCommand = new SqlCommand(selectCommandText, conn);
			return BuildUpdateAdapterWithIdentity(selectCommand, tableName, primaryKeyFieldName);
		}

		public static SqlDataAdapter BuildUpdateAdapterWithIdentity(SqlCommand selectCommand, string tableName, string primaryKeyFieldName)
		{
			SqlDataAdapter adapt = new SqlDataAdapter(selectCommand);
			adapt.MissingSchemaAction = MissingSchemaAction.AddWithKey;
			
			SqlCommandBuilder bldr = new SqlCommandBuilder(adapt);
			adapt.UpdateCommand = CloneCommand(bldr.GetUpdateCommand());
			adapt.DeleteCommand = CloneCommand(bldr.GetDeleteCommand());
			SqlCommand cmd = CloneCommand(bldr.GetInsertCommand());
			// The appended SELECT returns the new identity under the key column's name, so
			// FirstReturnedRecord below writes it back into the inserted DataRow.
			cmd.CommandText += ";SELECT SCOPE_IDENTITY() AS " + primaryKeyFieldName;
			cmd.UpdatedRowSource = System.Data.UpdateRowSource.FirstReturnedRecord;

			adapt.InsertCommand = cmd;
			bldr.Dispose();
			return adapt;
		}

		// returns a command that does not perform concurrency checking
		public static SqlCommand StripConcurrencyCheckParams(SqlCommand cmd, string primaryKeyFieldName)
		{
			// strip out all but the primary key field
			// use p[n+1] where p[n] is the first instance of a parameter with a column name of the primary key

			bool isFirst = false;
			int keyIndex = 0;
			for (int ii = 0; ii < cmd.Parameters.Count; ii++ )
			{
				if (cmd.Parameters[ii].SourceColumn == primaryKeyFieldName)
				{
					// For UPDATE a key in the SET list appears there first, so a second match is the
					// WHERE one; DELETE has no SET list, and an identity key is left out of it, so
					// then the first match is the WHERE one.
					keyIndex = ii;
					if (isFirst || cmd.CommandText.IndexOf("DELETE") >= 0 )
					{
						break;
					}
					isFirst = true;
				}
			}

			// those parameters start as serial in the array, so removing after the WHERE clause is safe
			cmd.CommandText = cmd.CommandText.Substring(0, cmd.CommandText.IndexOf("WHERE"));
			// Parameter names are 1-based while the index is 0-based, so a key at index 3 becomes
			// @p4.
			cmd.CommandText += string.Format("WHERE ({0} = @p{1})",primaryKeyFieldName, keyIndex+1);
			return cmd;
		}

		/// <summary>
		/// This function is used to build an adapter that does not perform concurrency checking.
		/// </summary>
		/// <param name="selectCommand">A SQLCommand used to perform the select</param>
		/// <param name="tableName">A String containg the name of table to perform the update</param>
		/// <param name="primaryKeyFieldName">A string containing the Primary key field</param>
		/// <returns>The newly Inited SQLDataAdapter</returns>
		public static SqlDataAdapter BuildUpdateAdapterWithoutConcurrencyCheck(SqlCommand selectCommand, string tableName, string primaryKeyFieldName)
		{
			SqlDataAdapter adapt = new SqlDataAdapter(selectCommand);
			adapt.MissingSchemaAction = MissingSchemaAction.AddWithKey;

			SqlCommandBuilder bldr = new SqlCommandBuilder(adapt);
			// Each command is cloned before stripping, so the builder's own commands are never
			// edited.
			adapt.UpdateCommand = StripConcurrencyCheckParams(CloneCommand(bldr.GetUpdateCommand()), primaryKeyFieldName);
			adapt.DeleteCommand = StripConcurrencyCheckParams(CloneCommand(bldr.GetDeleteCommand()), primaryKeyFieldName);
			SqlCommand cmd = CloneCommand(bldr.GetInsertCommand());
			cmd.UpdatedRowSource = System.Data.UpdateRowSource.FirstReturnedRecord;
			adapt.InsertCommand = cmd;
			bldr.Dispose();
			return adapt;
		}

		// This function is used to build an adapter to used when performing an insert with preset id's.
		// Implicit in this call is the expectation that the table has an IDENTITY primary key, but those IDs
		// must be preset in the in-memory DataSet. This function hacks the InsertCommand from the normal
		// update adapter to correctly manipulate the IDENTITY.
		public static SqlDataAdapter BuildUpdateAdapterForBulkInsert(SqlCommand selectCommand, string tableName, string primaryKeyFieldName)
		{
			// Starts from the identity adapter so the insert text already ends with the
			// SCOPE_IDENTITY select that the steps below rewrite.
			SqlDataAdapter adapt= BuildUpdateAdapterWithIdentity(selectCommand, tableName, primaryKeyFieldName);
			// this hack relies on knowledge of how the InsertCommand will be generated from
			// the SqlCommandBuilder; it will insert all nominal fields parameterized
			// as @p1 thru @pn. We just need to insert the parameter @p0 to be assigned to the
			// identifier field
			adapt.InsertCommand.Parameters.Add("@p0",SqlDbType.Int,0,primaryKeyFieldName);
			string cmd=adapt.InsertCommand.CommandText;
			// cmd now looks like:
			//   INSERT INTO tbl (fld1, fld2) VALUES (@p1, @p2);
			//   SELECT SCOPE_IDENTITY() AS field1;
			int idx=cmd.IndexOf("(");
			// Only the first "(" is used, which is the column list of the INSERT, so the key
			// column goes first.
			cmd=cmd.Substring(0,idx+1)+primaryKeyFieldName+", "+cmd.Substring(idx+1);
			// cmd now looks like:
			//   INSERT INTO tbl (field1, fld1, fld2) VALUES (@p1, @p2);
			//   SELECT SCOPE_IDENTITY() AS field1;
			idx=cmd.IndexOf("@p1");
			// "@p1" is found as the first parameter in the VALUES list, so @p0 lines up with the
			// key column added above.
			cmd=cmd.Substring(0,idx)+"@p0, "+cmd.Substring(idx);
			// cmd now looks like:
			//   INSERT INTO tbl (field1, fld1, fld2) VALUES (@p0, @p1, @p2);
			//   SELECT SCOPE_IDENTITY() AS field1;
			cmd = "SET IDENTITY_INSERT " + tableName + " ON; " + cmd +
				"; SET IDENTITY_INSERT " + tableName + " OFF;";
			// cmd now looks like:
			//   SET IDENTITY_INSERT tblName ON; 
			//   INSERT INTO tbl (field1, fld1, fld2) VALUES (@p0, @p1, @p2);
			//   SELECT SCOPE_IDENTITY() AS field1;
			//   SET IDENTITY_INSERT tblName OFF;
			adapt.InsertCommand.CommandText=cmd;
			return adapt;
		}

		// SqlParameter AddCmdParam(SqlCommand cmd, string name, datatype value, SqlDbType sqltype, ParameterDirection direction, int size);
		public static SqlParameter AddCmdParam(SqlCommand cmd, string name, object value, SqlDbType sqltype, ParameterDirection direction, int size)
		{
			if (sqltype == SqlDbType.Text || sqltype == SqlDbType.VarChar)
			{
				// String sizes follow the value's length, so a null value for these types throws
				// here; an empty string gets size 1 because a zero size would make the parameter
				// be built without one.
				size = (value as string).Length;
				if (size == 0)
					size = 1;
			}
			SqlParameter param;
			if (size > 0)
				param = new SqlParameter(name, sqltype, size);
			else
				param = new SqlParameter(name, sqltype);
			param.Value = value;
			param.Direction = direction;
			cmd.Parameters.Add(param);
			return param;
		}

		// SqlParameter AddCmdParam(SqlCommand cmd, string name, datatype value, SqlDbType sqltype)
		public static SqlParameter AddCmdParam(SqlCommand cmd, string name, object value, SqlDbType sqltype)
		{
			return AddCmdParam(cmd, name, value, sqltype, ParameterDirection.Input, 0);
		}

		// SqlParameter AddCmdParam(SqlCommand cmd, string name, datatype value)
		public static SqlParameter AddCmdParam(SqlCommand cmd, string name, object value)
		{
			// Needs a non-null value to read its type; types not listed in SqlDbTypeFromType
			// become Variant.
			SqlDbType sqldbtype = SqlDbTypeFromType(value.GetType());
			return AddCmdParam(cmd, name, value, sqldbtype);
		}

		public static SqlDbType SqlDbTypeFromType(Type t)
		{
			if (t == typeof(string))
				return SqlDbType.VarChar;
			else if (t == typeof(int))
				return SqlDbType.Int;
			else if (t == typeof(long))
				return SqlDbType.BigInt;
			else if (t == typeof(System.Guid))
				return SqlDbType.UniqueIdentifier;
			// Any other CLR type, such as DateTime or bool, falls back to Variant.
			return SqlDbType.Variant;
		}

		public static Type TypeFromSqlType(string sqlType)
		{
			// Parse ignores case, so "varchar" and "VarChar" both work; an unknown name throws.
			SqlDbType t = (SqlDbType)(System.Enum.Parse(typeof(SqlDbType), sqlType, true));
			return TypeFromSqlType(t);
		}

		public static Type TypeFromSqlType(SqlDbType dbType)
		{
			switch (dbType)
			{
				case SqlDbType.BigInt: return typeof(long);
				case SqlDbType.Int: return typeof(int);
				case SqlDbType.Binary: 
				case SqlDbType.Image: 
				case SqlDbType.Timestamp: 
				case SqlDbType.VarBinary: return typeof(System.Byte[]);
				case SqlDbType.Bit: return typeof(bool);
				case SqlDbType.DateTime: 
				case SqlDbType.SmallDateTime: return typeof(System.DateTime);
				case SqlDbType.Decimal: 
				case SqlDbType.Money: 
				case SqlDbType.SmallMoney: return typeof(decimal);
				case SqlDbType.Float: return typeof(double);
				case SqlDbType.Char: 
				case SqlDbType.NChar: 
				case SqlDbType.Text: 
				case SqlDbType.NText: 
				case SqlDbType.NVarChar: 
				case SqlDbType.VarChar: return typeof(string);
				case SqlDbType.Real: return typeof(float);
				case SqlDbType.SmallInt: return typeof(short);
				case SqlDbType.TinyInt: return typeof(byte);
				case SqlDbType.UniqueIdentifier: return typeof(System.Guid);
			}
			// SqlDbTypes with no case here map to object.
			return typeof(object);
		}

		// SqlCommand SqlCommandStoredProc(string name, SqlConnection conn)
		public static SqlCommand SqlCommandStoredProc(string name, SqlConnection conn)
		{
			return SqlCommandStoredProc(name, conn, null);
		}


		/// <summary>
		/// SqlCommand SqlCommandStoredProc(string name, SqlConnection conn, SqlTransaction tran)
		/// </summary>
		public static SqlCommand SqlCommandStoredProc(string name, SqlConnection conn, SqlTransaction tran)
		{
			SqlCommand cmd = new SqlCommand(name, conn, tran);
			cmd.CommandType = System.Data.CommandType.StoredProcedure;
			return cmd;
		}

		public static void ConnectionStringSplit(
			string connStr, out string server, out string login, out string password, out string dbName)
		{
			server = null;
			login = null;
			password = null;
			dbName = null;
			// Values holding '=' or ';' are cut at that character, since only the second piece of
			// each split is kept.
			foreach(string part in connStr.Split(';'))
			{
				string[] nameValue = part.Split('=');
				if(nameValue.Length < 2)
					continue;
				string name = nameValue[0];
				string value = nameValue[1];
				// Key names are matched after trimming and lower-casing; values are kept as
				// written, including spaces.
				switch(name.Trim().ToLower())
				{
					case "data source":
						server = value;
						break;
					case "initial catalog":
						dbName = value;
						break;
					case "user id":
						login = value;
						break;
					case "password":
						password = value;
						break;
				}
			}
			if(server == null)
				throw new Exception("Invalid connection string, missing 'Data Source'");
		}

		public static string EncodeStringLiteral(string inputString)
		{
			// Doubling single quotes keeps the text inside one SQL string literal; null becomes an
			// empty literal, not NULL.
			return inputString == null ? "''" : "'" + inputString.Replace("'", "''") + "'";
		}
		
		public static void SetRowStateAdded(System.Data.DataTable table)
		{
			// Copies values into new detached rows so they can be re-added after the old rows are
			// gone.
			DataRow[] oldArray = new DataRow[table.Rows.Count];
			int pos = 0;
			foreach(DataRow row in table.Rows)
			{
				DataRow newRow = table.NewRow();
				newRow.ItemArray = row.ItemArray;
				oldArray[pos] = newRow;
				++pos;
			}
			table.Rows.Clear();
			// AcceptChanges after Clear drops the old rows for good, so the re-added rows are all
			// in Added state and an adapter will insert every one.
			table.AcceptChanges();
			foreach(DataRow row in oldArray)
				table.Rows.Add(row);
		}

		public static void AppendWhere(SqlCommand cmd, StringBuilder whereClause, string colName, string sqlOperator, object value)
		{
			if(whereClause.Length == 0)
				whereClause.Append(" WHERE (");
			else
				whereClause.Append(" AND (");
			whereClause.Append('[');
			whereClause.Append(colName);
			whereClause.Append("] ");
			whereClause.Append(sqlOperator);
			whereClause.Append(' ');
			// Names follow the parameter count, so with two parameters already present the next is
			// @p3; params must only be added through these helpers to avoid name clashes.
			string paramName = "@p" + string.Format("{0:}",cmd.Parameters.Count+1);
			whereClause.Append(paramName);
			whereClause.Append(')');
			SqlUtil.AddCmdParam(cmd, paramName, value);
		}
		public static void AppendWhereExpr(SqlCommand cmd, StringBuilder whereClause, string expr, string sqlOperator, object value)
		{
			if(whereClause.Length == 0)
				whereClause.Append(" WHERE (");
			else
				whereClause.Append(" AND (");
			whereClause.Append(expr);
			// No space is written before the operator, so expr must end with one or the operator
			// must begin with one.
			whereClause.Append(sqlOperator);
			whereClause.Append(' ');
			string paramName = "@p" + string.Format("{0:}",cmd.Parameters.Count+1);
			whereClause.Append(paramName);
			whereClause.Append(')');
			SqlUtil.AddCmdParam(cmd, paramName, value);
		}

		public static void AppendWhereExpr(SqlCommand cmd, StringBuilder whereClause, string expr, object value)
		{
			// The parameter is added before formatting so "{0}" in expr becomes its name, e.g. "x
			// < {0}" turns into "x < @p2".
			string paramName = "@p" + string.Format("{0:}",cmd.Parameters.Count+1);
			SqlUtil.AddCmdParam(cmd, paramName, value);
			expr = string.Format(expr, paramName);
			AppendWhereExpr(cmd, whereClause, expr);
		}
		
		public static void AppendWhereExpr(SqlCommand cmd, StringBuilder whereClause, string expr)
		{
			if(whereClause.Length == 0)
				whereClause.Append(" WHERE (");
			else
				whereClause.Append(" AND (");
			whereClause.Append(expr);
			whereClause.Append(')');
		}
	}
}
