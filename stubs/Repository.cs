// Stand-in for the host framework (namespace Exact.Repository): business components over tables,
// defined in *.repository.xml files beside the assemblies, with the IErc* business rules of a component.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using Exact.Data;

namespace Exact.Repository
{
    public enum ERLockMode { None, Write, Exclusive }
    public enum EREditOptions { None, NoReadTransaction }
    public enum EREditMode { NewItem, EditItem }
    public enum ERBasicType { String, Integer, Int64, Single, Boolean, DateTime, Guid, Enum, Table }

    public interface IErcProp { object get_Value(string PropName); void set_Value(string PropName, object value); }
    public interface IErcPropDirty { void set_Dirty(string PropName, bool value); }
    public interface IErcDefault { object get_Default(string PropName); }
    public interface IErcValidate { bool Validate(string PropName); string get_ValidationError(string PropName); }
    public interface IErcProcess { void Process(EREditMode EditMode); }
    public interface IErcDelete { void Delete(); }

    /// <summary>Base of a component's business rules; the component hands it the environment.</summary>
    public abstract class ERCBase
    {
        protected string m_relationValue;
        public Exact.Core.Environment env { get; internal set; }
        public Connection conn => env.Connection;
        public Exact.Core.Term term => env.Term;
    }

    public class Property
    {
        internal object Loaded;
        /// <summary>The column's default, for a new record.</summary>
        internal string Default;
        object value;

        internal Property(string name, ERBasicType type) { Name = name; BasicType = type; }

        public string Name { get; }
        public ERBasicType BasicType { get; }
        public bool IsDirty { get; internal set; }
        public bool IsEmpty => value == null || (value is string s && s.Length == 0);

        public object Value
        {
            get => value;
            set { this.value = Normalize(value); IsDirty = !Equals(this.value, Loaded); }
        }

        internal void Load(object v) { value = Loaded = Normalize(v); IsDirty = false; }

        object Normalize(object v)
        {
            if (v == null || v is DBNull || (v is string e && e.Length == 0 && BasicType != ERBasicType.String)) return null;
            switch (BasicType)
            {
                case ERBasicType.Guid: return Guid.Parse(v.ToString()).ToString();
                case ERBasicType.Boolean:
                    if (v is string s) return s == "1" || s.Equals("true", StringComparison.OrdinalIgnoreCase) || s.Equals("on", StringComparison.OrdinalIgnoreCase);
                    return Convert.ToBoolean(v, CultureInfo.InvariantCulture);
                case ERBasicType.Integer: return Convert.ToInt32(v, CultureInfo.InvariantCulture);
                case ERBasicType.Int64: return Convert.ToInt64(v, CultureInfo.InvariantCulture);
                case ERBasicType.Single: return Convert.ToDouble(v, CultureInfo.InvariantCulture);
                case ERBasicType.DateTime: return Convert.ToDateTime(v, CultureInfo.InvariantCulture);
                default: return v is string ? v : Convert.ToString(v, CultureInfo.InvariantCulture);
            }
        }
    }

    public class PropertyCollection : List<Property>
    {
        public bool Contains(string name) => this.Any(p => p.Name.Equals(name, StringComparison.OrdinalIgnoreCase));
    }

    public class BusinessComponent
    {
        readonly Exact.Core.Environment env;
        readonly string table, key;
        readonly ERCBase erc;
        bool isNew;

        public BusinessComponent(Exact.Core.Environment env, string name)
        {
            this.env = env;
            var def = Definition(name);
            table = (string)def.Attribute("Table");
            key = (string)def.Attribute("Key") ?? "ID";
            var ercName = (string)def.Attribute("Erc");
            if (ercName != null)
            {
                erc = (ERCBase)Activator.CreateInstance(Type.GetType(ercName, true));
                erc.env = env;
            }
            var columns = (object[,])env.Connection.Query(new QueryBuilder(env.Connection) { Select = "name, type, dflt_value", From = "pragma_table_info('" + table + "')" });
            for (int i = 0; i <= columns.GetUpperBound(0); i++)
                Props.Add(new Property((string)columns[i, 0], TypeOf((string)columns[i, 1])) { Default = ((string)columns[i, 2])?.Trim('\'') });
        }

        public PropertyCollection Props { get; } = new PropertyCollection();
        public List<string> Errors { get; } = new List<string>();

        public Property Prop(string name)
        {
            return Props.FirstOrDefault(p => p.Name.Equals(name, StringComparison.OrdinalIgnoreCase))
                ?? throw new ArgumentException("Property " + name + " does not exist.");
        }

        public void AddNew()
        {
            isNew = true;
            foreach (var p in Props) p.Load(p.Default);
            if (erc is IErcDefault d)
                foreach (var p in Props) { var v = d.get_Default(p.Name); if (v != null) p.Value = v; }
        }

