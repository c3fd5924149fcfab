/*
 * Base for classes that move one SQL Server table between a DataSet and the database through
 * SqlDataAdapter. A subclass supplies TableName and PrimaryKeyName, and the fill and update
 * methods build an adapter from a select over that table, with SqlUtil supplying the update
 * commands, before running Fill or Update on the DataSet table of the same name. Fill methods
 * narrow the select with WHERE and ORDER BY, or replace it with given SQL, then apply column
 * defaults through ADOUtil. Update methods pick rows by row state, so callers can run inserts and
 * updates apart from deletes and choose whether concurrency checks apply.
 */
using System.Data;
using System.Data.SqlClient;
namespace ALROTRA.Util{
	public abstract class DBBase
	{

		/// <summary>
		/// Used both in the generated SQL text and as the DataSet table name that Fill and Update
		/// read and write.
		/// </summary>
		public abstract string TableName{get;}
		/// <summary>
		/// Drives the identity-aware adapter builders and the equality filter in FillDataTableByID.
		/// </summary>
		public abstract string PrimaryKeyName{get;}

		protected SqlDataAdapter CreateDataAdapter(SqlConnection conn)
		{
			return CreateDataAdapter(conn, null);
		}

		protected SqlDataAdapter CreateDataAdapter(SqlConnection conn, SqlTransaction tran)
		{
			SqlCommand selectCmd = DefaultSelectCommand(conn, tran);
			return CreateDataAdapter(selectCmd);
		}

		protected virtual SqlDataAdapter CreateDataAdapter(SqlCommand selectCmd)
		{
			SqlDataAdapter myDA;
			// With the default HasAutoIncrementKey of true the identity-aware builder is used,
			// which is also given the key column.
			if (HasAutoIncrementKey)
				myDA = SqlUtil.BuildUpdateAdapterWithIdentity(selectCmd, TableName, PrimaryKeyName);
			else
				myDA = SqlUtil.BuildUpdateAdapter(selectCmd, TableName);
			// False makes Update throw on the first failing row and stop, instead of marking it
			// and moving on.
			myDA.ContinueUpdateOnError = false;
			return myDA;
		}

		protected SqlDataAdapter CreateDataAdapterWithoutConcurrencyCheck(SqlConnection conn, SqlTransaction tran)
		{
			SqlCommand selectCmd = DefaultSelectCommand(conn, tran);
			return CreateDataAdapterWithoutConcurrencyCheck(selectCmd);
		}

		protected virtual SqlDataAdapter CreateDataAdapterWithoutConcurrencyCheck(SqlCommand selectCmd)
		{
			SqlDataAdapter myDA = SqlUtil.BuildUpdateAdapterWithoutConcurrencyCheck(selectCmd, TableName, PrimaryKeyName);
			// True lets Update go on past failing rows, which are left marked with row errors
			// rather than throwing.
			myDA.ContinueUpdateOnError = true;
			return myDA;
		}

		/// <summary>
		/// Empty hook whose signature matches the adapter's RowUpdated event; nothing in this class
		/// attaches it.
		/// </summary>
		public virtual void SkipAcceptChangesRowUpdatedHandler(object adapter, SqlRowUpdatedEventArgs e)
		{
		}


        /// <summary>
        /// Subclasses whose key is not an identity column must override this to false, or the
        /// identity adapter builders are used.
        /// </summary>
        public virtual bool HasAutoIncrementKey
        {
            get
            {
                return true;
            }
        }

		protected virtual SqlCommand DefaultSelectCommand(SqlConnection conn)
		{
			return DefaultSelectCommand(conn, null);
		}

		protected virtual SqlCommand DefaultSelectCommand(SqlConnection conn, SqlTransaction tran)
		{
			// Base query of "select * from TableName", which the filter methods extend with WHERE
			// and ORDER BY.
			return new SqlCommand("select * from " + TableName, conn, tran);
		}		

		public virtual  void FillDataTable(DataSet ds, SqlConnection conn, SqlTransaction tran, bool addMissingSchema)
		{
			// Defaults are applied before the fill only if the table is already in the DataSet; a
			// table first created by this fill gets none here.
			DataTable table = ds.Tables[TableName]; //the table has already been loaded - just add the defaults
			if(table != null) SetDefaultValues(table);
			SqlDataAdapter myDA = CreateDataAdapter(conn, tran);
            
			// AddWithKey also brings columns and primary key from the source; Ignore drops result
			// columns the DataSet table lacks.
			if(addMissingSchema)
				myDA.MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey;
			else
				myDA.MissingSchemaAction = System.Data.MissingSchemaAction.Ignore;
			myDA.Fill(ds, TableName);
		}

