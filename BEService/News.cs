/*
 * Gives callers read and write access to news rows through the typed NewsTableAdapter. Every data
 * method creates its own adapter and makes a single call, so the class holds no state and calls
 * need no order. Reads return typed tables filtered by ID, language, visibility or a row range,
 * while writes report a bool that is true only when at least one row was affected. A SqlException
 * is logged under the "News" category with this class's ToString() name and rethrown as
 * TalneTix.MyDALException carrying only the message; other exceptions propagate unchanged. Search
 * is the one read that filters in memory instead of in the query.
 */
using System;
using BEService;
using System.Data.SqlClient;
using BEService.DAL.DS_NewsTableAdapters;

namespace BEService
{
public class News
{
    public News()
    {

    }
    #region Method
    public BEService.DAL.DS_News.NewsDataTable GetAllNews()
    {
        try
        {
            NewsTableAdapter Adpt = new NewsTableAdapter();
            return Adpt.GetAllNews();
        }
        catch (SqlException ex)
        {
            // The MyDALException keeps only the message, so the SQL error number and stack trace
            // are recorded only by this log call.
            TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "News");
            throw new TalneTix.MyDALException(ex.Message);
        }
    }

    /// <summary>
    /// The arguments are reordered for the adapter, which takes LanguageID first and then RowCount
    /// and CharCount; all three are bytes, so each is limited to 0 through 255.
    /// </summary>
    public BEService.DAL.DS_News.NewsDataTable GetNewsPageByLanguageAndTitle(byte RowCount, byte CharCount, byte LanguageID)
    {
        try
        {
            BEService.DAL.DS_NewsTableAdapters.NewsTableAdapter Adpt = new BEService.DAL.DS_NewsTableAdapters.NewsTableAdapter();
            return Adpt.GetlNewsPageFilterByDateAndLanguage(LanguageID, RowCount, CharCount);
        }
        catch (SqlException ex)
        {
            TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "News");
            throw new TalneTix.MyDALException(ex.Message);
        }

    }

    /// <summary>
    /// An ID with no matching news item gives an empty table rather than an exception.
    /// </summary>
    public BEService.DAL.DS_News.NewsDataTable GetNewsByID(Int32 ID)
    {
        try
        {
            NewsTableAdapter Adpt = new NewsTableAdapter();
            return Adpt.GetNewsByID(ID);
        }
        catch (SqlException ex)
        {
            TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "News");
            throw new TalneTix.MyDALException(ex.Message);
        }
    }

    public BEService.DAL.DS_News.NewsDataTable GetNewsByLanguage(byte ID)
    {
        try
        {
            NewsTableAdapter Adpt = new NewsTableAdapter();
            return Adpt.GetNewsByLanguage(ID);
        }
        catch (SqlException ex)
        {
            TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "News");
            throw new TalneTix.MyDALException(ex.Message);
        }
    }

    public BEService.DAL.DS_News.NewsDataTable GetNewsByVisable(Boolean Visable)
    {
        try
        {
            NewsTableAdapter Adpt = new NewsTableAdapter();
            return Adpt.GetNewsByVisabilaty(Visable);
        }
        catch (SqlException ex)
        {
            TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "News");
            throw new TalneTix.MyDALException(ex.Message);
        }
    }

    /// <summary>
    /// PageSize, SartRow and EndRow reach the query unchanged; how the row range and page size
    /// combine is decided by the query, not here.
    /// </summary>
    public BEService.DAL.DS_News.NewsDataTable GetNewsPage(int PageSize, int SartRow, int EndRow)
    {
        try
        {
            NewsTableAdapter Adpt = new NewsTableAdapter();
            return Adpt.GetNewsByPage(PageSize, SartRow, EndRow);
        }
        catch (SqlException ex)
        {
            TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "News");
            throw new TalneTix.MyDALException(ex.Message);
        }
    }

    public BEService.DAL.DS_News.NewsDataTable GetNewsPageByLanguage(int PageSize, int SartRow, int EndRow, byte LanguageID)
    {
        try
        {
            NewsTableAdapter Adpt = new NewsTableAdapter();
            return Adpt.GetNewsPageByLanguage(PageSize, SartRow, EndRow, LanguageID);
        }
        catch (SqlException ex)
        {
            TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "News");
            throw new TalneTix.MyDALException(ex.Message);
        }
    }

    /// <summary>
    /// Applies the paging arguments together with both the language and the visibility filter in
    /// one query call.
    /// </summary>
    public BEService.DAL.DS_News.NewsDataTable GetNewsPageByVisableLanguage(int PageSize, int SartRow, int EndRow, byte LanguageID, bool Visable)
    {
        try
        {
            NewsTableAdapter Adpt = new NewsTableAdapter();
            return Adpt.GetNewsPageByVisableLanguage(PageSize, SartRow, EndRow, LanguageID, Visable);
        }
        catch (SqlException ex)
        {
            TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "News");
            throw new TalneTix.MyDALException(ex.Message);
        }
    }

    /// <summary>
    /// Writes the pending added, modified and deleted rows of dt_News; returns false when the table
    /// holds no pending changes.
    /// </summary>
    public bool UpdateNews(BEService.DAL.DS_News.NewsDataTable dt_News)
    {
        bool Flag = false;
        try
        {
            NewsTableAdapter Adpt = new NewsTableAdapter();
            if (Adpt.Update(dt_News) > 0)
                Flag = true;
        }
        catch (SqlException ex)
        {
            TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "News");
            throw new TalneTix.MyDALException(ex.Message);

        }
        return Flag;
    }
    /// <summary>
    /// A false result means no row had that ID; it is reported as a result, not as an error.
    /// </summary>
    public bool Delete(int ID)
    {
        bool Flag = false;
        try
        {
            NewsTableAdapter Adpt = new NewsTableAdapter();
            if (Adpt.Delete(ID) > 0)
                Flag = true;
        }
        catch (SqlException ex)
        {
            TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "News");
            throw new TalneTix.MyDALException(ex.Message);
        }
        return Flag;
    }

    /// <summary>
    /// The eight values go to the adapter in the declared order, and the two dates are passed as
    /// given, with no comparison between StartDate and EndDete in this method.
    /// </summary>
    public bool Insert(string Title, string Description, string FullImage,
      string ThumbImage, DateTime StartDate, DateTime EndDete, bool Visable, byte LanguageID)
    {
        bool Flag = false;
        try
        {
            NewsTableAdapter Adpt = new NewsTableAdapter();
            if (Adpt.Insert(Title, Description, FullImage, ThumbImage, StartDate, EndDete, Visable, LanguageID) > 0)
                Flag = true;
        }
        catch (SqlException ex)
        {
            TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "News");
            throw new TalneTix.MyDALException(ex.Message);
        }
        return Flag;
    }

    public bool Update(string Title, string Description, string FullImage,
    string ThumbImage, DateTime StartDate, DateTime EndDete, bool Visable, byte LanguageID, int ID)
    {
        bool Flag = false;
        try
        {
            NewsTableAdapter Adpt = new NewsTableAdapter();
            // ID is supplied for both trailing ID arguments of the adapter's Update; true means a
            // row with that ID was rewritten.
            if (Adpt.Update(Title, Description, FullImage, ThumbImage, StartDate, EndDete, Visable, LanguageID, ID, ID) > 0)
                Flag = true;
        }
        catch (SqlException ex)
        {
            TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "News");
            throw new TalneTix.MyDALException(ex.Message);
        }
        return Flag;
    }

    /// <summary>
    /// Loads all news, then filters and sorts in memory with DataTable.Select, so FilterExpression
    /// uses DataColumn expression syntax and SortExpression a column name optionally followed by
    /// ASC or DESC; a malformed expression throws a data expression exception, which the
    /// SqlException handler does not catch.
    /// </summary>
    public BEService.DAL.DS_News.NewsDataTable Search(string FilterExpression, string SortExpression)
    {
        System.Data.DataRow[] Rows = null;
        try
        {
            BEService.DAL.DS_NewsTableAdapters.NewsTableAdapter Adpt = new BEService.DAL.DS_NewsTableAdapters.NewsTableAdapter();
            Rows = Adpt.GetAllNews().Select(FilterExpression, SortExpression);
            BEService.DAL.DS_News.NewsDataTable dtTable = new BEService.DAL.DS_News.NewsDataTable();
            for (int i = 0; i < Rows.Length; i++)
            {
                // Rows are copied by value through ItemArray because a DataRow cannot be added to
                // a second table; the copies carry the Added state.
                dtTable.Rows.Add(Rows[i].ItemArray);
            }
            return dtTable;
        }
        catch (SqlException ex)
        {
            TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "News");
            throw new TalneTix.MyDALException(ex.Message);
        }
    }


    #endregion

    #region ToString Method
    /// <summary>
    /// The fixed name is the source argument in each error log entry from this class.
    /// </summary>
    public override string ToString()
    {
        return "News";
    }
    #endregion

}
}
