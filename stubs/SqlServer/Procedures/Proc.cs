// Stands in for SQL Server: the frame every stored procedure of the stand-in runs in. A procedure is
// a static method marked [Proc("name")] in a class named after the ZaltaTro module that calls it.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Reflection;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn
{
    [AttributeUsage(AttributeTargets.Method, AllowMultiple = true)]
    sealed class ProcAttribute : Attribute
    {
        public readonly string Name;
        public ProcAttribute(string name) { Name = name; }
    }

    /// <summary>An error a procedure raises (RAISERROR): the client sees it as a SqlException.</summary>
    sealed class ProcError : Exception
    {
        public readonly int Number;
        public ProcError(string message, int number = 50000) : base(message) { Number = number; }
    }

    sealed class RpcParam
    {
        public string Name;          // as the client sent it, with '@'
        public bool Output;
        public TypeInfo Type;
        public object Value;
    }

    sealed class ProcContext
    {
        public readonly SqliteConnection Db;
        public readonly SqliteTransaction Tx;
        public readonly string Name;
        /// <summary>The server's databases (for the procedures of master, whose Db is in memory).</summary>
        public Store Store;
        /// <summary>The server name the client connected with (its login's).</summary>
        public string ServerName = "";
        readonly Dictionary<string, RpcParam> _params = new Dictionary<string, RpcParam>(StringComparer.OrdinalIgnoreCase);
        readonly TdsWriter _w;
        public int Return;

        public ProcContext(string name, SqliteConnection db, SqliteTransaction tx, IEnumerable<RpcParam> ps, TdsWriter w)
        {
            Name = name; Db = db; Tx = tx; _w = w;
            foreach (var p in ps) _params[p.Name.TrimStart('@')] = p;
        }

        static readonly Dictionary<string, Action<ProcContext>> Registry = typeof(ProcContext).Assembly.GetTypes()
            .SelectMany(t => t.GetMethods(BindingFlags.Static | BindingFlags.Public | BindingFlags.NonPublic))
            .SelectMany(m => m.GetCustomAttributes<ProcAttribute>().Select(a => (a.Name, m)))
            .ToDictionary(x => x.Name, x => (Action<ProcContext>)x.m.CreateDelegate(typeof(Action<ProcContext>)), StringComparer.OrdinalIgnoreCase);

        public static Action<ProcContext> Find(string name)
        {
            name = name.Trim('[', ']');
            int dot = name.LastIndexOf('.');
            if (dot >= 0) name = name.Substring(dot + 1).Trim('[', ']');
            return Registry.TryGetValue(name, out var p) ? p : null;
        }

        // ---- parameters ----
        public bool Has(string name) => _params.TryGetValue(name, out var p) && p.Value != null;
        public object this[string name] => _params.TryGetValue(name, out var p) ? p.Value : null;
        public string Str(string name) => TypeInfo.Text(this[name]);
        public int Int(string name) => (int)Long(name);
        public long Long(string name)
        {
            var v = this[name];
            if (v == null) return 0;
            if (v is string s) return long.TryParse(s.Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture, out var l) ? l : 0;
            if (v is bool b) return b ? 1 : 0;
            return Convert.ToInt64(v, CultureInfo.InvariantCulture);
        }

        /// <summary>Sets an output parameter's value.</summary>
        public void Out(string name, object value)
        {
            if (_params.TryGetValue(name, out var p)) p.Value = value;
        }

        // ---- SQL on the database ----
        SqliteCommand Command(string sql, (string name, object value)[] extra)
        {
            var cmd = Db.CreateCommand();
            cmd.Transaction = Tx;
            cmd.CommandText = sql;
            // Each @Name in the text takes an extra value of that name, else the procedure's parameter
            // of that name (any letter case), else NULL.
            foreach (var name in Regex.Matches(sql, @"@(\w+)").Select(m => m.Groups[1].Value).Distinct())
            {
                int i = Array.FindIndex(extra, e => string.Equals(e.name.TrimStart('@'), name, StringComparison.OrdinalIgnoreCase));
                cmd.Parameters.AddWithValue("@" + name, TSql.Bindable(i >= 0 ? extra[i].value : this[name]));
            }
            return cmd;
        }

        /// <summary>Runs a query; the procedure's parameters and the extra values bind by name (@Name).</summary>
        public ResultSet Query(string sql, params (string name, object value)[] extra)
        {
            using var cmd = Command(sql, extra);
            using var r = cmd.ExecuteReader();
            return ResultSet.Read(r);
        }

        public object Scalar(string sql, params (string name, object value)[] extra)
        {
            using var cmd = Command(sql, extra);
            var v = cmd.ExecuteScalar();
            return v is DBNull ? null : v;
        }

        /// <summary>Runs a statement and gives the rows it changed.</summary>
        public int Exec(string sql, params (string name, object value)[] extra)
        {
            using var cmd = Command(sql, extra);
            return cmd.ExecuteNonQuery();
        }

        public long LastId() => (long)Scalar("select last_insert_rowid()");

        // ---- what goes back to the client ----
        /// <summary>Sends a result set, in the order the caller reads them (the last is Tn 999).</summary>
        public void Emit(ResultSet rs) => rs.Write(_w, Tds.TokDoneInProc);

        public ResultSet Select(string sql, params (string name, object value)[] extra)
        {
            var rs = Query(sql, extra);
            Emit(rs);
            return rs;
        }

        /// <summary>Reports a row count, as a procedure without SET NOCOUNT ON does.</summary>
        public void Count(int rows, ushort cmd = Tds.CmdUpdate) => _w.Done(Tds.TokDoneInProc, Tds.DoneCount, cmd, rows);

        public void Info(string message) => _w.Error(true, 0, 0, message, Name);

        public ProcError Raise(string message) => new ProcError(message);

        // ---- the check of @OperationUid/@Pslwd that ClsAcNew adds to each call ----
        /// <summary>The password part of a @Pslwd value; callers add ",###LOGIN" or ",###<version>" after it.</summary>
        public static string PasswordPart(string pslwd)
        {
            pslwd ??= "";
            int i = pslwd.IndexOf(",###", StringComparison.Ordinal);
            return i < 0 ? pslwd : pslwd.Substring(0, i);
        }

        /// <summary>True when @OperationUid names a user whose password hash is @Pslwd.</summary>
        public bool UserOk()
        {
            var stored = Scalar("select Pslwd from Users where UID = @OperationUid and IsMember = 0") as string;
            return stored != null && string.Equals(stored, PasswordPart(Str("Pslwd")), StringComparison.OrdinalIgnoreCase);
        }

        public void CheckUser()
        {
            if (!UserOk()) throw Raise("操作员口令错误");
        }

        public bool IsSysAdmin() => UserOk() && Convert.ToInt64(Scalar("select IsSysAdmin from Users where UID = @OperationUid") ?? 0L) == 1;
    }
}
