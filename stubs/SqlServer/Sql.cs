// Part of the SQL Server stand-in (see Program.cs): the catalogs built from the scripts, the few T-SQL
// forms that SQLite lacks (TOP n, ISNULL, ISNUMERIC, dbo., stored procedures), the SQL Server behaviour
// the project relies on (text compares case-insensitively, datetime columns compare with date strings as
// dates, numeric columns round to their scale), and statements run with their results sent as TDS tokens.
// A column keeps its declared SQL Server type in SQLite, and that type gives the TDS type of the result.
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Numerics;
using System.Text;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;

// A column type as sent: Kind i = integer (Size bytes), b = bit, f = float, d = datetime,
// n = numeric(Prec, Scale), s = nvarchar(Size).
struct ColType
{
    public char Kind;
    public int Size;
    public byte Prec, Scale;
    public bool NotNull, Key;
}

class Proc
{
    public string Body;
    public List<KeyValuePair<string, object>> Params = new List<KeyValuePair<string, object>>();
}

class Catalog
{
    public static readonly Dictionary<string, Catalog> All = new Dictionary<string, Catalog>(StringComparer.OrdinalIgnoreCase);
    public readonly Dictionary<string, Proc> Procs = new Dictionary<string, Proc>(StringComparer.OrdinalIgnoreCase);
    readonly Dictionary<string, Dictionary<string, ColType>> tables = new Dictionary<string, Dictionary<string, ColType>>(StringComparer.OrdinalIgnoreCase);
    string path;

    public static void Load(string file, string work)
    {
        string name = Path.GetFileNameWithoutExtension(file);
        var c = new Catalog { path = Path.Combine(work, name + ".db") };
        using (var db = c.Open())
        {
            using (var wal = db.CreateCommand()) { wal.CommandText = "PRAGMA journal_mode=WAL"; wal.ExecuteNonQuery(); }
            foreach (string stmt in Sql.Statements(File.ReadAllText(file)))
            {
                if (Sql.Verb(stmt) == "set" || c.Define(stmt)) continue;
                using (var cmd = db.CreateCommand())
                {
                    cmd.CommandText = Sql.Translate(stmt);
                    try { cmd.ExecuteNonQuery(); }
                    catch (SqliteException e) { throw new Exception(e.Message + " in: " + stmt.Substring(0, Math.Min(stmt.Length, 300))); }
                }
            }
        }
        All[name] = c;
    }

    public SqliteConnection Open()
    {
        var db = new SqliteConnection("Data Source=" + path + ";Default Timeout=20");
        db.Open();
        // Ordering follows code points after case folding, not the dictionary order of the
        // SQL_Latin1_General_CP1_CI_AS collation, so the order of punctuation against letters can
        // differ from SQL Server's.
        db.CreateCollation("CI", (a, b) => string.Compare(a.TrimEnd(' '), b.TrimEnd(' '), StringComparison.OrdinalIgnoreCase));
        db.CreateCollation("DT", Sql.CompareDates);
        db.CreateFunction("ISNUMERIC", (object v) => Sql.IsNumeric(v) ? 1 : 0);
        db.CreateFunction("STANDIN_DATE", (object v) => v is string s && Sql.ParseDate(s, out DateTime d) ? Sql.DateText(d) : v);
        using (var cmd = db.CreateCommand()) { cmd.CommandText = "PRAGMA synchronous=OFF"; cmd.ExecuteNonQuery(); }
        return db;
    }