        public void Edit(object id, ERLockMode lockMode = ERLockMode.None, EREditOptions options = EREditOptions.None)
        {
            var qb = new QueryBuilder(env.Connection) { Select = string.Join(", ", Props.Select(p => p.Name)), From = table };
            qb.AppendWhereParameter(key, 1);
            var row = (object[])env.Connection.Query(qb, Prop(key).BasicType == ERBasicType.Guid ? Guid.Parse(id.ToString()).ToString() : id, EDLQueryOptions.SingleRecord);
            if (row == null) throw new KeyNotFoundException("Record not found: " + id);
            isNew = false;
            for (int i = 0; i < Props.Count; i++) Props[i].Load(row[i]);
        }

        /// <summary>Validates through the component's rules, writes the row and runs Process, in one transaction.
        /// A rule that refuses blocks the save: its messages are in Errors, and raised unless raiseErrors is False.</summary>
        public bool Update(bool raiseErrors = true)
        {
            Errors.Clear();
            var now = DateTime.Now;
            if (isNew && Prop(key).BasicType == ERBasicType.Guid && Prop(key).IsEmpty) Prop(key).Value = Guid.NewGuid();
            if (isNew && Props.Contains("syscreated")) Prop("syscreated").Value = now;
            if (Props.Contains("sysmodified")) Prop("sysmodified").Value = now;
            HandValues();
            if (erc is IErcValidate validate)
                foreach (var p in Props)
                    if (!validate.Validate(p.Name)) Errors.Add(validate.get_ValidationError(p.Name));
            if (Errors.Count > 0)
            {
                if (raiseErrors) throw new InvalidOperationException(string.Join("\r\n", Errors));
                return false;
            }
            var trans = env.Connection.CreateTransaction(System.Data.IsolationLevel.ReadCommitted);
            try
            {
                // A new row gets the table's defaults for the properties left empty.
                var written = isNew ? Props.Where(p => p.Value != null).ToList() : Props.ToList();
                string sql = isNew
                    ? "INSERT INTO " + table + " (" + string.Join(", ", written.Select(p => p.Name)) + ") VALUES (" + string.Join(", ", written.Select((p, i) => "@" + (i + 1))) + ")"
                    : "UPDATE " + table + " SET " + string.Join(", ", written.Select((p, i) => p.Name + " = @" + (i + 1))) + " WHERE " + key + " = @" + (written.IndexOf(Prop(key)) + 1);
                env.Connection.ExecSql(sql, written.Select(p => Connection.DbValue(p.Value)).ToArray());
                (erc as IErcProcess)?.Process(isNew ? EREditMode.NewItem : EREditMode.EditItem);
                trans.Commit();
            }
            catch
            {
                trans.Rollback();
                throw;
            }
            Edit(Prop(key).Value);
            return true;
        }

        /// <summary>Deletes the record being edited; a component whose rules delete does so in their place.</summary>
        public void Delete()
        {
            if (erc is IErcDelete d)
            {
                HandValues();
                d.Delete();
                return;
            }
            var delete = new DeleteBuilder(env.Connection) { Table = table };
            delete.AppendWhereParameter(key, 1);
            env.Connection.Exec(delete, Prop(key).Value);
        }

        void HandValues()
        {
            if (erc == null) return;
            foreach (var p in Props)
            {
                (erc as IErcProp)?.set_Value(p.Name, p.Value);
                (erc as IErcPropDirty)?.set_Dirty(p.Name, isNew ? p.Value != null : p.IsDirty);
            }
        }

        static ERBasicType TypeOf(string declared)
        {
            switch ((declared ?? "").ToUpperInvariant().Split('(')[0].Trim())
            {
                case "UNIQUEIDENTIFIER": case "GUID": return ERBasicType.Guid;
                case "BIT": case "BOOLEAN": return ERBasicType.Boolean;
                case "DATETIME": case "DATE": return ERBasicType.DateTime;
                case "INT": case "INTEGER": case "SMALLINT": case "TINYINT": return ERBasicType.Integer;
                case "BIGINT": return ERBasicType.Int64;
                case "FLOAT": case "REAL": case "NUMERIC": case "DECIMAL": return ERBasicType.Single;
                default: return ERBasicType.String;
            }
        }

        /// <summary>The &lt;BusinessComponent Name Table Key Erc&gt; element of that name in the *.repository.xml files of the bin folder.</summary>
        static XElement Definition(string name)
        {
            var dir = System.Web.Hosting.HostingEnvironment.IsHosted ? System.Web.HttpRuntime.BinDirectory : Path.GetDirectoryName(typeof(BusinessComponent).Assembly.Location);
            return Directory.GetFiles(dir, "*.repository.xml")
                .SelectMany(f => XDocument.Load(f).Descendants("BusinessComponent"))
                .FirstOrDefault(e => (string)e.Attribute("Name") == name)
                ?? throw new ArgumentException("Business component " + name + " is not defined.");
        }
    }
}
