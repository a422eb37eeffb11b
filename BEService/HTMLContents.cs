/*
 * Gives page-management code read and write access to HTML content rows through the typed
 * dataset's table adapters. Nearly every method creates its own adapter, makes one query or
 * command call, and returns the resulting table or whether any row was affected. The class keeps
 * no state between calls, so calls need no particular order. A SqlException is logged under the
 * "Page Management" category with this class's ToString() name, then rethrown as
 * TalneTix.MyDALException carrying only the message; other exceptions pass through unlogged.
 */
using System.Data;
using System.Data.SqlClient;
using BEService.DAL.DS_HTMLContentsTableAdapters;

namespace BEService
{
    public class HTMLContents
    {

        public HTMLContents() { }

        public BEService.DAL.DS_HTMLContents.HTMLContentsDataTable GetAllHTMLContents()
        {
            try
            {
                HTMLContentsTableAdapter AdptHTML = new HTMLContentsTableAdapter();
                return AdptHTML.GetAllHTMLContents();

            }
            catch (SqlException ex)
            {
                // Logging comes first because the MyDALException thrown next carries only
                // ex.Message, so the error number and stack trace survive only in this log entry.
                TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Page Management");
                throw new TalneTix.MyDALException(ex.Message);

            }
        }

        /// <summary>
        /// Returns a table rather than a single row; an ID with no match gives an empty table, so
        /// callers check Rows.Count instead of catching an exception.
        /// </summary>
        public BEService.DAL.DS_HTMLContents.HTMLContentsDataTable GetHTMLContentsByID(int ID)
        {
            try
            {
                HTMLContentsTableAdapter AdptHTML = new HTMLContentsTableAdapter();
                return AdptHTML.GetHTMLContentsByID(ID);

            }
            catch (SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Page Management");
                throw new TalneTix.MyDALException(ex.Message);

            }
        }

        /// <summary>
        /// Matches on the part-content ID, not the row's own ID; UpdateContents relies on this same
        /// query to choose between updating and inserting.
        /// </summary>
        public BEService.DAL.DS_HTMLContents.HTMLContentsDataTable GetHTMLContentsByPartContentID(int ID)
        {
            try
            {
                HTMLContentsTableAdapter AdptHTML = new HTMLContentsTableAdapter();
                return AdptHTML.GetHTMLContentsByPartContentID(ID);
            }
            catch (SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Page Management");
                throw new TalneTix.MyDALException(ex.Message);

            }
        }

        /// <summary>
        /// Sends the pending added, modified and deleted rows of dt_HTMLContents through the
        /// adapter's commands; true means at least one row was written, and a table with no pending
        /// changes returns false.
        /// </summary>
        public bool UpdateHTMLContents(BEService.DAL.DS_HTMLContents.HTMLContentsDataTable dt_HTMLContents)
        {
            bool Flag = false;
            try
            {
                HTMLContentsTableAdapter AdptHTML = new HTMLContentsTableAdapter();
                if (AdptHTML.Update(dt_HTMLContents) > 0)
                    Flag = true;
            }
            catch (SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Page Management");
                throw new TalneTix.MyDALException(ex.Message);

            }
            return Flag;
        }
        /// <summary>
        /// True only if the delete command affected a row, so an ID that no longer exists returns
        /// false rather than throwing.
        /// </summary>
        public bool Delete(int ID)
        {
            bool Flag = false;
            try
            {
                HTMLContentsTableAdapter AdptHTML = new HTMLContentsTableAdapter();
                if (AdptHTML.Delete(ID) > 0)
                    Flag = true;
            }
            catch (SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Page Management");
                throw new TalneTix.MyDALException(ex.Message);

            }
            return Flag;
        }

        public bool Insert(int PartCintentID, string Title, string Description)
        {
            bool Flag = false;
            try
            {
                HTMLContentsTableAdapter AdptHTML = new HTMLContentsTableAdapter();
                if (AdptHTML.Insert(PartCintentID, Title, Description) > 0)
                    Flag = true;
            }
            catch (SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Page Management");
                throw new TalneTix.MyDALException(ex.Message);

            }
            return Flag;
        }

