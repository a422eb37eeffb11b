/*
 * Wraps the FAQ details table adapter so callers can read, page, search, insert, update and delete
 * FAQ rows without touching the adapter directly. Each data method builds a fresh adapter, makes
 * one call on it, and returns either the typed table the adapter gives back or a bool that is true
 * when the adapter reports at least one affected row. No state is kept between calls, so the
 * methods can be called in any order. Every data method catches only SqlException, writes it to
 * the error log under the "FAQ" category and rethrows it as MyDALException; any other exception
 * passes through unlogged.
 */
using System;
/// <summary>
/// CRUD actions for FAQ
/// </summary>

namespace BEService
{
    public class FAQ
    {
        /// <summary>
        /// Empty because nothing needs setting up: there are no fields, and each method creates the
        /// adapter it uses, so any instance can serve any call.
        /// </summary>
        public FAQ()
        {
        }

        #region GetData

        /// <summary>
        /// Get all data from FAQ table
        /// </summary>
        /// <returns>BEService.DAL.DS_FAQDetails.FAQDetailsDataTable</returns>
        public BEService.DAL.DS_FAQDetails.FAQDetailsDataTable GetAllFAQ()
        {
            try
            {
                // A new adapter for each call means no adapter state is shared between methods or
                // between calls.
                BEService.DAL.DS_FAQDetailsTableAdapters.FAQDetailsTableAdapter adapter = new BEService.DAL.DS_FAQDetailsTableAdapters.FAQDetailsTableAdapter();
                // The whole table is returned unfiltered; Search below calls the same adapter
                // query and then filters the result in memory.
                return adapter.GetAllFAQ();
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                // Only SqlException is caught here. The two fixed strings tag the log entry,
                // this.ToString() supplies the class name (the override at the bottom fixes it as
                // "FAQ"), and the last argument names the area; ex.Number and ex.StackTrace are
                // recorded only in this log entry.
                TalneTix.LogError.WriteToDataBase(ex.Message,
                                                    "TalneTixDAL",
                                                    "Admin",
                                                    ex.Number,
                                                    ex.StackTrace,
                                                    this.ToString(),
                                                    "FAQ");
                // The rethrown exception is built from the message text alone, so callers get the
                // message but not the SQL error number or stack trace; those survive only in the
                // log row written just before.
                throw new TalneTix.MyDALException(ex.Message);
            }
        }

        /// <summary>
        /// Get one record from FAQ table by ID
        /// </summary>
        /// <param name="ID">FAQ ID</param>
        /// <returns>BEService.DAL.DS_FAQDetails.FAQDetailsDataTable</returns>
        public BEService.DAL.DS_FAQDetails.FAQDetailsDataTable GetFAQByID(int ID)
        {
            try
            {
                BEService.DAL.DS_FAQDetailsTableAdapters.FAQDetailsTableAdapter adapter = new BEService.DAL.DS_FAQDetailsTableAdapters.FAQDetailsTableAdapter();
                // The adapter method is spelled GetlFAQByID and is called by that name. The result
                // is a table, not a row, so callers read the match out of its Rows; how many rows
                // come back is decided by the adapter's query.
                return adapter.GetlFAQByID(ID);
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message,
                                                    "TalneTixDAL",
                                                    "Admin",
                                                    ex.Number,
                                                    ex.StackTrace,
                                                    this.ToString(),
                                                    "FAQ");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }

        /// <summary>
        /// Get records from FAQ table by LanguageID
        /// </summary>
        /// <param name="ID">Language ID</param>
        /// <returns>BEService.DAL.DS_FAQDetails.FAQDetailsDataTable</returns>
        public BEService.DAL.DS_FAQDetails.FAQDetailsDataTable GetFAQByLanguage(byte ID)
        {
            try
            {
                BEService.DAL.DS_FAQDetailsTableAdapters.FAQDetailsTableAdapter adapter = new BEService.DAL.DS_FAQDetailsTableAdapters.FAQDetailsTableAdapter();
                // The language ID is a byte, so only values 0 to 255 can be passed; the value is
                // handed to the adapter unchanged.
                return adapter.GetFAQByLanguage(ID);
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message,
                                                    "TalneTixDAL",
                                                    "Admin",
                                                    ex.Number,
                                                    ex.StackTrace,
                                                    this.ToString(),
                                                    "FAQ");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }

