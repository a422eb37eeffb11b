// Stand-in for SQL Server, used only on this machine for running and testing the project.
// This file: splits T-SQL into statements and rewrites what SQLite lacks, as a short list of regex rules.
// String literals are masked out first, so no rule ever touches their contents.
using System.Text;
using System.Text.RegularExpressions;

static class Sql
{
    const RegexOptions I = RegexOptions.IgnoreCase | RegexOptions.CultureInvariant;
    static Regex R(string pattern) => new(pattern, I);

    // Statements that SQLite cannot take and that change nothing it needs: answered with DONE only.
    static readonly Regex Ignored = R(@"^(?:SET\s+(?!FMTONLY\b|NO_BROWSETABLE\b)|USE\s|PRINT\s|" +
        @"ALTER\s+TABLE\s+\S+\s+(?:WITH\s+(?:NO)?CHECK\s+)?(?:ADD\s+CONSTRAINT|(?:NO)?CHECK\s+CONSTRAINT))");

    // Applied to every statement.
    static readonly (Regex find, string replace)[] Rules =
    {
        (R(@"\[dbo\]\.|\bdbo\."), ""),
        (R(@"\bDEFAULT\s+(GETDATE\s*\(\s*\))"), "DEFAULT ($1)"),
        (R(@"\bGETDATE\s*\(\s*\)"), "strftime('%Y-%m-%d %H:%M:%S.000','now','localtime')"),
        (R(@"\bSCOPE_IDENTITY\s*\(\s*\)|@@IDENTITY\b"), "last_insert_rowid()"),
        (R(@"\bISNULL\s*\("), "IFNULL("),
        (R(@"\bLEN\s*\("), "LENGTH("),
    };

    // CREATE TABLE / CREATE INDEX.
    static readonly Regex CreateDdl = R(@"^CREATE\s+(?:TABLE|(?:UNIQUE\s+)?(?:(?:NON)?CLUSTERED\s+)?INDEX)\b");
    static readonly Regex BracketedType = R(@"(?<=[\w\]""]\s+)\[((?:big|small|tiny)?int|bit|n?(?:var)?char|n?text|" +
        @"(?:small)?datetime2?|date|(?:small)?money|decimal|numeric|float|real|uniqueidentifier|(?:var)?binary|image|xml|sysname)\]");
    static readonly Regex Identity = R(@"\b(?:big|small|tiny)?int\s+IDENTITY\s*(?:\(\s*\d+\s*,\s*\d+\s*\))?(?:\s+NOT\s+NULL)?" +
        @"(?:\s+CONSTRAINT\s+[\w\[\]""]+)?(?:\s+PRIMARY\s+KEY)?(?:\s+(?:NON)?CLUSTERED)?");
    static readonly Regex TablePrimaryKey = R(@",\s*(?:CONSTRAINT\s+[\w\[\]""]+\s+)?PRIMARY\s+KEY\s*(?:(?:NON)?CLUSTERED\s*)?\([^)]*\)");
    static readonly (Regex find, string replace)[] DdlRules =
    {
        (R(@"\s+COLLATE\s+\w+"), ""),
        (R(@"\(\s*max\s*\)"), "(2147483647)"),
        (R(@"(?<=[\w\]""]\s+)(?:(?:n?var|n)?char|n?text)\b(?:\s*\(\s*\d+\s*\))?"), "$0 COLLATE NOCASE"),
        (R(@"\b(?:NON)?CLUSTERED\b"), ""),
        (R(@"\bWITH\s*\([^)]*\)"), ""),
        (R(@"\b(?:TEXTIMAGE_)?ON\s+(?:\[PRIMARY\]|PRIMARY\b)"), ""),
    };

    static readonly Regex Top = R(@"\bSELECT(\s+DISTINCT)?\s+TOP\s*(\(\s*[^)]*\)|\d+|@\w+)(\s+PERCENT)?");

    // Script batches are separated by lines holding only GO.
    public static string[] Batches(string script) =>
        Regex.Split(script, @"^[ \t]*GO[ \t]*;?[ \t]*\r?$", I | RegexOptions.Multiline);

