/*
 * Maps the FAQDetails table to a typed table and offers parameterised reads, numbered pages and
 * writes for it. Each method builds one SQL statement and hands it, with its parameters, to the
 * base adapter's Fill, Execute or UpdateTable.
 */
namespace BEService.DAL
{
	/// <summary>Typed DataSet of the questions and answers, by section and language (table FAQDetails).</summary>
	[System.ComponentModel.DesignerCategory("code")]
	public partial class DS_FAQDetails : System.Data.DataSet
	{
		public class FAQDetailsDataTable : TypedTable
		{
			public FAQDetailsDataTable() : base("FAQDetails", "ID:identity,SectionID:byte,Question,Answer,AddedDate:DateTime,Notes,LanguageID:byte") { }
		}
	}
}

namespace BEService.DAL.DS_FAQDetailsTableAdapters
{
	/// <summary>The page methods return the rows numbered SartRow..EndRow (from 1, by ID) of the selection.</summary>
	public class FAQDetailsTableAdapter : TableAdapterBase
	{
		public virtual DS_FAQDetails.FAQDetailsDataTable GetAllFAQ()
		{
			return this.Fill(new DS_FAQDetails.FAQDetailsDataTable(), "SELECT * FROM FAQDetails ORDER BY ID");
		}

		/// <summary>
		/// ID is the identity key, so this returns at most one row.
		/// </summary>
		public virtual DS_FAQDetails.FAQDetailsDataTable GetlFAQByID(int ID)
		{
			return this.Fill(new DS_FAQDetails.FAQDetailsDataTable(), "SELECT * FROM FAQDetails WHERE ID = @ID", "@ID", ID);
		}

		public virtual DS_FAQDetails.FAQDetailsDataTable GetFAQByLanguage(byte LanguageID)
		{
			return this.Fill(new DS_FAQDetails.FAQDetailsDataTable(), "SELECT * FROM FAQDetails WHERE LanguageID = @LanguageID ORDER BY ID", "@LanguageID", LanguageID);
		}

		public virtual DS_FAQDetails.FAQDetailsDataTable GetFAQPage(int PageSize, int SartRow, int EndRow)
		{
			// A row's number is the count of rows whose ID is not above its own. With IDs 3, 7, 9
			// and 12, SartRow 2 and EndRow 3 return rows 7 and 9. Numbering stays dense, so gaps
			// in ID never leave short pages.
			return this.Fill(new DS_FAQDetails.FAQDetailsDataTable(),
				"SELECT * FROM FAQDetails WHERE (SELECT COUNT(*) FROM FAQDetails f2 WHERE f2.ID <= FAQDetails.ID) BETWEEN @SartRow AND @EndRow ORDER BY ID",
				"@SartRow", SartRow, "@EndRow", EndRow);
		}

		public virtual DS_FAQDetails.FAQDetailsDataTable GetFAQPageByLanguage(int PageSize, int SartRow, int EndRow, byte LanguageID)
		{
			// Both the outer filter and the counting subquery are limited to the language, so
			// numbering starts again at 1 within each language.
			return this.Fill(new DS_FAQDetails.FAQDetailsDataTable(),
				"SELECT * FROM FAQDetails WHERE LanguageID = @LanguageID AND (SELECT COUNT(*) FROM FAQDetails f2 WHERE f2.LanguageID = @LanguageID AND f2.ID <= FAQDetails.ID) BETWEEN @SartRow AND @EndRow ORDER BY ID",
				"@LanguageID", LanguageID, "@SartRow", SartRow, "@EndRow", EndRow);
		}

		public virtual int Update(DS_FAQDetails.FAQDetailsDataTable dataTable)
		{
			// Writes the table's changes back to FAQDetails through the base adapter.
			return this.UpdateTable(dataTable, "FAQDetails");
		}

		public virtual int Insert(byte SectionID, string Question, string Answer, System.DateTime AddedDate, string Notes, byte LanguageID)
		{
			return this.Execute("INSERT INTO FAQDetails (SectionID, Question, Answer, AddedDate, Notes, LanguageID) VALUES (@SectionID, @Question, @Answer, @AddedDate, @Notes, @LanguageID)",
				"@SectionID", SectionID, "@Question", Question, "@Answer", Answer, "@AddedDate", AddedDate, "@Notes", Notes, "@LanguageID", LanguageID);
		}

		public virtual int Update(byte SectionID, string Question, string Answer, System.DateTime AddedDate, string Notes, byte LanguageID, int Original_ID, int ID)
		{
			// The row is found by Original_ID, and SectionID, the texts and the date are all
			// overwritten together, so pass the current values of any fields that are not meant to
			// change.
			return this.Execute("UPDATE FAQDetails SET SectionID = @SectionID, Question = @Question, Answer = @Answer, AddedDate = @AddedDate, Notes = @Notes, LanguageID = @LanguageID WHERE ID = @Original_ID",
				"@SectionID", SectionID, "@Question", Question, "@Answer", Answer, "@AddedDate", AddedDate, "@Notes", Notes, "@LanguageID", LanguageID, "@Original_ID", Original_ID);
		}

		public virtual int Delete(int Original_ID)
		{
			// Removes only the row with that key; a missing ID deletes nothing.
			return this.Execute("DELETE FROM FAQDetails WHERE ID = @Original_ID", "@Original_ID", Original_ID);
		}
	}
}
