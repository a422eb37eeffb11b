namespace BEService
{
    /// <summary>
    /// Error logging for the VELVIRA pages: writes the error to the ErrorLog table and returns the
    /// id of the logged row, which the pages show to the user.
    /// </summary>
    public class ErrorLog
    {
        public ErrorLog()
        {
        }

        public static int WriteToDataBase_WithReturn_Err_DB_ID(string message, string source, string userName)
        {
            return TalneTix.LogError.WriteToDataBaseNew(message, source, userName);
        }
    }
}