    // CREATE PROCEDURE name @a type [= default], ... AS [BEGIN] statement [END]: kept here and run on call,
    // since SQLite has no procedures. False for any other statement.
    public bool Define(string stmt)
    {
        var m = Regex.Match(stmt, @"^CREATE\s+PROC(?:EDURE)?\s+(\S+?)\s*(\(?\s*@.*?)?\s*\bAS\b\s*(.*)$", RegexOptions.Singleline | RegexOptions.IgnoreCase);
        if (!m.Success) return false;
        var p = new Proc();
        // The declared type of each parameter is matched and dropped: the value is bound as sent,
        // with none of the conversion to that type that SQL Server makes.
        foreach (Match a in Regex.Matches(m.Groups[2].Value, @"(@\w+)\s+\w+(?:\s*\([^)]*\))?(?:\s*=\s*('(?:[^']|'')*'|[^\s,)]+))?"))
            p.Params.Add(new KeyValuePair<string, object>(a.Groups[1].Value.ToLowerInvariant(), a.Groups[2].Success ? Sql.Literal(a.Groups[2].Value) : DBNull.Value));
        string body = m.Groups[3].Value.Trim();
        var be = Regex.Match(body, @"^BEGIN\b(.*)\bEND\s*;?$", RegexOptions.Singleline | RegexOptions.IgnoreCase);
        p.Body = be.Success ? be.Groups[1].Value : body;
        lock (Procs) Procs[BareName(m.Groups[1].Value)] = p;
        return true;
    }

    // The declared type, NOT NULL and key of a table's column, from PRAGMA table_info; null if unknown.
    public ColType? Column(Func<string, SqliteCommand> cmd, string table, string column)
    {
        lock (tables)
        {
            Dictionary<string, ColType> cols;
            if (!tables.TryGetValue(table, out cols))
            {
                cols = new Dictionary<string, ColType>(StringComparer.OrdinalIgnoreCase);
                using (var c = cmd("PRAGMA table_info(\"" + table + "\")"))
                using (var r = c.ExecuteReader())
                    while (r.Read())
                    {
                        ColType t = Sql.TypeOf(r.GetString(2));
                        t.Key = r.GetInt64(5) > 0;
                        t.NotNull = t.Key || r.GetInt64(3) != 0;
                        cols[r.GetString(1)] = t;
                    }
                tables[table] = cols;
            }
            ColType found;
            return column != null && cols.TryGetValue(column, out found) ? found : (ColType?)null;
        }
    }

    public void Forget() { lock (tables) tables.Clear(); }

    public static string BareName(string n)
    {
        n = n.Replace("[", "").Replace("]", "");
        return n.StartsWith("dbo.", StringComparison.OrdinalIgnoreCase) ? n.Substring(4) : n;
    }
}

static class Sql
{
    const RegexOptions I = RegexOptions.IgnoreCase;

    public static string Verb(string stmt) => Regex.Match(stmt, @"^\w+").Value.ToLowerInvariant();

    // The statements of a batch or script: GO lines and ';' separate them (outside quotes and brackets),
    // comments go, and a CREATE PROCEDURE takes the rest of its batch as SQL Server does.
    public static List<string> Statements(string text)
    {
        var list = new List<string>();
        foreach (string chunk in Regex.Split(text, @"^\s*GO\s*$", RegexOptions.Multiline | I))
        {
            string c = string.Join(" ", Scan(chunk, false)).Trim();
            if (Regex.IsMatch(c, @"^CREATE\s+PROC", I)) list.Add(c);
            else list.AddRange(Scan(c, true));
        }
        return list;
    }

    static List<string> Scan(string s, bool split)
    {
        var parts = new List<string>();
        var sb = new StringBuilder();
        for (int i = 0; i < s.Length; i++)
        {
            char ch = s[i];
            if (ch == '\'' || ch == '"' || ch == '[')
            {
                char end = ch == '[' ? ']' : ch;
                int j = i + 1;
                while (j < s.Length && !(s[j] == end && !(end != ']' && j + 1 < s.Length && s[j + 1] == end))) j += s[j] == end ? 2 : 1;
                j = Math.Min(j, s.Length - 1);
                sb.Append(s, i, j - i + 1);
                i = j;
            }
            else if (ch == '-' && i + 1 < s.Length && s[i + 1] == '-') { while (i + 1 < s.Length && s[i + 1] != '\n') i++; }
            else if (ch == '/' && i + 1 < s.Length && s[i + 1] == '*') { int j = s.IndexOf("*/", i + 2, StringComparison.Ordinal); i = j < 0 ? s.Length : j + 1; sb.Append(' '); }
            else if (ch == ';' && split) { parts.Add(sb.ToString().Trim()); sb.Clear(); }
            else sb.Append(ch);
        }
        parts.Add(sb.ToString().Trim());
        return parts.Where(p => p.Length > 0).ToList();
    }

