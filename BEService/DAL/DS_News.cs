/*
 * Maps the News table to a typed table and supplies reads by key, by language and by visibility.
 * It also offers numbered pages, a list of current items, and writes. Most methods are one
 * parameterised statement through the base adapter. The current-items method fetches every live
 * visible item of a language, then trims the list and each Description in memory. It returns the
 * table with no pending changes.
 */
namespace BEService.DAL
{
	/// <summary>Typed DataSet of the news items (table News; shown from StartDate to EndDate when Visable).</summary>
	[System.ComponentModel.DesignerCategory("code")]
	public partial class DS_News : System.Data.DataSet
	{
		public class NewsDataTable : TypedTable
		{
			public NewsDataTable() : base("News", "ID:identity,Title,Description,FullImage,ThumbImage,StartDate:DateTime,EndDate:DateTime,Visable:bool,LanguageID:byte") { }
		}
	}
}

namespace BEService.DAL.DS_NewsTableAdapters
{
	using System.Data;

	/// <summary>The page methods return the rows numbered SartRow..EndRow (from 1, by ID) of the selection.</summary>
	public class NewsTableAdapter : TableAdapterBase
	{
		public virtual DS_News.NewsDataTable GetAllNews()
		{
			return this.Fill(new DS_News.NewsDataTable(), "SELECT * FROM News ORDER BY ID");
		}

		/// <summary>
		/// Returns at most one row, since ID is the identity key.
		/// </summary>
		public virtual DS_News.NewsDataTable GetNewsByID(int ID)
		{
			return this.Fill(new DS_News.NewsDataTable(), "SELECT * FROM News WHERE ID = @ID", "@ID", ID);
		}

		public virtual DS_News.NewsDataTable GetNewsByLanguage(byte LanguageID)
		{
			return this.Fill(new DS_News.NewsDataTable(), "SELECT * FROM News WHERE LanguageID = @LanguageID ORDER BY ID", "@LanguageID", LanguageID);
		}

		public virtual DS_News.NewsDataTable GetNewsByVisabilaty(bool Visable)
		{
			return this.Fill(new DS_News.NewsDataTable(), "SELECT * FROM News WHERE Visable = @Visable ORDER BY ID", "@Visable", Visable);
		}

		/// <summary>
		/// The newest RowCount visible news of language LanguageID whose period includes today, each
		/// Description cut to CharCount characters.
		/// </summary>
		public virtual DS_News.NewsDataTable GetlNewsPageFilterByDateAndLanguage(byte LanguageID, byte RowCount, byte CharCount)
		{
			// A NULL EndDate means no end, and GETDATE reads the database server's clock. The
			// newest StartDate comes first, with the higher ID breaking ties. Rows past RowCount
			// are then removed from the end, so with 5 matches and RowCount 3 the two oldest go,
			// and RowCount 0 leaves none.
			DS_News.NewsDataTable table = this.Fill(new DS_News.NewsDataTable(),
				"SELECT * FROM News WHERE LanguageID = @LanguageID AND Visable = 1 AND StartDate <= GETDATE() AND (EndDate IS NULL OR EndDate >= GETDATE()) ORDER BY StartDate DESC, ID DESC",
				"@LanguageID", LanguageID);
			while (table.Rows.Count > RowCount) table.Rows.RemoveAt(table.Rows.Count - 1);
			foreach (DataRow row in table.Rows)
			{
				// A NULL Description reads as DBNull, which "as string" turns into null, so that
				// row is skipped. With CharCount 100, a 250-character text keeps its first 100
				// characters.
				string text = row["Description"] as string;
				if (text != null && text.Length > CharCount) row["Description"] = text.Substring(0, CharCount);
			}
			// Marks the shortened descriptions as unchanged, so the rows hold no pending edits
			// that a later Update call could write back.
			table.AcceptChanges();
			return table;
		}

