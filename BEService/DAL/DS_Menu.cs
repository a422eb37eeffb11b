namespace BEService.DAL
{
	/// <summary>
	/// Typed DataSet of the site menu (table Menu: a tree of entries, each showing one Page; Parent is
	/// the ID of the parent entry, IndexOrder the position among its siblings) and its lookups.
	/// </summary>
	[System.ComponentModel.DesignerCategory("code")]
	public partial class DS_Menu : System.Data.DataSet
	{
		private const string MenuColumns = "ID:identity,PageID:int,Parent:int,IndexOrder:int,Enabled:bool";
		private const string MenuPageColumns = "ID:int,PageID:int,Parent:int,IndexOrder:int,Enabled:bool,Name,Title,RelationKey,LangID:int";

		public class MenuDataTable : TypedTable
		{
			public MenuDataTable() : base("Menu", MenuColumns) { }
		}

		public class Menu1DataTable : TypedTable
		{
			public Menu1DataTable() : base("Menu1", MenuColumns) { }
		}

		public class MenuGetParentDataTable : TypedTable
		{
			public MenuGetParentDataTable() : base("MenuGetParent", "ID:int,PageID:int,Parent:int,Name") { }
		}

		public class MenuGetByIDsDataTable : TypedTable
		{
			public MenuGetByIDsDataTable() : base("MenuGetByIDs", MenuPageColumns) { }
		}

		public class Menu_PageDataTable : TypedTable
		{
			public Menu_PageDataTable() : base("Menu_Page", MenuPageColumns) { }
		}

		public class Page1DataTable : TypedTable
		{
			public Page1DataTable() : base("Page1", "ID:int,Name,LangID:int,MenuID:int") { }
		}

		public class LanguageDataTable : TypedTable
		{
			public LanguageDataTable() : base("Language", "ID:int,Name") { }
		}

		public class StyleDataTable : TypedTable
		{
			public StyleDataTable() : base("Style", "ID:identity,Name,MasterPage") { }
		}
	}
}

namespace BEService.DAL.DS_MenuTableAdapters
{
	using System.Collections.Generic;
	using System.Data;

	/// <summary>Shared reads of one menu entry's fields.</summary>
	public abstract class MenuAdapterBase : TableAdapterBase
	{
		internal const string MenuPageSelect = "SELECT Menu.ID, Menu.PageID, Menu.Parent, Menu.IndexOrder, Menu.Enabled, Page.Name, Page.Title, Page.RelationKey, Page.LangID FROM Menu INNER JOIN Page ON Menu.PageID = Page.ID ";

		/// <summary>Parent or IndexOrder of the entry ID; null when there is no such entry or the field is NULL.</summary>
		protected int? Field(string column, int ID)
		{
			object value = this.Scalar("SELECT " + column + " FROM Menu WHERE ID = @ID", "@ID", ID);
			return value == null ? (int?)null : System.Convert.ToInt32(value);
		}

		/// <summary>Swaps the IndexOrder of two entries; returns the rows changed.</summary>
		protected int Swap(int ID, int otherID)
		{
			int? order = this.Field("IndexOrder", ID), other = this.Field("IndexOrder", otherID);
			if (order == null || other == null) return 0;
			return this.Execute("UPDATE Menu SET IndexOrder = @IndexOrder WHERE ID = @ID", "@IndexOrder", other, "@ID", ID)
				+ this.Execute("UPDATE Menu SET IndexOrder = @IndexOrder WHERE ID = @ID", "@IndexOrder", order, "@ID", otherID);
		}
	}

	public class MenuTableAdapter : MenuAdapterBase
	{
		public virtual int InsertMenu(int PageID, int Parent, int IndexOrder, bool Enabled)
		{
			return this.Execute("INSERT INTO Menu (PageID, Parent, IndexOrder, Enabled) VALUES (@PageID, @Parent, @IndexOrder, @Enabled)",
				"@PageID", PageID, "@Parent", Parent, "@IndexOrder", IndexOrder, "@Enabled", Enabled);
		}

		public virtual int Update(int PageID, int Parent, int IndexOrder, int Original_ID, int ID)
		{
			return this.Execute("UPDATE Menu SET PageID = @PageID, Parent = @Parent, IndexOrder = @IndexOrder WHERE ID = @Original_ID",
				"@PageID", PageID, "@Parent", Parent, "@IndexOrder", IndexOrder, "@Original_ID", Original_ID);
		}