    // T-SQL to SQLite, outside string literals: no dbo., ISNULL( as IFNULL(, TOP n as LIMIT n,
    // parameter names in lower case (SQL Server matches them case-insensitively).
    public static string Translate(string s)
    {
        if (Regex.IsMatch(s, @"^CREATE\s+TABLE\b", I)) return CreateTable(s);
        string limit = null;
        string[] parts = Regex.Split(s, @"('(?:[^']|'')*')");
        for (int i = 0; i < parts.Length; i += 2)
        {
            string t = Regex.Replace(parts[i], @"\[?\bdbo\]?\.", "", I);
            t = Regex.Replace(t, @"\bISNULL\s*\(", "IFNULL(", I);
            t = Regex.Replace(t, @"@\w+", m => m.Value.ToLowerInvariant());
            parts[i] = Regex.Replace(t, @"\b(SELECT\s+(?:DISTINCT\s+)?)TOP\s*\(?\s*(\d+)\s*\)?", m => { limit = m.Groups[2].Value; return m.Groups[1].Value; }, I);
        }
        s = string.Concat(parts);
        return limit == null ? s : s + " LIMIT " + limit;
    }

    // CREATE TABLE keeps each declared type; text columns compare case-insensitively (CI), datetime
    // columns as dates (DT), key columns are NOT NULL as in SQL Server, and triggers store numeric
    // columns rounded to their scale and dates written as text in one form, as SQL Server stores them.
    static string CreateTable(string s)
    {
        var m = Regex.Match(s, @"^CREATE\s+TABLE\s+(\S+?)\s*\((.*)\)\s*$", RegexOptions.Singleline | I);
        string table = Catalog.BareName(m.Groups[1].Value);
        var items = new List<string>();
        int depth = 0, start = 0;
        string body = m.Groups[2].Value;
        for (int i = 0; i <= body.Length; i++)
        {
            if (i == body.Length || (body[i] == ',' && depth == 0)) { items.Add(body.Substring(start, i - start).Trim()); start = i + 1; }
            else if (body[i] == '(') depth++;
            else if (body[i] == ')') depth--;
        }
        var keys = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
        foreach (string it in items)
        {
            var pk = Regex.Match(it, @"^(?:CONSTRAINT\s+\S+\s+)?PRIMARY\s+KEY\s*(?:NON)?(?:CLUSTERED)?\s*\((.*)\)", RegexOptions.Singleline | I);
            if (pk.Success) foreach (string k in pk.Groups[1].Value.Split(',')) keys.Add(Catalog.BareName(k.Trim().Split(' ')[0]));
        }
        var defs = new List<string>();
        var round = new List<string>();
        foreach (string item in items)
        {
            string it = Regex.Replace(Regex.Replace(item, @"\b(NON)?CLUSTERED\b", "", I), @"\(\s*max\s*\)", "(8000)", I);
            var c = Regex.Match(it, @"^(\S+)\s+(\w+(?:\s*\([^)]*\))?)(.*)$", RegexOptions.Singleline);
            if (Regex.IsMatch(it, @"^(CONSTRAINT|PRIMARY|UNIQUE|FOREIGN|CHECK)\b", I) || !c.Success) { defs.Add(it); continue; }
            string col = Catalog.BareName(c.Groups[1].Value), rest = c.Groups[3].Value;
            ColType t = TypeOf(c.Groups[2].Value);
            string def = it;
            if ((keys.Contains(col) || Regex.IsMatch(rest, @"\bPRIMARY\s+KEY\b", I)) && !Regex.IsMatch(rest, @"\bNOT\s+NULL\b", I)) def += " NOT NULL";
            if (t.Kind == 's') def += " COLLATE CI";
            if (t.Kind == 'd') { def += " COLLATE DT"; round.Add("\"" + col + "\" = STANDIN_DATE(\"" + col + "\")"); }
            if (t.Kind == 'n') round.Add("\"" + col + "\" = round(\"" + col + "\", " + t.Scale + ")");
            defs.Add(def);
        }
        string sql = "CREATE TABLE \"" + table + "\" (" + string.Join(", ", defs) + ")";
        if (round.Count == 0) return sql;
        string fix = " ON \"" + table + "\" BEGIN UPDATE \"" + table + "\" SET " + string.Join(", ", round) + " WHERE rowid = NEW.rowid; END";
        return sql + "; CREATE TRIGGER \"" + table + "_round_i\" AFTER INSERT" + fix + "; CREATE TRIGGER \"" + table + "_round_u\" AFTER UPDATE" + fix;
    }