		public virtual void FillDataTable(DataSet ds, SqlConnection conn, SqlTransaction tran)
		{
			FillDataTable(ds, conn, tran, false);
		}

		public virtual void FillDataTableByID(DataSet ds, SqlConnection conn, SqlTransaction tran, int idValue)
		{
			FillDataTableByFilter(ds, conn, tran, PrimaryKeyName, idValue);
		}

		public virtual void FillDataTableByFilter(DataSet ds, SqlConnection conn, SqlTransaction tran, string colName, string colValue) 
		{
			SqlParameter parm = new SqlParameter();
			parm.SqlDbType = SqlDbType.VarChar;
			// Sized one past the text, so "abc" gives 4 and an empty string gives 1; a null value
			// throws here.
			parm.Size = colValue.Length + 1;
            parm.Value = colValue;
			FillDataTableByFilter(ds, conn, tran, colName, parm);
		}

		public virtual void FillDataTableByFilter(DataSet ds, SqlConnection conn, SqlTransaction tran, string colName, string colValue, string filterOperator) 
		{
			SqlParameter parm = new SqlParameter();
			parm.SqlDbType = SqlDbType.VarChar;
			parm.Size = colValue.Length + 1;
            parm.Value = colValue;
			FillDataTableByFilter(ds, conn, tran, colName, parm, "", false, filterOperator);
		}
		public virtual void FillDataTableByFilter(DataSet ds, SqlConnection conn, SqlTransaction tran, string colName, int colValue)
		{
			SqlParameter parm = new SqlParameter();
			parm.SqlDbType = SqlDbType.Int;
            parm.Value = colValue;
			FillDataTableByFilter(ds, conn, tran, colName, parm);
		}
		public virtual void FillDataTableByFilter(DataSet ds, SqlConnection conn, SqlTransaction tran, string colName, int colValue, string filterOperator)
		{
			SqlParameter parm = new SqlParameter();
			parm.SqlDbType = SqlDbType.Int;
            parm.Value = colValue;
			FillDataTableByFilter(ds, conn, tran, colName, parm, "", false, filterOperator);
		}

		public virtual void FillDataTableByFilter(DataSet ds, SqlConnection conn, SqlTransaction tran, string colName, SqlParameter filterParam)
		{
			FillDataTableByFilter(ds, conn, tran, colName, filterParam, "", false);
		}

		public virtual void FillDataTableByFilter(DataSet ds, SqlConnection conn, SqlTransaction tran, string colName, SqlParameter filterParam, string orderBy, bool addMissingSchema, string filterOperator)
		{
			SqlDataAdapter myDA = CreateDataAdapter(conn, tran);
			SqlCommand selectCmdTemplate = myDA.SelectCommand;
			// Starts from the adapter's current select text and builds a new command, so the
			// adapter's original command is not edited.
			string origQuery = selectCmdTemplate.CommandText;

			SqlCommand selectCmd = new SqlCommand();
            
			// An empty colName means no WHERE clause and filterParam is neither renamed nor added.
			if(colName != "")
			{
				origQuery += " WHERE " + colName + " " + filterOperator + " @p1";
				// The caller's parameter is renamed and added to this command's collection, so a
				// fresh SqlParameter is needed for each call.
				filterParam.ParameterName = "@p1";
				selectCmd.Parameters.Add(filterParam);
			}
			if (orderBy != "")
				origQuery += " ORDER BY " + orderBy;
			selectCmd.CommandText = origQuery;
			selectCmd.Connection = conn;
			selectCmd.Transaction = tran;
			myDA.SelectCommand = selectCmd;
			if(addMissingSchema)
				myDA.MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey;
			else
				myDA.MissingSchemaAction = System.Data.MissingSchemaAction.Ignore;
			myDA.Fill(ds, TableName);
            
			// Defaults are applied after the fill, so they also reach a table this fill created.
			SetDefaultValues(ds.Tables[TableName]);

		}

		public virtual void FillDataTableByFilter(DataSet ds, SqlConnection conn, SqlTransaction tran, string sql, bool addMissingSchema)
		{
			SqlDataAdapter myDA = CreateDataAdapter(conn, tran);
			SqlCommand selectCmd = myDA.SelectCommand;

			// The given SQL replaces the select text outright; TableName only names the
			// destination DataSet table.
			selectCmd.CommandText = sql;
			selectCmd.Connection = conn;
			selectCmd.Transaction = tran;
			myDA.SelectCommand = selectCmd;
			if(addMissingSchema)
				myDA.MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey;
			else
				myDA.MissingSchemaAction = System.Data.MissingSchemaAction.Ignore;
			myDA.Fill(ds, TableName);
            
			SetDefaultValues(ds.Tables[TableName]);
		}

