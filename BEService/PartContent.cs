/*
 * Gives callers read, paging, search, insert, update and delete access to page part content, each
 * method delegating to a generated table adapter created for that call alone. Most methods use the
 * PartContent table adapter; GetPartContent instead reads through the VW_PartContent adapter and
 * returns that view's table type, and GetPage loads rows from CustomQueries.GetPaging rather than
 * from an adapter. Writes report true only when at least one affected row is reported. Each data
 * method logs a SqlException under "Page management" and rethrows it as MyDALException; other
 * exceptions are not caught.
 */
namespace BEService
{
    public class PartContent
    {
        /// <summary>
        /// Empty: the class has no fields, and each method builds its own adapter, so instances
        /// keep nothing between calls.
        /// </summary>
        public PartContent()
        { }

        #region Get Data

        /// <summary>
        /// Get all PartContent
        /// </summary>
        /// <returns>BEService.DAL.DS_PartContent.PartContentDataTable</returns>
        public BEService.DAL.DS_PartContent.PartContentDataTable GetAllPartContent()
        {
            try
            {
                BEService.DAL.DS_PartContentTableAdapters.PartContentTableAdapter adapter = new BEService.DAL.DS_PartContentTableAdapters.PartContentTableAdapter();
                // Returns the whole table; Search calls this same adapter method and filters the
                // result in memory.
                return adapter.GetAllPartContent();
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                // The log category for this class is "Page management", and this.ToString()
                // supplies "PartContent" as the class name through the override further down.
                TalneTix.LogError.WriteToDataBase(ex.Message,
                                                    "TalneTixDAL",
                                                    "Admin",
                                                    ex.Number,
                                                    ex.StackTrace,
                                                    this.ToString(),
                                                    "Page management");
                // Only the message text goes into the new exception; the SQL error number and
                // stack trace are kept in the log entry alone.
                throw new TalneTix.MyDALException(ex.Message);
            }
        }
        /// <summary>
        /// Get PartContent by page and part
        /// </summary>
        /// <param name="pageID">Page ID</param>
        /// <param name="partID">Part ID</param>
        /// <returns>BEService.DAL.DS_PartContent.VW_PartContentDataTable</returns>
        public BEService.DAL.DS_PartContent.VW_PartContentDataTable GetPartContent(int pageID, int partID)
        {
            try
            {
                // Uses the view adapter, not the PartContent adapter, so the result has the view's
                // columns and its table type is not the PartContentDataTable that
                // UpdatePartContent accepts.
                BEService.DAL.DS_PartContentTableAdapters.VW_PartContentTableAdapter adapter = new BEService.DAL.DS_PartContentTableAdapters.VW_PartContentTableAdapter();
                // Both page and part IDs are required; they are forwarded in that order to the
                // adapter's GetVWPartContent query.
                return adapter.GetVWPartContent(pageID, partID);
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message,
                                                    "TalneTixDAL",
                                                    "Admin",
                                                    ex.Number,
                                                    ex.StackTrace,
                                                    this.ToString(),
                                                    "Page management");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }

        /// <summary>
        /// Get one record from PartContent table by ID
        /// </summary>
        /// <param name="ID">PartContent ID</param>
        /// <returns>BEService.DAL.DS_PartContent.PartContentDataTable</returns>
        public BEService.DAL.DS_PartContent.PartContentDataTable GetPartContentByID(int ID)
        {
            try
            {
                BEService.DAL.DS_PartContentTableAdapters.PartContentTableAdapter adapter = new BEService.DAL.DS_PartContentTableAdapters.PartContentTableAdapter();
                // The result is a table, so callers take the row from its Rows collection; the
                // number of matches is set by the adapter's query.
                return adapter.GetPartContentByID(ID);
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message,
                                                    "TalneTixDAL",
                                                    "Admin",
                                                    ex.Number,
                                                    ex.StackTrace,
                                                    this.ToString(),
                                                    "Page management");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }

        /// <summary>
        /// Get PartContent Page
        /// </summary>
        /// <param name="Whereclause">where clause</param>
        /// <param name="OrderBy">Order by</param>
        /// <param name="PageIndex">Page Number</param>
        /// <param name="PageSize">Record of Page</param>
        /// <returns>BEService.DAL.DS_PartContent.PartContentDataTable</returns>
        public BEService.DAL.DS_PartContent.PartContentDataTable GetPartContentPage(string Whereclause, string OrderBy, int PageIndex, int PageSize)
        {
            try
            {
                BEService.DAL.DS_PartContentTableAdapters.PartContentTableAdapter adapter = new BEService.DAL.DS_PartContentTableAdapters.PartContentTableAdapter();
                // The where clause and order-by text are forwarded as strings for the adapter's
                // query to apply, unlike Search, which filters in memory with DataTable.Select
                // syntax; nothing here checks PageIndex or PageSize.
                return adapter.GetPartContentPage(Whereclause, OrderBy, PageIndex, PageSize);
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message,
                                                    "TalneTixDAL",
                                                    "Admin",
                                                    ex.Number,
                                                    ex.StackTrace,
                                                    this.ToString(),
                                                    "Page management");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }
        #endregion

        #region Fucntion
        /// <summary>
        /// Update data in PartContent table
        /// </summary>
        /// <param name="dt_PartContent">PartContent Value to Update</param>
        /// <returns></returns>
        public bool UpdatePartContent(BEService.DAL.DS_PartContent.PartContentDataTable dt_PartContent)
        {
            // Starts false so that zero affected rows returns false instead of raising an error.
            bool blnReturn = false;
            try
            {
                BEService.DAL.DS_PartContentTableAdapters.PartContentTableAdapter adapter = new BEService.DAL.DS_PartContentTableAdapters.PartContentTableAdapter();

                // The adapter's table Update walks the table and sends each row's pending insert,
                // update or delete according to its RowState, returning the total rows affected;
                // for instance one added row and one modified row give 2, hence true, while an
                // unchanged table gives 0 and false.
                if (adapter.Update(dt_PartContent) > 0)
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
                                                    "Page management");
                throw new TalneTix.MyDALException(ex.Message);
            }
            return blnReturn;
        }