    public static ColType TypeOf(string decl)
    {
        var m = Regex.Match(decl ?? "", @"^\s*(\w+)\s*(?:\(\s*(\d+)\s*(?:,\s*(\d+))?\s*\))?");
        int a = m.Groups[2].Success ? int.Parse(m.Groups[2].Value) : -1;
        switch (m.Groups[1].Value.ToLowerInvariant())
        {
            case "int": case "integer": return new ColType { Kind = 'i', Size = 4 };
            case "bigint": return new ColType { Kind = 'i', Size = 8 };
            case "smallint": return new ColType { Kind = 'i', Size = 2 };
            case "tinyint": return new ColType { Kind = 'i', Size = 1 };
            case "bit": return new ColType { Kind = 'b' };
            // real is sent as an 8-byte float here, where SQL Server sends it as a 4-byte one.
            case "float": case "real": return new ColType { Kind = 'f' };
            // date, smalldatetime and datetime2 are all sent as datetime, with its 1/300-second
            // steps, unlike SQL Server, which sends each as its own type.
            case "datetime": case "smalldatetime": case "date": case "datetime2": return new ColType { Kind = 'd' };
            case "decimal": case "numeric":
                return new ColType { Kind = 'n', Prec = (byte)(a < 0 ? 18 : a), Scale = (byte)(m.Groups[3].Success ? int.Parse(m.Groups[3].Value) : 0) };
            // money is sent as numeric(19,4), not as the money type SQL Server sends.
            case "money": return new ColType { Kind = 'n', Prec = 19, Scale = 4 };
            // Every other type, char, varchar and text included, goes out as nvarchar of at most
            // 4000 characters: nvarchar(max), rewritten to (8000) by CreateTable, ends as
            // nvarchar(4000), where SQL Server keeps each column's own type and length.
            default: return new ColType { Kind = 's', Size = a < 1 || a > 4000 ? 4000 : a };
        }
    }

    // The type of a result column that is no table's column, from its values, as SQL Server would type it.
    public static ColType Infer(List<object[]> rows, int i)
    {
        // SQL Server types an expression from its operands; here the values decide. For example,
        // 1.5 and 2.125 give Places 1 and 3, so numeric(38,3); a result with no rows gives
        // nvarchar(4000); longs beyond the int range give bigint.
        bool text = false, real = false, dates = true;
        long min = 0, max = 0;
        int scale = 2, ints = 0;
        foreach (object[] row in rows)
        {
            object v = row[i];
            if (v is string s) { text = true; dates &= Regex.IsMatch(s, @"^\d{4}-\d\d-\d\d \d\d:\d\d:\d\d\.\d{3}$"); }
            else if (v is double d) { real = true; scale = Math.Max(scale, Places(d)); }
            else if (v is long l) { ints++; min = Math.Min(min, l); max = Math.Max(max, l); }
        }
        if (text || !real && ints == 0) return text && dates ? new ColType { Kind = 'd' } : new ColType { Kind = 's', Size = 4000 };
        if (real) return new ColType { Kind = 'n', Prec = 38, Scale = (byte)scale };
        return new ColType { Kind = 'i', Size = min < int.MinValue || max > int.MaxValue ? 8 : 4 };
    }

    static int Places(double d)
    {
        for (int s = 0; s < 6; s++)
            if (Math.Abs(Math.Round(d, s) - d) < 1e-9 * Math.Max(1, Math.Abs(d))) return s;
        return 6;
    }

