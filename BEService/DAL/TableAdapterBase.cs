/*
 * TypedTable builds a DataTable's columns from a "Name:type" spec string. TableAdapterBase gives
 * each adapter one lazily created SqlConnection and turns name/value argument lists into
 * parameterized SqlCommands. Fill lets SqlDataAdapter open and close the connection, while Execute
 * and Scalar open it only if it is not already open and close it afterwards. UpdateTable builds
 * INSERT, UPDATE and DELETE statements from the table's columns and hands them to
 * SqlDataAdapter.Update, which picks a command by row state.
 */
namespace BEService.DAL
{
	using System;
	using System.Data;
	using System.Data.SqlClient;

	/// <summary>
	/// Shared base of the typed tables: the columns are given as "Name:type" (string when no type
	/// is given); a column named ID that is declared "ID:identity" is the table's auto-numbered key.
	/// </summary>
	[System.ComponentModel.DesignerCategory("code")]
	public abstract class TypedTable : DataTable
	{
		protected TypedTable(string tableName, string columns) : base(tableName)
		{
			foreach (string spec in columns.Split(','))
			{
				// A spec of "StartDate:DateTime" gives the name StartDate and the type DateTime. A
				// spec of " Question" is trimmed and has no type, so it becomes a string. Unknown
				// type words also map to string.
				string[] part = spec.Trim().Split(':');
				string type = part.Length > 1 ? part[1] : "string";
				DataColumn column = this.Columns.Add(part[0], ClrType(type));
				if (type == "identity")
				{
					column.AutoIncrement = true;
					// Rows added in memory get -1, -2 and so on, until UpdateTable replaces these
					// with the identity the database returns.
					column.AutoIncrementSeed = -1;
					column.AutoIncrementStep = -1;
					// Assigning PrimaryKey again replaces the earlier key, so with two identity
					// columns the last one is the key.
					this.PrimaryKey = new DataColumn[] { column };
				}
			}
		}

		private static Type ClrType(string type)
		{
			switch (type)
			{
				case "identity":
				case "int": return typeof(int);
				case "byte": return typeof(byte);
				case "bool": return typeof(bool);
				case "DateTime": return typeof(DateTime);
				case "decimal": return typeof(decimal);
				default: return typeof(string);
			}
		}
	}

	/// <summary>
	/// Shared base of the table adapters: one connection from TalneTixConnectionString (as in
	/// RelatedPageTableAdapter) and parameterized commands. Arguments are given as name/value pairs;
	/// a null value is sent as NULL.
	/// </summary>
	[System.ComponentModel.DesignerCategory("code")]
	[System.ComponentModel.DataObject(true)]
	public abstract class TableAdapterBase : System.ComponentModel.Component
	{
		private SqlConnection _connection;

		internal SqlConnection Connection
		{
			get
			{
				// Created on first use but not opened here; every command of this adapter instance
				// shares it.
				if (this._connection == null)
				{
					this._connection = new SqlConnection(global::BEService.Properties.Settings.Default.TalneTixConnectionString);
				}
				return this._connection;
			}
		}

		protected SqlCommand Command(string sql, object[] args)
		{
			SqlCommand command = new SqlCommand(sql, this.Connection);
			// Arguments come in pairs: ("@ID", 5) adds one parameter. Because of the i + 1 test, a
			// trailing name with no value is ignored.
			for (int i = 0; i + 1 < args.Length; i += 2)
			{
				// A parameter whose value is a C# null would count as not supplied, so null is
				// sent as DBNull.Value.
				command.Parameters.AddWithValue((string)args[i], args[i + 1] ?? DBNull.Value);
			}
			return command;
		}

		protected T Fill<T>(T table, string sql, params object[] args) where T : DataTable
		{
			using (SqlDataAdapter adapter = new SqlDataAdapter(this.Command(sql, args)))
			{
				// SqlDataAdapter.Fill opens a closed connection itself and closes it again
				// afterwards.
				adapter.Fill(table);
			}
			return table;
		}

