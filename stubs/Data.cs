// Stand-in for the host framework (namespace Exact.Data): SQL builders and a connection, on SQLite.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text.RegularExpressions;
using Mono.Data.Sqlite;

namespace Exact.Data
{
    [Flags]
    public enum EDLQueryOptions
    {
        None = 0,
        ReadOnlyTransaction = 1,
        CacheOptimizeOnPKWithParam = 2,
        /// <summary>The first value of the first row.</summary>
        ExecuteScalar = 16,
        /// <summary>The first row, as a one-dimensional array.</summary>
        SingleRecord = 32,
    }

    public enum JoinType { Inner, InnerJoin, Left, LeftOuter, LeftOuterJoin }

    /// <summary>The operators of a text filter, and EqualToList for an IN list.</summary>
    public enum Operators { EqualTo = 0, NotEqualTo = 1, Contains = 2, StartsWith = 3, EndsWith = 4, EqualToList = 5 }

    public class EDLTransaction
    {
        readonly Connection conn;
        readonly string name;
        bool done;

        internal EDLTransaction(Connection conn, string name)
        {
            this.conn = conn;
            this.name = name;
            conn.ExecSql("SAVEPOINT " + name, null);
        }

        public void Commit()
        {
            if (done) return;
            done = true;
            conn.ExecSql("RELEASE " + name, null);
        }

        public void Rollback()
        {
            if (done) return;
            done = true;
            conn.ExecSql("ROLLBACK TO " + name, null);
            conn.ExecSql("RELEASE " + name, null);
        }
    }

    /// <summary>Where clauses shared by the builders. Values given with a where are bound as named parameters;
    /// AppendWhereParameter(column, n) binds the n-th value handed to Query or Exec.</summary>
    public abstract class SqlBuilder
    {
        protected readonly Connection conn;
        readonly List<string> wheres = new List<string>();
        internal readonly Dictionary<string, object> Values = new Dictionary<string, object>();

        protected SqlBuilder(Connection conn) { this.conn = conn; }

        protected string AddValue(object value)
        {
            string name = "@v" + Values.Count;
            Values[name] = value;
            return name;
        }

        public void AppendWhereParameter(string column, int number = 1) => wheres.Add(column + " = @" + number);

        public void AppendWhereUnsecure(string condition) => wheres.Add("(" + condition + ")");

        public void AppendWhere(string column, object value)
        {
            wheres.Add(value == null ? column + " IS NULL" : column + " = " + AddValue(value));
        }

        public void AppendWhere(string column, Operators op, object value)
        {
            switch (op)
            {
                case Operators.EqualToList:
                    var items = value is IEnumerable list && !(value is string) ? list.Cast<object>().ToList() : new List<object> { value };
                    wheres.Add(items.Count == 0 ? "1 = 0" : column + " IN (" + string.Join(", ", items.Select(AddValue)) + ")");
                    break;
                case Operators.NotEqualTo: wheres.Add(column + " <> " + AddValue(value)); break;
                case Operators.Contains: wheres.Add(column + " LIKE '%' || " + AddValue(value) + " || '%'"); break;
                case Operators.StartsWith: wheres.Add(column + " LIKE " + AddValue(value) + " || '%'"); break;
                case Operators.EndsWith: wheres.Add(column + " LIKE '%' || " + AddValue(value)); break;
                default: AppendWhere(column, value); break;
            }
        }

        /// <summary>A range; either end may be Nothing. A 'to' date without a time includes that whole day.</summary>
        public void AppendWhere(string column, object from, object to)
        {
            if (from != null) wheres.Add(column + " >= " + AddValue(from));
            if (to != null)
            {
                var end = Convert.ToDateTime(to, CultureInfo.InvariantCulture);
                if (end.TimeOfDay == TimeSpan.Zero) wheres.Add(column + " < " + AddValue(end.AddDays(1)));
                else wheres.Add(column + " <= " + AddValue(end));
            }
        }

        protected string WhereSql => wheres.Count == 0 ? "" : " WHERE " + string.Join(" AND ", wheres);

        internal abstract string ToSql();
    }

    public class QueryBuilder : SqlBuilder
    {
        readonly List<string> selects = new List<string>();
        readonly List<string> froms = new List<string>();
        readonly List<string> orders = new List<string>();

        public QueryBuilder(Connection conn) : base(conn) { }

        public string Select { get; set; }
        public string From { get; set; }
        public string OrderBy { get; set; }
        public int Top { get; set; }

        public void AppendSelect(string columns) => selects.Add(columns);

        public void AppendFrom(string table) => froms.Add(", " + table);

        public void AppendFrom(JoinType join, string table, string on)
        {
            bool inner = join == JoinType.Inner || join == JoinType.InnerJoin;
            froms.Add((inner ? " INNER JOIN " : " LEFT OUTER JOIN ") + table + " ON " + on);
        }

        public void AppendOrderBy(string column, bool descending = false) => orders.Add(column + (descending ? " DESC" : ""));

        internal override string ToSql()
        {
            var select = string.Join(", ", new[] { Select }.Concat(selects).Where(s => !string.IsNullOrEmpty(s)));
            var from = ((From ?? "") + string.Concat(froms)).TrimStart(',', ' ');
            var order = string.Join(", ", new[] { OrderBy }.Concat(orders).Where(s => !string.IsNullOrEmpty(s)));
            return "SELECT " + select + " FROM " + from + WhereSql + (order.Length > 0 ? " ORDER BY " + order : "") + (Top > 0 ? " LIMIT " + Top : "");
        }
    }