        /// <summary>
        /// Delete data in PartContent table
        /// </summary>
        /// <param name="ID">PartContent ID To Delete</param>
        /// <returns></returns>
        public bool Delete(int ID)
        {
            bool blnReturn = false;
            try
            {
                BEService.DAL.DS_PartContentTableAdapters.PartContentTableAdapter adapter = new BEService.DAL.DS_PartContentTableAdapters.PartContentTableAdapter();
                // Success means the adapter reports at least one deleted row; a count of 0 returns
                // false without an exception.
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
                                                    "Page management");
                throw new TalneTix.MyDALException(ex.Message);
            }
            return blnReturn;
        }
        /// <summary>
        /// Insert data in PartContent table
        /// </summary>
        /// <param name="partID">partID</param>
        /// <param name="controlID">controlID</param>
        /// <param name="indexOrder">indexOrder</param>
        /// <returns></returns>
        public bool Insert(int partID, int controlID, int indexOrder)
        {
            bool blnReturn = false;
            try
            {
                BEService.DAL.DS_PartContentTableAdapters.PartContentTableAdapter adapter = new BEService.DAL.DS_PartContentTableAdapters.PartContentTableAdapter();
                // The three values go to the adapter positionally, so partID, controlID and
                // indexOrder must keep this order. Success is an insert count above zero.
                if (adapter.Insert(partID, controlID, indexOrder) > 0)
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
                                                    "Page management");
                throw new TalneTix.MyDALException(ex.Message);
            }
            return blnReturn;
        }
        /// <summary>
        /// Update data in PartContent table
        /// </summary>
        /// <param name="IndexOrder">IndexOrder</param>
        /// <param name="ID">ID to Update</param>
        /// <returns></returns>
        public bool Update(int IndexOrder, int ID)
        {
            bool blnReturn = false;
            try
            {
                BEService.DAL.DS_PartContentTableAdapters.PartContentTableAdapter adapter = new BEService.DAL.DS_PartContentTableAdapters.PartContentTableAdapter();

                // This overload passes just two values, IndexOrder and ID, while the FAQ and
                // Rights Update methods pass their ID twice; success is one or more rows updated.
                if (adapter.Update(IndexOrder, ID) > 0)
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
                                                    "Page management");
                throw new TalneTix.MyDALException(ex.Message);
            }
            return blnReturn;
        }
        #endregion

        #region Search

        /// <summary>
        /// Search data from PartContent table
        /// </summary>
        /// <param name="FilterExpression">Where</param>
        /// <param name="SortExpression">Order By</param>
        /// <returns>BEService.DAL.DS_PartContent.PartContentDataTable</returns>
        public BEService.DAL.DS_PartContent.PartContentDataTable Search(string FilterExpression, string SortExpression)
        {
            System.Data.DataRow[] foundRows = null;
            try
            {
                BEService.DAL.DS_PartContentTableAdapters.PartContentTableAdapter adapter = new BEService.DAL.DS_PartContentTableAdapters.PartContentTableAdapter();
                // Loads every PartContent row first and only then filters and sorts in memory, so
                // the expressions use DataColumn expression syntax; a null or empty filter keeps
                // all rows, and a bad expression raises a non-SQL exception that skips the catch
                // and is not logged.
                foundRows = adapter.GetAllPartContent().Select(FilterExpression, SortExpression);

                // An empty PartContent table with the same schema collects the matches, so the
                // result is separate from the fetched table.
                BEService.DAL.DS_PartContent.PartContentDataTable dt = new BEService.DAL.DS_PartContent.PartContentDataTable();

                for (int i = 0; i < foundRows.Length; i++)
                {
                    // Copying by ItemArray keeps column order because both tables share one typed
                    // schema; the copies are new rows in Added state, so UpdatePartContent would
                    // treat them as inserts.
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
                                                    "Page management");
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
            // Used by every log call in this class as the class name.
            return "PartContent";
        }
        #region Get data Page

        /// <summary>
        /// Get Page From PartContent Table
        /// </summary>
        /// <param name="pageIndex">Page Number</param>
        /// <param name="pageSize">Page Size</param>
        /// <param name="totalCount">Total Record</param>
        /// <returns>BEService.DAL.DS_PartContent.PartContentDataTable</returns>
        public BEService.DAL.DS_PartContent.PartContentDataTable GetPage(int pageIndex, int pageSize,
                                                        out int totalCount)
        {
            try
            {
                // The typed table supplies the PartContent column schema before rows are loaded
                // into it.
                BEService.DAL.DS_PartContent.PartContentDataTable dtList = new BEService.DAL.DS_PartContent.PartContentDataTable();
                // The table name is passed as a literal, so renaming the table means changing this
                // string. GetPaging fills totalCount through its out parameter, and Load reads the
                // returned rows into dtList, matching columns by name. If a SqlException is
                // thrown, the method exits by the rethrow below, so callers never reach code that
                // reads totalCount.
                dtList.Load(CustomQueries.GetPaging("PartContent", pageIndex, pageSize, out totalCount));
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
                                                    "Page management");
                // A failure here may come from CustomQueries or from Load rather than from an
                // adapter, but it is logged under the same class name and category.
                throw new TalneTix.MyDALException(ex.Message);
            }
        }

        #endregion
    }
}