        /// <summary>
        /// Get FAQ Page
        /// </summary>
        /// <param name="PageSize">Record of Page</param>
        /// <param name="SartRow">Start Record</param>
        /// <param name="EndRow">End Record</param>
        /// <returns>BEService.DAL.DS_FAQDetails.FAQDetailsDataTable</returns>
        public BEService.DAL.DS_FAQDetails.FAQDetailsDataTable GetFAQPage(int PageSize, int SartRow, int EndRow)
        {
            try
            {
                BEService.DAL.DS_FAQDetailsTableAdapters.FAQDetailsTableAdapter adapter = new BEService.DAL.DS_FAQDetailsTableAdapters.FAQDetailsTableAdapter();
                // All three paging values go to the adapter as given; nothing here checks that
                // EndRow is at least SartRow or that the values agree with PageSize.
                return adapter.GetFAQPage(PageSize, SartRow, EndRow);
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message,
                                                    "TalneTixDAL",
                                                    "Admin",
                                                    ex.Number,
                                                    ex.StackTrace,
                                                    this.ToString(),
                                                    "FAQ");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }

        /// <summary>
        /// Get FAQ Page by Language ID
        /// </summary>
        /// <param name="PageSize">Record of Page</param>
        /// <param name="SartRow">Start Record</param>
        /// <param name="EndRow">End Record</param>
        /// <param name="LanguageID">LanguageID</param>
        /// <returns>BEService.DAL.DS_FAQDetails.FAQDetailsDataTable</returns>
        public BEService.DAL.DS_FAQDetails.FAQDetailsDataTable GetFAQPageByLanguage(int PageSize, int SartRow, int EndRow, byte LanguageID)
        {
            try
            {
                BEService.DAL.DS_FAQDetailsTableAdapters.FAQDetailsTableAdapter adapter = new BEService.DAL.DS_FAQDetailsTableAdapters.FAQDetailsTableAdapter();
                // Works like GetFAQPage but also passes LanguageID as the fourth adapter argument;
                // the paging values are forwarded unchanged.
                return adapter.GetFAQPageByLanguage(PageSize, SartRow, EndRow, LanguageID);
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message,
                                                    "TalneTixDAL",
                                                    "Admin",
                                                    ex.Number,
                                                    ex.StackTrace,
                                                    this.ToString(),
                                                    "FAQ");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }
        #endregion

        #region Update

        /// <summary>
        /// Update data in FAQ table
        /// </summary>
        /// <param name="dt_FAQ">FAQ Value to Update</param>
        /// <returns></returns>
        public bool UpdateFAQ(BEService.DAL.DS_FAQDetails.FAQDetailsDataTable dt_FAQ)
        {
            // Starts false so that a call in which the adapter reports no affected rows returns
            // false rather than failing.
            bool blnReturn = false;
            try
            {
                BEService.DAL.DS_FAQDetailsTableAdapters.FAQDetailsTableAdapter adapter = new BEService.DAL.DS_FAQDetailsTableAdapters.FAQDetailsTableAdapter();

                // The table-based Update sends each row's pending change according to its RowState
                // (added rows inserted, modified rows updated, deleted rows deleted) and returns
                // the total rows affected. For example, a table with two modified rows and one
                // deleted row yields 3 and so true, while a table with no pending changes yields 0
                // and false.
                if (adapter.Update(dt_FAQ) > 0)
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
                                                    "FAQ");
                throw new TalneTix.MyDALException(ex.Message);
            }
            // Reached only when no SqlException was thrown, so false here means the adapter ran
            // but touched no rows.
            return blnReturn;
        }

        #endregion

        #region Delete

