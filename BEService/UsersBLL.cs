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
                BEService.UserRights Rg = new UserRights();
                BEService.Users_cls mb = new Users_cls();
                BEService.UserRoles UR = new UserRoles();
                if (Rg.DeleteByUserRight(UserID) && UR.DeleteUserRolesByUserID(UserID) && (mb.Delete(UserID)))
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
