/*
 * Reads page rows from SQL Server into the RelatedPage table of the DS_Pages typed dataset. One
 * query selects by language and the other by relation key and language. The connection, the
 * adapter and two prepared select commands are each built on first access and then kept for the
 * life of the component. Each query method points the shared adapter's SelectCommand at one
 * prepared command, writes its parameter values and fills a table. Because that command and its
 * parameters are shared, concurrent calls on one instance would overwrite each other's values.
 * Fill methods load a caller's table and return the number of rows loaded, while Get methods
 * return a new table.
 */
namespace BEService.DAL.DS_PagesTableAdapters
{
	using System.Data.SqlClient;
	using System.Data;
	
	// Typed DataSet's TableAdapter API for Table.
	[global::System.ComponentModel.DesignerCategoryAttribute("code")]
	[global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0")]
	[global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.TableAdapter")]
	[global::System.ComponentModel.ToolboxItem(true)]
	[global::System.ComponentModel.DataObjectAttribute(true)]
	[global::System.ComponentModel.DesignerAttribute("Microsoft.VSDesigner.DataSource.Design.TableAdapterDesigner, Microsoft.VSDesigner, Version=8.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
	public class RelatedPageTableAdapter : System.ComponentModel.Component
	{
		
		#region Private members
		
		/// <summary>
		/// Holds only the table mapping; each query method reassigns its SelectCommand before
		/// filling.
		/// </summary>
		private System.Data.SqlClient.SqlDataAdapter _adapter;
		
		/// <summary>
		/// Created from the TalneTixConnectionString setting on first read, unless a caller assigns
		/// a connection first.
		/// </summary>
		private System.Data.SqlClient.SqlConnection _connection;
		
		/// <summary>
		/// Index 0 is the language query used by Fill and GetData; index 1 is the relation-key
		/// query used by FillPagePathByName and GetPagePathByName.
		/// </summary>
		private System.Data.SqlClient.SqlCommand[] _commandCollection;
		
		private bool _clearBeforeFill;
		
		#endregion
		
		#region Public members
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		public RelatedPageTableAdapter()
		{
			// True by default, so repeated Fill calls on the same table replace its rows rather
			// than append to them.
			this.ClearBeforeFill = true;
		}

		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		private System.Data.SqlClient.SqlDataAdapter Adapter
		{
			get
			{
				if ((this._adapter == null))
				{
					this.InitAdapter();
				}
				return this._adapter;
			}
		}
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		internal System.Data.SqlClient.SqlConnection Connection
		{
			get
			{
				if ((this._connection == null))
				{
					this.InitConnection();
				}
				return this._connection;
			}
			set
			{
				// The field is assigned before CommandCollection is read below. If the commands
				// are built lazily at that point, they pick up this connection rather than the
				// settings default.
				this._connection = value;
				if ((this.Adapter.InsertCommand != null))
				{
					this.Adapter.InsertCommand.Connection = value;
				}
				if ((this.Adapter.DeleteCommand != null))
				{
					this.Adapter.DeleteCommand.Connection = value;
				}
				if ((this.Adapter.UpdateCommand != null))
				{
					this.Adapter.UpdateCommand.Connection = value;
				}
				// Moves both prepared select commands onto the new connection, so the next query
				// runs against it.
				for (int i = 0; (i < this.CommandCollection.Length); i = (i + 1))
				{
					if ((this.CommandCollection[i] != null))
					{
						((System.Data.SqlClient.SqlCommand)(this.CommandCollection[i])).Connection = value;
					}
				}
			}
		}
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		protected System.Data.SqlClient.SqlCommand[] CommandCollection
		{
			get
			{
				if ((this._commandCollection == null))
				{
					this.InitCommandCollection();
				}
				return this._commandCollection;
			}
		}
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		public bool ClearBeforeFill
		{
			get
			{
				return this._clearBeforeFill;
			}
			set
			{
				this._clearBeforeFill = value;
			}
		}
		
		#region Private methods
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		private void InitAdapter()
		{
			this._adapter = new System.Data.SqlClient.SqlDataAdapter();
			System.Data.Common.DataTableMapping tableMapping = new System.Data.Common.DataTableMapping();
			// SqlDataAdapter.Fill names the first result set "Table" by default, so this mapping
			// routes it into RelatedPage.
			tableMapping.SourceTable = "Table";
			tableMapping.DataSetTable = "RelatedPage";
			// Columns are mapped by name. The two queries list ID, Name and RelationKey in
			// different orders but still fill the same columns.
			tableMapping.ColumnMappings.Add("RelationKey", "RelationKey");
			tableMapping.ColumnMappings.Add("Name", "Name");
			tableMapping.ColumnMappings.Add("ID", "ID");
			this._adapter.TableMappings.Add(tableMapping);
		}
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		private void InitConnection()
		{
			this._connection = new System.Data.SqlClient.SqlConnection();
			this._connection.ConnectionString = global::BEService.Properties.Settings.Default.TalneTixConnectionString;
		}
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		private void InitCommandCollection()
		{
			this._commandCollection = new System.Data.SqlClient.SqlCommand[2];
			this._commandCollection[0] = new System.Data.SqlClient.SqlCommand();
			this._commandCollection[0].Connection = this.Connection;
			// The inner join keeps only pages that have a Menu row, and a page appears once for
			// each matching Menu row. Pages named 'Root' are excluded.
			this._commandCollection[0].CommandText = @"SELECT     Page.ID, Page.RelationKey, Page.Name
FROM         Page INNER JOIN
                      Menu ON Page.ID = Menu.PageID
WHERE     (Page.LangID = @langID) AND (Page.Name <> 'Root')";
			this._commandCollection[0].CommandType = System.Data.CommandType.Text;
			// The parameter is TinyInt, so a langID outside 0 to 255 cannot be converted and the
			// query fails when it runs.
			this._commandCollection[0].Parameters.Add(new System.Data.SqlClient.SqlParameter("@langID", System.Data.SqlDbType.TinyInt, 1, System.Data.ParameterDirection.Input, 0, 0, "LangID", System.Data.DataRowVersion.Current, false, null, "", "", ""));
			this._commandCollection[1] = new System.Data.SqlClient.SqlCommand();
			this._commandCollection[1].Connection = this.Connection;
			// Exact match on RelationKey with no wildcards. For example, NAME "about" and LangID 1
			// return only rows whose key is exactly "about" in language 1.
			this._commandCollection[1].CommandText = @"SELECT     ID, Name, RelationKey
FROM         Page
WHERE     (RelationKey = @NAME) AND (LangID = @LangID)";
			this._commandCollection[1].CommandType = System.Data.CommandType.Text;
			// Size 50 on a VarChar parameter truncates longer values. A 60-character NAME is
			// therefore compared using only its first 50 characters.
			this._commandCollection[1].Parameters.Add(new System.Data.SqlClient.SqlParameter("@NAME", System.Data.SqlDbType.VarChar, 50, System.Data.ParameterDirection.Input, 0, 0, "RelationKey", System.Data.DataRowVersion.Current, false, null, "", "", ""));
			this._commandCollection[1].Parameters.Add(new System.Data.SqlClient.SqlParameter("@LangID", System.Data.SqlDbType.TinyInt, 1, System.Data.ParameterDirection.Input, 0, 0, "LangID", System.Data.DataRowVersion.Current, false, null, "", "", ""));
		}
		
		#endregion
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.ComponentModel.DataObjectMethodAttribute(global::System.ComponentModel.DataObjectMethodType.Fill, true)]
        [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.TableAdapter")]
		public virtual int Fill(BEService.DAL.DS_Pages.RelatedPageDataTable dataTable, System.Nullable<int> langID)
		{
			// Selects the language query. Parameter index 0 is @langID.
			this.Adapter.SelectCommand = this.CommandCollection[0];
			if ((langID.HasValue == true))
			{
				this.Adapter.SelectCommand.Parameters[0].Value = ((int)(langID.Value));
			}
			else
			{
				// A null langID is sent as NULL. Under the default ANSI_NULLS setting, Page.LangID
				// = NULL matches nothing, so no rows are loaded.
				this.Adapter.SelectCommand.Parameters[0].Value = global::System.DBNull.Value;
			}
			// With ClearBeforeFill false, the new rows are added to whatever the table already
			// holds.
			if ((this.ClearBeforeFill == true))
			{
				dataTable.Clear();
			}
			// Adapter.Fill opens and closes the connection itself when it is closed, and returns
			// the number of rows it loaded.
			int returnValue = this.Adapter.Fill(dataTable);
			return returnValue;
		}
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.TableAdapter")]
		[global::System.ComponentModel.DataObjectMethodAttribute(global::System.ComponentModel.DataObjectMethodType.Select, true)]
		public virtual BEService.DAL.DS_Pages.RelatedPageDataTable GetData(System.Nullable<int> langID)
		{
			// Same command and parameter handling as Fill. ClearBeforeFill does not apply here
			// because the table is created empty below.
			this.Adapter.SelectCommand = this.CommandCollection[0];
			if ((langID.HasValue == true))
			{
				this.Adapter.SelectCommand.Parameters[0].Value = ((int)(langID.Value));
			}
			else
			{
				this.Adapter.SelectCommand.Parameters[0].Value = global::System.DBNull.Value;
			}
			BEService.DAL.DS_Pages.RelatedPageDataTable dataTable = new BEService.DAL.DS_Pages.RelatedPageDataTable();
			this.Adapter.Fill(dataTable);
			return dataTable;
		}
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		[global::System.ComponentModel.DataObjectMethodAttribute(global::System.ComponentModel.DataObjectMethodType.Fill, false)]
        [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.TableAdapter")]
		public virtual int FillPagePathByName(BEService.DAL.DS_Pages.RelatedPageDataTable dataTable, string NAME, System.Nullable<int> LangID)
		{
			// Selects the relation-key query. Index 0 is @NAME and index 1 is @LangID, in the
			// order they were added in InitCommandCollection.
			this.Adapter.SelectCommand = this.CommandCollection[1];
			// A null NAME becomes NULL, so the equality test matches no row.
			if ((NAME == null))
			{
				this.Adapter.SelectCommand.Parameters[0].Value = global::System.DBNull.Value;
			}
			else
			{
				this.Adapter.SelectCommand.Parameters[0].Value = ((string)(NAME));
			}
			// Same null and TinyInt rules as @langID in the language query.
			if ((LangID.HasValue == true))
			{
				this.Adapter.SelectCommand.Parameters[1].Value = ((int)(LangID.Value));
			}
			else
			{
				this.Adapter.SelectCommand.Parameters[1].Value = global::System.DBNull.Value;
			}
			if ((this.ClearBeforeFill == true))
			{
				dataTable.Clear();
			}
			// Returns the number of rows loaded.
			int returnValue = this.Adapter.Fill(dataTable);
			return returnValue;
		}
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.TableAdapter")]
		[global::System.ComponentModel.DataObjectMethodAttribute(global::System.ComponentModel.DataObjectMethodType.Select, false)]
		public virtual BEService.DAL.DS_Pages.RelatedPageDataTable GetPagePathByName(string NAME, System.Nullable<int> LangID)
		{
			// Mirrors FillPagePathByName but always returns a new, separate table.
			this.Adapter.SelectCommand = this.CommandCollection[1];
			if ((NAME == null))
			{
				this.Adapter.SelectCommand.Parameters[0].Value = global::System.DBNull.Value;
			}
			else
			{
				this.Adapter.SelectCommand.Parameters[0].Value = ((string)(NAME));
			}
			if ((LangID.HasValue == true))
			{
				this.Adapter.SelectCommand.Parameters[1].Value = ((int)(LangID.Value));
			}
			else
			{
				this.Adapter.SelectCommand.Parameters[1].Value = global::System.DBNull.Value;
			}
			// A new table per call, so results from earlier calls are never mixed in.
			BEService.DAL.DS_Pages.RelatedPageDataTable dataTable = new BEService.DAL.DS_Pages.RelatedPageDataTable();
			this.Adapter.Fill(dataTable);
			return dataTable;
		}

		#endregion
	}
}
