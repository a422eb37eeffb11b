/*
 * Declares a table of a user's roles with each role's name, plus two adapters. One reads a user's
 * memberships joined to Roles; the other adds and removes membership rows.
 */
namespace BEService.DAL
{
	/// <summary>Typed DataSet of the users' membership in roles (table UserRoles).</summary>
	[System.ComponentModel.DesignerCategory("code")]
	public partial class DS_UserRoles : System.Data.DataSet
	{
		/// <summary>A user's roles with the role's name; Columns[1] is RoleID, Columns[3] is Name.</summary>
		public class UserRolesNameDataTable : TypedTable
		{
			public UserRolesNameDataTable() : base("UserRolesName", "ID:int,RoleID:int,UserID:int,Name") { }
		}
	}
}

namespace BEService.DAL.DS_UserRolesTableAdapters
{
	public class UserRolesNameTableAdapter : TableAdapterBase
	{
		public virtual DS_UserRoles.UserRolesNameDataTable GetByUserID(int UserID)
		{
			// Because this is an inner join, a membership whose role row is missing is not listed.
			return this.Fill(new DS_UserRoles.UserRolesNameDataTable(),
				"SELECT ur.ID, ur.RoleID, ur.UserID, r.Name FROM UserRoles ur INNER JOIN Roles r ON r.ID = ur.RoleID WHERE ur.UserID = @UserID ORDER BY r.Name",
				"@UserID", UserID);
		}
	}

	public class UserRolesTableAdapter : TableAdapterBase
	{
		public virtual int Insert(int RoleID, int UserID)
		{
			return this.Execute("INSERT INTO UserRoles (RoleID, UserID) VALUES (@RoleID, @UserID)", "@RoleID", RoleID, "@UserID", UserID);
		}

		public virtual int DeleteByUserID(int UserID)
		{
			// Removes all of the user's memberships at once.
			return this.Execute("DELETE FROM UserRoles WHERE UserID = @UserID", "@UserID", UserID);
		}

		/// <summary>
		/// RoleID comes first, although the method name lists the user first. Passing the arguments
		/// by position in swapped order deletes a different pair.
		/// </summary>
		public virtual int DeleteByUserIDAndRoleID(int RoleID, int UserID)
		{
			return this.Execute("DELETE FROM UserRoles WHERE RoleID = @RoleID AND UserID = @UserID", "@RoleID", RoleID, "@UserID", UserID);
		}
	}
}
