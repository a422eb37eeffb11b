// Stand-in for Enterprise Library's Data and Caching application blocks, which no package registry
// serves: a SqlClient database and an in-memory cache (with absolute-time expiry) with only the
// members CustomQueries calls.
using System.Collections.Generic;
using System.Configuration;
using System.Data;
using System.Data.SqlClient;

namespace Microsoft.Practices.EnterpriseLibrary.Data
{
    public static class DatabaseFactory
    {
        /// <summary>
        /// The default database: the connection string named by the appSetting "defaultDatabase",
        /// or else the last one the configuration declares (the application's own come after the
        /// machine's).
        /// </summary>
        public static Database CreateDatabase()
        {
            string name = ConfigurationManager.AppSettings["defaultDatabase"];
            ConnectionStringSettingsCollection all = ConfigurationManager.ConnectionStrings;
            ConnectionStringSettings settings = name != null ? all[name] : all[all.Count - 1];
            if (settings == null)
                throw new ConfigurationErrorsException("No connection string for the default database.");
            return new Database(settings.ConnectionString);
        }
    }

    public class Database
    {
        private readonly string connectionString;

        public Database(string connectionString)
        {
            this.connectionString = connectionString;
        }

        private SqlCommand Command(CommandType commandType, string commandText)
        {
            SqlCommand command = new SqlCommand(commandText, new SqlConnection(this.connectionString));
            command.CommandType = commandType;
            command.Connection.Open();
            return command;
        }

        public object ExecuteScalar(CommandType commandType, string commandText)
        {
            using (SqlCommand command = this.Command(commandType, commandText))
            using (command.Connection)
            {
                return command.ExecuteScalar();
            }
        }

        /// <summary>The reader closes its connection when it is closed.</summary>
        public IDataReader ExecuteReader(CommandType commandType, string commandText)
        {
            SqlCommand command = this.Command(commandType, commandText);
            try
            {
                return command.ExecuteReader(CommandBehavior.CloseConnection);
            }
            catch
            {
                command.Connection.Close();
                throw;
            }
        }
    }
}

namespace Microsoft.Practices.EnterpriseLibrary.Caching
{
    using Microsoft.Practices.EnterpriseLibrary.Caching.Expirations;

    public enum CacheItemPriority
    {
        Normal
    }

    /// <summary>What would refresh an expired item; this cache calls none.</summary>
    public interface ICacheItemRefreshAction
    {
    }

    public static class CacheFactory
    {
        private static readonly CacheManager defaultManager = new CacheManager();

        public static CacheManager GetCacheManager()
        {
            return defaultManager;
        }
    }

    /// <summary>
    /// An in-memory cache for the process. An item that has expired counts as absent for Contains;
    /// GetData still gives it until Add replaces it, so a Contains then GetData never finds it gone.
    /// </summary>
    public class CacheManager
    {
        private readonly Dictionary<string, KeyValuePair<object, ICacheItemExpiration[]>> items = new Dictionary<string, KeyValuePair<object, ICacheItemExpiration[]>>();

        public bool Contains(string key)
        {
            KeyValuePair<object, ICacheItemExpiration[]> item;
            lock (this.items)
                return this.items.TryGetValue(key, out item) && !System.Array.Exists(item.Value, expiration => expiration.HasExpired());
        }

        public object GetData(string key)
        {
            KeyValuePair<object, ICacheItemExpiration[]> item;
            lock (this.items) return this.items.TryGetValue(key, out item) ? item.Key : null;
        }

        public void Add(string key, object value, CacheItemPriority scavengingPriority, ICacheItemRefreshAction refreshAction, params ICacheItemExpiration[] expirations)
        {
            lock (this.items) this.items[key] = new KeyValuePair<object, ICacheItemExpiration[]>(value, expirations);
        }
    }
}

namespace Microsoft.Practices.EnterpriseLibrary.Caching.Expirations
{
    using System;

    public interface ICacheItemExpiration
    {
        bool HasExpired();
    }

    /// <summary>Expires once the time span given, counted from its creation, has passed.</summary>
    public class AbsoluteTime : ICacheItemExpiration
    {
        private readonly DateTime expires;

        public AbsoluteTime(TimeSpan timeFromNow)
        {
            this.expires = DateTime.UtcNow + timeFromNow;
        }

        public bool HasExpired()
        {
            return DateTime.UtcNow >= this.expires;
        }
    }
}
