using System.Data.SqlClient;
using BEService.DAL;
using BEService.DAL.DS_RolesRightsTableAdapters;

namespace BEService
{
    /// <summary>
    /// The controls each role has a right on. A SqlException is logged under "Security" and
    /// rethrown as MyDALException with only its message.
    /// </summary>
    public class RolesRights
    {
        public RolesRights()
        {

        }

        public DS_RolesRights.RoleRightsDataTable GetRoleRightsByRoleID(int RoleID)
        {
            try
            {
                RoleRightsTableAdapter adapter = new RoleRightsTableAdapter();
                return adapter.GetByRoleID(RoleID);
            }
            catch (SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Security");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }

        #region ToString Method
        public override string ToString()
        {
            return "RolesRights";
        }
        #endregion
    }
}
