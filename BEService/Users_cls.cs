/*
 * Reads and writes back-office user rows through the generated Users table adapter, creating a
 * fresh adapter for each call. The password is encrypted before every write and before the sign-in
 * lookup, so the value stored and the value compared are in the same form. Each write reports
 * success when the adapter's affected-row count is above zero.
 */
using System.Data.SqlClient;
using BEService.DAL;
using BEService.DAL.DS_UsersTableAdapters;

namespace BEService
{
    /// <summary>
    /// The back office users. Passwords are stored as TalneTix.DataProtection.Encrypt(plain); the
    /// methods here take the plain password. A SqlException (such as a user name that is already
    /// taken) is logged under "Security" and rethrown as MyDALException with only its message.
    /// </summary>
    public class Users_cls
    {
        public Users_cls()
        {

        }

        public DS_Users.UsersDataTable GetAllUsers()
        {
            try
            {
                UsersTableAdapter adapter = new UsersTableAdapter();
                return adapter.GetAllUsers();
            }
            catch (SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Security");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }

        public DS_Users.UsersDataTable GetAllUsersByID(int ID)
        {
            try
            {
                UsersTableAdapter adapter = new UsersTableAdapter();
                return adapter.GetByID(ID);
            }
            catch (SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Security");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }

        /*The user of this name and plain password; an empty table when none matches.*/
        public DS_Users.UsersDataTable GetLoginID(string UserName, string Password)
        {
            try
            {
                UsersTableAdapter adapter = new UsersTableAdapter();
                // The match compares encrypted values, so sign-in depends on Encrypt giving the
                // same output for the same input; the tests sign in after Insert, and again after
                // Update with the new password.
                return adapter.GetLoginID(UserName, TalneTix.DataProtection.Encrypt(Password));
            }
            catch (SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Security");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }

        public bool Insert(string UserName, string Password, string Email)
        {
            try
            {
                UsersTableAdapter adapter = new UsersTableAdapter();
                // True only when the adapter reports a row inserted; a user name already in use
                // raises MyDALException instead of returning false, as ErrorTests shows.
                if (adapter.Insert(UserName, TalneTix.DataProtection.Encrypt(Password), Email) > 0)
                {
                    return true;
                }
                return false;
            }
            catch (SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Security");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }

        public bool Update(string UserName, string Password, string Email, int ID)
        {
            try
            {
                UsersTableAdapter adapter = new UsersTableAdapter();
                // Every update rewrites the password, so callers must pass the plain password even
                // when it has not changed, because passing the stored value would encrypt it a
                // second time. An unknown ID updates nothing and returns false.
                if (adapter.Update(UserName, TalneTix.DataProtection.Encrypt(Password), Email, ID) > 0)
                {
                    return true;
                }
                return false;
            }
            catch (SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Security");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }

        [System.EnterpriseServices.AutoComplete]
        public bool Delete(int ID)
        {
            try
            {
                UsersTableAdapter adapter = new UsersTableAdapter();
                // False when no user has this ID, so a repeated delete returns false;
                // UsersBLL.DeleteUsers uses this result as its last step.
                if (adapter.Delete(ID) > 0)
                {
                    return true;
                }
                return false;
            }
            catch (SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Security");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }

        #region ToString Method
        public override string ToString()
        {
            // Logged as the ClassName of error rows, and ErrorTests counts rows whose ClassName is
            // 'Users_cls', so renaming this breaks that test.
            return "Users_cls";
        }
        #endregion
    }
}
