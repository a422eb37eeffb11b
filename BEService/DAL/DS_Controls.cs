namespace BEService.DAL
{
	/// <summary>Typed DataSet of the back office controls a right is given on (table Controls).</summary>
	[System.ComponentModel.DesignerCategory("code")]
	public partial class DS_Controls : System.Data.DataSet
	{
		public class ControlsDataTable : TypedTable
		{
			public ControlsDataTable() : base("Controls", "ID:identity,Name") { }
		}
	}
}

namespace BEService.DAL.DS_ControlsTableAdapters
{
	public class ControlsTableAdapter : TableAdapterBase
	{
		public virtual DS_Controls.ControlsDataTable GetAll()
		{
			return this.Fill(new DS_Controls.ControlsDataTable(), "SELECT ID, Name FROM Controls ORDER BY Name");
		}
	}
}