		protected int Execute(string sql, params object[] args)
		{
			SqlCommand command = this.Command(sql, args);
			ConnectionState previous = this.Connection.State;
			// The earlier state is remembered, so a connection that was already open is left open.
			if (previous != ConnectionState.Open) this.Connection.Open();
			try { return command.ExecuteNonQuery(); }
			finally { if (previous != ConnectionState.Open) this.Connection.Close(); }
		}

		protected object Scalar(string sql, params object[] args)
		{
			SqlCommand command = this.Command(sql, args);
			ConnectionState previous = this.Connection.State;
			if (previous != ConnectionState.Open) this.Connection.Open();
			try
			{
				object value = command.ExecuteScalar();
				return value == DBNull.Value ? null : value;
			}
			finally { if (previous != ConnectionState.Open) this.Connection.Close(); }
		}

		/// <summary>
		/// Writes the added, changed and deleted rows of a table back to the database table of the
		/// same columns, keyed by its first column; a new row gets the identity the database gives it.
		/// </summary>
		protected int UpdateTable(DataTable table, string dbTable)
		{
			// The first column must be the key; in the typed tables this is ID, since it is listed
			// first.
			string key = table.Columns[0].ColumnName;
			string names = "", values = "", sets = "";
			foreach (DataColumn column in table.Columns)
			{
				if (column.ColumnName == key) continue;
				names += (names.Length > 0 ? ", " : "") + column.ColumnName;
				values += (values.Length > 0 ? ", " : "") + "@" + column.ColumnName;
				// For VoteAnswers this gives names "QuestionID, Answer, Votes", values
				// "@QuestionID, @Answer, @Votes" and sets "QuestionID = @QuestionID, Answer =
				// @Answer, Votes = @Votes".
				sets += (sets.Length > 0 ? ", " : "") + column.ColumnName + " = @" + column.ColumnName;
			}
			using (SqlDataAdapter adapter = new SqlDataAdapter())
			{
				adapter.InsertCommand = this.RowCommand(table, key,
					"INSERT INTO " + dbTable + " (" + names + ") VALUES (" + values + "); SELECT " + key + " FROM " + dbTable + " WHERE " + key + " = SCOPE_IDENTITY()", false);
				// The INSERT's trailing SELECT returns the new identity, and FirstReturnedRecord
				// copies it into the row over its negative placeholder.
				adapter.InsertCommand.UpdatedRowSource = UpdateRowSource.FirstReturnedRecord;
				adapter.UpdateCommand = this.RowCommand(table, key, "UPDATE " + dbTable + " SET " + sets + " WHERE " + key + " = @Original_" + key, true);
				adapter.DeleteCommand = this.RowCommand(table, key, "DELETE FROM " + dbTable + " WHERE " + key + " = @Original_" + key, true);
				// Unchanged rows are skipped. If an UPDATE or DELETE affects no row,
				// SqlDataAdapter.Update throws DBConcurrencyException.
				return adapter.Update(table);
			}
		}

		private SqlCommand RowCommand(DataTable table, string key, string sql, bool withKey)
		{
			SqlCommand command = new SqlCommand(sql, this.Connection);
			foreach (DataColumn column in table.Columns)
			{
				if (column.ColumnName != key)
					command.Parameters.Add(new SqlParameter { ParameterName = "@" + column.ColumnName, SourceColumn = column.ColumnName, DbType = DbTypeOf(column.DataType) });
			}
			if (withKey)
				command.Parameters.Add(new SqlParameter("@Original_" + key, SqlDbType.Int) { SourceColumn = key, SourceVersion = DataRowVersion.Original });
			return command;
		}

		/// <summary>
		/// Mirrors ClrType, so that every column type TypedTable can create has a matching
		/// parameter type.
		/// </summary>
		private static DbType DbTypeOf(Type type)
		{
			if (type == typeof(int)) return DbType.Int32;
			if (type == typeof(byte)) return DbType.Byte;
			if (type == typeof(bool)) return DbType.Boolean;
			if (type == typeof(DateTime)) return DbType.DateTime;
			if (type == typeof(decimal)) return DbType.Decimal;
			return DbType.String;
		}
	}
}
