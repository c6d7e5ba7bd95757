// Stand-in for the host framework: the list view of the host's pages and its data source for one
// business component record.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Web;
using System.Web.UI;

namespace Exact.Web.UI.Controls
{
    public class ListViewColumn : CaptionControl
    {
        public bool Sortable { get; set; } = true;
        protected override void Render(HtmlTextWriter w) { }
        internal string HeaderText => Text;
    }

    /// <summary>A check-box column: its value is the list of the ticked rows' values, or Nothing.</summary>
    public class ListViewCheckBoxColumn : ListViewColumn
    {
        public object Value
        {
            get
            {
                var values = HttpContext.Current.Request.Form.GetValues(ID);
                return values == null || values.Length == 0 ? null : values;
            }
        }

        /// <summary>An unticked box for the row's value.</summary>
        public void RowCellCheck(object value) => RowCellCheck(false, value);

        public void RowCellCheck(bool isChecked, object value)
        {
            ((ListView)Parent).RowCell(string.Format("<input type=\"checkbox\" name=\"{0}\" value=\"{1}\"{2} />", ID, HttpUtility.HtmlAttributeEncode(Convert.ToString(value, CultureInfo.InvariantCulture)), isChecked ? " checked" : ""));
        }
    }

    /// <summary>A list: when it renders it raises Query (the page sets Data), then GetData (the page writes
    /// the rows with RowStart, RowCell..., RowEnd). A click on a column header sorts by that column.</summary>
    public class ListView : CaptionControl
    {
        readonly StringBuilder rows = new StringBuilder();
        bool inRow;

        public event EventHandler Query;
        public event EventHandler GetData;

        public object Data { get; set; }

        public int Rows => Data is Array a && a.Length > 0 ? a.GetLength(0) : 0;

        public List<ListViewColumn> Columns => Controls.OfType<ListViewColumn>().ToList();

        public string SortColumn => HttpContext.Current.Request.Form[ID + "_Sort"];

        public bool SortDescending => HttpContext.Current.Request.Form[ID + "_SortDesc"] == "1";

        public void RowStart(int row)
        {
            if (inRow) RowEnd();
            rows.AppendFormat("<tr class=\"{0}\">", row % 2 == 0 ? "even" : "odd");
            inRow = true;
        }

        public void RowEnd()
        {
            rows.Append("</tr>");
            inRow = false;
        }

        public void RowCell(object text, string attributes = "", bool encode = false)
        {
            var s = Convert.ToString(text, CultureInfo.InvariantCulture);
            rows.AppendFormat("<td {0}>{1}</td>", attributes, encode ? HttpUtility.HtmlEncode(s) : s);
        }

        public void RowCellRef(object text, string url, string attributes = "", string target = "")
        {
            RowCell(string.Format("<a href=\"{0}\"{1}>{2}</a>", HttpUtility.HtmlAttributeEncode(url), string.IsNullOrEmpty(target) ? "" : " target=\"" + target + "\"", HttpUtility.HtmlEncode(Convert.ToString(text))), attributes);
        }

        public void RowCellTerm(object termID, object text, int suffixID = 0, string suffix = "")
        {
            var term = HostPage.term;
            int id = termID == null ? 0 : Convert.ToInt32(termID);
            var caption = string.IsNullOrEmpty(suffix) ? term.String(id, Convert.ToString(text)) : term.ConstructTerm(id, Convert.ToString(text), suffixID, suffix);
            RowCell(caption, "", true);
        }

        public void RowCellSpace(int count = 1)
        {
            for (int i = 0; i < count; i++) RowCell("&nbsp;");
        }

        public void RowCellCheck(object value, Checkmark checkmark = Checkmark.Default, string attributes = "")
        {
            bool on = value != null && Convert.ToBoolean(value, CultureInfo.InvariantCulture);
            RowCell(on ? (checkmark == Checkmark.Alternate ? "&#10004;" : "&#9745;") : "&#9744;", attributes);
        }

        public void RowCellDate(object value)
        {
            RowCell(HostPage.env.FormatDateTime(value, Exact.Common.DateTimeFormat.Date_Compact), "", true);
        }

        public void RowCellImageRef(string image, string url, string alt, string attributes = "")
        {
            RowCell(string.Format("<a href=\"{0}\" {1}><img src=\"images/{2}\" alt=\"{3}\" /></a>", url, attributes, image, HttpUtility.HtmlAttributeEncode(alt)));
        }

        protected override void Render(HtmlTextWriter w)
        {
            Query?.Invoke(this, EventArgs.Empty);
            GetData?.Invoke(this, EventArgs.Empty);
            if (inRow) RowEnd();
            if (!Visible) return;
            w.Write("<input type=\"hidden\" id=\"{0}_Sort\" name=\"{0}_Sort\" value=\"{1}\" />", ID, HttpUtility.HtmlAttributeEncode(SortColumn ?? ""));
            w.Write("<input type=\"hidden\" id=\"{0}_SortDesc\" name=\"{0}_SortDesc\" value=\"{1}\" />", ID, SortDescending ? "1" : "");
            w.Write("<table id=\"{0}\" class=\"listview\"><thead><tr>", ClientID);
            foreach (var c in Columns)
            {
                if (c is ListViewCheckBoxColumn || !c.Sortable) w.Write("<th>{0}</th>", HttpUtility.HtmlEncode(c.HeaderText));
                else w.Write("<th><a href=\"#\" onclick=\"SysSort('{0}', '{1}'); return false;\">{2}</a></th>", ID, c.ID, HttpUtility.HtmlEncode(c.HeaderText));
            }
            w.Write("</tr></thead><tbody>{0}</tbody></table>", rows);
        }
    }

