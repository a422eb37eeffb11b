/*
 * Declares tables and adapters describing which controls a user may use. Direct grants live in
 * UserRights and are read, inserted and cleared per user. Grants through roles are derived by
 * joining UserRoles, RolesRights and Controls. A third adapter lists a user's direct grants
 * together with the control names.
 */
namespace BEService.DAL
{
	/// <summary>Typed DataSet of the rights of users on controls (table UserRights).</summary>
	[System.ComponentModel.DesignerCategory("code")]
	public partial class DS_UserRight : System.Data.DataSet
	{
		public class UserRightsDataTable : TypedTable
		{
			public UserRightsDataTable() : base("UserRights", "ID:identity,UserID:int,ControlID:int") { }
		}

		/// <summary>The controls a user gets through the roles he belongs to.</summary>
		public class SelectAllUsersRightByRolesDataTable : TypedTable
		{
			public SelectAllUsersRightByRolesDataTable() : base("SelectAllUsersRightByRoles", "UserID:int,RoleID:int,ControlID:int,Name") { }
		}

		public class UserRightsAndControlsNameDataTable : TypedTable
		{
			public UserRightsAndControlsNameDataTable() : base("UserRightsAndControlsName", "ID:int,UserID:int,ControlID:int,Name") { }
		}
	}
}

namespace BEService.DAL.DS_UserRightTableAdapters
{
	public class UserRightsTableAdapter : TableAdapterBase
	{
		/// <summary>
		/// Shared column list for the reads below, which append only their own WHERE and ORDER BY
		/// clauses.
		/// </summary>
		private const string Select = "SELECT ID, UserID, ControlID FROM UserRights";

		public virtual DS_UserRight.UserRightsDataTable GetUserRight()
		{
			return this.Fill(new DS_UserRight.UserRightsDataTable(), Select + " ORDER BY ID");
		}

		public virtual DS_UserRight.UserRightsDataTable GetByUserID(int UserID)
		{
			return this.Fill(new DS_UserRight.UserRightsDataTable(), Select + " WHERE UserID = @UserID", "@UserID", UserID);
		}

		public virtual DS_UserRight.UserRightsDataTable GetRightsByUserID(int UserID)
		{
			// Returns the same rows as GetByUserID, only sorted by ControlID.
			return this.Fill(new DS_UserRight.UserRightsDataTable(), Select + " WHERE UserID = @UserID ORDER BY ControlID", "@UserID", UserID);
		}

		public virtual DS_UserRight.UserRightsDataTable GetByControlID(int ControlID)
		{
			return this.Fill(new DS_UserRight.UserRightsDataTable(), Select + " WHERE ControlID = @ControlID", "@ControlID", ControlID);
		}

		public virtual DS_UserRight.UserRightsDataTable GetValidateUser(int UserID, int ControlID)
		{
			// A row comes back only when the user holds a direct grant on the control. Grants that
			// come only through a role are not seen here.
			return this.Fill(new DS_UserRight.UserRightsDataTable(), Select + " WHERE UserID = @UserID AND ControlID = @ControlID", "@UserID", UserID, "@ControlID", ControlID);
		}

		public virtual int DeleteUserRightsByUserID(int UserID)
		{
			// Removes every direct grant of the user in one statement; grants through roles stay.
			return this.Execute("DELETE FROM UserRights WHERE UserID = @UserID", "@UserID", UserID);
		}

		public virtual int Insert(int UserID, int ControlID)
		{
			return this.Execute("INSERT INTO UserRights (UserID, ControlID) VALUES (@UserID, @ControlID)", "@UserID", UserID, "@ControlID", ControlID);
		}
	}

	public class SelectAllUsersRightByRolesTableAdapter : TableAdapterBase
	{
		public virtual DS_UserRight.SelectAllUsersRightByRolesDataTable GetUsersRightsByRoles(int UserID)
		{
			// Walks from the user to their roles, then to those roles' grants, then to the
			// controls. A control granted by two of the user's roles appears twice, once for each
			// RoleID.
			return this.Fill(new DS_UserRight.SelectAllUsersRightByRolesDataTable(),
				"SELECT ur.UserID, ur.RoleID, rr.ControlID, c.Name FROM UserRoles ur INNER JOIN RolesRights rr ON rr.RoleID = ur.RoleID INNER JOIN Controls c ON c.ID = rr.ControlID WHERE ur.UserID = @UserID ORDER BY c.Name",
				"@UserID", UserID);
		}
	}

	public class UserRightsAndControlsNameTableAdapter : TableAdapterBase
	{
		public virtual DS_UserRight.UserRightsAndControlsNameDataTable GetRightsControlsNameByUserID(int UserID)
		{
			// The inner join with Controls drops any grant whose control row no longer exists.
			return this.Fill(new DS_UserRight.UserRightsAndControlsNameDataTable(),
				"SELECT ur.ID, ur.UserID, ur.ControlID, c.Name FROM UserRights ur INNER JOIN Controls c ON c.ID = ur.ControlID WHERE ur.UserID = @UserID ORDER BY c.Name",
				"@UserID", UserID);
		}
	}
}
