// Stands in for SQL Server: runs the T-SQL text the program sends on SQLite (small rewrites of the
// forms it uses) and turns SQLite rows into TDS result sets.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn
{
    /// <summary>A result set: columns with their TDS types, and rows of values.</summary>
    sealed class ResultSet
    {
        public List<Column> Columns = new List<Column>();
        public List<object[]> Rows = new List<object[]>();
        /// <summary>Browse mode: the base tables that the columns come from (TABNAME); null otherwise.</summary>
        public List<string> Tables;

        /// <summary>
        /// Reads every row; a column's TDS type comes from its declared type, else from its values. In
        /// browse mode each column also gets its base table and column, key and identity flags.
        /// </summary>
        public static ResultSet Read(SqliteDataReader r, bool browse = false)
        {
            var rs = new ResultSet();
            var schema = browse ? r.GetSchemaTable() : null;
            int n = r.FieldCount;
            var decl = new string[n];
            for (int i = 0; i < n; i++) { try { decl[i] = r.GetDataTypeName(i).ToUpperInvariant(); } catch (Exception) { decl[i] = ""; } }
            while (r.Read())
            {
                var row = new object[n];
                for (int i = 0; i < n; i++) row[i] = r.IsDBNull(i) ? null : r.GetValue(i);
                rs.Rows.Add(row);
            }
            for (int i = 0; i < n; i++) rs.Columns.Add(new Column { Name = r.GetName(i), Type = TypeFor(decl[i], rs.Rows.Select(x => x[i])) });
            if (schema != null) rs.Browse(schema);
            rs.Normalize();
            return rs;
        }

        void Browse(System.Data.DataTable schema)
        {
            Tables = new List<string>();
            for (int i = 0; i < Columns.Count; i++)
            {
                var row = schema.Rows[i];
                var table = row["BaseTableName"] as string;
                if (string.IsNullOrEmpty(table)) continue;
                if (!Tables.Contains(table)) Tables.Add(table);
                var c = Columns[i];
                c.Table = (byte)(Tables.IndexOf(table) + 1);
                c.Key = row["IsKey"] is bool key && key;
                c.BaseColumn = row["BaseColumnName"] as string;
                c.Flags = (ushort)((row["AllowDBNull"] is bool nullable && !nullable ? 0 : 0x01) | (row["IsAutoIncrement"] is bool identity && identity ? 0x10 : 0x08));
            }
        }

        /// <summary>A result set of named columns whose types follow the values given.</summary>
        public static ResultSet Of(string[] names, IEnumerable<object[]> rows)
        {
            var rs = new ResultSet { Rows = rows.ToList() };
            for (int i = 0; i < names.Length; i++) rs.Columns.Add(new Column { Name = names[i], Type = TypeFor("", rs.Rows.Select(x => x[i])) });
            rs.Normalize();
            return rs;
        }

        static TypeInfo TypeFor(string decl, IEnumerable<object> values)
        {
            var vals = values.Where(v => v != null).ToList();
            if (decl.Contains("DATE") || decl.Contains("TIME")) return TypeInfo.Of(Tds.DateTimeN, 8);
            if (decl.StartsWith("BIT")) return TypeInfo.Of(Tds.BitN, 1);
            if (decl.Contains("MONEY")) return TypeInfo.Of(Tds.DecimalN, 17, 38, 4);
            if (decl.StartsWith("DECIMAL") || decl.StartsWith("NUMERIC"))
            {
                var m = Regex.Match(decl, @"\(\s*\d+\s*,\s*(\d+)\s*\)");
                return TypeInfo.Of(Tds.DecimalN, 17, 38, (byte)(m.Success ? int.Parse(m.Groups[1].Value) : 0));
            }
            if (decl.StartsWith("FLOAT") || decl.StartsWith("REAL") || decl.StartsWith("DOUBLE")) return TypeInfo.Of(Tds.FltN, 8);
            if (decl.Contains("BLOB") || decl.Contains("BINARY") || decl == "IMAGE")
                return TypeInfo.Of(Tds.BigVarBinary, vals.All(v => v is byte[] b && b.Length <= 8000) ? 8000 : 0xFFFF);
            if (decl.StartsWith("BIGINT")) return TypeInfo.Of(Tds.IntN, 8);
            if (decl.StartsWith("SMALLINT")) return TypeInfo.Of(Tds.IntN, 2);
            if (decl.StartsWith("TINYINT")) return TypeInfo.Of(Tds.IntN, 1);
            bool allInt = vals.All(v => v is long || v is int || v is short || v is byte);
            bool fits = vals.All(v => !(v is long l) || (l >= int.MinValue && l <= int.MaxValue));
            if (decl.StartsWith("INT") && allInt) return TypeInfo.Of(Tds.IntN, fits ? 4 : 8);
            if (vals.Count > 0 && allInt) return TypeInfo.Of(Tds.IntN, fits ? 4 : 8);
            if (vals.Count > 0 && vals.All(v => v is bool)) return TypeInfo.Of(Tds.BitN, 1);
            if (vals.Count > 0 && vals.All(v => v is double || v is float || v is long || v is int)) return TypeInfo.Of(Tds.FltN, 8);
            if (vals.Count > 0 && vals.All(v => v is decimal)) return TypeInfo.Of(Tds.DecimalN, 17, 38, 4);
            if (vals.Count > 0 && vals.All(v => v is DateTime)) return TypeInfo.Of(Tds.DateTimeN, 8);
            if (vals.Count > 0 && vals.All(v => v is byte[]))
                return TypeInfo.Of(Tds.BigVarBinary, vals.Max(v => ((byte[])v).Length) <= 8000 ? 8000 : 0xFFFF);
            int longest = vals.Count == 0 ? 0 : vals.Max(v => (TypeInfo.Text(v) ?? "").Length);
            return TypeInfo.Of(Tds.NVarChar, longest <= 4000 ? 8000 : 0xFFFF);
        }

        /// <summary>Converts the stored values to what each column's type carries.</summary>
        void Normalize()
        {
            for (int i = 0; i < Columns.Count; i++)
            {
                var t = Columns[i].Type.Type;
                foreach (var row in Rows)
                {
                    var v = row[i];
                    if (v == null) continue;
                    if (t == Tds.DateTimeN) row[i] = TypeInfo.ToDateTime(v);
                    else if (t == Tds.BitN) row[i] = TypeInfo.ToBool(v);
                    else if (t == Tds.IntN && !(v is long || v is int || v is short || v is byte || v is bool))
                        row[i] = long.TryParse(Convert.ToString(v, CultureInfo.InvariantCulture), out var l) ? (object)l : null;
                    else if (t == Tds.FltN && v is string fs) row[i] = double.TryParse(fs, NumberStyles.Float, CultureInfo.InvariantCulture, out var d) ? (object)d : null;
                    else if (t == Tds.DecimalN && v is string ds) row[i] = decimal.TryParse(ds, NumberStyles.Float, CultureInfo.InvariantCulture, out var m) ? (object)m : null;
                }
            }
        }

        public void Write(TdsWriter w, byte doneToken)
        {
            w.ColMetadata(Columns);
            if (Tables != null && Tables.Count > 0) w.BrowseInfo(Tables, Columns);
            foreach (var row in Rows) w.Row(Columns, row);
            w.Done(doneToken, Tds.DoneCount, Tds.CmdSelect, Rows.Count);
        }
    }

    /// <summary>T-SQL text as the program sends it, rewritten for SQLite.</summary>
    static class TSql
    {
        /// <summary>Rules applied outside string literals, in order. Add a rule here for a form the program sends.</summary>
        static readonly (Regex find, string replace)[] Rules =
        {
            (new Regex(@"\[([^\]]*)\]"), "\"$1\""),
            (new Regex(@"\bN(?=')"), ""),
            (new Regex(@"\bmaster\s*\.\s*(dbo)?\s*\.\s*", RegexOptions.IgnoreCase), ""),
            (new Regex(@"\bdbo\s*\.\s*", RegexOptions.IgnoreCase), ""),
            (new Regex(@"@@identity\b|\bscope_identity\s*\(\s*\)", RegexOptions.IgnoreCase), "last_insert_rowid()"),
            (new Regex(@"\bwith\s*\(\s*nolock\s*\)", RegexOptions.IgnoreCase), ""),
        };

        static readonly Regex Top = new Regex(@"^(\s*select\s+(?:distinct\s+)?)top\s*\(?\s*(\d+)\s*\)?\s+", RegexOptions.IgnoreCase);

        public static string Rewrite(string statement, string version)
        {
            var parts = Regex.Split(statement, @"('(?:[^']|'')*')");
            for (int i = 0; i < parts.Length; i += 2)
            {
                foreach (var (find, replace) in Rules) parts[i] = find.Replace(parts[i], replace);
                parts[i] = Regex.Replace(parts[i], @"@@version\b", "'" + version.Replace("'", "''") + "'", RegexOptions.IgnoreCase);
            }
            var sql = string.Concat(parts);
            var top = Top.Match(sql);
            if (top.Success) sql = Top.Replace(sql, "$1", 1) + " LIMIT " + top.Groups[2].Value;
            return sql;
        }

        /// <summary>Splits a batch at semicolons and GO lines outside string literals.</summary>
        public static List<string> Split(string batch)
        {
            // SqlClient appends " SET FMTONLY OFF; SET NO_BROWSETABLE OFF;" straight after the command text.
            batch = Regex.Replace(batch, @"\s+(SET\s+(?:FMTONLY|NO_BROWSETABLE)\s+(?:ON|OFF)\s*;)", ";$1", RegexOptions.IgnoreCase);
            var list = new List<string>();
            var sb = new StringBuilder();
            bool quoted = false;
            foreach (var ch in batch)
            {
                if (ch == '\'') quoted = !quoted;
                if (ch == ';' && !quoted) { list.Add(sb.ToString()); sb.Clear(); continue; }
                sb.Append(ch);
            }
            list.Add(sb.ToString());
            return list.SelectMany(s => Regex.Split(s, @"^\s*GO\s*$", RegexOptions.Multiline | RegexOptions.IgnoreCase))
                       .Where(s => s.Trim().Length > 0).ToList();
        }

        public static object Bindable(object v)
        {
            switch (v)
            {
                case null: return DBNull.Value;
                case DateTime dt: return dt.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture);
                case bool b: return b ? 1L : 0L;
                case decimal d: return (double)d;
                case Guid g: return g.ToString().ToUpperInvariant();
                default: return v;
            }
        }
    }
}