    static readonly string[] DateFormats = { "yyyy-MM-dd HH:mm:ss.fff", "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd", "M/d/yyyy", "M/d/yyyy H:mm:ss", "M/d/yyyy h:mm:ss tt", "yyyy-MM-ddTHH:mm:ss", "yyyyMMdd" };

    public static bool ParseDate(string s, out DateTime d) => DateTime.TryParseExact(s.Trim(), DateFormats, CultureInfo.InvariantCulture, DateTimeStyles.None, out d);

    public static string DateText(DateTime d) => d.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture);

    public static int CompareDates(string a, string b)
    {
        DateTime x, y;
        return ParseDate(a, out x) && ParseDate(b, out y) ? x.CompareTo(y) : string.CompareOrdinal(a, b);
    }

    public static bool IsNumeric(object v)
    {
        decimal d;
        return v is long || v is double || (v is string s && decimal.TryParse(s.Trim(), NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.InvariantCulture, out d));
    }

    public static object Literal(string s)
    {
        if (s.StartsWith("'")) return s.Substring(1, s.Length - 2).Replace("''", "'");
        long l;
        double d;
        if (long.TryParse(s, out l)) return l;
        if (double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, out d)) return d;
        return DBNull.Value;
    }

    public static long ToLong(object v)
    {
        if (v is long l) return l;
        if (v is double d) return (long)d;
        decimal m;
        return v is string s && decimal.TryParse(s.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, out m) ? (long)m : 0;
    }

    public static decimal ToDecimal(object v)
    {
        if (v is long l) return l;
        if (v is double d) return (decimal)d;
        decimal m;
        return v is string s && decimal.TryParse(s.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, out m) ? m : 0;
    }

    public static DateTime ToDate(object v)
    {
        DateTime d;
        if (v is string s && ParseDate(s, out d)) return d;
        // A value that is no date is sent as 1900-01-01, and ToLong and ToDecimal give 0 for text
        // that is no number; a SQL Server column of those types would have refused such a value
        // when it was stored.
        return new DateTime(1900, 1, 1);
    }
}

partial class Session
{
    static readonly Regex WrapHead = new Regex(@"^\s*SET FMTONLY OFF;\s*(SET NO_BROWSETABLE ON;)?\s*(SET FMTONLY ON;)?", RegexOptions.IgnoreCase);
    static readonly Regex WrapTail = new Regex(@"\s*(SET FMTONLY OFF;)?\s*(SET NO_BROWSETABLE OFF;)?\s*$", RegexOptions.IgnoreCase);

    SqliteCommand Cmd(string text)
    {
        var c = db.CreateCommand();
        c.CommandText = text;
        c.Transaction = tx;
        return c;
    }

    // Runs a batch (or an RPC's statement) and writes its tokens: results, counts, or the error that
    // stops it. The command builder's key-info wrapper asks for TABNAME/COLINFO (browse) and no rows.
    void Execute(string sql, Dictionary<string, object> ps, bool inProc)
    {
        bool browse = false, fmtOnly = false;
        Match h = WrapHead.Match(sql);
        if (h.Success)
        {
            browse = h.Groups[1].Success;
            fmtOnly = h.Groups[2].Success;
            sql = WrapTail.Replace(sql.Substring(h.Length), "");
        }
        byte tok = inProc ? DoneInProc : DoneTok;
        List<string> stmts = Sql.Statements(sql);
        if (stmts.Count == 0) Done(tok, 0, 0, 0);
        for (int i = 0; i < stmts.Count; i++)
        {
            w.Flush();
            long mark = buf.Length;
            try { RunOne(stmts[i], ps, browse, fmtOnly, tok, i < stmts.Count - 1 ? DoneMore : (ushort)0); }
            catch (Exception e) when (!(e is IOException))
            {
                w.Flush();
                buf.SetLength(mark);
                Error(ErrorNumber(e), Regex.Replace(e.Message, @"^SQLite Error \d+: '(.*)'\.$", "$1", RegexOptions.Singleline));
                Done(tok, DoneError, 0, 0);
                // Returning here skips the rest of the batch; SQL Server goes on with the next
                // statement after most statement errors, such as a duplicate key, unless
                // XACT_ABORT is on.
                return;
            }
        }
    }

