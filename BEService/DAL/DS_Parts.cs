namespace BEService.DAL
{
	/// <summary>Typed DataSet of the parts (content areas) of a page (table Parts).</summary>
	[System.ComponentModel.DesignerCategory("code")]
	public partial class DS_Parts : System.Data.DataSet
	{
		public class PartsDataTable : TypedTable
		{
			public PartsDataTable() : base("Parts", "ID:identity,PageID:int,Name") { }
		}
	}
}

namespace BEService.DAL.DS_PartsTableAdapters
{
	public class PartsTableAdapter : TableAdapterBase
	{
		/// <summary>Deletes the parts of page PageID with their part contents and HTML blocks; returns the rows deleted in all three tables.</summary>
		public virtual int DeleteByPageID(int PageID)
		{
			return this.Execute("DELETE FROM HTMLContents WHERE PartContentID IN (SELECT PartContent.ID FROM PartContent INNER JOIN Parts ON PartContent.PartID = Parts.ID WHERE Parts.PageID = @PageID); "
				+ "DELETE FROM PartContent WHERE PartID IN (SELECT ID FROM Parts WHERE PageID = @PageID); "
				+ "DELETE FROM Parts WHERE PageID = @PageID", "@PageID", PageID);
		}
	}
}