        public bool Update(int PartCintentID, string Title, string Description, int ID)
        {
            bool Flag = false;
            try
            {
                HTMLContentsTableAdapter AdptHTML = new HTMLContentsTableAdapter();
                // ID fills both trailing ID arguments of the adapter's Update; a false result
                // means no row matched that ID.
                if (AdptHTML.Update(PartCintentID, Title, Description, ID, ID) > 0)
                    Flag = true;
            }
            catch (SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Page Management");
                throw new TalneTix.MyDALException(ex.Message);

            }
            return Flag;
        }

        public bool UpdateStyle(int PartCintentID, string TitleStyle, string DescriptionStyle)
        {
            bool Flag = false;
            try
            {
                HTMLContentsStyleTableAdapter Adpt = new HTMLContentsStyleTableAdapter();
            }
            catch (SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Page Management");
                throw new TalneTix.MyDALException(ex.Message);

            }
            return Flag;
        }

        /// <summary>
        /// Acts as an upsert keyed by part-content ID: for ID 5 with an existing row, Title and
        /// Description are rewritten through UpdatePartContentHTML; with no row, a new one is
        /// inserted for 5.
        /// </summary>
        public bool UpdateContents(int PartContentID, string Title, string Description)
        {

            bool Flag = false;
            try
            {
                HTMLContentsTableAdapter Adpt = new HTMLContentsTableAdapter();
                BEService.DAL.DS_HTMLContents.HTMLContentsDataTable dt = Adpt.GetHTMLContentsByPartContentID(PartContentID);
                if (dt.Rows.Count > 0)
                {
                    if (Adpt.UpdatePartContentHTML(Title, Description, PartContentID) > 0)
                        Flag = true;
                }
                else
                {
                    // Reached only when the lookup found no row, so this path creates the first
                    // content for this part.
                    if (Adpt.Insert(PartContentID, Title, Description) > 0)
                        Flag = true;
                }
            }
            catch (SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Page Management");
                throw new TalneTix.MyDALException(ex.Message);

            }
            return Flag;
        }

        /// <summary>
        /// Loads every row, then filters and sorts in memory with DataTable.Select, so
        /// FilterExpression uses DataColumn expression syntax and SortExpression a column name
        /// optionally followed by ASC or DESC; a malformed expression raises a data expression
        /// exception, which is not a SqlException and so is neither logged nor wrapped.
        /// </summary>
        public BEService.DAL.DS_HTMLContents.HTMLContentsDataTable Search(string FilterExpression
        , string SortExpression)
        {
            System.Data.DataRow[] Rows = null;
            try
            {
                BEService.DAL.DS_HTMLContentsTableAdapters.HTMLContentsTableAdapter Adpt = new BEService.DAL.DS_HTMLContentsTableAdapters.HTMLContentsTableAdapter();
                Rows = Adpt.GetAllHTMLContents().Select(FilterExpression, SortExpression);
                BEService.DAL.DS_HTMLContents.HTMLContentsDataTable dtTable = new BEService.DAL.DS_HTMLContents.HTMLContentsDataTable();
                for (int i = 0; i < Rows.Length; i++)
                {
                    // Values are copied through ItemArray because each selected DataRow already
                    // belongs to the loaded table and cannot be added to another; the copies are
                    // in the Added state, not Unchanged.
                    dtTable.Rows.Add(Rows[i].ItemArray);
                }
                return dtTable;
            }
            catch (SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Page Management");
                throw new TalneTix.MyDALException(ex.Message);

            }
        }



        #region ToString Method
        /// <summary>
        /// This fixed name is passed as the source argument of every error log entry written by
        /// this class.
        /// </summary>
        public override string ToString()
        {
            return "HTMLContents";
        }
        #endregion
    }

}
