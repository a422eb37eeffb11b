/*
 * Holds the shop's catalogue tables and four adapters over them. Categories carry a language,
 * products belong to a category through CatID, and a Packages row links a package, which is itself
 * a Products row, to one of its member products. Product lists by language reach the language
 * through the product's category. The package view joins Products twice to show the package and
 * its member side by side. All writes are single parameterized statements that return the result
 * of Execute.
 */
namespace BEService.DAL
{
	/// <summary>Typed DataSet of the shop: product categories, products and package links (tables ProductCategories, Products, Packages).</summary>
	[System.ComponentModel.DesignerCategory("code")]
	public partial class DS_Products : System.Data.DataSet
	{
		public class ProductCategoriesDataTable : TypedTable
		{
			/// <summary>
			/// LangID is typed byte in this table, while GetCategories takes an int for it.
			/// </summary>
			public ProductCategoriesDataTable() : base("ProductCategories", "ID:identity,Name,Description,ImagePath,LangID:byte") { }
		}

		public class ProductsDataTable : TypedTable
		{
			public ProductsDataTable() : base("Products", "ID:identity,Name,CatID:int,Price:decimal,ImagePath,IsPackage:bool,SmallDesc,Description,Features,Article") { }
		}

		/// <summary>A package link (Packages) joined with the names and prices of the package and of its product.</summary>
		public class PackageProductViewDataTable : TypedTable
		{
			public PackageProductViewDataTable() : base("PackageProductView", "ID:identity,PackageID:int,ProductID:int,PackageName,PackagePrice:decimal,ProductName,ProductPrice:decimal,ProductImagePath") { }
		}
	}
}

namespace BEService.DAL.DS_ProductsTableAdapters
{
	public class ProductCategoriesTableAdapter : TableAdapterBase
	{
		public virtual DS_Products.ProductCategoriesDataTable GetCategories(int LangID)
		{
			return this.Fill(new DS_Products.ProductCategoriesDataTable(), "SELECT * FROM ProductCategories WHERE LangID = @LangID ORDER BY Name", "@LangID", LangID);
		}

		public virtual DS_Products.ProductCategoriesDataTable GetCategoriesByName(string Name)
		{
			// Uses LIKE, so Name is a pattern and the caller supplies any % or _ wildcards. For
			// example, "Sh%" matches "Shoes" and "Shirts", while a name without wildcards matches
			// only that text under the database collation.
			return this.Fill(new DS_Products.ProductCategoriesDataTable(), "SELECT * FROM ProductCategories WHERE Name LIKE @Name ORDER BY Name", "@Name", Name);
		}

		public virtual DS_Products.ProductCategoriesDataTable GetCategoryByID(int ID)
		{
			return this.Fill(new DS_Products.ProductCategoriesDataTable(), "SELECT * FROM ProductCategories WHERE ID = @ID", "@ID", ID);
		}

		public virtual int Insert(string Name, string Description, string ImagePath, byte LangID)
		{
			return this.Execute("INSERT INTO ProductCategories (Name, Description, ImagePath, LangID) VALUES (@Name, @Description, @ImagePath, @LangID)",
				"@Name", Name, "@Description", Description, "@ImagePath", ImagePath, "@LangID", LangID);
		}

		public virtual int Update(string Name, string Description, string ImagePath, byte LangID, int Original_ID)
		{
			return this.Execute("UPDATE ProductCategories SET Name = @Name, Description = @Description, ImagePath = @ImagePath, LangID = @LangID WHERE ID = @Original_ID",
				"@Name", Name, "@Description", Description, "@ImagePath", ImagePath, "@LangID", LangID, "@Original_ID", Original_ID);
		}

		public virtual int Delete(int Original_ID)
		{
			return this.Execute("DELETE FROM ProductCategories WHERE ID = @Original_ID", "@Original_ID", Original_ID);
		}
	}

	public class ProductsTableAdapter : TableAdapterBase
	{
		public virtual DS_Products.ProductsDataTable GetAllProducts(int LangID)
		{
			// The language comes from the category, not the product. A product whose CatID has no
			// ProductCategories row is dropped by the inner join, so it appears in no language's
			// list.
			return this.Fill(new DS_Products.ProductsDataTable(), "SELECT Products.* FROM Products INNER JOIN ProductCategories ON ProductCategories.ID = Products.CatID WHERE ProductCategories.LangID = @LangID ORDER BY Products.ID", "@LangID", LangID);
		}

		/// <summary>The ten newest products of every language.</summary>
		public virtual DS_Products.ProductsDataTable GetDataByTopProducts()
		{
			// "Newest" is judged by the highest ID, not by any date column.
			return this.Fill(new DS_Products.ProductsDataTable(), "SELECT TOP 10 * FROM Products ORDER BY ID DESC");
		}

