/*
 * Wraps the configuration table adapter in six calls that read, add, change and remove
 * configuration rows, creating a fresh adapter on each call so no state is kept between them.
 * Reads return the adapter's data table or a scalar converted to text, while writes turn the
 * adapter's numeric result into a bool. Each method catches only SqlException, logs it to the
 * database with the error number, stack trace and this class's ToString name as the source, then
 * rethrows it as MyDALException carrying just the message.
 */
using System;
using System.Data.SqlClient;
using Microsoft.Practices.EnterpriseLibrary.Data;
using BEService.DAL;
using TalneTix;
using BEService.DAL.DS_ConfigTableAdapters;
namespace BEService
{
    public class Config
    {
        public Config()
        {
        }

        public DS_Config.ConfigurationDataTable SelectConfigSetting()
        {
            try
            {
                ConfigurationTableAdapter table = new ConfigurationTableAdapter();
                // The whole table comes back with no filtering here, so callers receive every
                // configuration row.
                return table.GetAllConfigurations();
            }
            catch (SqlException ex)
            {
                // Logging must come before the rethrow because MyDALException keeps only the
                // message; the SQL error number and stack trace survive only in this log entry.
                LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Page Management");
                throw new MyDALException(ex.Message);
            }
        }

        public string SelectConfigSettingByKey(string name, Byte langid)
        {
            try
            {
                ConfigurationTableAdapter table = new ConfigurationTableAdapter();
                // Convert.ToString turns a null or DBNull scalar into an empty string, so a
                // missing key yields "" rather than null, and callers cannot tell it apart from a
                // stored empty value.
                return Convert.ToString(table.FillConfigByKey(name, langid));
            }
            catch (SqlException ex)
            {
                LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Page Management");
                throw new MyDALException(ex.Message);
            }
        }

        public DS_Config.ConfigurationDataTable SelectConfigSettingByID(Byte id)
        {
            try
            {
                ConfigurationTableAdapter table = new ConfigurationTableAdapter();
                return table.GetConfigByID(id);
            }
            catch (SqlException ex)
            {
                LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Page Management");
                throw new MyDALException(ex.Message);
            }
        }

        public bool InsertConfigSetting(string name, string value, Byte langid)
        {
            try
            {
                ConfigurationTableAdapter table = new ConfigurationTableAdapter();
                // Convert.ToBoolean maps the adapter's numeric result to a flag: 0 gives false and
                // any nonzero value, such as 1, gives true.
                return Convert.ToBoolean(table.Insert(name, value, langid));
            }
            catch (SqlException ex)
            {
                LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Page Management");
                throw new MyDALException(ex.Message);
            }
        }

        public bool UpdateConfigSetting(string name, string value, Byte id)
        {
            try
            {
                ConfigurationTableAdapter table = new ConfigurationTableAdapter();
                // The same id fills two of the adapter's parameters, so both slots always carry
                // one value.
                return Convert.ToBoolean(table.Update(name, value, id, id));
            }
            catch (SqlException ex)
            {
                LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Page Management");
                throw new MyDALException(ex.Message);
            }
        }

        public bool DeleteConfigSetting(Byte id)
        {
            try
            {
                ConfigurationTableAdapter table = new ConfigurationTableAdapter();
                // As with insert and update, a result of 0 becomes false; exceptions other than
                // SqlException are not caught and reach the caller unchanged.
                return Convert.ToBoolean(table.Delete(id));
            }
            catch (SqlException ex)
            {
                LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Page Management");
                throw new MyDALException(ex.Message);
            }
        }
        #region ToString()

        /// <summary>
        /// override the specified to string object to identfy the file
        /// </summary>
        /// <returns>return a string.</returns>
        public override string ToString()
        {
            // This name is the source tag every log call in this class passes, so changing it
            // changes how logged errors are attributed.
            return "Config";
        }

        #endregion
    }
}
