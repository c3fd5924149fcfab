/*
 * Tests ADOUtil.SetDefaultValues and the SqlUtil helpers using an in-memory People table and
 * SqlCommand objects that are never executed. People() builds a fresh two-row table for each test
 * that needs one. The table has an auto-increment ID, two required columns and a nullable Note.
 * The other tests cover connection-string splitting, literal encoding, type mapping and command
 * building.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Text;
using Xunit;

namespace ALROTRA.Util.Tests
{
	public class DataTests
	{
		private static DataTable People()
		{
			DataTable table = new DataTable("People");
			DataColumn id = table.Columns.Add("ID", typeof(int));
			// Because ID numbers itself from 0 in steps of 1, the rows below can pass null for it:
			// Ann gets 0 and Bob gets 1.
			id.AutoIncrement = true;
			id.AllowDBNull = false;
			table.Columns.Add("Name", typeof(string)).AllowDBNull = false;
			table.Columns.Add("Age", typeof(int)).AllowDBNull = false;
			table.Columns.Add("Note", typeof(string));
			table.Rows.Add(null, "Ann", 30);
			table.Rows.Add(null, "Bob", 40);
			return table;
		}

		[Fact]
		public void DefaultsFillRequiredColumnsOnly()
		{
			DataTable table = People();
			ADOUtil.SetDefaultValues(table);
			DataRow row = table.NewRow();
			// SetDefaultValues gave Name the empty string and Age 0 because neither allows nulls.
			// Note allows nulls, so it stays DBNull. ID is an identity column, so it takes the
			// next auto value, 2.
			Assert.Equal("", row["Name"]);
			Assert.Equal(0, row["Age"]);
			Assert.Equal(DBNull.Value, row["Note"]);
			Assert.Equal(2, row["ID"]);
			// Adding the row only succeeds because every required column now holds a value instead
			// of DBNull.
			table.Rows.Add(row);
		}

		[Fact]
		public void SetRowStateAddedMakesEveryRowNew()
		{
			DataTable table = People();
			// AcceptChanges first sets both rows to Unchanged, so the Added state checked below
			// can only come from SetRowStateAdded, which keeps the rows and their data.
			table.AcceptChanges();
			SqlUtil.SetRowStateAdded(table);
			Assert.Equal(2, table.Rows.Count);
			Assert.Equal(DataRowState.Added, table.Rows[1].RowState);
			Assert.Equal("Bob", table.Rows[1]["Name"]);
		}

		[Fact]
		public void SplitsConnectionStringsAndEncodesLiterals()
		{
			string server, login, password, dbName;
			// The space after the first semicolon must not end up in the catalog name, and the
			// outputs are compared in server, login, password, database order.
			SqlUtil.ConnectionStringSplit("Data Source=db1; Initial Catalog=Shop;User ID=sa;Password=x", out server, out login, out password, out dbName);
			Assert.Equal(new[] { "db1", "sa", "x", "Shop" }, new[] { server, login, password, dbName });
			// Assert.Throws matches the exact type, so a string without a Data Source must throw
			// the base Exception itself.
			Assert.Throws<Exception>(() => SqlUtil.ConnectionStringSplit("Initial Catalog=Shop", out server, out login, out password, out dbName));
			// The value is wrapped in single quotes with each inner quote doubled, and null
			// becomes an empty literal.
			Assert.Equal("'O''Brien'", SqlUtil.EncodeStringLiteral("O'Brien"));
			Assert.Equal("''", SqlUtil.EncodeStringLiteral(null));
		}

		[Fact]
		public void MapsTypes()
		{
			// String maps to VarChar and Guid to UniqueIdentifier, but DateTime falls through to
			// Variant. The reverse mapping accepts either a SQL type name or an SqlDbType.
			Assert.Equal(SqlDbType.VarChar, SqlUtil.SqlDbTypeFromType(typeof(string)));
			Assert.Equal(SqlDbType.UniqueIdentifier, SqlUtil.SqlDbTypeFromType(typeof(Guid)));
			Assert.Equal(SqlDbType.Variant, SqlUtil.SqlDbTypeFromType(typeof(DateTime)));
			Assert.Equal(typeof(decimal), SqlUtil.TypeFromSqlType("money"));
			Assert.Equal(typeof(object), SqlUtil.TypeFromSqlType(SqlDbType.Variant));
		}

		[Fact]
		public void BuildsParametersAndWhereClauses()
		{
			SqlCommand cmd = new SqlCommand();
			// An empty string value still yields a parameter of size 1.
			Assert.Equal(1, SqlUtil.AddCmdParam(cmd, "@e", "", SqlDbType.VarChar).Size);
			StringBuilder where = new StringBuilder();
			// New parameter names follow the command's count. Since @e is already first, the WHERE
			// values become @p2, @p3 and @p4.
			SqlUtil.AppendWhere(cmd, where, "Name", "=", "Ann");
			SqlUtil.AppendWhereExpr(cmd, where, "Age > {0}", 30);
			SqlUtil.AppendWhereExpr(cmd, where, "Note ", "LIKE", "x%");
			// The first call adds WHERE and later calls join with AND. AppendWhere brackets the
			// column name, the {0} form puts the parameter in its place, and the operator form
			// joins without doubling the trailing space.
			Assert.Equal(" WHERE ([Name] = @p2) AND (Age > @p3) AND (Note LIKE @p4)", where.ToString());
			// A VarChar parameter's size follows the value's length (3 for Ann), and the int 30
			// yields an Int parameter.
			Assert.Equal(3, cmd.Parameters["@p2"].Size);
			Assert.Equal(SqlDbType.Int, cmd.Parameters["@p3"].SqlDbType);
			Assert.Equal(4, cmd.Parameters.Count);

			SqlCommand update = new SqlCommand("UPDATE [People] SET [Name] = @p1 WHERE (([ID] = @p2) AND ([Name] = @p3))");
			update.Parameters.Add(new SqlParameter("@p1", SqlDbType.VarChar, 10, "Name"));
			update.Parameters.Add(new SqlParameter("@p2", SqlDbType.Int, 4, "ID"));
			update.Parameters.Add(new SqlParameter("@p3", SqlDbType.VarChar, 10, "Name"));
			// The ID and Name concurrency comparisons collapse into a plain ID match, and the SET
			// clause is left as it was.
			Assert.Equal("UPDATE [People] SET [Name] = @p1 WHERE (ID = @p2)", SqlUtil.StripConcurrencyCheckParams(update, "ID").CommandText);

			SqlCommand proc = SqlUtil.SqlCommandStoredProc("GetPeople", null);
			Assert.Equal(CommandType.StoredProcedure, proc.CommandType);
		}
	}
}
