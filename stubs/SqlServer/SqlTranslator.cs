// The T-SQL that the programs send, as SQLite runs it.
using System.Globalization;
using System.Text;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;

public static class SqlTranslator
{
    private const string DateFormat = "yyyy-MM-dd HH:mm:ss.fff";

    /// <summary>GETDATE() and DATEADD(unit, n, date) as SQLite functions.</summary>
    public static void Register(SqliteConnection db)
    {
        // Rounded to SQL Server's datetime steps of 1/300 s, so a value read back compares equal.
        db.CreateFunction("getdate", () =>
        {
            DateTime now = DateTime.Now;
            DateTime t = now.AddTicks(-(now.Ticks % TimeSpan.TicksPerSecond)).AddMilliseconds(Math.Round(Math.Round(now.Millisecond * 0.3) / 0.3));
            return t.ToString(DateFormat, CultureInfo.InvariantCulture);
        }, false);
        db.CreateFunction("dateadd", (string unit, double n, string date) =>
        {
            DateTime d;
            if (date == null || !DateTime.TryParse(date, CultureInfo.InvariantCulture, DateTimeStyles.None, out d)) return null;
            switch (unit.ToLowerInvariant())
            {
                case "year": case "yy": case "yyyy": d = d.AddYears((int)n); break;
                case "month": case "mm": case "m": d = d.AddMonths((int)n); break;
                case "day": case "dd": case "d": d = d.AddDays(n); break;
                case "hour": case "hh": d = d.AddHours(n); break;
                case "minute": case "mi": case "n": d = d.AddMinutes(n); break;
                case "second": case "ss": case "s": d = d.AddSeconds(n); break;
                // Other units, including week, quarter and millisecond, which SQL Server's DATEADD
                // accepts, give NULL here, as does a date that does not parse.
                default: return null;
            }
            return d.ToString(DateFormat, CultureInfo.InvariantCulture);
        }, false);
    }

    /// <summary>Splits a batch into statements on semicolons outside quotes and brackets.</summary>
    public static List<string> Split(string sql)
    {
        sql = Regex.Replace(sql, @"\bSET\s+(FMTONLY|NO_BROWSETABLE)\s+(ON|OFF)\b", ";SET $1 $2;", RegexOptions.IgnoreCase);
        var list = new List<string>();
        var cur = new StringBuilder();
        char quote = '\0';
        for (int i = 0; i < sql.Length; i++)
        {
            char c = sql[i];
            if (quote == '\0' && c == '-' && i + 1 < sql.Length && sql[i + 1] == '-')
            {
                while (i + 1 < sql.Length && sql[i + 1] != '\n') i++;
                continue;
            }
            if (quote != '\0')
            {
                if (c == quote) quote = '\0';
            }
            else if (c == '\'' || c == '"') quote = c;
            else if (c == '[') quote = ']';
            else if (c == ';')
            {
                if (cur.ToString().Trim().Length > 0) list.Add(cur.ToString().Trim());
                cur.Clear();
                continue;
            }
            cur.Append(c);
        }
        if (cur.ToString().Trim().Length > 0) list.Add(cur.ToString().Trim());
        return list;
    }

    /// <summary>SET FMTONLY / NO_BROWSETABLE (and other SET options, which change nothing here).</summary>
    public static bool SetOption(string statement, ref bool fmtOnly, ref bool browse)
    {
        var m = Regex.Match(statement, @"^SET\s+(\w+)\s+(ON|OFF)$", RegexOptions.IgnoreCase);
        if (!m.Success) return false;
        bool on = m.Groups[2].Value.Equals("ON", StringComparison.OrdinalIgnoreCase);
        // Any other SET option, such as NOCOUNT, is accepted and ignored, so row counts are still
        // sent after SET NOCOUNT ON, unlike SQL Server.
        string option = m.Groups[1].Value.ToUpperInvariant();
        if (option == "FMTONLY") fmtOnly = on;
        if (option == "NO_BROWSETABLE") browse = on;
        return true;
    }

