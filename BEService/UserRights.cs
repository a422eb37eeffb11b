/*
 * Reads and changes the user-to-control rights held in the typed DS_UserRight dataset, using one
 * of three table adapters depending on the query. Each method creates its own adapter and keeps no
 * state between calls. A SqlException is logged under the "Security" category with this class's
 * ToString() name and rethrown as TalneTix.MyDALException carrying only the message.
 * DeleteByUserRight is the only method that chains calls, counting a user's rows before deleting
 * them.
 */
using System.Data.SqlClient;
using BEService.DAL.DS_UserRightTableAdapters;

namespace BEService
{
    public class UserRights
    {
        public UserRights()
        {

        }

        public BEService.DAL.DS_UserRight.UserRightsDataTable GetAllUserRight()
        {
            try
            {
                UserRightsTableAdapter adapter = new UserRightsTableAdapter();
                return adapter.GetUserRight();

            }
            catch (SqlException ex)
            {
                // Logging precedes the throw because the wrapper exception keeps only the message
                // text.
                TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Security");
                throw new TalneTix.MyDALException(ex.Message);

            }
        }
        #region ToString Method
        public override string ToString()
        {
            return "UserRights";
        }
        #endregion

        /// <summary>
        /// Uses the SelectAllUsersRightByRoles adapter, so the returned table has that query's
        /// columns rather than the UserRights columns.
        /// </summary>
        public BEService.DAL.DS_UserRight.SelectAllUsersRightByRolesDataTable  GetUsersRightsByRoles(int UserID)
        {
            try
            {
                SelectAllUsersRightByRolesTableAdapter adapter = new SelectAllUsersRightByRolesTableAdapter();
                return adapter.GetUsersRightsByRoles(UserID);

            }
            catch (SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Security");
                throw new TalneTix.MyDALException(ex.Message);

            }
        }

        /// <summary>
        /// Treats nothing to delete as success: a user with no rights rows gets true without any
        /// delete; with rows, the result is true only if the delete command affected at least one,
        /// so a user with 3 rows whose delete reports 3 gives true and a report of 0 gives false.
        /// </summary>
        [System.EnterpriseServices.AutoComplete]
        public bool DeleteByUserRight(int UserID)
        {
            try
            {
                UserRightsTableAdapter AdptrUserRight = new UserRightsTableAdapter();
                if (AdptrUserRight.GetByUserID(UserID).Rows.Count>0)
                {
                    if(AdptrUserRight.DeleteUserRightsByUserID(UserID)>0)
                    {
                        return true;
                    }
                    return false;
                }
                else
                {
                    return true;
                }
            }
            catch (SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Security");
                throw new TalneTix.MyDALException(ex.Message);

            }
        }

        /// <summary>
        /// Reads from a separate adapter that pairs the user's rights with control names, keyed by
        /// user ID.
        /// </summary>
        public BEService.DAL.DS_UserRight.UserRightsAndControlsNameDataTable GetRightsControlNameByUserID(int ID)
        {
            try
            {
                UserRightsAndControlsNameTableAdapter adapter = new UserRightsAndControlsNameTableAdapter();
                return adapter.GetRightsControlsNameByUserID(ID);

            }
            catch (SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Security");
                throw new TalneTix.MyDALException(ex.Message);

            }
        }

        /// <summary>
        /// Uses the GetByUserID query, the same one DeleteByUserRight counts, while
        /// GetAllRightsByUserID calls the distinct GetRightsByUserID query.
        /// </summary>
        public BEService.DAL.DS_UserRight.UserRightsDataTable GetAllUserRightsByUserID(int ID)
        {
            try
            {
                UserRightsTableAdapter adapter = new UserRightsTableAdapter();
                return adapter.GetByUserID(ID);

            }
            catch (SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Security");
                throw new TalneTix.MyDALException(ex.Message);

            }
        }


        /// <summary>
        /// Adds one right linking UserID to ControlID; nothing here checks for an existing pair, so
        /// a duplicate is accepted or rejected by the database, and a rejection arrives as the
        /// wrapped exception.
        /// </summary>
        public bool  Insert( int UserID, int ControlID)
        {
            try
            {
                UserRightsTableAdapter adapter = new UserRightsTableAdapter();
                if (adapter.Insert(UserID, ControlID) > 0)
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



        /// <summary>
        /// Lists every right row for one control, the reverse view of the by-user queries.
        /// </summary>
        public BEService.DAL.DS_UserRight.UserRightsDataTable GetAllUserRightsByControlID(int ID)
        {
            try
            {
                UserRightsTableAdapter adapter = new UserRightsTableAdapter();
                return adapter.GetByControlID(ID);

            }
            catch (SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Security");
                throw new TalneTix.MyDALException(ex.Message);

            }
        }

        public BEService.DAL.DS_UserRight.UserRightsDataTable GetAllRightsByUserID(int ID)
        {
            try
            {
                UserRightsTableAdapter adapter = new UserRightsTableAdapter();
                return adapter.GetRightsByUserID(ID);

            }
            catch (SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Security");
                throw new TalneTix.MyDALException(ex.Message);

            }
        }

    }
}
