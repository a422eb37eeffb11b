/*
 * Declares the table of role-to-control grants and an adapter that reads the grants of one role.
 */
namespace BEService.DAL
{
	/// <summary>Typed DataSet of the rights of roles on controls (table RolesRights).</summary>
	[System.ComponentModel.DesignerCategory("code")]
	public partial class DS_RolesRights : System.Data.DataSet
	{
		public class RoleRightsDataTable : TypedTable
		{
			/// <summary>
			/// The data table is named RoleRights, while the database table queried by the adapter
			/// is RolesRights.
			/// </summary>
			public RoleRightsDataTable() : base("RoleRights", "ID:identity,RoleID:int,ControlID:int") { }
		}
	}
}

namespace BEService.DAL.DS_RolesRightsTableAdapters
{
	public class RoleRightsTableAdapter : TableAdapterBase
	{
		public virtual DS_RolesRights.RoleRightsDataTable GetByRoleID(int RoleID)
		{
			return this.Fill(new DS_RolesRights.RoleRightsDataTable(), "SELECT ID, RoleID, ControlID FROM RolesRights WHERE RoleID = @RoleID", "@RoleID", RoleID);
		}
	}
}
