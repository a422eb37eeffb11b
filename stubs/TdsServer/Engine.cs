// Stand-in for SQL Server, used only on this machine for running and testing the project.
// This file: runs rewritten statements on SQLite and turns their results into TDS tokens.
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;
using SQLitePCL;

/// <summary>
/// Runs every statement on one SQLite file under a single process-wide lock, so unlike SQL Server
/// no two connections' batches ever run at the same time. SQLite failures get SQL Server error
/// numbers only for key, foreign-key, not-null and missing table or column errors, and 50000 for
/// the rest.
/// </summary>
class Engine : IDisposable
{
    static readonly object Gate = new(); // one statement batch at a time across all connections
    readonly SqliteConnection conn;

    public Engine(string path)
    {
        conn = new SqliteConnection(new SqliteConnectionStringBuilder { DataSource = path, ForeignKeys = true }.ToString());
        lock (Gate)
        {
            conn.Open();
            using var cmd = conn.CreateCommand();
            cmd.CommandText = "PRAGMA synchronous=OFF"; // a test database: no fsync per statement
            cmd.ExecuteNonQuery();
        }
    }

    public void Dispose()
    {
        lock (Gate) conn.Dispose();
    }

    public void RunScript(string script)
    {
        foreach (var batch in Sql.Batches(script))
            Execute(batch, new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase), new TdsWriter(), inProc: false);
    }

    // Runs each statement of the batch, writing its tokens to w; stops at the first error (ERROR token, DONE_ERROR).
    public bool Execute(string batch, Dictionary<string, object> pars, TdsWriter w, bool inProc)
    {
        int doneToken = inProc ? 0xFF : 0xFD;
        bool fmtOnly = false, browse = false;
        lock (Gate)
        {
            foreach (var sql in Sql.Statements(batch))
            {
                var set = Regex.Match(sql, @"^SET\s+(FMTONLY|NO_BROWSETABLE)\s+(ON|OFF)", RegexOptions.IgnoreCase);
                if (set.Success)
                {
                    bool on = set.Groups[2].Value.Equals("ON", StringComparison.OrdinalIgnoreCase);
                    if (set.Groups[1].Value.Equals("FMTONLY", StringComparison.OrdinalIgnoreCase)) fmtOnly = on; else browse = on;
                    continue;
                }
                var result = new TdsWriter();
                try
                {
                    Run(sql, pars, result, doneToken, fmtOnly, browse);
                    w.Append(result);
                }
                catch (Exception e)
                {
                    var (number, message) = Describe(e);
                    Console.Error.WriteLine($"error {number}: {message} -- in: {sql.ReplaceLineEndings(" ")}");
                    w.Error(number, message);
                    w.Done(doneToken, 0x03, 0, 0);
                    return false;
                }
            }
        }
        return true;
    }

    void Run(string sql, Dictionary<string, object> pars, TdsWriter w, int doneToken, bool fmtOnly, bool browse)
    {
        string verb = Regex.Match(sql, @"^\w+").Value.ToUpperInvariant();
        if (fmtOnly && verb is not ("SELECT" or "WITH")) return; // SET FMTONLY ON: only describe queries

        using var cmd = conn.CreateCommand();
        cmd.CommandText = sql;
        foreach (Match m in Regex.Matches(Regex.Replace(sql, "'(?:[^']|'')*'", ""), @"(?<![@\w])@\w+"))
        {
            if (cmd.Parameters.Contains(m.Value)) continue;
            if (!pars.TryGetValue(m.Value, out var value)) throw new TdsException(137, $"Must declare the scalar variable \"{m.Value}\".");
            cmd.Parameters.AddWithValue(m.Value, value ?? DBNull.Value);
        }

        // Under SET FMTONLY ON a SELECT is still executed and all its rows are read; only sending
        // them is skipped, whereas SQL Server returns the metadata without running the query.
        using var reader = cmd.ExecuteReader();
        if (reader.FieldCount == 0)
        {
            int curCmd = verb switch { "INSERT" => 0xC3, "DELETE" => 0xC4, "UPDATE" => 0xC5, _ => 0 };
            w.Done(doneToken, curCmd != 0 ? 0x11 : 0x01, curCmd, Math.Max(0, reader.RecordsAffected));
            return;
        }
        var rows = new List<object[]>();
        while (reader.Read())
        {
            var row = new object[reader.FieldCount];
            reader.GetValues(row);
            rows.Add(row);
        }
        var cols = Describe(sql, reader, rows);
        w.ColMetadata(cols);
        if (browse) w.BrowseInfo(cols);
        if (!fmtOnly) foreach (var row in rows) w.Row(cols, row);
        w.Done(doneToken, 0x11, 0xC1, fmtOnly ? 0 : rows.Count);
    }

    // Column names, declared types and base-table facts (from SQLite's column metadata), typed for TDS.
    List<Column> Describe(string sql, SqliteDataReader reader, List<object[]> rows)
    {
        var cols = new List<Column>();
        int rc = raw.sqlite3_prepare_v2(conn.Handle, sql, out sqlite3_stmt stmt);
        using (stmt)
        {
            for (int i = 0; i < reader.FieldCount; i++)
            {
                var c = new Column { Name = reader.GetName(i) };
                string declared = null;
                if (rc == raw.SQLITE_OK)
                {
                    declared = raw.sqlite3_column_decltype(stmt, i).utf8_to_string();
                    c.Table = raw.sqlite3_column_table_name(stmt, i).utf8_to_string();
                    c.Origin = raw.sqlite3_column_origin_name(stmt, i).utf8_to_string();
                }
                if (c.Table != null && raw.sqlite3_table_column_metadata(conn.Handle, "main", c.Table, c.Origin,
                        out _, out _, out _, out int primaryKey, out int autoIncrement) == raw.SQLITE_OK)
                {
                    c.Key = primaryKey != 0;
                    c.Identity = autoIncrement != 0;
                }
                SetType(c, declared, rows.Select(r => r[i]).Where(v => v is not DBNull).ToList());
                // int and string keys are sent NOT NULL (ints then as fixed INTx, as SQL Server does), so FillSchema sets a primary key
                c.Nullable = !(c.Key && c.Type is ColType.Int or ColType.Str) || rows.Any(r => r[i] is DBNull);
                cols.Add(c);
            }
        }
        return cols;
    }

    static readonly Regex StoredDate = new(@"^\d{4}-\d\d-\d\d \d\d:\d\d:\d\d\.\d{3}$"); // as datetimes are stored

    static void SetType(Column c, string declared, List<object> values)
    {
        var m = Regex.Match(declared ?? "", @"^\s*([a-z0-9_ ]*?)\s*(?:\(\s*(\w+)\s*(?:,\s*(\d+))?\s*\))?\s*$", RegexOptions.IgnoreCase);
        string name = m.Groups[1].Value.ToLowerInvariant(), size = m.Groups[2].Value.ToLowerInvariant();
        int.TryParse(size, out int length);
        bool wide = values.Any(v => v is long n && (n > int.MaxValue || n < int.MinValue));
        (c.Type, c.Size) = name switch
        {
            "tinyint" => (ColType.Int, 1),
            "smallint" => (ColType.Int, 2),
            "bigint" => (ColType.Int, 8),
            "int" or "integer" => (ColType.Int, wide ? 8 : 4),
            "bit" => (ColType.Bit, 1),
            "datetime" or "smalldatetime" or "date" or "datetime2" => (ColType.Date, 8),
            "decimal" or "numeric" => (ColType.Dec, 17),
            "money" or "smallmoney" => (ColType.Money, 8),
            "float" or "real" or "double" => (ColType.Float, 8),
            "uniqueidentifier" => (ColType.Guid, 16),
            "binary" or "varbinary" or "image" or "blob" => (ColType.Bin, 0),
            "nvarchar" or "varchar" or "nchar" or "char" or "ntext" or "text" or "xml" or "sysname" => (ColType.Str, 0),
            _ => values.FirstOrDefault() switch // no declared type: from the values
            {
                long => (ColType.Int, wide ? 8 : 4),
                double => (ColType.Float, 8),
                byte[] => (ColType.Bin, 0),
                _ when values.Count > 0 && values.All(v => v is string s && StoredDate.IsMatch(s)) => (ColType.Date, 8),
                _ => (ColType.Str, 0)
            }
        };
        if (c.Type == ColType.Dec)
        {
            c.Precision = length > 0 ? Math.Min(length, 38) : 18;
            c.Scale = m.Groups[3].Success ? int.Parse(m.Groups[3].Value) : 0;
        }
        if (c.Type == ColType.Str && (name is "ntext" or "text" or "xml" || size == "max" || length > 4000 ||
                                      values.Any(v => v is string s && s.Length > 4000)))
            c.Type = ColType.StrMax;
        if (c.Type == ColType.Bin && (name == "image" || size == "max" || length > 8000 || values.Any(v => v is byte[] b && b.Length > 8000)))
            c.Type = ColType.BinMax;
    }

    // SQL Server's error numbers for the failures callers may tell apart.
    static (int number, string message) Describe(Exception e)
    {
        if (e is TdsException t) return (t.Number, t.Message);
        if (e is not SqliteException s) return (50000, e.Message);
        string message = Regex.Replace(s.Message, @"^SQLite Error \d+: '(.*)'\.$", "$1", RegexOptions.Singleline);
        int number = s.SqliteExtendedErrorCode switch
        {
            1555 or 2067 => 2627, // PRIMARY KEY, UNIQUE
            787 => 547,           // FOREIGN KEY
            1299 => 515,          // NOT NULL
            _ => message.Contains("no such table") ? 208 : message.Contains("no such column") ? 207 : 50000
        };
        return (number, message);
    }
}

class TdsException : Exception
{
    public int Number { get; }
    public TdsException(int number, string message) : base(message) => Number = number;
}