    public static bool IsQuery(string q) => Regex.IsMatch(q, @"^\s*\(*\s*(SELECT|WITH|PRAGMA)\b", RegexOptions.IgnoreCase);

    public static bool IsDml(string q) => Regex.IsMatch(q, @"^\s*(INSERT|UPDATE|DELETE)\b", RegexOptions.IgnoreCase);

    public static string Translate(string sql)
    {
        // Work on the parts outside string literals.
        var parts = Regex.Split(sql, @"('(?:[^']|'')*')");
        int? top = null;
        for (int i = 0; i < parts.Length; i += 2)
        {
            string s = parts[i];
            if (i + 1 < parts.Length && Regex.IsMatch(s, @"(^|[^\w])N$")) s = s.Substring(0, s.Length - 1);
            s = Regex.Replace(s, @"\[dbo\]\.|\bdbo\.", "", RegexOptions.IgnoreCase);
            s = Regex.Replace(s, @"\bDATEADD\s*\(\s*(\w+)\s*,", "dateadd('$1',", RegexOptions.IgnoreCase);
            // A number with leading zeros compared with a column: SQL Server compares as numbers.
            s = Regex.Replace(s, @"((?:\[[^\]]+\]|\w+)(?:\.(?:\[[^\]]+\]|\w+))?)\s*=\s*(0\d+)\b", "CAST($1 AS INTEGER) = $2");
            if (i == 0)
            {
                var m = Regex.Match(s, @"^(\s*SELECT\s+)TOP\s*\(?\s*(\d+)\s*\)?\s+", RegexOptions.IgnoreCase);
                if (m.Success)
                {
                    top = int.Parse(m.Groups[2].Value);
                    s = m.Groups[1].Value + s.Substring(m.Length);
                }
            }
            parts[i] = s;
        }
        string q = string.Concat(parts);
        return top.HasValue ? q + " LIMIT " + top.Value : q;
    }

    public static object ToSqlite(object v)
    {
        switch (v)
        {
            case null: return DBNull.Value;
            case DateTime d: return d.ToString(DateFormat, CultureInfo.InvariantCulture);
            case bool b: return b ? 1 : 0;
            // Decimal parameters become doubles, so digits beyond double precision are lost,
            // unlike SQL Server's exact decimal.
            case decimal m: return (double)m;
            default: return v;
        }
    }

    /// <summary>SQL Server's error number and words for a SQLite error.</summary>
    public static KeyValuePair<int, string> MapError(SqliteException e)
    {
        string msg = e.Message;
        Match m;
        if ((m = Regex.Match(msg, @"no such table: (?:\w+\.)?([^\s']+)")).Success)
            return new KeyValuePair<int, string>(208, "Invalid object name '" + m.Groups[1].Value + "'.");
        if ((m = Regex.Match(msg, @"no such column: ([^\s']+)")).Success)
            return new KeyValuePair<int, string>(207, "Invalid column name '" + m.Groups[1].Value + "'.");
        if ((m = Regex.Match(msg, @"table (\S+) already exists")).Success)
            return new KeyValuePair<int, string>(2714, "There is already an object named '" + m.Groups[1].Value.Trim('"') + "' in the database.");
        if ((m = Regex.Match(msg, @"UNIQUE constraint failed: (\w+)")).Success)
            return new KeyValuePair<int, string>(2627, "Violation of PRIMARY KEY constraint 'PK_" + m.Groups[1].Value + "'. Cannot insert duplicate key in object 'dbo." + m.Groups[1].Value + "'.");
        if (msg.Contains("NOT NULL constraint failed"))
            return new KeyValuePair<int, string>(515, "Cannot insert the value NULL into column. " + msg);
        // Any other SQLite error is reported as number 102, which SQL Server uses for incorrect
        // syntax, with SQLite's own message.
        return new KeyValuePair<int, string>(102, msg);
    }
}