    void RunOne(string stmt, Dictionary<string, object> ps, bool browse, bool fmtOnly, byte tok, ushort more)
    {
        string verb = Sql.Verb(stmt);
        // SET statements, NOCOUNT included, have no effect here, so row counts are always sent.
        if (verb == "set" || cat.Define(stmt)) { Done(tok, more, 0, 0); return; }
        using (var cmd = Cmd(Sql.Translate(stmt)))
        {
            if (ps != null) foreach (var p in ps) cmd.Parameters.AddWithValue(p.Key, p.Value ?? DBNull.Value);
            if (verb != "select" && verb != "with")
            {
                int n = cmd.ExecuteNonQuery();
                if (verb == "create" || verb == "drop" || verb == "alter") cat.Forget();
                ushort kind = (ushort)(verb == "insert" ? 0xC3 : verb == "delete" ? 0xC4 : verb == "update" ? 0xC5 : 0);
                Done(tok, (ushort)(more | (kind != 0 ? DoneCount : 0)), kind, kind != 0 ? n : 0);
                return;
            }
            using (var r = cmd.ExecuteReader())
            {
                int rows = Result(r, browse, fmtOnly);
                Done(tok, (ushort)(more | DoneCount), 0xC1, rows);
            }
        }
    }

    // COLMETADATA (NOT NULL columns with the fixed types, as SQL Server sends them), TABNAME and COLINFO
    // in browse mode, then the rows.
    int Result(SqliteDataReader r, bool browse, bool fmtOnly)
    {
        int n = r.FieldCount;
        DataTable schema = r.GetSchemaTable();
        var rows = new List<object[]>();
        while (r.Read()) { var a = new object[n]; r.GetValues(a); rows.Add(a); }
        var types = new ColType[n];
        var names = new string[n];
        var tables = new string[n];
        var bases = new string[n];
        for (int i = 0; i < n; i++)
        {
            DataRow s = schema.Rows[i];
            tables[i] = s["BaseTableName"] as string;
            bases[i] = s["BaseColumnName"] as string;
            names[i] = r.GetName(i);
            ColType? t = string.IsNullOrEmpty(tables[i]) ? null : cat.Column(Cmd, tables[i], bases[i]);
            if (t == null)
            {
                tables[i] = null;
                types[i] = Sql.Infer(rows, i);
                if (!Regex.IsMatch(names[i], @"^[A-Za-z_]\w*$")) names[i] = ""; // SQL Server names no unaliased expression
            }
            else types[i] = t.Value;
            if (types[i].NotNull && rows.Any(a => a[i] is DBNull)) types[i].NotNull = false;
        }
        w.Write((byte)0x81); w.Write((ushort)n);
        for (int i = 0; i < n; i++)
        {
            w.Write(0); w.Write((ushort)(types[i].NotNull ? 0x08 : 0x09));
            TypeInfo(types[i]);
            BVarChar(names[i]);
        }
        if (browse)
        {
            var tabs = tables.Where(t => t != null).Distinct(StringComparer.OrdinalIgnoreCase).ToList();
            w.Write((byte)0xA4); w.Write((ushort)tabs.Sum(t => 3 + t.Length * 2));
            foreach (string t in tabs) { w.Write((byte)1); UsVarChar(t); }
            var info = new MemoryStream();
            for (int i = 0; i < n; i++)
            {
                bool renamed = tables[i] != null && !names[i].Equals(bases[i], StringComparison.OrdinalIgnoreCase);
                info.WriteByte((byte)(i + 1));
                info.WriteByte((byte)(tables[i] == null ? 0 : tabs.FindIndex(t => t.Equals(tables[i], StringComparison.OrdinalIgnoreCase)) + 1));
                info.WriteByte((byte)((tables[i] == null ? 4 : 0) | (types[i].Key && tables[i] != null ? 8 : 0) | (renamed ? 0x20 : 0)));
                if (renamed) { info.WriteByte((byte)bases[i].Length); info.Write(Encoding.Unicode.GetBytes(bases[i])); }
            }
            w.Write((byte)0xA5); w.Write((ushort)info.Length); w.Write(info.ToArray());
        }
        if (fmtOnly) return 0;
        foreach (object[] row in rows)
        {
            w.Write((byte)0xD1);
            for (int i = 0; i < n; i++) Value(types[i], row[i]);
        }
        return rows.Count;
    }