		/// <summary>Deletes the entry and all entries below it; returns the rows deleted.</summary>
		public virtual int DeleteMenu(int ID)
		{
			List<int> ids = new List<int>();
			ids.Add(ID);
			for (int i = 0; i < ids.Count; i++)
			{
				foreach (DataRow row in this.Fill(new DataTable(), "SELECT ID FROM Menu WHERE Parent = @Parent", "@Parent", ids[i]).Rows)
				{
					int child = System.Convert.ToInt32(row[0]);
					if (!ids.Contains(child)) ids.Add(child);
				}
			}
			int count = 0;
			foreach (int id in ids)
				count += this.Execute("DELETE FROM Menu WHERE ID = @ID", "@ID", id);
			return count;
		}

		/// <summary>Deletes the entry alone; entries below it are left as they are.</summary>
		public virtual int DeleteMenu_Only(int ID)
		{
			return this.Execute("DELETE FROM Menu WHERE ID = @ID", "@ID", ID);
		}

		/// <summary>The entry added last.</summary>
		public virtual DS_Menu.MenuDataTable GetLastMenuID()
		{
			return this.Fill(new DS_Menu.MenuDataTable(), "SELECT TOP 1 * FROM Menu ORDER BY ID DESC");
		}

		/// <summary>
		/// Moves entry selected_id: when samelevel is nonzero it takes new_id's place under new_id's
		/// parent (new_id and the siblings after it move one down); otherwise it becomes the last
		/// child of new_id.
		/// </summary>
		public virtual int ReOrder(int selected_id, int new_id, int samelevel)
		{
			if (samelevel != 0)
			{
				int? parent = this.Field("Parent", new_id), order = this.Field("IndexOrder", new_id);
				if (parent == null || order == null) return 0;
				return this.Execute("UPDATE Menu SET IndexOrder = IndexOrder + 1 WHERE Parent = @Parent AND IndexOrder >= @IndexOrder AND ID <> @ID",
						"@Parent", parent, "@IndexOrder", order, "@ID", selected_id)
					+ this.Execute("UPDATE Menu SET Parent = @Parent, IndexOrder = @IndexOrder WHERE ID = @ID",
						"@Parent", parent, "@IndexOrder", order, "@ID", selected_id);
			}
			object last = this.Scalar("SELECT MAX(IndexOrder) FROM Menu WHERE Parent = @Parent AND ID <> @ID", "@Parent", new_id, "@ID", selected_id);
			return this.Execute("UPDATE Menu SET Parent = @Parent, IndexOrder = @IndexOrder WHERE ID = @ID",
				"@Parent", new_id, "@IndexOrder", (last == null ? 0 : System.Convert.ToInt32(last)) + 1, "@ID", selected_id);
		}

		/// <summary>Closes the gap the entry leaves: its siblings after it move one up (IndexOrder - 1).</summary>
		public virtual int DecrementOrderby1(int selected_id)
		{
			int? parent = this.Field("Parent", selected_id), order = this.Field("IndexOrder", selected_id);
			if (parent == null || order == null) return 0;
			return this.Execute("UPDATE Menu SET IndexOrder = IndexOrder - 1 WHERE Parent = @Parent AND IndexOrder > @IndexOrder",
				"@Parent", parent, "@IndexOrder", order);
		}
	}

	public class Menu1TableAdapter : TableAdapterBase
	{
		public virtual DS_Menu.Menu1DataTable GetDataBy_ID(int ID)
		{
			return this.Fill(new DS_Menu.Menu1DataTable(), "SELECT * FROM Menu WHERE ID = @ID", "@ID", ID);
		}
	}

	public class Menu_PageTableAdapter : MenuAdapterBase
	{
		/// <summary>The entry ID with its page, when the page is in language lang_ID.</summary>
		public virtual DS_Menu.Menu_PageDataTable GetData(int ID, int lang_ID)
		{
			return this.Fill(new DS_Menu.Menu_PageDataTable(), MenuPageSelect + "WHERE Menu.ID = @ID AND Page.LangID = @LangID", "@ID", ID, "@LangID", lang_ID);
		}

