/*
 * Declares the back office users table and an adapter that lists users, reads one user, checks a
 * login, and creates, updates and deletes users with parameterized SQL.
 */
namespace BEService.DAL
{
	/// <summary>Typed DataSet of the back office users (table Users).</summary>
	[System.ComponentModel.DesignerCategory("code")]
	public partial class DS_Users : System.Data.DataSet
	{
		public class UsersDataTable : TypedTable
		{
			public UsersDataTable() : base("Users", "ID:identity,UserName,Password,Email,CreatedDate:DateTime,LastLogin:DateTime") { }
		}
	}
}

namespace BEService.DAL.DS_UsersTableAdapters
{
	public class UsersTableAdapter : TableAdapterBase
	{
		public virtual DS_Users.UsersDataTable GetAllUsers()
		{
			return this.Fill(new DS_Users.UsersDataTable(), "SELECT ID, UserName, Password, Email, CreatedDate, LastLogin FROM Users ORDER BY UserName");
		}

		public virtual DS_Users.UsersDataTable GetByID(int ID)
		{
			return this.Fill(new DS_Users.UsersDataTable(), "SELECT ID, UserName, Password, Email, CreatedDate, LastLogin FROM Users WHERE ID = @ID", "@ID", ID);
		}

		/// <summary>Password is the stored (encrypted) form.</summary>
		public virtual DS_Users.UsersDataTable GetLoginID(string UserName, string Password)
		{
			// A row comes back only when both UserName and Password equal the given values;
			// otherwise the result has no rows.
			return this.Fill(new DS_Users.UsersDataTable(), "SELECT ID, UserName, Password, Email, CreatedDate, LastLogin FROM Users WHERE UserName = @UserName AND Password = @Password", "@UserName", UserName, "@Password", Password);
		}

		public virtual int Insert(string UserName, string Password, string Email)
		{
			// CreatedDate is set by the database clock through GETDATE(), not by the caller.
			// LastLogin is not in the column list.
			return this.Execute("INSERT INTO Users (UserName, Password, Email, CreatedDate) VALUES (@UserName, @Password, @Email, GETDATE())",
				"@UserName", UserName, "@Password", Password, "@Email", Email);
		}

		public virtual int Update(string UserName, string Password, string Email, int ID)
		{
			// Writes only name, password and email for the row with this ID; CreatedDate and
			// LastLogin keep their values.
			return this.Execute("UPDATE Users SET UserName = @UserName, Password = @Password, Email = @Email WHERE ID = @ID",
				"@UserName", UserName, "@Password", Password, "@Email", Email, "@ID", ID);
		}

		public virtual int Delete(int ID)
		{
			// Deletes only the Users row. The user's UserRoles and UserRights rows are not touched
			// by this statement.
			return this.Execute("DELETE FROM Users WHERE ID = @ID", "@ID", ID);
		}
	}
}

