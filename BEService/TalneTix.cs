using System;
using System.Configuration;
using System.Data.SqlClient;
using System.Security.Cryptography;
using System.Text;

namespace TalneTix
{
    /// <summary>
    /// The exception the business classes throw in place of a SqlException; it keeps the message only.
    /// </summary>
    [Serializable]
    public class MyDALException : Exception
    {
        public MyDALException(string message) : base(message)
        {
        }
    }

    /// <summary>
    /// Writes errors to the ErrorLog table. A failure to log is swallowed, so that the caller's
    /// own error (rethrown as MyDALException) is what reaches the user.
    /// </summary>
    public static class LogError
    {
        public static int WriteToDataBase(string message, string source, string userName, int errorNumber, string stackTrace, string className, string area)
        {
            try
            {
                using (SqlConnection connection = new SqlConnection(BEService.Properties.Settings.Default.TalneTixConnectionString))
                using (SqlCommand command = new SqlCommand("INSERT INTO ErrorLog (Message, Source, UserName, ErrorNumber, StackTrace, ClassName, Area, LogDate) VALUES (@Message, @Source, @UserName, @ErrorNumber, @StackTrace, @ClassName, @Area, GETDATE()); SELECT SCOPE_IDENTITY()", connection))
                {
                    command.Parameters.AddWithValue("@Message", (object)message ?? DBNull.Value);
                    command.Parameters.AddWithValue("@Source", (object)source ?? DBNull.Value);
                    command.Parameters.AddWithValue("@UserName", (object)userName ?? DBNull.Value);
                    command.Parameters.AddWithValue("@ErrorNumber", errorNumber);
                    command.Parameters.AddWithValue("@StackTrace", (object)stackTrace ?? DBNull.Value);
                    command.Parameters.AddWithValue("@ClassName", (object)className ?? DBNull.Value);
                    command.Parameters.AddWithValue("@Area", (object)area ?? DBNull.Value);
                    connection.Open();
                    return Convert.ToInt32(command.ExecuteScalar());
                }
            }
            catch (Exception)
            {
                return 0;
            }
        }

        public static int WriteToDataBaseNew(string message, string source, string userName)
        {
            return WriteToDataBase(message, source, userName, 0, null, null, null);
        }
    }

    /// <summary>
    /// Reversible encryption of user passwords (AES), and keyed hashes (Sign), with the key from the
    /// appSetting "DataProtectionKey". The same text always gives the same cipher text, so a stored
    /// password can be compared with an encrypted entry.
    /// </summary>
    public static class DataProtection
    {
        private static byte[] Key()
        {
            string key = ConfigurationManager.AppSettings["DataProtectionKey"];
            if (string.IsNullOrEmpty(key))
                throw new ConfigurationErrorsException("The appSetting DataProtectionKey is not set.");
            return Encoding.UTF8.GetBytes(key);
        }

        private static SymmetricAlgorithm Algorithm()
        {
            byte[] hash = SHA256.Create().ComputeHash(Key());
            Aes aes = Aes.Create();
            aes.Key = hash;
            aes.IV = MD5.Create().ComputeHash(hash);
            return aes;
        }

        public static string Encrypt(string text)
        {
            using (SymmetricAlgorithm aes = Algorithm())
            {
                byte[] plain = Encoding.UTF8.GetBytes(text ?? "");
                return Convert.ToBase64String(aes.CreateEncryptor().TransformFinalBlock(plain, 0, plain.Length));
            }
        }

        public static string Decrypt(string text)
        {
            using (SymmetricAlgorithm aes = Algorithm())
            {
                byte[] cipher = Convert.FromBase64String(text);
                return Encoding.UTF8.GetString(aes.CreateDecryptor().TransformFinalBlock(cipher, 0, cipher.Length));
            }
        }

        /// <summary>
        /// A keyed hash (HMAC-SHA256 under the same key) of the text, in Base64: a link that carries
        /// it with the text, such as a subscription confirmation, can't be made for another text.
        /// </summary>
        public static string Sign(string text)
        {
            using (HMACSHA256 hmac = new HMACSHA256(Key()))
            {
                return Convert.ToBase64String(hmac.ComputeHash(Encoding.UTF8.GetBytes(text ?? "")));
            }
        }
    }
}