		public virtual void FillDataTableByFilter(DataSet ds, SqlConnection conn, SqlTransaction tran, string colName, SqlParameter filterParam, string orderBy, bool addMissingSchema)
		{
			// Defaults the comparison to equality.
			FillDataTableByFilter(ds, conn, tran, colName, filterParam, orderBy, addMissingSchema, "=");
		}

		public virtual void SetDefaultValues(DataTable table)
		{
			ADOUtil.SetDefaultValues(table);
		}

		public virtual void SetDefaultValues(DataSet ds)
		{
			SetDefaultValues(ds.Tables[TableName]);
		}

		public virtual void PerformUpdatesAndInserts(DataSet ds, SqlConnection conn, SqlTransaction tran)
		{
			SqlDataAdapter myDA = CreateDataAdapter(conn, tran);
      
			DataTable table = ds.Tables[TableName];
			// An empty filter and sort with these state flags select only added rows and the
			// current version of modified rows; deleted rows are left for PerformDeletes.
			DataRow[] rows = table.Select("", "", DataViewRowState.Added | DataViewRowState.ModifiedCurrent);
			myDA.Update(rows);
		}

		public virtual void PerformDeletes(DataSet ds, SqlConnection conn, SqlTransaction tran)
		{
			SqlDataAdapter myDA = CreateDataAdapter(conn, tran);
			DataTable table = ds.Tables[TableName];
			// Only rows in the Deleted state are sent, so the adapter runs only its delete
			// command.
			DataRow[] rows = table.Select("", "", DataViewRowState.Deleted);
			myDA.Update(rows);
		}

		public virtual void PerformDeletesWithoutConcurrencyCheck(DataSet ds, SqlConnection conn, SqlTransaction tran)
		{
			SqlDataAdapter myDA = CreateDataAdapterWithoutConcurrencyCheck(conn, tran);
			DataTable table = ds.Tables[TableName];
			DataRow[] rows = table.Select("", "", DataViewRowState.Deleted);
			myDA.Update(rows);
		}

		public virtual void PerformAllUpdates(DataSet ds, SqlConnection conn, SqlTransaction tran)
		{
			SqlDataAdapter myDA = CreateDataAdapter(conn, tran);
            
			DataTable table = ds.Tables[TableName];
			// A missing table is a no-op here, while PerformUpdatesAndInserts and PerformDeletes
			// would throw on it.
			if(table != null)
			{
				DataRow[] rows = table.Select("", "", DataViewRowState.Deleted | DataViewRowState.Added | DataViewRowState.ModifiedCurrent);
				myDA.Update(rows);
			}
		}

		public virtual void PerformAllUpdatesWithoutConcurrencyCheck(DataSet ds, SqlConnection conn, SqlTransaction tran)
		{
			SqlDataAdapter myDA = CreateDataAdapterWithoutConcurrencyCheck(conn, tran);
            
			DataTable table = ds.Tables[TableName];
			if(table != null)
			{
				DataRow[] rows = table.Select("", "", DataViewRowState.Deleted | DataViewRowState.Added | DataViewRowState.ModifiedCurrent);
				myDA.Update(rows);
			}
		}

        public virtual void PerformBulkInserts(DataSet ds, SqlConnection conn, SqlTransaction tran)
        {
            SqlDataAdapter myDA=CreateDataAdapter(conn, tran);
            
            SqlCommand selectCmd = DefaultSelectCommand(conn, tran);
            // The adapter from CreateDataAdapter is replaced; with an identity key SqlUtil's
            // bulk-insert builder is used, and ContinueUpdateOnError is not set on the new
            // adapter.
            if (HasAutoIncrementKey)
                myDA = SqlUtil.BuildUpdateAdapterForBulkInsert(selectCmd, TableName, PrimaryKeyName);
			else
				myDA = SqlUtil.BuildUpdateAdapter(selectCmd, TableName);


            DataTable table = ds.Tables[TableName];
            if (table != null)
            {
                DataRow[] rows = table.Select("", "", DataViewRowState.Deleted | DataViewRowState.Added | DataViewRowState.ModifiedCurrent);
                myDA.Update(rows);
            }
        }

        public virtual DataSet GetEmptyDS(SqlConnection conn)
		{
			DataSet ds = new DataSet();
			try
			{
				SqlDataAdapter myDA = CreateDataAdapter(conn, null);
				// Loads columns and keys as the database defines them, without rows, into a table
				// named TableName.
				myDA.FillSchema(ds, System.Data.SchemaType.Source,  TableName);
			}
			finally
			{
				// The caller's connection is closed even when FillSchema fails, so it must be
				// reopened before further use.
				conn.Close();
			}
			return ds;
		}

	}
}