        /// <summary>
        /// Delete data in FAQ table
        /// </summary>
        /// <param name="ID">FAQ ID To Delete</param>
        /// <returns></returns>
        public bool Delete(int ID)
        {
            bool blnReturn = false;
            try
            {
                BEService.DAL.DS_FAQDetailsTableAdapters.FAQDetailsTableAdapter adapter = new BEService.DAL.DS_FAQDetailsTableAdapters.FAQDetailsTableAdapter();
                // Delete returns the adapter's affected-row count; a count of 0 gives false
                // without any exception, so callers must check the result to learn whether a row
                // was removed.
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
                                                    "FAQ");
                throw new TalneTix.MyDALException(ex.Message);
            }
            return blnReturn;
        }

        #endregion

        #region Insert
        /// <summary>
        /// Insert data in FAQ table
        /// </summary>
        /// <param name="SectionID">SectionID</param>
        /// <param name="Question">Question</param>
        /// <param name="Answer">Answer</param>
        /// <param name="AddedDate">AddedDate</param>
        /// <param name="Notes">Notes</param>
        /// <param name="LanguageID">LanguageID</param>
        /// <returns></returns>
        public bool Insert(byte SectionID, string Question, string Answer, DateTime AddedDate, string Notes, byte LanguageID)
        {
            bool blnReturn = false;
            try
            {
                BEService.DAL.DS_FAQDetailsTableAdapters.FAQDetailsTableAdapter adapter = new BEService.DAL.DS_FAQDetailsTableAdapters.FAQDetailsTableAdapter();
                // The six values go to the adapter in this positional order, and the insert counts
                // as successful when the adapter reports at least one row added. AddedDate is
                // stored as passed, not taken from the clock here.
                if (adapter.Insert(SectionID, Question, Answer, AddedDate, Notes, LanguageID) > 0)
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
                                                    "FAQ");
                throw new TalneTix.MyDALException(ex.Message);
            }
            return blnReturn;
        }
        #endregion

        #region Update

        /// <summary>
        /// Update data in FAQ table
        /// </summary>
        /// <param name="SectionID">SectionID</param>
        /// <param name="Question">Question</param>
        /// <param name="Answer">Answer</param>
        /// <param name="AddedDate">AddedDate</param>
        /// <param name="Notes">Notes</param>
        /// <param name="LanguageID">LanguageID</param>
        /// <param name="ID">ID to Update</param>
        /// <returns></returns>
        public bool Update(byte SectionID, string Question, string Answer, DateTime AddedDate, string Notes, byte LanguageID, int ID)
        {
            bool blnReturn = false;
            try
            {
                BEService.DAL.DS_FAQDetailsTableAdapters.FAQDetailsTableAdapter adapter = new BEService.DAL.DS_FAQDetailsTableAdapters.FAQDetailsTableAdapter();

                // ID fills both of the adapter's last two parameters, so both receive the same
                // value; the other fields go in the same order as in Insert.
                if (adapter.Update(SectionID, Question, Answer, AddedDate, Notes, LanguageID, ID, ID) > 0)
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
                                                    "FAQ");
                throw new TalneTix.MyDALException(ex.Message);
            }
            return blnReturn;
        }
        #endregion

        #region Search
        /// <summary>
        /// Search data from FAQ table
        /// </summary>
        /// <param name="FilterExpression">Where</param>
        /// <param name="SortExpression">Order By</param>
        /// <returns>BEService.DAL.DS_FAQDetails.FAQDetailsDataTable</returns>
        public BEService.DAL.DS_FAQDetails.FAQDetailsDataTable Search(string FilterExpression, string SortExpression)
        {
            System.Data.DataRow[] foundRows = null;
            try
            {
                BEService.DAL.DS_FAQDetailsTableAdapters.FAQDetailsTableAdapter adapter = new BEService.DAL.DS_FAQDetailsTableAdapters.FAQDetailsTableAdapter();
                // Reads the full table from the database, then filters and sorts it in memory with
                // DataTable.Select, so FilterExpression and SortExpression use DataColumn
                // expression syntax, not SQL. A null or empty filter selects all rows; a malformed
                // expression throws an expression exception that is not a SqlException and so
                // escapes the catch below without being logged.
                foundRows = adapter.GetAllFAQ().Select(FilterExpression, SortExpression);

                // A fresh typed table with the FAQ schema receives the copies, so the result is
                // detached from the table the adapter returned.
                BEService.DAL.DS_FAQDetails.FAQDetailsDataTable dt = new BEService.DAL.DS_FAQDetails.FAQDetailsDataTable();

                for (int i = 0; i < foundRows.Length; i++)
                {
                    // Each match is copied by its value array; the new rows enter the table in
                    // Added state, so passing this result to UpdateFAQ would send them as inserts.
                    // Column order matches because both tables are the same typed table class.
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
                                                    "FAQ");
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
            // This literal is what every log call in this class records as the class name, so
            // changing it changes the logged entries.
            return "FAQ";
        }
    }

   
}
