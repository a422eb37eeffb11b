/*
 * Declares the product image table and its adapter, where each row ties one image path to a
 * product. The adapter reads images by product, by ID or all at once, and writes single rows with
 * parameterized SQL.
 */
namespace BEService.DAL
{
	/// <summary>Typed DataSet of the product images (table ProductIamges, spelled as the code names it).</summary>
	[System.ComponentModel.DesignerCategory("code")]
	public partial class DS_ProductImages : System.Data.DataSet
	{
		public class ProductIamgesDataTable : TypedTable
		{
			public ProductIamgesDataTable() : base("ProductIamges", "ID:identity,ProductID:int,ImagePath") { }
		}
	}
}

namespace BEService.DAL.DS_ProductImagesTableAdapters
{
	public class ProductIamgesTableAdapter : TableAdapterBase
	{
		public virtual DS_ProductImages.ProductIamgesDataTable GetDataByProductID(int ProductID)
		{
			return this.Fill(new DS_ProductImages.ProductIamgesDataTable(), "SELECT * FROM ProductIamges WHERE ProductID = @ProductID ORDER BY ID", "@ProductID", ProductID);
		}

		public virtual DS_ProductImages.ProductIamgesDataTable GetDataByID(int ID)
		{
			return this.Fill(new DS_ProductImages.ProductIamgesDataTable(), "SELECT * FROM ProductIamges WHERE ID = @ID", "@ID", ID);
		}

		public virtual DS_ProductImages.ProductIamgesDataTable GetDataAllProductImages()
		{
			// Sorting by ProductID and then by ID keeps each product's images together, in ID
			// order within each product.
			return this.Fill(new DS_ProductImages.ProductIamgesDataTable(), "SELECT * FROM ProductIamges ORDER BY ProductID, ID");
		}

		public virtual int Insert(int ProductID, string ImagePath)
		{
			return this.Execute("INSERT INTO ProductIamges (ProductID, ImagePath) VALUES (@ProductID, @ImagePath)", "@ProductID", ProductID, "@ImagePath", ImagePath);
		}

		public virtual int Update(int ProductID, string ImagePath, int Original_ID)
		{
			// Changing ProductID moves an image to another product. The row is found by
			// Original_ID and keeps its identity.
			return this.Execute("UPDATE ProductIamges SET ProductID = @ProductID, ImagePath = @ImagePath WHERE ID = @Original_ID",
				"@ProductID", ProductID, "@ImagePath", ImagePath, "@Original_ID", Original_ID);
		}

		public virtual int Delete(int Original_ID)
		{
			// Deletes one image row. The file at ImagePath is not affected by this statement.
			return this.Execute("DELETE FROM ProductIamges WHERE ID = @Original_ID", "@Original_ID", Original_ID);
		}
	}
}
