/// <summary>
/// CRUD actions for Rights
/// </summary>

namespace BEService
{
    /// <summary>
    /// Reads, pages, searches, inserts, updates and deletes rows through a fresh Rights table
    /// adapter per call, returning typed tables for reads and a bool for writes; every SqlException
    /// is logged under "Security" and rethrown as MyDALException.
    /// </summary>
    public class Rights
    {
        /// <summary>
        /// No setup is needed: there are no fields, and each method builds the adapter it uses.
        /// </summary>
        public Rights()
        {
        }

        #region GetData

        /// <summary>
        /// Get all data from Rights table
        /// </summary>
        /// <returns>BEService.DAL.DS_Rights.RightsDataTable</returns>
        public BEService.DAL.DS_Rights.RightsDataTable GetAllRights()
        {
            try
            {
                // A fresh adapter for each call keeps the methods independent of one another and
                // of call order.
                BEService.DAL.DS_RightsTableAdapters.RightsTableAdapter adapter = new BEService.DAL.DS_RightsTableAdapters.RightsTableAdapter();
                // The full table comes back unfiltered; Search reuses this query and filters its
                // result in memory.
                return adapter.GetAllRights();
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                // The log category here is "Security"; this.ToString() resolves to "Rights"
                // through the override near the bottom, and the SQL error number and stack trace
                // are recorded only in this entry.
                TalneTix.LogError.WriteToDataBase(ex.Message,
                                                    "TalneTixDAL",
                                                    "Admin",
                                                    ex.Number,
                                                    ex.StackTrace,
                                                    this.ToString(),
                                                    "Security");
                // Callers receive only the message in the new exception, not the original
                // SqlException.
                throw new TalneTix.MyDALException(ex.Message);
            }
        }

        /// <summary>
        /// Get one record from Rights table by ID
        /// </summary>
        /// <param name="ID">Rights ID</param>
        /// <returns>BEService.DAL.DS_Rights.RightsDataTable</returns>
        public BEService.DAL.DS_Rights.RightsDataTable GetRightsByID(int ID)
        {
            try
            {
                BEService.DAL.DS_RightsTableAdapters.RightsTableAdapter adapter = new BEService.DAL.DS_RightsTableAdapters.RightsTableAdapter();
                // The class method is GetRightsByID but the adapter method is GetRightByID; the
                // result is a table, so callers take the match from its Rows.
                return adapter.GetRightByID(ID);
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message,
                                                    "TalneTixDAL",
                                                    "Admin",
                                                    ex.Number,
                                                    ex.StackTrace,
                                                    this.ToString(),
                                                    "Security");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }
        #endregion

        #region Update

        /// <summary>
        /// Update data in Rights table
        /// </summary>
        /// <param name="dt_Rights">Rights Value to Update</param>
        /// <returns></returns>
        public bool UpdateRights(BEService.DAL.DS_Rights.RightsDataTable dt_Rights)
        {
            // Defaults to false, so a call that touches no rows reports false.
            bool blnReturn = false;
            try
            {
                BEService.DAL.DS_RightsTableAdapters.RightsTableAdapter adapter = new BEService.DAL.DS_RightsTableAdapters.RightsTableAdapter();

                // The adapter's table Update applies each row's pending change by RowState and
                // returns the rows affected; three modified rows give 3 and true, a table with no
                // changes gives 0 and false.
                if (adapter.Update(dt_Rights)>0)
                    blnReturn= true;
                
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message,
                                                    "TalneTixDAL", 
                                                    "Admin",
                                                    ex.Number,
                                                    ex.StackTrace,
                                                    this.ToString(),
                                                    "Security");
                throw new TalneTix.MyDALException(ex.Message);
            }
            // Reached only without a SqlException; the value tells the caller whether any row was
            // written.
            return blnReturn;
        }

        #endregion

        #region Delete

