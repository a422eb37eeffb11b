using System;
using System.Configuration;
using System.Data;
using System.Data.SqlClient;
using System.Linq;

/// <summary>Base of the test classes: unique names, rows the library offers no call for (Parts), counts.</summary>
public abstract class Db
{
    public static readonly string Connection = ConfigurationManager.ConnectionStrings["BEService.Properties.Settings.TalneTixConnectionString"].ConnectionString;

    /// <summary>
    /// Mono's settings provider reads applicationSettings from the entry assembly's config, and the
    /// test host has none: the library's settings are given this assembly's connection string.
    /// </summary>
    static Db()
    {
        var settings = (ApplicationSettingsBase)typeof(BEService.Users_cls).Assembly.GetType("BEService.Properties.Settings").GetProperty("Default").GetValue(null);
        lock (settings)
            settings.PropertyValues.Add(new SettingsPropertyValue(settings.Properties["TalneTixConnectionString"]) { PropertyValue = Connection });
    }

    public static string Unique(string prefix) => prefix + Guid.NewGuid().ToString("N").Substring(0, 10);

    /// <summary>The first row's values of a query whose arguments are @p0, @p1, ...</summary>
    public static object[] Values(string sql, params object[] args)
    {
        using (var c = new SqlConnection(Connection))
        using (var cmd = new SqlCommand(sql, c))
        {
            for (int i = 0; i < args.Length; i++) cmd.Parameters.AddWithValue("@p" + i, args[i]);
            c.Open();
            using (var reader = cmd.ExecuteReader())
            {
                reader.Read();
                var values = new object[reader.FieldCount];
                reader.GetValues(values);
                return values;
            }
        }
    }

    public static object Scalar(string sql, params object[] args) => Values(sql, args)[0];

    public static int Id(object value) => Convert.ToInt32(value);

    /// <summary>The single row of a table whose column equals value.</summary>
    public static DataRow Row(DataTable table, string column, object value) =>
        table.Rows.Cast<DataRow>().Single(r => Equals(r[column], value));

    public static object[] Column(DataTable table, string column) => table.Rows.Cast<DataRow>().Select(r => r[column]).ToArray();

    public static int[] Ids(DataTable table, string column = "ID") => Column(table, column).Select(Id).ToArray();

    public static int RowId(DataTable table, string column, object value, string id = "ID") => Id(Row(table, column, value)[id]);

    /// <summary>How many ErrorLog rows carry this text in their message, with this class and user.</summary>
    public static int Logged(string text, string className, string userName) =>
        Id(Scalar("SELECT COUNT(*) FROM ErrorLog WHERE Message LIKE @p0 AND ISNULL(ClassName, '') = @p1 AND UserName = @p2", "%" + text + "%", className, userName));
}