		public virtual DS_Products.ProductsDataTable GetProductByID(int ID)
		{
			return this.Fill(new DS_Products.ProductsDataTable(), "SELECT * FROM Products WHERE ID = @ID", "@ID", ID);
		}

		public virtual DS_Products.ProductsDataTable GetProductByCatID(int CatID)
		{
			return this.Fill(new DS_Products.ProductsDataTable(), "SELECT * FROM Products WHERE CatID = @CatID ORDER BY ID", "@CatID", CatID);
		}

		public virtual int Insert(string Name, int CatID, decimal Price, string ImagePath, bool IsPackage, string SmallDesc, string Description, string Features, string Article)
		{
			return this.Execute("INSERT INTO Products (Name, CatID, Price, ImagePath, IsPackage, SmallDesc, Description, Features, Article) VALUES (@Name, @CatID, @Price, @ImagePath, @IsPackage, @SmallDesc, @Description, @Features, @Article)",
				"@Name", Name, "@CatID", CatID, "@Price", Price, "@ImagePath", ImagePath, "@IsPackage", IsPackage, "@SmallDesc", SmallDesc, "@Description", Description, "@Features", Features, "@Article", Article);
		}

		/// <summary>
		/// Rewrites every data column of the product whose ID equals Original_ID. The identity is
		/// not written, so a product keeps its ID.
		/// </summary>
		public virtual int Update(string Name, int CatID, decimal Price, string ImagePath, bool IsPackage, string SmallDesc, string Description, string Features, string Article, int Original_ID, int ID)
		{
			return this.Execute("UPDATE Products SET Name = @Name, CatID = @CatID, Price = @Price, ImagePath = @ImagePath, IsPackage = @IsPackage, SmallDesc = @SmallDesc, Description = @Description, Features = @Features, Article = @Article WHERE ID = @Original_ID",
				"@Name", Name, "@CatID", CatID, "@Price", Price, "@ImagePath", ImagePath, "@IsPackage", IsPackage, "@SmallDesc", SmallDesc, "@Description", Description, "@Features", Features, "@Article", Article, "@Original_ID", Original_ID);
		}

		/// <summary>
		/// Removes only the Products row. Its image rows and any Packages links that name it are
		/// not touched by this statement.
		/// </summary>
		public virtual int Delete(int Original_ID)
		{
			return this.Execute("DELETE FROM Products WHERE ID = @Original_ID", "@Original_ID", Original_ID);
		}
	}

	public class PackageProductViewTableAdapter : TableAdapterBase
	{
		/// <summary>
		/// Joins Products twice: alias pkg is the package's own product row, and alias prd is the
		/// member product. Both joins are inner, so a link whose package row or member row is
		/// missing yields no result row.
		/// </summary>
		private const string Select = "SELECT Packages.ID, Packages.PackageID, Packages.ProductID, pkg.Name AS PackageName, pkg.Price AS PackagePrice, prd.Name AS ProductName, prd.Price AS ProductPrice, prd.ImagePath AS ProductImagePath FROM Packages INNER JOIN Products pkg ON pkg.ID = Packages.PackageID INNER JOIN Products prd ON prd.ID = Packages.ProductID";

		public virtual DS_Products.PackageProductViewDataTable GetAllPackages()
		{
			// Ordering by PackageID and then by link ID keeps the members of each package next to
			// each other.
			return this.Fill(new DS_Products.PackageProductViewDataTable(), Select + " ORDER BY Packages.PackageID, Packages.ID");
		}

		/// <summary>The products of one package (id is the package's product ID).</summary>
		public virtual DS_Products.PackageProductViewDataTable GetPackagesByID(int PackageID)
		{
			// Example: Packages links (5,7) and (5,9) give two rows for PackageID 5. Each row
			// carries product 5's name and price as PackageName and PackagePrice, beside the
			// member product's own name, price and image.
			return this.Fill(new DS_Products.PackageProductViewDataTable(), Select + " WHERE Packages.PackageID = @PackageID ORDER BY Packages.ID", "@PackageID", PackageID);
		}
	}

	public class PackagesTableAdapter : TableAdapterBase
	{
		public virtual int Insert(int PackageID, int ProductID)
		{
			// Each call adds one member link. The statement does not check whether the same pair
			// already exists.
			return this.Execute("INSERT INTO Packages (PackageID, ProductID) VALUES (@PackageID, @ProductID)", "@PackageID", PackageID, "@ProductID", ProductID);
		}

		public virtual int Update(int PackageID, int ProductID, int Original_ID)
		{
			return this.Execute("UPDATE Packages SET PackageID = @PackageID, ProductID = @ProductID WHERE ID = @Original_ID",
				"@PackageID", PackageID, "@ProductID", ProductID, "@Original_ID", Original_ID);
		}

		public virtual int Delete(int Original_ID)
		{
			return this.Execute("DELETE FROM Packages WHERE ID = @Original_ID", "@Original_ID", Original_ID);
		}
	}
}
