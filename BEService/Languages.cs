/*
 * Wraps the typed-dataset LanguageTableAdapter so that callers can read, search, insert, update
 * and delete language records. Each method creates its own adapter, so no state is shared between
 * calls and no call order is required. Every method catches only SqlException. It logs the error
 * through LogError.WriteToDataBase under the name returned by ToString, then throws a
 * MyDALException that carries only the message, and any other exception passes through unchanged.
 * The write methods return true when the adapter reports at least one affected row.
 */
using System;
using System.Data;
using TalneTix;
using System.Data.SqlClient;
using BEService.DAL;
using BEService.DAL.DS_LanguageTableAdapters;

namespace BEService
{
    public class Languages
    {
        public Languages()
        {
        }

        /// <summary>
        /// Returns every row from the adapter's GetAllLanguages query. Search runs the same query
        /// before it filters in memory.
        /// </summary>
        public DS_Language.LanguageDataTable GetAllLanguages()
        {
            try
            {
                LanguageTableAdapter da_Languages = new LanguageTableAdapter();
                return da_Languages.GetAllLanguages();
            }
            catch (SqlException sex)
            {
                // The SQL error number and stack trace reach only the log, because the
                // MyDALException thrown next keeps just the message text.
                LogError.WriteToDataBase(sex.Message, "TalneTixDAL", "Admin", sex.Number, sex.StackTrace, this.ToString(), "General");
                throw new MyDALException(sex.Message);
            }
        }

        public DS_Language.LanguageDataTable GetLanguagesByID(byte ID)
        {
            try
            {
                LanguageTableAdapter da_Languages = new LanguageTableAdapter();
                return da_Languages.GetLanguageByID(ID);
            }
            catch (SqlException sex)
            {
                LogError.WriteToDataBase(sex.Message, "TalneTixDAL", "Admin", sex.Number, sex.StackTrace, this.ToString(), "General");
                throw new MyDALException(sex.Message);
            }
        }

        /// <summary>
        /// A single Update call sends every added, modified or deleted row in the table to the
        /// database. A table with no pending changes affects zero rows and so yields false rather
        /// than an exception.
        /// </summary>
        public bool UpdateLanguages(DS_Language.LanguageDataTable dt_Languages)
        {
            bool isSuccess = false;
            try
            {
                LanguageTableAdapter da_Languages = new LanguageTableAdapter();
                if (da_Languages.Update(dt_Languages) > 0)
                    isSuccess = true;
            }
            catch (SqlException sex)
            {
                LogError.WriteToDataBase(sex.Message, "TalneTixDAL", "Admin", sex.Number, sex.StackTrace, this.ToString(), "General");
                throw new MyDALException(sex.Message);
            }

            return isSuccess;
        }

        public bool Delete(byte ID)
        {
            bool isSuccess = false;
            try
            {
                LanguageTableAdapter da_Languages = new LanguageTableAdapter();
                // When no row has this ID, the adapter affects zero rows and the method returns
                // false.
                if (da_Languages.Delete(ID) > 0)
                    isSuccess = true;
            }
            catch (SqlException sex)
            {
                LogError.WriteToDataBase(sex.Message, "TalneTixDAL", "Admin", sex.Number, sex.StackTrace, this.ToString(), "General");
                throw new MyDALException(sex.Message);
            }
            return isSuccess;
        }

        public bool Insert(string Name)
        {
            bool isInserted = false;

            try
            {
                LanguageTableAdapter da_Language = new LanguageTableAdapter();
                int i = da_Language.Insert(Name);
                if (i > 0) isInserted = true;
                return isInserted;
            }

            catch (SqlException sex)
            {
                LogError.WriteToDataBase(sex.Message, "TalneTixDAL", "Admin", sex.Number, sex.StackTrace, this.ToString(), "General");
                throw new MyDALException(sex.Message);
            }
        }

        public bool Update(string Name, byte LanguageID, byte ID)
        {
            bool isUpdated=false;

            try
            {
                LanguageTableAdapter da_Language = new LanguageTableAdapter();
                int i = da_Language.Update(Name, ID, ID);
                // The result is true only when the adapter reports at least one updated row.
                if (i > 0) isUpdated = true;
                return isUpdated;
            }
            catch (SqlException sex)
            {
                LogError.WriteToDataBase(sex.Message, "TalneTixDAL", "Admin", sex.Number, sex.StackTrace, this.ToString(), "General");
                throw new MyDALException(sex.Message);
            }
        }

        /// <summary>
        /// Filtering happens in memory: the whole table is fetched first, then DataTable.Select
        /// applies both expressions in DataColumn expression syntax. For example, the filter "Name
        /// LIKE 'E%'" with the sort "Name DESC" returns the rows whose Name starts with E, in
        /// descending order of Name.
        /// </summary>
        public DS_Language.LanguageDataTable Search(string FilterExpression, string SortExpression)
        {
            DataRow[] row = null;
            try
            {
                LanguageTableAdapter da_Language = new LanguageTableAdapter();
                row = da_Language.GetAllLanguages().Select(FilterExpression, SortExpression);
                DS_Language.LanguageDataTable dt_Language = new DS_Language.LanguageDataTable();
                for (int i = 0; i < row.Length; ++i)
                {
                    // The rows returned by Select still belong to the fetched table, so their
                    // values are copied through ItemArray into new rows of the result table.
                    dt_Language.Rows.Add(row[i].ItemArray);
                }
                return dt_Language;
            }
            catch (SqlException sex)
            {
                LogError.WriteToDataBase(sex.Message, "TalneTixDAL", "Admin", sex.Number, sex.StackTrace, this.ToString(), "General");
                throw new MyDALException(sex.Message);
            }
        }

        /// <summary>
        /// This name is written to the error log as the source of every failure in this class.
        /// </summary>
        public override string ToString()
        {
            return "Languages";
        }

        public int GetLanguagesByName(String name)
        {
            try
            {
                LanguageTableAdapter da_Languages = new LanguageTableAdapter();
                // When no row matches, the scalar query returns null, and that case yields 0, so a
                // result of 0 means no language with this name was found.
                Object obj = da_Languages.GetLangIDByName(name);
                if(obj!=null)
                    return Convert.ToInt32(obj);
                else
                    return 0;
            }
            catch (SqlException sex)
            {
                LogError.WriteToDataBase(sex.Message, "TalneTixDAL", "Admin", sex.Number, sex.StackTrace, this.ToString(), "General");
                throw new MyDALException(sex.Message);
            }
        }
    }
}
