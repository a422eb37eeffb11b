/*
 * Declares the rights table and an adapter over it. The adapter lists rights by ID, reads one
 * right, saves an edited table via UpdateTable, and inserts, updates and deletes single rows with
 * parameterized SQL.
 */
namespace BEService.DAL
{
	/// <summary>Typed DataSet of the named rights (table Rights).</summary>
	[System.ComponentModel.DesignerCategory("code")]
	public partial class DS_Rights : System.Data.DataSet
	{
		public class RightsDataTable : TypedTable
		{
			public RightsDataTable() : base("Rights", "ID:identity,Name,Description") { }
		}
	}
}

namespace BEService.DAL.DS_RightsTableAdapters
{
	public class RightsTableAdapter : TableAdapterBase
	{
		public virtual DS_Rights.RightsDataTable GetAllRights()
		{
			// Names the three columns instead of using *, matching the three columns declared for
			// RightsDataTable.
			return this.Fill(new DS_Rights.RightsDataTable(), "SELECT ID, Name, Description FROM Rights ORDER BY ID");
		}

		public virtual DS_Rights.RightsDataTable GetRightByID(int ID)
		{
			return this.Fill(new DS_Rights.RightsDataTable(), "SELECT ID, Name, Description FROM Rights WHERE ID = @ID", "@ID", ID);
		}

		public virtual int Update(DS_Rights.RightsDataTable dataTable)
		{
			// Passes the whole edited table to UpdateTable with the database table name Rights,
			// rather than sending one statement per row.
			return this.UpdateTable(dataTable, "Rights");
		}

		public virtual int Insert(string Name, string Description)
		{
			return this.Execute("INSERT INTO Rights (Name, Description) VALUES (@Name, @Description)", "@Name", Name, "@Description", Description);
		}

		/// <summary>ID is an identity and is not written; the row is matched by Original_ID.</summary>
		public virtual int Update(string Name, string Description, int ID, int Original_ID)
		{
			return this.Execute("UPDATE Rights SET Name = @Name, Description = @Description WHERE ID = @Original_ID",
				"@Name", Name, "@Description", Description, "@Original_ID", Original_ID);
		}

		public virtual int Delete(int ID)
		{
			// Deletes by identity; when no row has this ID, nothing is removed.
			return this.Execute("DELETE FROM Rights WHERE ID = @ID", "@ID", ID);
		}
	}
}