    public enum BCDataSourceAction { None, Edit, Save, SaveAndNew, Delete, Close }

    /// <summary>One record of the business component named in BusinessComponent. The record ID and BCAction
    /// (0 new, 1 edit) come from the post or the query string; the clicked button's Action from SysAction.
    /// Fields whose ID is a property name are bound to it.</summary>
    public class BCDataSource : Control
    {
        Exact.Repository.BusinessComponent bc;
        BCDataSourceAction startAction;
        string recordID;

        public event EventHandler BeforeUpdate;
        public event EventHandler AfterEdit;

        public string BusinessComponent { get; set; }
        public string ListPage { get; set; }
        public List<string> Errors { get; } = new List<string>();

        public BCDataSourceAction StartAction { get { Start(); return startAction; } }

        public BCDataSourceAction Action
        {
            get
            {
                var action = HttpContext.Current.Request.Form["SysAction"];
                return Page.IsPostBack && Enum.TryParse(action, out BCDataSourceAction a) ? a : BCDataSourceAction.None;
            }
        }

        public Exact.Repository.Property Prop(string name) { Start(); return bc.Prop(name); }

        void Start()
        {
            if (bc != null) return;
            var request = HttpContext.Current.Request;
            recordID = request.Form["ID"] ?? request.QueryString["ID"];
            var bcAction = request.Form["BCAction"] ?? request.QueryString["BCAction"];
            startAction = bcAction == "1" && !string.IsNullOrEmpty(recordID) ? BCDataSourceAction.Edit : BCDataSourceAction.None;
            bc = new Exact.Repository.BusinessComponent(((Exact.Web.UI.Page.Base)Page).env, BusinessComponent);
            if (startAction == BCDataSourceAction.Edit) bc.Edit(recordID); else bc.AddNew();
        }

        /// <summary>Loads the record into the fields, or on a post takes the fields into the record and runs
        /// the clicked action: Save, SaveAndNew or Delete.</summary>
        public void Apply()
        {
            Start();
            var fields = bc.Props.Select(p => new { Prop = p, Field = Page.FindControl(p.Name) as FieldBase }).Where(x => x.Field != null).ToList();
            if (!Page.IsPostBack)
            {
                if (startAction == BCDataSourceAction.Edit) LoadFields();
                else foreach (var x in fields) if (x.Field.Value == null) x.Field.Value = x.Prop.Value;
                return;
            }
            foreach (var x in fields) x.Prop.Value = x.Field.BoundValue;
            var action = Action;
            if (action == BCDataSourceAction.Save || action == BCDataSourceAction.SaveAndNew)
            {
                BeforeUpdate?.Invoke(this, EventArgs.Empty);
                if (!bc.Update(false))
                {
                    Errors.AddRange(bc.Errors);
                    var messages = FindAll<BCErrorMessages>(Page).FirstOrDefault();
                    foreach (var e in bc.Errors) messages?.Errors.Add(e);
                    return;
                }
                if (action == BCDataSourceAction.SaveAndNew)
                {
                    var query = HttpUtility.ParseQueryString(HttpContext.Current.Request.QueryString.ToString());
                    query.Remove("ID");
                    query["BCAction"] = "0";
                    Page.Response.Redirect(HttpContext.Current.Request.Path + "?" + query, true);
                }
                startAction = BCDataSourceAction.Edit;
                recordID = Convert.ToString(bc.Prop("ID").Value);
                LoadFields();
            }
            else if (action == BCDataSourceAction.Delete)
            {
                bc.Delete();
                Page.Response.Redirect(ListPage ?? "/", true);
            }
        }

        void LoadFields()
        {
            foreach (var p in bc.Props)
                if (Page.FindControl(p.Name) is FieldBase field) field.Value = p.Value;
            AfterEdit?.Invoke(this, EventArgs.Empty);
        }

        static IEnumerable<T> FindAll<T>(Control root) where T : Control
        {
            foreach (Control c in root.Controls)
            {
                if (c is T t) yield return t;
                foreach (var d in FindAll<T>(c)) yield return d;
            }
        }

        protected override void Render(HtmlTextWriter w)
        {
            w.Write("<input type=\"hidden\" id=\"BCAction\" name=\"BCAction\" value=\"{0}\" />", startAction == BCDataSourceAction.Edit ? 1 : 0);
            w.Write("<input type=\"hidden\" id=\"ID\" name=\"ID\" value=\"{0}\" />", HttpUtility.HtmlAttributeEncode(recordID ?? ""));
            w.Write("<input type=\"hidden\" id=\"SysAction\" name=\"SysAction\" value=\"\" />");
        }
    }
}
