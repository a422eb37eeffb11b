namespace BEService.DAL
{
	/// <summary>Typed DataSet of the site settings, one value per name and language (table Configuration).</summary>
	[System.ComponentModel.DesignerCategory("code")]
	public partial class DS_Config : System.Data.DataSet
	{
		public class ConfigurationDataTable : TypedTable
		{
			public ConfigurationDataTable() : base("Configuration", "ID:identity,Name,Value,LangID:byte") { }
		}
	}
}

namespace BEService.DAL.DS_ConfigTableAdapters
{
	public class ConfigurationTableAdapter : TableAdapterBase
	{
		public virtual DS_Config.ConfigurationDataTable GetAllConfigurations()
		{
			return this.Fill(new DS_Config.ConfigurationDataTable(), "SELECT * FROM Configuration ORDER BY ID");
		}

		public virtual DS_Config.ConfigurationDataTable GetConfigByID(byte ID)
		{
			return this.Fill(new DS_Config.ConfigurationDataTable(), "SELECT * FROM Configuration WHERE ID = @ID", "@ID", ID);
		}

		/// <summary>The value of the setting Name in language LangID, or null.</summary>
		public virtual object FillConfigByKey(string Name, byte LangID)
		{
			return this.Scalar("SELECT Value FROM Configuration WHERE Name = @Name AND LangID = @LangID", "@Name", Name, "@LangID", LangID);
		}

		public virtual int Insert(string Name, string Value, byte LangID)
		{
			return this.Execute("INSERT INTO Configuration (Name, Value, LangID) VALUES (@Name, @Value, @LangID)", "@Name", Name, "@Value", Value, "@LangID", LangID);
		}

		/// <summary>The key is an identity and stays as it is; ID is taken for the designer's signature only.</summary>
		public virtual int Update(string Name, string Value, byte ID, byte Original_ID)
		{
			return this.Execute("UPDATE Configuration SET Name = @Name, Value = @Value WHERE ID = @Original_ID", "@Name", Name, "@Value", Value, "@Original_ID", Original_ID);
		}

		public virtual int Delete(byte Original_ID)
		{
			return this.Execute("DELETE FROM Configuration WHERE ID = @Original_ID", "@Original_ID", Original_ID);
		}
	}
}