        /// <summary>
        /// Delete data in Rights table
        /// </summary>
        /// <param name="ID">Rights ID To Delete</param>
        /// <returns></returns>
        public bool Delete(int ID)
        {
            bool blnReturn = false;
            try
            {
                BEService.DAL.DS_RightsTableAdapters.RightsTableAdapter adapter = new BEService.DAL.DS_RightsTableAdapters.RightsTableAdapter();
                // A count of 0 returns false without an exception, so callers must test the
                // result.
                if (adapter.Delete(ID) > 0)
                    blnReturn = true;
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message,
                                                    "TalneTixDAL",
                                                    "Admin",
                                                    ex.Number,
                                                    ex.StackTrace,
                                                    this.ToString(),
                                                    "Security");
                throw new TalneTix.MyDALException(ex.Message);
            }
            return blnReturn;
        }

        #endregion

        #region Insert
        /// <summary>
        /// Insert data in Rights table
        /// </summary>
        /// <param name="name">RightsName</param>
        /// <param name="description">RightsDescription</param>
        /// <returns></returns>
        public bool Insert(string name, string description)
        {
            bool blnReturn = false;
            try
            {
                BEService.DAL.DS_RightsTableAdapters.RightsTableAdapter adapter = new BEService.DAL.DS_RightsTableAdapters.RightsTableAdapter();
                // Only name and description are passed; success is an insert count above zero.
                if (adapter.Insert(name, description) > 0)
                    blnReturn = true;
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message,
                                                    "TalneTixDAL",
                                                    "Admin",
                                                    ex.Number,
                                                    ex.StackTrace,
                                                    this.ToString(),
                                                    "Security");
                throw new TalneTix.MyDALException(ex.Message);
            }
            // Reached only when no SqlException occurred, so false means the adapter inserted
            // nothing.
            return blnReturn;
        }
        #endregion

        #region Update

        /// <summary>
        /// Update data in Rights table
        /// </summary>
        /// <param name="name">RightsName</param>
        /// <param name="description">RightsDescription</param>
        /// <param name="ID">ID to Update</param>
        /// <returns></returns>
        public bool Update(string name, string description, int ID)
        {
            bool blnReturn = false;
            try
            {
                BEService.DAL.DS_RightsTableAdapters.RightsTableAdapter adapter = new BEService.DAL.DS_RightsTableAdapters.RightsTableAdapter();

                // ID fills both of the adapter's last two parameters, so both receive the same
                // value; name and description keep the order used by Insert.
                if (adapter.Update(name, description, ID, ID) > 0)
                    blnReturn = true;

            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message,
                                                    "TalneTixDAL",
                                                    "Admin",
                                                    ex.Number,
                                                    ex.StackTrace,
                                                    this.ToString(),
                                                    "Security");
                throw new TalneTix.MyDALException(ex.Message);
            }
            // False here means the adapter ran without error but changed no row.
            return blnReturn;
        }
        #endregion

        #region Search
        /// <summary>
        /// Search data from Rights table
        /// </summary>
        /// <param name="FilterExpression">Where</param>
        /// <param name="SortExpression">Order By</param>
        /// <returns>BEService.DAL.DS_Rights.RightsDataTable</returns>
        public BEService.DAL.DS_Rights.RightsDataTable Search(string FilterExpression, string SortExpression)
        {
            System.Data.DataRow[] foundRows = null;
            try
            {
                BEService.DAL.DS_RightsTableAdapters.RightsTableAdapter adapter = new BEService.DAL.DS_RightsTableAdapters.RightsTableAdapter();
                // Fetches every Rights row, then filters and sorts in memory using DataColumn
                // expression syntax rather than SQL; a null or empty filter keeps every row, and a
                // malformed expression throws a non-SQL exception that bypasses the catch and is
                // not logged.
                foundRows = adapter.GetAllRights().Select(FilterExpression, SortExpression);

                // A new empty Rights table holds the copies, detached from the table just fetched.
                BEService.DAL.DS_Rights.RightsDataTable dt = new BEService.DAL.DS_Rights.RightsDataTable();

                for (int i = 0; i < foundRows.Length; i++)
                {
                    // ItemArray copies keep column order since both tables share the typed schema;
                    // the rows are added in Added state, so passing this table to UpdateRights
                    // would try to insert them.
                    dt.Rows.Add(foundRows[i].ItemArray);
                }
                return dt;
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message,
                                                    "TalneTixDAL",
                                                    "Admin",
                                                    ex.Number,
                                                    ex.StackTrace,
                                                    this.ToString(),
                                                    "Security");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }
        #endregion

        /// <summary>
        /// Class Name
        /// </summary>
        /// <returns></returns>
        public override string ToString()
        {
            // Supplies the class name that each log call in this class records.
            return "Rights";
        }

        #region Get data Page

        /// <summary>
        /// Get Page From Rights Table
        /// </summary>
        /// <param name="pageIndex">Page Number</param>
        /// <param name="pageSize">Page Size</param>
        /// <param name="totalCount">Total Record</param>
        /// <returns>BEService.DAL.DS_Rights.RightsDataTable</returns>
        public BEService.DAL.DS_Rights.RightsDataTable GetPage(int pageIndex, int pageSize, out int totalCount)
        {
            try
            {
                // Creating the typed table first gives Load the Rights column schema, so the rows
                // arrive in the same shape the other read methods return.
                BEService.DAL.DS_Rights.RightsDataTable dtList = new BEService.DAL.DS_Rights.RightsDataTable();
                // The literal "Rights" names the table for CustomQueries.GetPaging, which sets
                // totalCount through its out parameter; Load then reads the returned rows into the
                // typed table, matching columns by name.
                dtList.Load(CustomQueries.GetPaging("Rights", pageIndex, pageSize, out totalCount));
                return dtList;
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message,
                                                    "TalneTixDAL",
                                                    "Admin", 
                                                    ex.Number,
                                                    ex.StackTrace,
                                                    this.ToString(),
                                                    "Security");
                // A SqlException from either GetPaging or Load ends here, logged under "Security"
                // like the adapter-based methods.
                throw new TalneTix.MyDALException(ex.Message);
            }
        }

        #endregion
    }
}
