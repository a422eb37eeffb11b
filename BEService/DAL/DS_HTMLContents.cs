/*
 * Maps HTMLContents, the HTML blocks linked to a part content, to a typed table. It offers reads
 * by key or by part content, along with inserts, updates and deletes. Every method is one
 * parameterised statement run through the base adapter.
 */
namespace BEService.DAL
{
	/// <summary>Typed DataSet of the HTML blocks shown by a page's part contents (table HTMLContents).</summary>
	[System.ComponentModel.DesignerCategory("code")]
	public partial class DS_HTMLContents : System.Data.DataSet
	{
		public class HTMLContentsDataTable : TypedTable
		{
			public HTMLContentsDataTable() : base("HTMLContents", "ID:identity,PartContentID:int,Title,Description") { }
		}
	}
}

namespace BEService.DAL.DS_HTMLContentsTableAdapters
{
	public class HTMLContentsTableAdapter : TableAdapterBase
	{
		public virtual DS_HTMLContents.HTMLContentsDataTable GetAllHTMLContents()
		{
			return this.Fill(new DS_HTMLContents.HTMLContentsDataTable(), "SELECT * FROM HTMLContents ORDER BY ID");
		}

		public virtual DS_HTMLContents.HTMLContentsDataTable GetHTMLContentsByID(int ID)
		{
			return this.Fill(new DS_HTMLContents.HTMLContentsDataTable(), "SELECT * FROM HTMLContents WHERE ID = @ID", "@ID", ID);
		}

		public virtual DS_HTMLContents.HTMLContentsDataTable GetHTMLContentsByPartContentID(int PartContentID)
		{
			// A part content may own several blocks; they come back in ID order.
			return this.Fill(new DS_HTMLContents.HTMLContentsDataTable(), "SELECT * FROM HTMLContents WHERE PartContentID = @PartContentID ORDER BY ID", "@PartContentID", PartContentID);
		}

		public virtual int Update(DS_HTMLContents.HTMLContentsDataTable dataTable)
		{
			return this.UpdateTable(dataTable, "HTMLContents");
		}

		public virtual int Insert(int PartContentID, string Title, string Description)
		{
			return this.Execute("INSERT INTO HTMLContents (PartContentID, Title, Description) VALUES (@PartContentID, @Title, @Description)",
				"@PartContentID", PartContentID, "@Title", Title, "@Description", Description);
		}

		public virtual int Update(int PartContentID, string Title, string Description, int Original_ID, int ID)
		{
			// Because PartContentID is set along with the text, this can also move a block to
			// another part content; the row is matched by Original_ID.
			return this.Execute("UPDATE HTMLContents SET PartContentID = @PartContentID, Title = @Title, Description = @Description WHERE ID = @Original_ID",
				"@PartContentID", PartContentID, "@Title", Title, "@Description", Description, "@Original_ID", Original_ID);
		}

		/// <summary>Sets the text of the HTML block(s) of part content PartContentID.</summary>
		public virtual int UpdatePartContentHTML(string Title, string Description, int PartContentID)
		{
			// Rows are matched on PartContentID, not ID, so every block of that part content
			// receives the same Title and Description. When the part content has no blocks,
			// nothing changes.
			return this.Execute("UPDATE HTMLContents SET Title = @Title, Description = @Description WHERE PartContentID = @PartContentID",
				"@Title", Title, "@Description", Description, "@PartContentID", PartContentID);
		}

		public virtual int Delete(int Original_ID)
		{
			// Deletes by key only and leaves the part content itself untouched.
			return this.Execute("DELETE FROM HTMLContents WHERE ID = @Original_ID", "@Original_ID", Original_ID);
		}
	}

	/// <summary>Created by HTMLContents.UpdateStyle, which runs no query on it.</summary>
	public class HTMLContentsStyleTableAdapter : TableAdapterBase
	{
	}
}
