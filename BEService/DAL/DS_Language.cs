/*
 * Maps the Language table, an ID plus a short Name, to a typed table and supplies lookups by key
 * and by name, along with edits. IDs are bytes here, matching the byte LanguageID and LangID
 * parameters used for the other tables.
 */
namespace BEService.DAL
{
	/// <summary>Typed DataSet of the site languages (table Language; Name holds the short name, e.g. 'En', 'Ar').</summary>
	[System.ComponentModel.DesignerCategory("code")]
	public partial class DS_Language : System.Data.DataSet
	{
		public class LanguageDataTable : TypedTable
		{
			public LanguageDataTable() : base("Language", "ID:identity,Name") { }
		}
	}
}

namespace BEService.DAL.DS_LanguageTableAdapters
{
	public class LanguageTableAdapter : TableAdapterBase
	{
		public virtual DS_Language.LanguageDataTable GetAllLanguages()
		{
			return this.Fill(new DS_Language.LanguageDataTable(), "SELECT ID, Name FROM Language ORDER BY ID");
		}

		public virtual DS_Language.LanguageDataTable GetLanguageByID(byte ID)
		{
			return this.Fill(new DS_Language.LanguageDataTable(), "SELECT ID, Name FROM Language WHERE ID = @ID", "@ID", ID);
		}

		public virtual object GetLangIDByName(string Name)
		{
			// Returns the ID boxed as an object, or null when no language has that Name, so check
			// for null before converting.
			return this.Scalar("SELECT ID FROM Language WHERE Name = @Name", "@Name", Name);
		}

		public virtual int Update(DS_Language.LanguageDataTable dataTable)
		{
			return this.UpdateTable(dataTable, "Language");
		}

		public virtual int Insert(string Name)
		{
			return this.Execute("INSERT INTO Language (Name) VALUES (@Name)", "@Name", Name);
		}

		public virtual int Update(string Name, byte ID, byte Original_ID)
		{
			// Only Name changes; the row is found by Original_ID.
			return this.Execute("UPDATE Language SET Name = @Name WHERE ID = @Original_ID", "@Name", Name, "@Original_ID", Original_ID);
		}

		public virtual int Delete(byte Original_ID)
		{
			return this.Execute("DELETE FROM Language WHERE ID = @Original_ID", "@Original_ID", Original_ID);
		}
	}
}
