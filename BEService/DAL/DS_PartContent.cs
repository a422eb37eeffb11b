namespace BEService.DAL
{
	/// <summary>
	/// Typed DataSet of the controls placed in a page's parts (table PartContent: PartID is a Parts
	/// row, ControlID a Controls row, IndexOrder the position in the part).
	/// </summary>
	[System.ComponentModel.DesignerCategory("code")]
	public partial class DS_PartContent : System.Data.DataSet
	{
		public class PartContentDataTable : TypedTable
		{
			public PartContentDataTable() : base("PartContent", "ID:identity,PartID:int,ControlID:int,IndexOrder:int") { }
		}

		/// <summary>PartContent rows with their part's page and their control's name.</summary>
		public class VW_PartContentDataTable : TypedTable
		{
			public VW_PartContentDataTable() : base("VW_PartContent", "ID:int,PartID:int,ControlID:int,IndexOrder:int,PageID:int,ControlName") { }
		}
	}
}

namespace BEService.DAL.DS_PartContentTableAdapters
{
	public class PartContentTableAdapter : TableAdapterBase
	{
		public virtual DS_PartContent.PartContentDataTable GetAllPartContent()
		{
			return this.Fill(new DS_PartContent.PartContentDataTable(), "SELECT * FROM PartContent ORDER BY ID");
		}

		public virtual DS_PartContent.PartContentDataTable GetPartContentByID(int ID)
		{
			return this.Fill(new DS_PartContent.PartContentDataTable(), "SELECT * FROM PartContent WHERE ID = @ID", "@ID", ID);
		}

		/// <summary>Page PageIndex (from 0) of PageSize rows, through CustomQueries.GetPaging; Whereclause and OrderBy are SQL text.</summary>
		public virtual DS_PartContent.PartContentDataTable GetPartContentPage(string Whereclause, string OrderBy, int PageIndex, int PageSize)
		{
			int totalCount;
			DS_PartContent.PartContentDataTable table = new DS_PartContent.PartContentDataTable();
			using (System.Data.IDataReader reader = CustomQueries.GetPaging("PartContent", PageIndex, PageSize, Whereclause, OrderBy, out totalCount))
			{
				table.Load(reader);
			}
			return table;
		}

		public virtual int Update(DS_PartContent.PartContentDataTable dataTable)
		{
			return this.UpdateTable(dataTable, "PartContent");
		}

		public virtual int Insert(int PartID, int ControlID, int IndexOrder)
		{
			return this.Execute("INSERT INTO PartContent (PartID, ControlID, IndexOrder) VALUES (@PartID, @ControlID, @IndexOrder)",
				"@PartID", PartID, "@ControlID", ControlID, "@IndexOrder", IndexOrder);
		}

		public virtual int Update(int IndexOrder, int Original_ID)
		{
			return this.Execute("UPDATE PartContent SET IndexOrder = @IndexOrder WHERE ID = @Original_ID", "@IndexOrder", IndexOrder, "@Original_ID", Original_ID);
		}

		public virtual int Delete(int Original_ID)
		{
			return this.Execute("DELETE FROM PartContent WHERE ID = @Original_ID", "@Original_ID", Original_ID);
		}
	}

	public class VW_PartContentTableAdapter : TableAdapterBase
	{
		/// <summary>The contents of part PartID of page PageID, in order.</summary>
		public virtual DS_PartContent.VW_PartContentDataTable GetVWPartContent(int PageID, int PartID)
		{
			return this.Fill(new DS_PartContent.VW_PartContentDataTable(),
				"SELECT PartContent.ID, PartContent.PartID, PartContent.ControlID, PartContent.IndexOrder, Parts.PageID, Controls.Name AS ControlName FROM PartContent INNER JOIN Parts ON PartContent.PartID = Parts.ID LEFT JOIN Controls ON PartContent.ControlID = Controls.ID WHERE Parts.PageID = @PageID AND PartContent.PartID = @PartID ORDER BY PartContent.IndexOrder",
				"@PageID", PageID, "@PartID", PartID);
		}
	}
}
