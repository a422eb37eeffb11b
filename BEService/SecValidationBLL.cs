/*
 * Decides whether a user may use a control. Any row that GetValidateUser returns counts as
 * permission, and no row means denial. A SqlException is logged under "Security" and rethrown as
 * MyDALException, so the caller gets the message but not the SqlException.
 */
using System.Data.SqlClient;
using BEService.DAL.DS_UserRightTableAdapters;

namespace BEService
{
    public class SecValidationBLL
    {
        public SecValidationBLL()
        {

        }
        public bool IsPermited(int UserID, int ControlID)
        {
            try
            {
                UserRightsTableAdapter adapter = new UserRightsTableAdapter();
                BEService.DAL.DS_UserRight.UserRightsDataTable Dt = adapter.GetValidateUser(UserID, ControlID);
                // One row is enough for true; duplicate rights rows don't change the result.
                if (Dt.Rows.Count > 0)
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
            return "SecValidationBLL";
        }
        #endregion

    }
}
