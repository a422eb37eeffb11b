/*
 * Exposes the stored menu tree, with its pages, languages and styles, through thin wrappers over
 * several typed table adapters. Each call builds a new adapter, so this class holds no state
 * between calls and needs no call order of its own. Inserts and updates report success as a bool
 * from the affected-row count, while deletes report true whenever no SQL error occurs. Every
 * SqlException is logged under the "Menu" area with this class's name and rethrown as
 * MyDALException holding only the message; other exception types pass through untouched.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using Microsoft.Practices.EnterpriseLibrary.Data;
using BEService.DAL;
using TalneTix;
using BEService.DAL.DS_MenuTableAdapters;
namespace BEService
{
    public class MENU
    {
        public MENU()
        {

        }
        #region Adding to the menu page by page
        public bool Insert(int PageID, int Parent, int IndexOrder, bool enabled)
        {
            Boolean fresult = false;
            try
            {
                MenuTableAdapter table = new MenuTableAdapter();
                // Any positive affected-row count counts as success; a count of 0 returns false
                // without raising an exception.
                if (table.InsertMenu(PageID, Parent, IndexOrder, enabled) > 0)
                    fresult = true;
                else
                    fresult = false;
            }
            catch (SqlException ex)
            {
                // The log call runs first because the rethrown MyDALException drops the SQL error
                // number and stack trace.
                LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Menu");
                throw new MyDALException(ex.Message);
            }
            // Reached only when no SqlException occurred; fresult then holds the outcome of the
            // row-count check.
            return fresult;
        }
        #endregion

        #region Update the menu page by page
        public bool Update(Int32 ID, int PageID, int Parent, int IndexOrder, int Original_ID)
        {
            Boolean fresult = false;
            try
            {
                MenuTableAdapter table = new MenuTableAdapter();
                // The adapter receives Original_ID before ID, the reverse of this method's
                // parameter order, so positions must be matched with care when either signature
                // changes.
                if (table.Update(PageID, Parent, IndexOrder, Original_ID, ID) > 0)
                    fresult = true;
                else
                    fresult = false;
            }
            catch (SqlException ex)
            {
                LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Menu");
                throw new MyDALException(ex.Message);
            }
            return fresult;
        }
        #endregion

        public DS_Menu.MenuGetParentDataTable GetParentMenu()
        {
            try
            {
                MenuGetParentTableAdapter table = new MenuGetParentTableAdapter();
                // The parent rows come straight from the adapter's query with no filtering in this
                // method.
                return table.GetData();
            }
            catch (SqlException ex)
            {
                LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Menu");
                throw new MyDALException(ex.Message);
            }
        }

        public DS_Menu.MenuGetByIDsDataTable GetMenuByIDs(int ID, int lang_ID, int all)
        {
            try
            {
                MenuGetByIDsTableAdapter table = new MenuGetByIDsTableAdapter();
                // The all argument is forwarded unchanged as an int; what its values select is
                // decided by the adapter's query, not here.
                return table.GetData(ID, lang_ID, all);
            }
            catch (SqlException ex)
            {
                LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Menu");
                throw new MyDALException(ex.Message);
            }
        }

        public DS_Menu.Menu_PageDataTable GetNode(int ID, int lang_ID)
        {
            try
            {
                Menu_PageTableAdapter table = new Menu_PageTableAdapter();
                // A node is read through the Menu_Page adapter keyed by both menu ID and language,
                // so the same ID can return different rows per language.
                return table.GetData(ID, lang_ID);
            }
            catch (SqlException ex)
            {
                LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Menu");
                throw new MyDALException(ex.Message);
            }
        }


        #region Deletet the menu page by page
        public bool DeleteBYID(int ID)
        {
            try
            {
                MenuTableAdapter table = new MenuTableAdapter();
                // The adapter's result is discarded, so true is returned even when no row matched
                // ID; only a SqlException signals failure.
                table.DeleteMenu(ID);
                return true;
            }
            catch (SqlException ex)
            {
                LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Menu");
                throw new MyDALException(ex.Message);
            }
        }

        public bool CutBYID_(int ID)
        {
            try
            {
                MenuTableAdapter table = new MenuTableAdapter();
                // Calls DeleteMenu_Only rather than DeleteMenu; like DeleteBYID it returns true
                // however many rows were removed.
                table.DeleteMenu_Only(ID);
                return true;
            }
            catch (SqlException ex)
            {
                LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Menu");
                throw new MyDALException(ex.Message);
            }
        }

        /// <summary>
        /// Unlike Update, this goes through the Menu_Page adapter, carries the enabled flag and
        /// takes no original ID.
        /// </summary>
        public bool updateMenu(int PageID, int Parent, int IndexOrder, bool intenabled, int ID)
        {
            Boolean fresult = false;
            try
            {
                Menu_PageTableAdapter table = new Menu_PageTableAdapter();
                // As in Insert, a positive affected-row count gives true and 0 gives false.
                if (table.UpdateMenu(PageID, Parent, IndexOrder, intenabled, ID) > 0)
                    fresult = true;
                else
                    fresult = false;
            }
            catch (SqlException ex)
            {
                LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Menu");
                throw new MyDALException(ex.Message);
            }
            return fresult;
        }
        public DS_Menu.MenuDataTable GetLastMenuID()
        {
            try
            {
                MenuTableAdapter table = new MenuTableAdapter();
                // The adapter's GetLastMenuID query result is returned as a data table rather than
                // a single number, so callers must read the ID from its rows.
                return table.GetLastMenuID();
            }
            catch (SqlException ex)
            {
                LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Menu");
                throw new MyDALException(ex.Message);
            }
        }

        public DS_Menu.Menu1DataTable GetDataBYID(int ID)
        {
            try
            {
                Menu1TableAdapter table = new Menu1TableAdapter();
                // Reads through the Menu1 adapter, a separate table type from the Menu table used
                // by the insert and delete calls.
                return table.GetDataBy_ID(ID);
            }
            catch (SqlException ex)
            {
                LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Menu");
                throw new MyDALException(ex.Message);
            }
        }

        public void Reorder(int selected_id, int new_id, int samelevel)
        {
            try
            {
                MenuTableAdapter table = new MenuTableAdapter();
                // Nothing is returned, so callers learn of a failed reorder only through
                // MyDALException.
                table.ReOrder(selected_id, new_id, samelevel);

            }
            catch (SqlException ex)
            {
                LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Menu");
                throw new MyDALException(ex.Message);
            }
        }

        public void DecrementOrder(int selected_id)
        {
            try
            {
                MenuTableAdapter table = new MenuTableAdapter();
                // Like Reorder, this returns nothing; the adapter's outcome is not inspected.
                table.DecrementOrderby1(selected_id);
            }
            catch (SqlException ex)
            {
                LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Menu");
                throw new MyDALException(ex.Message);
            }
        }

        public int SwapIndexOrder(int currentid, int swapid)
        {
            try
            {
                Menu_PageTableAdapter table = new Menu_PageTableAdapter();
                // The adapter's integer result is handed back unchanged for the caller to
                // interpret.
                return table.ReorderMenuIndex(currentid, swapid);
            }
            catch (SqlException ex)
            {
                LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Menu");
                throw new MyDALException(ex.Message);
            }
        }

        public void ChangeIndexOrder(int ID, int up)
        {
            try
            {
                Menu_PageTableAdapter table = new Menu_PageTableAdapter();
                // The up argument is forwarded as an int, so how a direction is encoded is fixed
                // by the adapter's query, not here.
                table.indexOrder(ID, up);
            }
            catch (SqlException ex)
            {
                LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Menu");
                throw new MyDALException(ex.Message);
            }
        }
        #endregion
        public DS_Menu.Page1DataTable GetHOMEID()
        {
            try
            {
                Page1TableAdapter table = new Page1TableAdapter();
                // The Page1 adapter's full result is returned with no filtering in this method.
                return table.GetData();
            }
            catch (SqlException ex)
            {
                LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Menu");
                throw new MyDALException(ex.Message);
            }
        }
        public DS_Menu.LanguageDataTable GetLanguages()
        {
            try
            {
                LanguageTableAdapter table = new LanguageTableAdapter();
                // Languages come back as a whole table for callers to pick from.
                return table.GetData();
            }
            catch (SqlException ex)
            {
                LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Menu");
                throw new MyDALException(ex.Message);
            }
        }

        public string GetMasterPageByID(int ID)
        {
            try
            {
                // Reuses the parent-menu adapter for a scalar master-page lookup rather than a
                // separate adapter.
                MenuGetParentTableAdapter table = new MenuGetParentTableAdapter();
                // The scalar result is converted to text; no result (null) becomes an empty string.
                return Convert.ToString(table.SelectMasterPageByID(ID));
            }
            catch (SqlException ex)
            {
                LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Menu");
                throw new MyDALException(ex.Message);
            }
        }



        public DS_Menu.StyleDataTable GetStyles()
        {
            try
            {
                StyleTableAdapter table = new StyleTableAdapter();
                // Styles are returned unfiltered, like the other lookup tables in this class.
                return table.GetData();
            }
            catch (SqlException ex)
            {
                LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Menu");
                throw new MyDALException(ex.Message);
            }
        }
        #region ToString()

        /// <summary>
        /// override the specified to string object to identfy the file
        /// </summary>
        /// <returns>return a string.</returns>
        public override string ToString()
        {
            // This name is the source tag every log call in this class passes, so changing it
            // changes how logged menu errors are attributed.
            return "MENU";
        }

        #endregion
    }
}