		public virtual int UpdateMenu(int PageID, int Parent, int IndexOrder, bool Enabled, int ID)
		{
			return this.Execute("UPDATE Menu SET PageID = @PageID, Parent = @Parent, IndexOrder = @IndexOrder, Enabled = @Enabled WHERE ID = @ID",
				"@PageID", PageID, "@Parent", Parent, "@IndexOrder", IndexOrder, "@Enabled", Enabled, "@ID", ID);
		}

		/// <summary>Swaps the IndexOrder of the two entries.</summary>
		public virtual int ReorderMenuIndex(int currentid, int swapid)
		{
			return this.Swap(currentid, swapid);
		}

		/// <summary>Moves the entry one place up among its siblings when up is positive, else one place down.</summary>
		public virtual int indexOrder(int ID, int up)
		{
			int? parent = this.Field("Parent", ID), order = this.Field("IndexOrder", ID);
			if (parent == null || order == null) return 0;
			object neighbour = this.Scalar(up > 0
				? "SELECT TOP 1 ID FROM Menu WHERE Parent = @Parent AND IndexOrder < @IndexOrder ORDER BY IndexOrder DESC"
				: "SELECT TOP 1 ID FROM Menu WHERE Parent = @Parent AND IndexOrder > @IndexOrder ORDER BY IndexOrder",
				"@Parent", parent, "@IndexOrder", order);
			return neighbour == null ? 0 : this.Swap(ID, System.Convert.ToInt32(neighbour));
		}
	}

	public class MenuGetParentTableAdapter : TableAdapterBase
	{
		/// <summary>Every entry with its page name, to choose a parent from.</summary>
		public virtual DS_Menu.MenuGetParentDataTable GetData()
		{
			return this.Fill(new DS_Menu.MenuGetParentDataTable(), "SELECT Menu.ID, Menu.PageID, Menu.Parent, Page.Name FROM Menu INNER JOIN Page ON Menu.PageID = Page.ID ORDER BY Page.Name");
		}

		/// <summary>The master page of the style of page ID (Page.Style holds a Style ID); null when there is none.</summary>
		public virtual object SelectMasterPageByID(int ID)
		{
			return this.Scalar("SELECT MasterPage FROM Style WHERE ID = (SELECT Style FROM Page WHERE ID = @ID)", "@ID", ID);
		}
	}

	public class MenuGetByIDsTableAdapter : TableAdapterBase
	{
		/// <summary>The entries under entry ID whose page is in language lang_ID, in order; disabled ones only when all is nonzero.</summary>
		public virtual DS_Menu.MenuGetByIDsDataTable GetData(int ID, int lang_ID, int all)
		{
			return this.Fill(new DS_Menu.MenuGetByIDsDataTable(), MenuAdapterBase.MenuPageSelect + "WHERE Menu.Parent = @Parent AND Page.LangID = @LangID AND (@All <> 0 OR Menu.Enabled = 1) ORDER BY Menu.IndexOrder",
				"@Parent", ID, "@LangID", lang_ID, "@All", all);
		}
	}

	public class Page1TableAdapter : TableAdapterBase
	{
		/// <summary>The home (root) page of each language: the page named 'Root' and its menu entry.</summary>
		public virtual DS_Menu.Page1DataTable GetData()
		{
			return this.Fill(new DS_Menu.Page1DataTable(), "SELECT Page.ID, Page.Name, Page.LangID, Menu.ID AS MenuID FROM Page LEFT JOIN Menu ON Menu.PageID = Page.ID WHERE Page.Name = 'Root' ORDER BY Page.LangID");
		}
	}

	public class LanguageTableAdapter : TableAdapterBase
	{
		public virtual DS_Menu.LanguageDataTable GetData()
		{
			return this.Fill(new DS_Menu.LanguageDataTable(), "SELECT ID, Name FROM Language ORDER BY ID");
		}
	}

	public class StyleTableAdapter : TableAdapterBase
	{
		public virtual DS_Menu.StyleDataTable GetData()
		{
			return this.Fill(new DS_Menu.StyleDataTable(), "SELECT ID, Name, MasterPage FROM Style ORDER BY Name");
		}
	}
}