    // The batch's statements (split at semicolons outside literals), rewritten for SQLite.
    public static IEnumerable<string> Statements(string batch)
    {
        var literals = new List<string>();
        string masked = Mask(batch, literals);
        // SqlClient appends " SET FMTONLY OFF; SET NO_BROWSETABLE OFF;" to a statement without a semicolon.
        masked = Regex.Replace(masked, @"\bSET\s+(?:FMTONLY|NO_BROWSETABLE)\b", ";$0", I);
        // T-SQL scripts may leave out semicolons: a line starting a new statement ends the previous one.
        masked = Regex.Replace(masked, @"\n(?=[ \t]*(?:(?:INSERT|UPDATE|DELETE|CREATE|ALTER|DROP)\b|SET\b[^=\n]*(?:\n|$)))", "\n;", I);
        foreach (var part in masked.Split(';'))
        {
            string s = part.Trim();
            if (s == "" || Ignored.IsMatch(s)) continue;
            foreach (var (find, replace) in Rules) s = find.Replace(s, replace);
            if (CreateDdl.IsMatch(s)) s = RewriteCreate(s);
            s = RewriteTop(s);
            yield return Regex.Replace(s, "\u0001(\\d+)\u0002", m => literals[int.Parse(m.Groups[1].Value)]);
        }
    }

    static string RewriteCreate(string s)
    {
        bool identity = false;
        s = BracketedType.Replace(s, "$1"); // [Name] [nvarchar](50) -> [Name] nvarchar(50)
        s = Identity.Replace(s, _ => { identity = true; return "INTEGER PRIMARY KEY AUTOINCREMENT"; });
        if (identity) s = TablePrimaryKey.Replace(s, "");
        foreach (var (find, replace) in DdlRules) s = find.Replace(s, replace);
        return s;
    }

    // SELECT TOP n ... becomes SELECT ... LIMIT n, the LIMIT placed where that SELECT's parenthesis level ends.
    static string RewriteTop(string s)
    {
        for (var m = Top.Match(s); m.Success; m = Top.Match(s))
        {
            int end = m.Index + m.Length, depth = 0;
            for (; end < s.Length; end++)
            {
                if (s[end] == '(') depth++;
                else if (s[end] == ')' && --depth < 0) break;
            }
            string limit = m.Groups[3].Success ? "" : " LIMIT " + m.Groups[2].Value.Trim('(', ')', ' ') + " ";
            s = s[..end].TrimEnd() + limit + s[end..];
            s = s[..m.Index] + "SELECT" + m.Groups[1].Value + s[(m.Index + m.Length)..];
        }
        return s;
    }

    // Replaces string literals by \u0001n\u0002 (dropping the N of N'..') and comments by blanks.
    static string Mask(string sql, List<string> literals)
    {
        var sb = new StringBuilder();
        for (int i = 0; i < sql.Length; i++)
        {
            char c = sql[i];
            char next = i + 1 < sql.Length ? sql[i + 1] : '\0';
            if (c == '\'')
            {
                int j = i + 1;
                while (j < sql.Length && !(sql[j] == '\'' && (j + 1 >= sql.Length || sql[j + 1] != '\''))) j += sql[j] == '\'' ? 2 : 1;
                if (sb.Length > 0 && (sb[^1] is 'N' or 'n') && (sb.Length == 1 || !(char.IsLetterOrDigit(sb[^2]) || sb[^2] == '_'))) sb.Length--;
                literals.Add(sql.Substring(i, Math.Min(j + 1, sql.Length) - i));
                sb.Append('\u0001').Append(literals.Count - 1).Append('\u0002');
                i = j;
            }
            else if (c == '-' && next == '-')
            {
                while (i < sql.Length && sql[i] != '\n') i++;
                sb.Append('\n');
            }
            else if (c == '/' && next == '*')
            {
                int j = sql.IndexOf("*/", i + 2, StringComparison.Ordinal);
                i = j < 0 ? sql.Length : j + 1;
                sb.Append(' ');
            }
            else sb.Append(c);
        }
        return sb.ToString();
    }
}