    void TypeInfo(ColType t)
    {
        switch (t.Kind)
        {
            case 'i':
                if (t.NotNull) w.Write((byte)(t.Size == 8 ? 0x7F : t.Size == 4 ? 0x38 : t.Size == 2 ? 0x34 : 0x30));
                else { w.Write((byte)0x26); w.Write((byte)t.Size); }
                break;
            case 'b': if (t.NotNull) w.Write((byte)0x32); else { w.Write((byte)0x68); w.Write((byte)1); } break;
            case 'f': if (t.NotNull) w.Write((byte)0x3E); else { w.Write((byte)0x6D); w.Write((byte)8); } break;
            case 'd': if (t.NotNull) w.Write((byte)0x3D); else { w.Write((byte)0x6F); w.Write((byte)8); } break;
            // numeric always goes out as nullable with a 17-byte length whatever its precision;
            // SQL Server sizes it by precision as 5, 9, 13 or 17 bytes.
            case 'n': w.Write((byte)0x6C); w.Write((byte)17); w.Write(t.Prec); w.Write(t.Scale); break;
            default: w.Write((byte)0xE7); w.Write((ushort)(t.Size * 2)); w.Write(Collation); break;
        }
    }

    void Value(ColType t, object v)
    {
        bool isNull = v == null || v is DBNull;
        switch (t.Kind)
        {
            case 'i':
                if (!t.NotNull) { w.Write((byte)(isNull ? 0 : t.Size)); if (isNull) return; }
                long l = Sql.ToLong(v);
                if (t.Size == 8) w.Write(l); else if (t.Size == 4) w.Write((int)l); else if (t.Size == 2) w.Write((short)l); else w.Write((byte)l);
                break;
            case 'b':
                if (!t.NotNull) { w.Write((byte)(isNull ? 0 : 1)); if (isNull) return; }
                w.Write((byte)(Sql.ToLong(v) != 0 ? 1 : 0));
                break;
            case 'f':
                if (!t.NotNull) { w.Write((byte)(isNull ? 0 : 8)); if (isNull) return; }
                w.Write(v is double d ? d : (double)Sql.ToDecimal(v));
                break;
            case 'd':
                if (!t.NotNull) { w.Write((byte)(isNull ? 0 : 8)); if (isNull) return; }
                DateTime dt = Sql.ToDate(v);
                int days = (dt.Date - new DateTime(1900, 1, 1)).Days;
                long ticks = (long)Math.Round(dt.TimeOfDay.TotalMilliseconds * 0.3);
                if (ticks >= 25920000) { days++; ticks = 0; }
                w.Write(days); w.Write((uint)ticks);
                break;
            case 'n':
                if (isNull) { w.Write((byte)0); return; }
                decimal m = Math.Round(Sql.ToDecimal(v), t.Scale, MidpointRounding.AwayFromZero);
                decimal scaled = Math.Abs(m);
                for (int k = 0; k < t.Scale; k++) scaled *= 10;
                var mag = new byte[16];
                byte[] b = new BigInteger(scaled).ToByteArray();
                Array.Copy(b, mag, Math.Min(16, b.Length));
                w.Write((byte)17); w.Write((byte)(m < 0 ? 0 : 1)); w.Write(mag);
                break;
            default:
                if (isNull) { w.Write((ushort)0xFFFF); return; }
                string s = v is string str ? str : v is double dd ? dd.ToString(CultureInfo.InvariantCulture) : Convert.ToString(v, CultureInfo.InvariantCulture);
                byte[] u = Encoding.Unicode.GetBytes(s);
                w.Write((ushort)u.Length); w.Write(u);
                break;
        }
    }
}