    public class UpdateBuilder : SqlBuilder
    {
        readonly List<string> sets = new List<string>();

        public UpdateBuilder(Connection conn) : base(conn) { }

        public string Table { get; set; }

        public void AppendSetValue(string column, object value) => sets.Add(column + " = " + (value == null ? "NULL" : AddValue(value)));

        internal override string ToSql() => "UPDATE " + Table + " SET " + string.Join(", ", sets) + WhereSql;
    }

    public class DeleteBuilder : SqlBuilder
    {
        public DeleteBuilder(Connection conn) : base(conn) { }

        public string Table { get; set; }

        internal override string ToSql() => "DELETE FROM " + Table + WhereSql;
    }

    /// <summary>The host's database connection, on a SQLite file. SQL Server's (nolock) hint and IsNull are adapted.</summary>
    public class Connection
    {
        readonly SqliteConnection db;
        int savepoints;

        public Connection(string dbPath)
        {
            db = new SqliteConnection("Data Source=" + dbPath + ";Version=3;BinaryGUID=False;");
            db.Open();
            ExecSql("PRAGMA foreign_keys = ON", null);
            ExecSql("PRAGMA busy_timeout = 10000", null);
        }

        /// <summary>Rows as Object(row, column); Nothing for no row; SingleRecord gives the first row,
        /// ExecuteScalar its first value. DB NULL comes back as Nothing, GUIDs as strings.</summary>
        public object Query(QueryBuilder qb, object parameters = null, EDLQueryOptions options = EDLQueryOptions.None, object transaction = null, int maxRows = -1)
        {
            using (var cmd = Command(qb, parameters)) return Shape(cmd, options, maxRows);
        }

        /// <summary>The rows of a query given as SQL text, such as a list's ListValues.</summary>
        internal object[,] QueryText(string sql)
        {
            using (var cmd = new SqliteCommand(Adapt(sql), db)) return (object[,])Shape(cmd, EDLQueryOptions.None, -1);
        }

        static object Shape(SqliteCommand cmd, EDLQueryOptions options, int maxRows)
        {
            var rows = new List<object[]>();
            using (var reader = cmd.ExecuteReader())
            {
                while (reader.Read() && (maxRows < 0 || rows.Count < maxRows))
                {
                    var row = new object[reader.FieldCount];
                    for (int i = 0; i < row.Length; i++) row[i] = HostValue(reader.GetValue(i));
                    rows.Add(row);
                }
            }
            if (rows.Count == 0) return null;
            if ((options & EDLQueryOptions.ExecuteScalar) != 0) return rows[0][0];
            if ((options & EDLQueryOptions.SingleRecord) != 0) return rows[0];
            var result = new object[rows.Count, rows[0].Length];
            for (int r = 0; r < rows.Count; r++)
                for (int c = 0; c < rows[r].Length; c++) result[r, c] = rows[r][c];
            return result;
        }

        public int Exec(SqlBuilder builder, object parameters = null, EDLQueryOptions options = EDLQueryOptions.None)
        {
            using (var cmd = Command(builder, parameters)) return cmd.ExecuteNonQuery();
        }

        public EDLTransaction CreateTransaction(System.Data.IsolationLevel level) => new EDLTransaction(this, "t" + (++savepoints));

        /// <summary>The value as a SQL literal.</summary>
        public string Literal(object value, int type)
        {
            if (value == null) return "NULL";
            value = DbValue(value);
            if (value is string s) return "'" + s.Replace("'", "''") + "'";
            return Convert.ToString(value, CultureInfo.InvariantCulture);
        }

        internal int ExecSql(string sql, object parameters)
        {
            using (var cmd = new SqliteCommand(sql, db))
            {
                Bind(cmd, parameters);
                return cmd.ExecuteNonQuery();
            }
        }

        SqliteCommand Command(SqlBuilder builder, object parameters)
        {
            var cmd = new SqliteCommand(Adapt(builder.ToSql()), db);
            foreach (var v in builder.Values) cmd.Parameters.AddWithValue(v.Key, DbValue(v.Value));
            Bind(cmd, parameters);
            return cmd;
        }

        /// <summary>Binds the values handed to Query or Exec as @1, @2...; a value of Nothing is bound as NULL.</summary>
        static void Bind(SqliteCommand cmd, object parameters)
        {
            var list = parameters is object[] array ? array : new[] { parameters };
            for (int i = 0; i < list.Length; i++)
                if (cmd.CommandText.Contains("@" + (i + 1))) cmd.Parameters.AddWithValue("@" + (i + 1), DbValue(list[i]));
        }

        static readonly Regex NoLock = new Regex(@"\(\s*nolock\s*\)", RegexOptions.IgnoreCase);
        static readonly Regex IsNull = new Regex(@"\bIsNull\s*\(", RegexOptions.IgnoreCase);

        static string Adapt(string sql) => IsNull.Replace(NoLock.Replace(sql, ""), "IfNull(");

        internal static object DbValue(object value)
        {
            switch (value)
            {
                case null: return DBNull.Value;
                case Guid g: return g.ToString();
                case bool b: return b ? 1 : 0;
                case DateTime d: return d.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
                case Enum e: return Convert.ToInt32(e);
                default: return value;
            }
        }

        static object HostValue(object value)
        {
            if (value is DBNull) return null;
            if (value is Guid g) return g.ToString();
            return value;
        }
    }
}
