/*
 * Exposes role reads and single-row insert, update and delete through the Roles table adapter,
 * creating a new adapter on each call. The write methods reduce the affected-row count to a bool:
 * true when at least one row changed, false when none did, for example when deleting an ID that
 * does not exist. A SqlException is logged under the "Security" category and rethrown as
 * MyDALException, so the result flag is returned only when no exception occurs.
 */
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using BEService.DAL;
using TalneTix;
using System.Data.SqlClient;
using System.EnterpriseServices;


namespace BEService
{
    public class Roles
    {
        public Roles()
        { }

        /*Get all Roles*/
        public DS_Roles.RolesDataTable GetAllRoles()
        {
            try
            {
                DAL.DS_RolesTableAdapters.RolesTableAdapter ta_Roles = new DAL.DS_RolesTableAdapters.RolesTableAdapter();
                // Returns every role as a typed table; nothing is cached, so each call queries the
                // database again.
                return ta_Roles.GetAllRoles();
            }
            catch (SqlException Ex)
            {
                LogError.WriteToDataBase(Ex.Message, "TalneTixDAL", "Admin", Ex.Number, Ex.StackTrace, this.ToString(), "Security");
                throw new MyDALException(Ex.Message);
            }
        }

        /*Get Roles by ID*/
        public DS_Roles.RolesDataTable GetAllRolesByID(int ID)
        {
            try
            {
                DAL.DS_RolesTableAdapters.RolesTableAdapter ta_Roles = new DAL.DS_RolesTableAdapters.RolesTableAdapter();
                // Returns a table rather than a single row, so callers index into it; an unknown
                // ID yields an empty table.
                return ta_Roles.GetByID(ID);

            }
            catch (SqlException Ex)
            {
                LogError.WriteToDataBase(Ex.Message, "TalneTixDAL", "Admin", Ex.Number, Ex.StackTrace, this.ToString(), "Security");
                throw new MyDALException(Ex.Message);
            }
        }

        /*Delete a particular Roles*/
        [AutoComplete]
        public bool Delete(int ID)
        {
            // Starts false and stays false unless the delete reports a positive count.
            bool res = false;
            try
            {
                DAL.DS_RolesTableAdapters.RolesTableAdapter ta_Roles = new DAL.DS_RolesTableAdapters.RolesTableAdapter();
                // Only a count above zero marks success; 0 rows means no role had that ID.
                if (ta_Roles.Delete(ID) > 0)
                    res = true;
            }
            catch (SqlException Ex)
            {
                LogError.WriteToDataBase(Ex.Message, "TalneTixDAL", "Admin", Ex.Number, Ex.StackTrace, this.ToString(), "Security");
                throw new MyDALException(Ex.Message);
            }
            return res;
        }

       /*Update a particular Roles*/
        public bool Update(string Name,int ID) 
            {
                bool res = false;    
                try    
                    {
                        DAL.DS_RolesTableAdapters.RolesTableAdapter ta_Roles = new DAL.DS_RolesTableAdapters.RolesTableAdapter();
                        // The same ID fills both ID parameters of the adapter's Update, so the row
                        // is matched and written under one unchanged key, and Name is the only
                        // value supplied.
                        if (ta_Roles.Update(Name,ID,ID)>0)
                            res = true;
                    }
                catch (SqlException Ex)
                    {
                        LogError.WriteToDataBase(Ex.Message, "TalneTixDAL", "Admin",Ex.Number, Ex.StackTrace, this.ToString(), "Security");
                        throw new MyDALException(Ex.Message); 
                    }
                return res; 
        }

       /*Insert a particular Roles*/
        public bool Insert(string Name) 
            {
                bool res = false;    
                 try    
                   {
                        DAL.DS_RolesTableAdapters.RolesTableAdapter ta_Roles = new DAL.DS_RolesTableAdapters.RolesTableAdapter();
                        // Only whether the count is positive is kept, so the method reports
                        // success but gives the caller no identifier for the new role.
                        if (ta_Roles.Insert(Name)>0)
                            res = true;
                   }
                catch (SqlException Ex)
                    {
                        LogError.WriteToDataBase(Ex.Message, "TalneTixDAL", "Admin",Ex.Number, Ex.StackTrace, this.ToString(), "Security");
                        throw new MyDALException(Ex.Message); 
                    }
            return res; 
        }
         public override string ToString()
        {
            // Passed to LogError as the source name from each catch block.
            return "Roles";
        }
    }
}
