/*
 * Wraps a typed Photos table adapter to read, insert, update, delete, search and page photo rows.
 * Each method builds its own adapter, so no state is kept between calls and no two calls share a
 * transaction. Reads return typed PhotosDataTable objects. Writes turn the adapter's affected-row
 * count into a bool that is true only when the count is above zero. Only SqlException is
 * intercepted; any other exception, such as a bad filter in Search, reaches the caller unchanged.
 */
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;

namespace BEService
{
    /// <summary>
    /// Summary description for Photos
    /// </summary>
    public class Photos
    {
        #region Constructor

        /// <summary>
        /// Unlike VELVIRA, errors are logged through WriteToDataBase under the user "Admin". The
        /// log entry gets the SQL error number, the stack trace, ToString() as the source and the
        /// fixed area "Photo Gallery". The rethrown MyDALException still carries only the message.
        /// </summary>
        public Photos()
        { }

        #endregion

        #region Photos

        /// <summary>
        /// Returns every photo row from the adapter's GetAllPhotos query; Search runs this same
        /// query before filtering in memory.
        /// </summary>
        public DAL.DS_Photos.PhotosDataTable GetAllPhotos()
        {
            try
            {
                DAL.DS_PhotosTableAdapters.PhotosTableAdapter taPhotos = new DAL.DS_PhotosTableAdapters.PhotosTableAdapter();
                return taPhotos.GetAllPhotos();
            }
            catch (SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Photo Gallery");
                throw new TalneTix.MyDALException(ex.Message);
            }            
        }

        /// <summary>
        /// An ID with no photo is not treated as an error here; whatever table the adapter returns
        /// is passed straight back.
        /// </summary>
        public DAL.DS_Photos.PhotosDataTable GetPhotoByID(int ID)
        {
            try
            {
                DAL.DS_PhotosTableAdapters.PhotosTableAdapter taPhotos = new DAL.DS_PhotosTableAdapters.PhotosTableAdapter();

                return taPhotos.GetPhotoByID(ID);
            }
            catch (SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Photo Gallery");
                throw new TalneTix.MyDALException(ex.Message);
            }            
        }

        public DAL.DS_Photos.PhotosDataTable GetPhotosByCategoryID(int categoryID)
        {
            try
            {
                DAL.DS_PhotosTableAdapters.PhotosTableAdapter taPhotos = new DAL.DS_PhotosTableAdapters.PhotosTableAdapter();

                return taPhotos.GetPhotosByCategoryID(categoryID);
            }
            catch (SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Photo Gallery");
                throw new TalneTix.MyDALException(ex.Message);
            }            
        }

        /// <summary>
        /// Sends every pending change in dt_Photos through the adapter's DataTable overload, which
        /// picks the insert, update or delete command for each row from its RowState. Unchanged
        /// rows are skipped, so a table with no edits gives 0 and false.
        /// </summary>
        public bool UpdatePhotos(DAL.DS_Photos.PhotosDataTable dt_Photos)
        {
            bool Result = false;
            try
            {

                DAL.DS_PhotosTableAdapters.PhotosTableAdapter taPhotos = new DAL.DS_PhotosTableAdapters.PhotosTableAdapter();

                if (taPhotos.Update(dt_Photos) > 0)
                    Result = true;
            }
            catch (SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Photo Gallery");
                throw new TalneTix.MyDALException(ex.Message);
            }
            return Result;
        }

        /// <summary>
        /// Deletes by key. An ID that matches no row affects 0 rows and returns false, so false
        /// means nothing was removed rather than a failure.
        /// </summary>
        public bool Delete(int ID)
        {
            bool Result = false;

            try
            {
                DAL.DS_PhotosTableAdapters.PhotosTableAdapter taPhotos = new DAL.DS_PhotosTableAdapters.PhotosTableAdapter();

                if (taPhotos.Delete(ID) > 0)
                    Result = true;
            }
            catch (SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Photo Gallery");
                throw new TalneTix.MyDALException(ex.Message);
            }

            return Result;
        }

        /// <summary>
        /// Adds one photo and reports only whether a row was written; the new row's ID is not
        /// returned.
        /// </summary>
        public bool Insert(string title, string fullImage, string thumbImage, int categoryID, string description)
        {
            bool Result = false;            
            
            try
            {
                DAL.DS_PhotosTableAdapters.PhotosTableAdapter taPhotos = new DAL.DS_PhotosTableAdapters.PhotosTableAdapter();

                if (taPhotos.Insert(title, fullImage, thumbImage, categoryID, description) > 0)                    
                    Result = true;                
            }
            catch (SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Photo Gallery");
                throw new TalneTix.MyDALException(ex.Message);
            }
            return Result;
        }

        public bool Update(string title, string fullImage, string thumbImage, int categoryID, string description, int ID)
        {
            bool Result = false;

            try
            {
                DAL.DS_PhotosTableAdapters.PhotosTableAdapter taPhotos = new DAL.DS_PhotosTableAdapters.PhotosTableAdapter();

                // ID fills two of the adapter's arguments, so through this method both always
                // carry the same value.
                if (taPhotos.Update(title, fullImage, thumbImage, categoryID, description, ID, ID) > 0)
                    Result = true;
            }
            catch (SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Photo Gallery");
                throw new TalneTix.MyDALException(ex.Message);
            }
            return Result;
        }

        /// <summary>
        /// Filters and sorts in memory rather than in SQL: all photos are loaded, then
        /// DataTable.Select applies FilterExpression in DataColumn expression syntax and
        /// SortExpression as column names with optional ASC or DESC. An empty filter keeps every
        /// row. A malformed expression makes Select throw an expression exception, which is not a
        /// SqlException and so is not logged here.
        /// </summary>
        public DAL.DS_Photos.PhotosDataTable Search(string FilterExpression, string SortExpression, byte langID)
        {
            DataRow[] Rows = null;

            try
            {
                DAL.DS_PhotosTableAdapters.PhotosTableAdapter taPhotos = new DAL.DS_PhotosTableAdapters.PhotosTableAdapter();

                Rows = taPhotos.GetAllPhotos().Select(FilterExpression, SortExpression);

                DAL.DS_Photos.PhotosDataTable dt_Result = new DAL.DS_Photos.PhotosDataTable();

                // A DataRow can belong to only one table, so each match is copied by value through
                // ItemArray. For example, a filter matching 2 of 10 rows yields a new 2-row table
                // in the sorted order, with both rows in the Added state.
                for (int i = 0; i < Rows.Length; i++)
                {
                    dt_Result.Rows.Add(Rows[i].ItemArray);

                }
                return dt_Result;
            }
            catch (SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Photo Gallery");
                throw new TalneTix.MyDALException(ex.Message);
            }            
        }

        /// <summary>
        /// Every error entry in this class records the value returned here through this.ToString(),
        /// so changing the string changes those log rows.
        /// </summary>
        public override string ToString()
        {
            return "Photos";
        }

        /// <summary>
        /// Get List of Photos Gallery.
        /// </summary>
        public DAL.DS_Photos.PhotosDataTable GetPage(int pageIndex, int pageSize, out int totalCount)
        {
            try
            {
                DAL.DS_Photos.PhotosDataTable dtResult = new DAL.DS_Photos.PhotosDataTable();
                // GetPaging receives the table name as text and sets totalCount itself; Load then
                // fills the typed table from the rows it yields, matching columns by name.
                dtResult.Load(CustomQueries.GetPaging("Photos", pageIndex, pageSize, out totalCount));
                return dtResult;
            }
            catch (SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Photo Gallery");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }
        #endregion
    }
}
