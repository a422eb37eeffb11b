/*
 * Wraps the UserRoles table adapters to read, add and remove a user's role memberships. Each
 * method creates its own adapter, so calls and instances share no state, and most methods turn the
 * adapter's affected-row count into a bool. ToString supplies the class name written into each
 * error-log row from this class.
 */
using System.Data.SqlClient;
using BEService.DAL;
using BEService.DAL.DS_UserRolesTableAdapters;

namespace BEService
{
    /// <summary>
    /// The users' membership in roles. A SqlException is logged under "Security" and rethrown as
    /// MyDALException with only its message.
    /// </summary>
    public class UserRoles
    {
        public UserRoles()
        {

        }

        /*The roles of one user (the argument is the user's ID), with each role's Name.*/
        public DS_UserRoles.UserRolesNameDataTable GetAllUsersByRoleID(int UserID)
        {
            try
            {
                UserRolesNameTableAdapter adapter = new UserRolesNameTableAdapter();
                // An unknown user ID yields an empty table rather than an error, as SecurityTests
                // checks after a user is deleted.
                return adapter.GetByUserID(UserID);
            }
            catch (SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Security");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }

        /*True also when the user belonged to no role, as UserRights.DeleteByUserRight.*/
        [System.EnterpriseServices.AutoComplete]
        public bool DeleteUserRolesByUserID(int UserID)
        {
            try
            {
                UserRolesTableAdapter adapter = new UserRolesTableAdapter();
                // The affected-row count is discarded, so this never returns false; a caller such
                // as UsersBLL.DeleteUsers can only be stopped here by an exception.
                adapter.DeleteByUserID(UserID);
                return true;
            }
            catch (SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Security");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }

        public bool Insert(int RoleID, int UserID)
        {
            try
            {
                UserRolesTableAdapter adapter = new UserRolesTableAdapter();
                // The role comes first and the user second, the same order
                // DeleteUserRolesByUserIDAndRoleID takes, so swapping them stores a different
                // membership.
                if (adapter.Insert(RoleID, UserID) > 0)
                {
                    return true;
                }
                return false;
            }
            catch (SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Security");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }

        /*False when the user was not in this role.*/
        [System.EnterpriseServices.AutoComplete]
        public bool DeleteUserRolesByUserIDAndRoleID(int RoleID, int UserID)
        {
            try
            {
                UserRolesTableAdapter adapter = new UserRolesTableAdapter();
                // A second call for the same pair finds no row, the count is 0, and the method
                // returns false.
                if (adapter.DeleteByUserIDAndRoleID(RoleID, UserID) > 0)
                {
                    return true;
                }
                return false;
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
            // This text becomes the ClassName of the error-log rows this class writes, so changing
            // it changes what log queries match.
            return "UserRoles";
        }
        #endregion
    }
}