		public virtual DS_News.NewsDataTable GetNewsByPage(int PageSize, int SartRow, int EndRow)
		{
			// Rows are numbered by counting those whose ID is not above their own, so SartRow 1
			// and EndRow 10 give the ten lowest IDs.
			return this.Fill(new DS_News.NewsDataTable(),
				"SELECT * FROM News WHERE (SELECT COUNT(*) FROM News n2 WHERE n2.ID <= News.ID) BETWEEN @SartRow AND @EndRow ORDER BY ID",
				"@SartRow", SartRow, "@EndRow", EndRow);
		}

		public virtual DS_News.NewsDataTable GetNewsPageByLanguage(int PageSize, int SartRow, int EndRow, byte LanguageID)
		{
			return this.Fill(new DS_News.NewsDataTable(),
				"SELECT * FROM News WHERE LanguageID = @LanguageID AND (SELECT COUNT(*) FROM News n2 WHERE n2.LanguageID = @LanguageID AND n2.ID <= News.ID) BETWEEN @SartRow AND @EndRow ORDER BY ID",
				"@LanguageID", LanguageID, "@SartRow", SartRow, "@EndRow", EndRow);
		}

		public virtual DS_News.NewsDataTable GetNewsPageByVisableLanguage(int PageSize, int SartRow, int EndRow, byte LanguageID, bool Visable)
		{
			// Counting uses the same language and Visable filter as the outer query, so numbering
			// restarts at 1 within each pair; with Visable false this pages the hidden items.
			return this.Fill(new DS_News.NewsDataTable(),
				"SELECT * FROM News WHERE LanguageID = @LanguageID AND Visable = @Visable AND (SELECT COUNT(*) FROM News n2 WHERE n2.LanguageID = @LanguageID AND n2.Visable = @Visable AND n2.ID <= News.ID) BETWEEN @SartRow AND @EndRow ORDER BY ID",
				"@LanguageID", LanguageID, "@Visable", Visable, "@SartRow", SartRow, "@EndRow", EndRow);
		}

		public virtual int Update(DS_News.NewsDataTable dataTable)
		{
			return this.UpdateTable(dataTable, "News");
		}

		public virtual int Insert(string Title, string Description, string FullImage, string ThumbImage, System.DateTime StartDate, System.DateTime EndDate, bool Visable, byte LanguageID)
		{
			return this.Execute("INSERT INTO News (Title, Description, FullImage, ThumbImage, StartDate, EndDate, Visable, LanguageID) VALUES (@Title, @Description, @FullImage, @ThumbImage, @StartDate, @EndDate, @Visable, @LanguageID)",
				"@Title", Title, "@Description", Description, "@FullImage", FullImage, "@ThumbImage", ThumbImage, "@StartDate", StartDate, "@EndDate", EndDate, "@Visable", Visable, "@LanguageID", LanguageID);
		}

		public virtual int Update(string Title, string Description, string FullImage, string ThumbImage, System.DateTime StartDate, System.DateTime EndDate, bool Visable, byte LanguageID, int Original_ID, int ID)
		{
			// Every column is overwritten and the row is matched by Original_ID. EndDate arrives
			// as a non-nullable DateTime, so this method always supplies a date for it.
			return this.Execute("UPDATE News SET Title = @Title, Description = @Description, FullImage = @FullImage, ThumbImage = @ThumbImage, StartDate = @StartDate, EndDate = @EndDate, Visable = @Visable, LanguageID = @LanguageID WHERE ID = @Original_ID",
				"@Title", Title, "@Description", Description, "@FullImage", FullImage, "@ThumbImage", ThumbImage, "@StartDate", StartDate, "@EndDate", EndDate, "@Visable", Visable, "@LanguageID", LanguageID, "@Original_ID", Original_ID);
		}

		public virtual int Delete(int Original_ID)
		{
			return this.Execute("DELETE FROM News WHERE ID = @Original_ID", "@Original_ID", Original_ID);
		}
	}
}
