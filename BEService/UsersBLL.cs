/*
 * Deletes a user together with the user's rights and role memberships by calling UserRights,
 * UserRoles and Users_cls in that order.
 */
using System.Data.SqlClient;

using BEService;

namespace BEService
{
    public class UsersBLL
    {

        public UsersBLL()
        {

        }

        public bool DeleteUsers(int UserID)
        {
            try
            {
                bool Flag = false;
                BEService.UserRights userRights = new UserRights();
                BEService.Users_cls users = new Users_cls();
                BEService.UserRoles userRoles = new UserRoles();
                // The && chain short-circuits: if removing the rights returns false, the roles and
                // the user row are left alone, and the user row is removed only after its rights
                // and memberships.
                if (userRights.DeleteByUserRight(UserID) && userRoles.DeleteUserRolesByUserID(UserID) && (users.Delete(UserID)))
                {
                    Flag = true;
                }
                else { Flag = false; }
                return Flag;
            }
            catch (SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Security");
                throw new TalneTix.MyDALException(ex.Message);

            }
        }
    }
}
