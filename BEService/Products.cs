namespace BEService
{
	using System;
	using DAL.DS_ProductsTableAdapters;
	using DAL.DS_ProductImagesTableAdapters;
	using System.ComponentModel;
	using TalneTix;
	using System.Data.SqlClient;

	/// <summary>
	/// Thin layer over the generated table adapters: each method creates a new adapter and makes a
	/// single call. Only SqlException is caught. It is logged to the database and rethrown as
	/// MyDALException carrying just the message, so the error number and stack trace appear only in
	/// the log. Any other exception passes through without being logged.
	/// </summary>
	public class Products
	{
		public Products()
		{
		}

		#region Product Category Management

		/// <summary>
		/// Retrives the collection of Categorie by given ID language 
		/// </summary>
		/// <param name="langid">ID langauge for retrive the record</param>
		/// <returns>Product Collection</returns>
		public DAL.DS_Products.ProductCategoriesDataTable SelectCategoriesByLangID(Int32 langid)
		{
			try
			{
				ProductCategoriesTableAdapter TableAdapter = new ProductCategoriesTableAdapter();
				return TableAdapter.GetCategories(langid);
			}
			catch (SqlException ex)
			{
				// ToString() supplies the label recorded in the log entry, which is "Product" from
				// the override in this class.
				LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, ToString(), "Products");
				throw new TalneTix.MyDALException(ex.Message);
			}
		}

		/// <summary>
		/// Retrives the collection of Categorie by given Name 
		/// </summary>
		/// <param name="name">Name for retrive the record</param>
		/// <returns>Product Collection</returns>
		public DAL.DS_Products.ProductCategoriesDataTable SelectCategoryByName(string name)
		{
			try
			{
				ProductCategoriesTableAdapter TableAdapter = new ProductCategoriesTableAdapter();
				// The name is wrapped in % on both sides, so "pump" becomes "%pump%" for a
				// contains-style match. A null name becomes "%%".
				return TableAdapter.GetCategoriesByName(@"%" + name + @"%");
			}
			catch (SqlException ex)
			{
				LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, ToString(), "Products");
				throw new TalneTix.MyDALException(ex.Message);
			}
		}

		/// <summary>
		/// Retrives the collection of Categorie by given ID 
		/// </summary>
		/// <param name="id">ID for retrive the record</param>
		/// <returns>Product Collection</returns>
		public DAL.DS_Products.ProductCategoriesDataTable SelectCategoryByID(Int32 id)
		{
			try
			{
				ProductCategoriesTableAdapter TableAdapter = new ProductCategoriesTableAdapter();
				return TableAdapter.GetCategoryByID(id);
			}
			catch (SqlException ex)
			{
				LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, ToString(), "Products");
				throw new TalneTix.MyDALException(ex.Message);
			}
		}

		/// <summary>
		/// This method is use to insert the category.
		/// </summary>
		/// <param name="name">Caategory name</param>
		/// <param name="desc">Category description</param>
		/// <param name="imagepath">image path</param>
		/// <param name="langID">Language ID</param>
		/// <returns></returns>
		public int InsertCategory(string name, string desc, string imagepath, byte langID)
		{
			try
			{
				ProductCategoriesTableAdapter TableAdapter = new ProductCategoriesTableAdapter();
				// langID is a byte, so only values from 0 to 255 can be passed.
				return TableAdapter.Insert(name, desc, imagepath, langID);
			}
			catch (SqlException ex)
			{
				LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, ToString(), "Products");
				throw new TalneTix.MyDALException(ex.Message);
			}
		}

		/// <summary>
		/// This method is used to update the Category.
		/// </summary>
		/// <param name="id">Category ID</param>
		/// <param name="name">Category Name</param>
		/// <param name="desc">Category description</param>
		/// <param name="imagepath">Image path</param>
		/// <param name="langID">Langguage ID</param>
		/// <returns></returns>
		public int UpdateCategory(int id, string name, string desc, string imagepath, byte langID)
		{
			try
			{
				ProductCategoriesTableAdapter TableAdapter = new ProductCategoriesTableAdapter();
				// The adapter takes the column values first and the id last, as the key of the row
				// to change. This order differs from this method's own parameter order and must
				// stay as it is.
				return TableAdapter.Update(name, desc, imagepath, langID, id);
			}
			catch (SqlException ex)
			{
				LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, ToString(), "Products");
				throw new TalneTix.MyDALException(ex.Message);
			}
		}

		/// <summary>
		/// This methos is use to delete Category
		/// </summary>
		/// <param name="id">Category ID</param>
		/// <returns></returns>
		public int DeleteCategory(int id)
		{
			try
			{
				ProductCategoriesTableAdapter TableAdapter = new ProductCategoriesTableAdapter();
				return TableAdapter.Delete(id);
			}
			catch (SqlException ex)
			{
				LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, ToString(), "Products");
				throw new TalneTix.MyDALException(ex.Message);
			}
		}

		#endregion

		#region Product Images Management

		/// <summary>
		/// Selecting all product iamges by given product ID.
		/// </summary>
		/// <param name="ProductID">Product ID</param>
		/// <returns></returns>
		public DAL.DS_ProductImages.ProductIamgesDataTable SelectProductImagesByProductID(int ProductID)
		{
			try
			{
				ProductIamgesTableAdapter TableAdapter = new ProductIamgesTableAdapter();
				return TableAdapter.GetDataByProductID(ProductID);
			}
			catch (SqlException ex)
			{
				LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, ToString(), "Products");
				throw new TalneTix.MyDALException(ex.Message);
			}
		}

		public DAL.DS_ProductImages.ProductIamgesDataTable SelectProductImagesByID(int ID)
		{
			try
			{
				ProductIamgesTableAdapter TableAdapter = new ProductIamgesTableAdapter();
				// Looks up a single image row by the image's own ID, not by product.
				return TableAdapter.GetDataByID(ID);
			}
			catch (SqlException ex)
			{
				LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, ToString(), "Products");
				throw new TalneTix.MyDALException(ex.Message);
			}
		}

		/// <summary>
		/// Retrives all the product images.
		/// </summary>
		/// <returns></returns>
		public DAL.DS_ProductImages.ProductIamgesDataTable SelectAllProductImages()
		{
			try
			{
				ProductIamgesTableAdapter TableAdapter = new ProductIamgesTableAdapter();
				return TableAdapter.GetDataAllProductImages();
			}
			catch (SqlException ex)
			{
				LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, ToString(), "Products");
				throw new TalneTix.MyDALException(ex.Message);
			}
		}

		/// <summary>
		/// Insert the images of a product by given prdouct ID to database.
		/// </summary>
		/// <param name="ProductID">Product ID</param>
		/// <param name="imagepath">image path</param>
		/// <returns></returns>
		public int InsertProductImage(int ProductID, string imagepath)
		{
			try
			{
				ProductIamgesTableAdapter TableAdapter = new ProductIamgesTableAdapter();
				// Each call adds one image row for the product, so a product with several images
				// needs one call per image.
				return TableAdapter.Insert(ProductID, imagepath);
			}
			catch (SqlException ex)
			{
				LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, ToString(), "Products");
				throw new TalneTix.MyDALException(ex.Message);
			}
		}

		/// <summary>
		/// Update product image name by given ID.
		/// </summary>
		/// <param name="ProductID">Product ID</param>
		/// <param name="imagepath">Image path</param>
		/// <param name="ID">Image ID</param>
		/// <returns></returns>
		public int UpdateProductImage(int ProductID, string imagepath, int ID)
		{
			try
			{
				ProductIamgesTableAdapter TableAdapter = new ProductIamgesTableAdapter();
				// The image ID goes last, after the new values, as the key of the row to change.
				return TableAdapter.Update(ProductID, imagepath, ID);
			}
			catch (SqlException ex)
			{
				LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, ToString(), "Products");
				throw new TalneTix.MyDALException(ex.Message);
			}
		}

		/// <summary>
		/// Delete the product image by given ID
		/// </summary>
		/// <param name="ID">Product Image ID</param>
		/// <returns></returns>
		public int DeleteProductImage(int ID)
		{
			try
			{
				ProductIamgesTableAdapter TableAdapter = new ProductIamgesTableAdapter();
				return TableAdapter.Delete(ID);
			}
			catch (SqlException ex)
			{
				LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, ToString(), "Products");
				throw new TalneTix.MyDALException(ex.Message);
			}
		}

		#endregion

		#region Product Management

		/// <summary>
		/// This method is use to retrieve all the products by given langugae ID
		/// </summary>
		/// <param name="langid">Language ID</param>
		/// <returns></returns>
		public DAL.DS_Products.ProductsDataTable SelectAllProducts(int langid)
		{
			try
			{
				ProductsTableAdapter TableAdapter = new ProductsTableAdapter();
				return TableAdapter.GetAllProducts(langid);
			}
			catch (SqlException ex)
			{
				LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, ToString(), "Products");
				throw new TalneTix.MyDALException(ex.Message);
			}

		}

		/// <summary>
		/// Retrieves the collection of top products.
		/// </summary>
		/// <returns>DB result set.</returns>
		public DAL.DS_Products.ProductsDataTable GetDataByTopProducts()
		{
			try
			{
				ProductsTableAdapter TableAdapter = new ProductsTableAdapter();
				// Unlike SelectAllProducts, this takes no language, so the rows are not filtered
				// by language here.
				return TableAdapter.GetDataByTopProducts();
			}
			catch (SqlException ex)
			{
				LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, ToString(), "Products");
				throw new TalneTix.MyDALException(ex.Message);
			}
		}

		/// <summary>
		/// This method is use to retrieve the product by a given ID
		/// </summary>
		/// <param name="id">Product ID</param>
		/// <returns></returns>
		public DAL.DS_Products.ProductsDataTable SelectProductByID(int id)
		{
			try
			{
				ProductsTableAdapter TableAdapter = new ProductsTableAdapter();
				return TableAdapter.GetProductByID(id);
			}
			catch (SqlException ex)
			{
				LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, ToString(), "Products");
				throw new TalneTix.MyDALException(ex.Message);
			}
		}

		/// <summary>
		/// This method is used to retrieve the products by given category
		/// </summary>
		/// <param name="catid">Category ID</param>
		/// <returns></returns>
		public DAL.DS_Products.ProductsDataTable SelectProductsByCatID(int catid)
		{
			try
			{
				ProductsTableAdapter TableAdapter = new ProductsTableAdapter();
				return TableAdapter.GetProductByCatID(catid);
			}
			catch (SqlException ex)
			{
				LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, ToString(), "Products");
				throw new TalneTix.MyDALException(ex.Message);
			}
		}

		/// <summary>
		/// This method is to insert the products
		/// </summary>
		/// <param name="name">Product Name</param>
		/// <param name="catid">Category ID</param>
		/// <param name="price">Price of prodcut</param>
		/// <param name="imagepath">Product image path</param>
		/// <param name="IsPackage">if Package true or false</param>
		/// <param name="smalldesc">Tiny description</param>
		/// <param name="desc">description</param>
		/// <param name="features">Feauture of that product</param>
		/// <param name="article">Article of the product</param>
		/// <returns></returns>
		public int InsertProduct(string name, int catid, decimal price, string imagepath, Boolean IsPackage, string smalldesc, string desc, string features, string article)
		{
			try
			{
				ProductsTableAdapter TableAdapter = new ProductsTableAdapter();
				// Arguments must follow the adapter's order: name, catid, price, imagepath,
				// IsPackage, smalldesc, desc, features, article.
				return TableAdapter.Insert(name, catid, price, imagepath, IsPackage,
					smalldesc, desc, features, article);
			}
			catch (SqlException ex)
			{
				LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, ToString(), "Products");
				throw new TalneTix.MyDALException(ex.Message);
			}
		}

		/// <summary>
		/// This method is used to update the record
		/// </summary>
		/// <param name="id">ID of the product</param>
		/// <param name="name">product name</param>
		/// <param name="catid">category ID</param>
		/// <param name="price">price of the product</param>
		/// <param name="imagepath">image path</param>
		/// <param name="IsPackage">if package true / false</param>
		/// <param name="smalldesc">small description</param>
		/// <param name="desc">Description</param>
		/// <param name="features">Featur of that product</param>
		/// <param name="article">Article of the product</param>
		/// <returns></returns>
		public int UpdateProduct(int id, string name, int catid, decimal price, string imagepath, Boolean IsPackage, string smalldesc, string desc, string features, string article)
		{
			try
			{
				ProductsTableAdapter TableAdapter = new ProductsTableAdapter();
				// The id fills both of the last two positions after the nine column values, so
				// both receive the same value.
				return TableAdapter.Update(name, catid, price, imagepath, IsPackage,
					smalldesc, desc, features, article, id, id);
			}
			catch (SqlException ex)
			{
				LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, ToString(), "Products");
				throw new TalneTix.MyDALException(ex.Message);
			}
		}

		/// <summary>
		/// This method is use to delete the product
		/// </summary>
		/// <param name="id">producct ID</param>
		/// <returns></returns>
		public int DeleteProduct(int id)
		{
			try
			{
				ProductsTableAdapter TableAdapter = new ProductsTableAdapter();
				return TableAdapter.Delete(id);
			}
			catch (SqlException ex)
			{
				LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, ToString(), "Products");
				throw new TalneTix.MyDALException(ex.Message);
			}
		}

		#endregion

		#region Package Management

		/// <summary>
		/// This method is retrieves the packges
		/// </summary>
		/// <returns></returns>
		public DAL.DS_Products.PackageProductViewDataTable SelectPackages()
		{
			try
			{
				PackageProductViewTableAdapter TableAdapter = new PackageProductViewTableAdapter();
				// Packages are read through PackageProductViewTableAdapter, while inserts, updates
				// and deletes go through PackagesTableAdapter.
				return TableAdapter.GetAllPackages();
			}
			catch (SqlException ex)
			{
				LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, ToString(), "Products");
				throw new TalneTix.MyDALException(ex.Message);
			}
		}

		/// <summary>
		/// This string is written into every log entry from this class, so changing it changes how
		/// those entries are labelled.
		/// </summary>
		public override string ToString()
		{
			return "Product";
		}

		/// <summary>
		/// This method is use to select the packages by ID
		/// </summary>
		/// <param name="id">Package ID</param>
		/// <returns></returns>
		public DAL.DS_Products.PackageProductViewDataTable SelectPackageByID(int id)
		{
			try
			{
				PackageProductViewTableAdapter TableAdapter = new PackageProductViewTableAdapter();
				return TableAdapter.GetPackagesByID(id);
			}
			catch (SqlException ex)
			{
				LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, ToString(), "Products");
				throw new TalneTix.MyDALException(ex.Message);
			}
		}

		/// <summary>
		/// This method is used to insert the relation of packages and it product and save in database
		/// </summary>
		/// <param name="packid">package ID</param>
		/// <param name="productid">product ID</param>
		/// <returns></returns>
		public int InsertPackage(int packid, int productid)
		{
			try
			{
				PackagesTableAdapter TableAdapter = new PackagesTableAdapter();
				// Each call stores one link between a package and one product, so a package with
				// several products needs one call per product.
				return TableAdapter.Insert(packid, productid);
			}
			catch (SqlException ex)
			{
				LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, ToString(), "Products");
				throw new TalneTix.MyDALException(ex.Message);
			}
		}

		/// <summary>
		/// This method is used to Update the relation of packages and it product and save in database
		/// </summary>
		/// <param name="id">ID ofthe prode</param>
		/// <param name="packid">packages ID</param>
		/// <param name="productid">ID of producct</param>
		/// <returns></returns>
		public int UpdatePackage(int id, int packid, int productid)
		{
			try
			{
				PackagesTableAdapter TableAdapter = new PackagesTableAdapter();
				// id identifies the link row to change and goes last; packid and productid are
				// that row's new values.
				return TableAdapter.Update(packid, productid, id);
			}
			catch (SqlException ex)
			{
				LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, ToString(), "Products");
				throw new TalneTix.MyDALException(ex.Message);
			}
		}

		/// <summary>
		/// This method is use to delete the relation of packages and the product and delete it.
		/// </summary>
		/// <param name="id">Packages ID</param>
		/// <returns></returns>
		public int DeletePackage(int id)
		{
			try
			{
				PackagesTableAdapter TableAdapter = new PackagesTableAdapter();
				// Removes the single link row with this id, the same id that UpdatePackage takes.
				return TableAdapter.Delete(id);
			}
			catch (SqlException ex)
			{
				LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, ToString(), "Products");
				throw new TalneTix.MyDALException(ex.Message);
			}
		}

		#endregion
	}
}
