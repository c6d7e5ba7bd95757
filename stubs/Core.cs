// Stand-in for the host framework (namespace Exact.Core): environment, settings, terms, URLs.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Web;
using Exact.Common;
using Exact.Data;

namespace Exact.Core
{
    public enum SettingType { Program = 0, Device = 1 }

    public class Language
    {
        public string Code { get; set; }
        public string Description { get; set; }
        public string NativeDescription { get; set; }
    }

    /// <summary>The signed-in user's context: the database connection, the user and its language.</summary>
    public class Environment
    {
        readonly int userID;

        /// <summary>Opens the database at dbPath as the host user userName (users are in the host table Users).</summary>
        public Environment(string dbPath, string userName)
        {
            Connection = new Connection(dbPath);
            var qb = new QueryBuilder(Connection) { Select = "ID, IsAdmin, LanguageCode", From = "Users" };
            qb.AppendWhereParameter("UserName", 1);
            var user = (object[])Connection.Query(qb, userName, EDLQueryOptions.SingleRecord);
            if (user == null) throw new UnauthorizedAccessException("Unknown user: " + userName);
            userID = Convert.ToInt32(user[0]);
            UserName = userName;
            IsAdmin = Convert.ToBoolean(user[1]);
            Term = new Term(this, Convert.ToString(user[2]), "EN", true);
        }

        public Connection Connection { get; }
        public Term Term { get; }
        public bool IsAdmin { get; }
        public string UserName { get; }

        public bool IsUserInRole(int roleID)
        {
            var qb = new QueryBuilder(Connection) { Select = "1", From = "UserRoles" };
            qb.AppendWhereParameter("UserID", 1);
            qb.AppendWhereParameter("RoleID", 2);
            return Connection.Query(qb, new object[] { userID, roleID }, EDLQueryOptions.ExecuteScalar) != null;
        }

        /// <summary>A setting from the host table Settings; the default where none is stored. Setting it stores it.</summary>
        [System.Runtime.CompilerServices.IndexerName("Setting")]
        public object this[SettingType type, string name, object defaultValue]
        {
            get
            {
                var qb = new QueryBuilder(Connection) { Select = "Value", From = "Settings" };
                qb.AppendWhereParameter("SettingType", 1);
                qb.AppendWhereParameter("Name", 2);
                return Connection.Query(qb, new object[] { (int)type, name }, EDLQueryOptions.ExecuteScalar) ?? defaultValue;
            }
            set
            {
                var delete = new DeleteBuilder(Connection) { Table = "Settings" };
                delete.AppendWhereParameter("SettingType", 1);
                delete.AppendWhereParameter("Name", 2);
                Connection.Exec(delete, new object[] { (int)type, name });
                if (value == null) return;
                Connection.ExecSql("INSERT INTO Settings (SettingType, Name, Value) VALUES (@1, @2, @3)", new object[] { (int)type, name, Convert.ToString(value, CultureInfo.InvariantCulture) });
            }
        }

        public string FormatDateTime(object value, DateTimeFormat format = DateTimeFormat.Default)
        {
            if (value == null) return "";
            var d = Convert.ToDateTime(value, CultureInfo.InvariantCulture);
            switch (format)
            {
                case DateTimeFormat.Date: return d.ToString("dd-MM-yyyy", CultureInfo.InvariantCulture);
                case DateTimeFormat.Date_Compact: return d.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture);
                case DateTimeFormat.Time: return d.ToString("HH:mm", CultureInfo.InvariantCulture);
                default: return d.ToString("yyyy-MM-dd HH:mm", CultureInfo.InvariantCulture);
            }
        }

        public string FormatNumber(object value, int decimals)
        {
            return Convert.ToDouble(value, CultureInfo.InvariantCulture).ToString("N" + decimals, CultureInfo.InvariantCulture);
        }

        /// <summary>Writes the message to the host's ErrorLog table and to standard error.</summary>
        public void LogError(HttpContext context, string message)
        {
            string url = context == null ? "" : context.Request.RawUrl;
            Console.Error.WriteLine("{0} {1}", url, message);
            Connection.ExecSql("INSERT INTO ErrorLog (Url, Message, Created) VALUES (@1, @2, @3)", new object[] { url, message, DateTime.Now });
        }
    }

    /// <summary>Texts in one language from the host table Terms, falling back to the text given.</summary>
    public class Term
    {
        readonly Environment env;

        public Term(Environment env, string language, string systemLanguage, bool unused)
        {
            this.env = env;
            Language = string.IsNullOrEmpty(language) ? systemLanguage : language;
            SystemLanguage = systemLanguage;
        }

        public string Language { get; }
        public string SystemLanguage { get; }

        public IEnumerable<Language> Languages
        {
            get
            {
                var qb = new QueryBuilder(env.Connection) { Select = "Code, Description, NativeDescription", From = "Languages", OrderBy = "Code" };
                var rows = (object[,])env.Connection.Query(qb);
                for (int i = 0; rows != null && i <= rows.GetUpperBound(0); i++)
                    yield return new Language { Code = (string)rows[i, 0], Description = (string)rows[i, 1], NativeDescription = (string)rows[i, 2] };
            }
        }

        public string String(int id, string text)
        {
            if (id <= 0) return text;
            var qb = new QueryBuilder(env.Connection) { Select = "Text", From = "Terms" };
            qb.AppendWhereParameter("ID", 1);
            qb.AppendWhereParameter("LanguageCode", 2);
            return (string)env.Connection.Query(qb, new object[] { id, Language }, EDLQueryOptions.ExecuteScalar) ?? text;
        }

        public string ConstructTerm(string text) => text;

        public string ConstructTerm(int id, string text) => String(id, text);

        /// <summary>Joins two terms; a suffix text that starts with ':' is joined as "first: second".</summary>
        public string ConstructTerm(int id, string text, int suffixID, string suffixText)
        {
            string first = String(id, text);
            string second = String(suffixID, suffixText) ?? "";
            if (second.StartsWith(":")) return first + ": " + second.Substring(1);
            return first + " " + second;
        }
    }

    public class UrlCreator
    {
        readonly List<KeyValuePair<string, string>> parameters = new List<KeyValuePair<string, string>>();

        public UrlCreator(Environment env) { }

        public string Ref { get; set; }

        public void Add(string name, object value)
        {
            parameters.Add(new KeyValuePair<string, string>(name, Convert.ToString(value is Enum ? Convert.ToInt32(value) : value, CultureInfo.InvariantCulture)));
        }

        public override string ToString()
        {
            if (parameters.Count == 0) return Ref;
            return Ref + "?" + string.Join("&", parameters.Select(p => HttpUtility.UrlEncode(p.Key) + "=" + HttpUtility.UrlEncode(p.Value)));
        }
    }

    public static class Tools
    {
        /// <summary>Escapes text for use inside a single- or double-quoted JavaScript string.</summary>
        public static string JavaScriptEncode(string text)
        {
            var sb = new StringBuilder();
            foreach (char c in text ?? "")
            {
                switch (c)
                {
                    case '\\': sb.Append("\\\\"); break;
                    case '\'': sb.Append("\\'"); break;
                    case '"': sb.Append("\\\""); break;
                    case '\n': sb.Append("\\n"); break;
                    case '\r': sb.Append("\\r"); break;
                    case '\t': sb.Append("\\t"); break;
                    case '<': sb.Append("\\x3C"); break;
                    default: sb.Append(c); break;
                }
            }
            return sb.ToString();
        }
    }
}
