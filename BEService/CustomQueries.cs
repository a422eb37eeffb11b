/*
 * Builds and runs ad hoc paged SELECT statements from a table name, an optional column list, a
 * filter and a sort. It also reports the filtered row count alongside the page. Every GetPaging
 * overload forwards to the six-argument one and passes null for the parts it lacks. That method
 * assembles the SQL text, gets the total through RecordCount and hands the page query to
 * ReturnQueryResult. A database error from either step surfaces as MyDALException carrying only
 * the message.
 */
using System;
using System.Text;
using System.Data.SqlClient;
using Microsoft.Practices.EnterpriseLibrary.Data;
using System.Data.Common;
using System.Data;

using Microsoft.Practices.EnterpriseLibrary.Caching;
using Microsoft.Practices.EnterpriseLibrary.Caching.Expirations;
public class CustomQueries
{
    /// <summary>
    /// Every member is static; the private constructor keeps the class from being instantiated.
    /// </summary>
    private CustomQueries() { }
    /// <summary>
    /// Application Level Paging
    /// </summary>
    public static IDataReader GetPaging(string tableName, int pageIndex, int pageSize, out int totalCount)
    {
        // When columns, filter and order are null, the query uses "*", has no WHERE and is ordered
        // by ID alone.
        return GetPaging(tableName, null, pageIndex, pageSize, null, null, out totalCount);
    }
    /// <summary>
    /// Application Level Paging
    /// </summary>
    public static IDataReader GetPaging(string tableName,
        int pageIndex, int pageSize, string whereClause, out int totalCount)
    {
        return GetPaging(tableName, null, pageIndex, pageSize, whereClause, null, out totalCount);
    }
    /// <summary>
    /// Application Level Paging
    /// </summary>
    public static IDataReader GetPaging(string tableName,
        int pageIndex, int pageSize, string whereClause, string orderBy, out int totalCount)
    {
        return GetPaging(tableName, null, pageIndex, pageSize, whereClause, orderBy, out totalCount);
    }
    /// <summary>
    /// Application Level Paging
    /// </summary>
    public static IDataReader GetPaging(string tableName, string columnCollection,
        int pageIndex, int pageSize, out int totalCount)
    {
        return GetPaging(tableName, columnCollection,
        pageIndex, pageSize, null, null, out totalCount);
    }
    /// <summary>
    /// Application Level Paging
    /// </summary>
    public static IDataReader GetPaging(string tableName, string columnCollection,
        int pageIndex, int pageSize, string whereClause, out int totalCount)
    {

        return GetPaging(tableName, columnCollection,
        pageIndex, pageSize, whereClause, null, out totalCount);
    }
    /// <summary>
    /// Application Level Paging 
    /// </summary>
    public static IDataReader GetPaging(string tableName, string columnCollection,
        int pageIndex, int pageSize, string whereClause, string orderBy, out int totalCount)
    {
        string columns = "*";
        string orderClause = string.Empty;
        string tableCriteria = string.Empty;
        string strouterWhereClause = string.Empty;


        // Null, empty and all-whitespace names are all rejected before any SQL is built.
        if (string.IsNullOrEmpty(tableName) || tableName.Trim().Length == 0)
        {
            throw new TalneTix.MyDALException("Must Supply Valid Table Name");
        }
        // pageIndex counts from zero. With pageSize 10 and pageIndex 2, maxRow is 20, so the first
        // 20 IDs in sort order are excluded and rows 21 to 30 come back. With pageIndex 0 no rows
        // are excluded.
        int maxRow = pageSize * pageIndex;
        if (!string.IsNullOrEmpty(columnCollection) && columnCollection.Trim().Length > 0)
            columns = columnCollection;
        if (!string.IsNullOrEmpty(whereClause) && whereClause.Trim().Length > 0)
        {
            tableCriteria = " WHERE " + whereClause;
            // The outer query already has a WHERE for the NOT IN test, so the filter is joined to
            // it with AND instead of opening a second WHERE.
            strouterWhereClause = " AND ";
        }
        // The given order comes first; ID, which is unique, only breaks its ties.
        if (!string.IsNullOrEmpty(orderBy) && orderBy.Trim().Length > 0)
            orderClause = orderBy + ", ";
        StringBuilder sqlQuery = new System.Text.StringBuilder();
        sqlQuery.AppendFormat("SELECT TOP {0} {1} FROM {2} ", pageSize, columns, tableName);
        sqlQuery.AppendFormat("Where ID NOT IN (SELECT TOP {0} ID FROM {1} ", maxRow, tableName);
        // The inner and outer queries share the same filter and ORDER BY, so the excluded IDs are
        // exactly the rows before the page.
        sqlQuery.AppendFormat(" {0} ORDER BY {1}ID)", tableCriteria, orderClause);
        sqlQuery.AppendFormat(" {0} {1} ORDER BY {2}ID ", strouterWhereClause, whereClause, orderClause);
        // The count uses the page's filter but no paging, which gives the total for a pager; it is
        // worked out before the page query runs.
        totalCount = RecordCount(string.Format("SELECT COUNT(*) FROM {0} {1}", tableName, tableCriteria));
        return ReturnQueryResult(sqlQuery.ToString());
    }
    private static int RecordCount(string querystr)
    {
        try
        {
            CacheManager cm = CacheFactory.GetCacheManager();
            // The cache key is the whole COUNT query text, so each table and filter pair is cached
            // on its own.
            if (cm.Contains(querystr))
            {
                return (int)cm.GetData(querystr);
            }
            else
            {
                Microsoft.Practices.EnterpriseLibrary.Data.Database db =
                DatabaseFactory.CreateDatabase();
                object ret = db.ExecuteScalar(CommandType.Text, querystr);
                // Kept a few seconds only, so that rows added or deleted since are counted.
                cm.Add(querystr, ret, CacheItemPriority.Normal, null, new AbsoluteTime(TimeSpan.FromSeconds(5)));
                return (int)ret;
            }

        }
        catch (SqlException ex)
        {
            throw new TalneTix.MyDALException(ex.Message);
        }
    }
    private static IDataReader ReturnQueryResult(string querystr)
    {
        try
        {
            Microsoft.Practices.EnterpriseLibrary.Data.Database db = DatabaseFactory.CreateDatabase();
            // The reader is returned open and unread; the caller owns it and must dispose it after
            // reading.
            return db.ExecuteReader(CommandType.Text, querystr);


        }
        catch (SqlException ex)
        {
            throw new TalneTix.MyDALException(ex.Message);
        }
    }
}
