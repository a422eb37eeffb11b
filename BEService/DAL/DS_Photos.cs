/*
 * Declares the photo table and its adapter. The adapter reads photos all at once, by ID or by
 * category, writes single rows with parameterized SQL, and can save a whole edited table through
 * UpdateTable.
 */
namespace BEService.DAL
{
	/// <summary>Typed DataSet of the photo gallery (table Photos; CategoryID groups the photos).</summary>
	[System.ComponentModel.DesignerCategory("code")]
	public partial class DS_Photos : System.Data.DataSet
	{
		public class PhotosDataTable : TypedTable
		{
			public PhotosDataTable() : base("Photos", "ID:identity,Title,FullImage,ThumbImage,CategoryID:int,Description") { }
		}
	}
}

namespace BEService.DAL.DS_PhotosTableAdapters
{
	public class PhotosTableAdapter : TableAdapterBase
	{
		public virtual DS_Photos.PhotosDataTable GetAllPhotos()
		{
			return this.Fill(new DS_Photos.PhotosDataTable(), "SELECT * FROM Photos ORDER BY ID");
		}

		public virtual DS_Photos.PhotosDataTable GetPhotoByID(int ID)
		{
			return this.Fill(new DS_Photos.PhotosDataTable(), "SELECT * FROM Photos WHERE ID = @ID", "@ID", ID);
		}

		public virtual DS_Photos.PhotosDataTable GetPhotosByCategoryID(int CategoryID)
		{
			return this.Fill(new DS_Photos.PhotosDataTable(), "SELECT * FROM Photos WHERE CategoryID = @CategoryID ORDER BY ID", "@CategoryID", CategoryID);
		}

		public virtual int Update(DS_Photos.PhotosDataTable dataTable)
		{
			// Passes the whole edited table to UpdateTable with the database table name Photos,
			// rather than sending one statement per row.
			return this.UpdateTable(dataTable, "Photos");
		}

		public virtual int Insert(string Title, string FullImage, string ThumbImage, int CategoryID, string Description)
		{
			return this.Execute("INSERT INTO Photos (Title, FullImage, ThumbImage, CategoryID, Description) VALUES (@Title, @FullImage, @ThumbImage, @CategoryID, @Description)",
				"@Title", Title, "@FullImage", FullImage, "@ThumbImage", ThumbImage, "@CategoryID", CategoryID, "@Description", Description);
		}

		/// <summary>
		/// Writes all five data columns of the row whose ID equals Original_ID. The identity column
		/// is never set, so a photo keeps its ID.
		/// </summary>
		public virtual int Update(string Title, string FullImage, string ThumbImage, int CategoryID, string Description, int Original_ID, int ID)
		{
			return this.Execute("UPDATE Photos SET Title = @Title, FullImage = @FullImage, ThumbImage = @ThumbImage, CategoryID = @CategoryID, Description = @Description WHERE ID = @Original_ID",
				"@Title", Title, "@FullImage", FullImage, "@ThumbImage", ThumbImage, "@CategoryID", CategoryID, "@Description", Description, "@Original_ID", Original_ID);
		}

		public virtual int Delete(int Original_ID)
		{
			// Removes a single photo by its identity. The image files named in FullImage and
			// ThumbImage are not touched by this statement.
			return this.Execute("DELETE FROM Photos WHERE ID = @Original_ID", "@Original_ID", Original_ID);
		}
	}
}
