/*
 * Declares the roles table and an adapter that lists roles by name, reads one role by ID, and
 * inserts, renames and deletes single roles with parameterized SQL.
 */
namespace BEService.DAL
{
	/// <summary>Typed DataSet of the user groups (table Roles).</summary>
	[System.ComponentModel.DesignerCategory("code")]
	public partial class DS_Roles : System.Data.DataSet
	{
		public class RolesDataTable : TypedTable
		{
			public RolesDataTable() : base("Roles", "ID:identity,Name") { }
		}
	}
}

namespace BEService.DAL.DS_RolesTableAdapters
{
	public class RolesTableAdapter : TableAdapterBase
	{
		public virtual DS_Roles.RolesDataTable GetAllRoles()
		{
			// Sorted by Name rather than by ID, so roles are listed alphabetically under the
			// database collation.
			return this.Fill(new DS_Roles.RolesDataTable(), "SELECT ID, Name FROM Roles ORDER BY Name");
		}

		public virtual DS_Roles.RolesDataTable GetByID(int ID)
		{
			return this.Fill(new DS_Roles.RolesDataTable(), "SELECT ID, Name FROM Roles WHERE ID = @ID", "@ID", ID);
		}

		public virtual int Insert(string Name)
		{
			return this.Execute("INSERT INTO Roles (Name) VALUES (@Name)", "@Name", Name);
		}

		/// <summary>ID is an identity and is not written; the row is matched by Original_ID.</summary>
		public virtual int Update(string Name, int ID, int Original_ID)
		{
			return this.Execute("UPDATE Roles SET Name = @Name WHERE ID = @Original_ID", "@Name", Name, "@Original_ID", Original_ID);
		}

		public virtual int Delete(int ID)
		{
			// Removes only the Roles row. Memberships in UserRoles and grants in RolesRights are
			// not touched by this statement.
			return this.Execute("DELETE FROM Roles WHERE ID = @ID", "@ID", ID);
		}
	}
}
