/*
 * Declares the typed tables for pages and related pages, and an adapter that reads, inserts,
 * updates and deletes Page rows. Every query is parameterized SQL run through the TableAdapterBase
 * helpers Fill, Scalar and Execute, and each read fills a newly created table.
 */
namespace BEService.DAL
{
	/// <summary>Typed DataSet of the site's pages (table Page).</summary>
	[System.ComponentModel.DesignerCategory("code")]
	public partial class DS_Pages : System.Data.DataSet
	{
		public class PageDataTable : TypedTable
		{
			public PageDataTable() : base("Page", "ID:identity,RelationKey,Name,Title,Description,Keywords,Style,AddHeadTag,LangID:int,Image") { }
		}

		public class RelatedPageDataTable : TypedTable
		{
			public RelatedPageDataTable() : base("RelatedPage", "ID:int,Name,RelationKey") { }
		}
	}
}

namespace BEService.DAL.DS_PagesTableAdapters
{
	public class PageTableAdapter : TableAdapterBase
	{
		public virtual DS_Pages.PageDataTable GetPagesByID(int ID)
		{
			return this.Fill(new DS_Pages.PageDataTable(), "SELECT * FROM Page WHERE ID = @ID", "@ID", ID);
		}

		/// <summary>
		/// Returns the untyped value from Scalar, so callers must convert it. The query has no
		/// ORDER BY, so when several pages share a Name it does not fix which ID comes first.
		/// </summary>
		public virtual object SelectPageIDByName(string Name)
		{
			return this.Scalar("SELECT ID FROM Page WHERE Name = @Name", "@Name", Name);
		}

		public virtual int InsertPage(string RelationKey, string Name, string Title, string Keywords, string Description, string Style, string AddHeadTag, int LangID, string Image)
		{
			return this.Execute("INSERT INTO Page (RelationKey, Name, Title, Keywords, Description, Style, AddHeadTag, LangID, Image) VALUES (@RelationKey, @Name, @Title, @Keywords, @Description, @Style, @AddHeadTag, @LangID, @Image)",
				"@RelationKey", RelationKey, "@Name", Name, "@Title", Title, "@Keywords", Keywords, "@Description", Description, "@Style", Style, "@AddHeadTag", AddHeadTag, "@LangID", LangID, "@Image", Image);
		}

		/// <summary>
		/// Description comes before Keywords here, the reverse of InsertPage, so callers passing
		/// arguments by position must follow each signature. The row is matched by ID.
		/// </summary>
		public virtual int UpdatePage(string RelationKey, string Name, string Title, string Description, string Keywords, string Style, string AddHeadTag, int LangID, int ID, string Image)
		{
			return this.Execute("UPDATE Page SET RelationKey = @RelationKey, Name = @Name, Title = @Title, Description = @Description, Keywords = @Keywords, Style = @Style, AddHeadTag = @AddHeadTag, LangID = @LangID, Image = @Image WHERE ID = @ID",
				"@RelationKey", RelationKey, "@Name", Name, "@Title", Title, "@Description", Description, "@Keywords", Keywords, "@Style", Style, "@AddHeadTag", AddHeadTag, "@LangID", LangID, "@Image", Image, "@ID", ID);
		}

		public virtual int Delete(int ID)
		{
			// Only the Page row is deleted here. A page's parts, part contents and HTML blocks are
			// removed by PartsTableAdapter.DeleteByPageID.
			return this.Execute("DELETE FROM Page WHERE ID = @ID", "@ID", ID);
		}
	}
}
