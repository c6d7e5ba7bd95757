// Stand-in for the host framework (namespace Exact.Web.UI.Controls): the card, field and button
// controls of the host's pages, in plain HTML. A field takes its value from the posted form, else the
// query string, under its ID; an empty value is Nothing.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Web;
using System.Web.UI;
using Exact.Data;

namespace Exact.Web.UI.Controls
{
    public enum ListItemStyles { Selectable, Disabled }
    public enum Checkmark { Default, Alternate }

    /// <summary>A control with a caption that is translated through the page's terms.</summary>
    public abstract class CaptionControl : Control
    {
        public string Caption { get; set; }
        public int CaptionID { get; set; }
        public string CaptionSuffix { get; set; }
        public int CaptionSuffixID { get; set; }

        protected Exact.Web.UI.Page.Base HostPage => Page as Exact.Web.UI.Page.Base;

        protected string Text
        {
            get
            {
                var term = HostPage?.term;
                if (term == null) return (Caption ?? "") + (CaptionSuffix ?? "");
                return string.IsNullOrEmpty(CaptionSuffix) ? term.String(CaptionID, Caption ?? "") : term.ConstructTerm(CaptionID, Caption ?? "", CaptionSuffixID, CaptionSuffix);
            }
        }

        protected static string Encode(object text) => HttpUtility.HtmlEncode(Convert.ToString(text, CultureInfo.InvariantCulture));

        protected void RenderBlock(HtmlTextWriter w, string tag, string cssClass, string caption)
        {
            w.Write("<{0} id=\"{1}\" class=\"{2}\">", tag, ClientID, cssClass);
            if (caption != null) w.Write(tag == "fieldset" ? "<legend>{0}</legend>" : "<h3>{0}</h3>", Encode(caption));
            RenderChildren(w);
            w.Write("</{0}>", tag);
        }
    }

    public class CardControl : CaptionControl { protected override void Render(HtmlTextWriter w) => RenderBlock(w, "div", "card", null); }
    public class CardRow : CaptionControl { protected override void Render(HtmlTextWriter w) => RenderBlock(w, "div", "cardrow", null); }
    public class CardColumn : CaptionControl { protected override void Render(HtmlTextWriter w) => RenderBlock(w, "div", "cardcolumn", null); }

    public class CardSection : CaptionControl
    {
        public bool ShowHeader { get; set; } = true;
        protected override void Render(HtmlTextWriter w) => RenderBlock(w, "fieldset", "cardsection", ShowHeader && !string.IsNullOrEmpty(Caption) ? Text : null);
    }

    public class CardListView : CardSection { }

    public class CardField : CaptionControl
    {
        public bool ShowLabel { get; set; } = true;
        protected override void Render(HtmlTextWriter w)
        {
            w.Write("<div id=\"{0}\" class=\"cardfield\">", ClientID);
            if (ShowLabel) w.Write("<label>{0}</label> ", Encode(Text));
            RenderChildren(w);
            w.Write("</div>");
        }
    }

    public class Header : CaptionControl { protected override void Render(HtmlTextWriter w) => w.Write("<h1 id=\"{0}\">{1}</h1>", ClientID, Encode(Text)); }

    public class HeaderButton : CaptionControl { protected override void Render(HtmlTextWriter w) { } }

    public class HeaderProperties : Control
    {
        public string InnerHTML { get; set; }
        protected override void Render(HtmlTextWriter w) => w.Write("<div class=\"headerprops\">{0}</div>", InnerHTML);
    }

    public class ButtonBar : CaptionControl { protected override void Render(HtmlTextWriter w) => RenderBlock(w, "div", "buttonbar", null); }

    /// <summary>A button: opens navigateURL, runs OnClientClick, or posts its Action to the page's BCDataSource.</summary>
    public class Button : CaptionControl
    {
        public bool Enabled { get; set; } = true;
        public string navigateURL { get; set; }
        public string OnClientClick { get; set; }
        public string Action { get; set; }

        protected override void Render(HtmlTextWriter w)
        {
            string click = !string.IsNullOrEmpty(navigateURL) ? "location.href='" + Exact.Core.Tools.JavaScriptEncode(navigateURL) + "';"
                : !string.IsNullOrEmpty(Action) ? (OnClientClick ?? "") + "SysSetValue('SysAction', '" + Action + "'); SysSubmit();"
                : OnClientClick;
            w.Write("<button type=\"button\" id=\"{0}\" class=\"exButton\" onclick=\"{1}\"{2}>{3}</button> ", ClientID, HttpUtility.HtmlAttributeEncode(click), Enabled ? "" : " disabled", Encode(Text));
        }
    }

    public class Image : CaptionControl
    {
        public string Src { get; set; }
        protected override void Render(HtmlTextWriter w) => w.Write("<img id=\"{0}\" src=\"{1}\" title=\"{2}\" alt=\"{2}\" />", ClientID, Src, Encode(Text));
    }

    public class Literal : CaptionControl { protected override void Render(HtmlTextWriter w) => w.Write(Caption); }

    public class BCErrorMessages : Control
    {
        public enum BCErrorMessagesMode { Errors = 0, Warnings = 1, Message = 2 }

        public class ErrorList
        {
            internal readonly List<KeyValuePair<string, bool>> Items = new List<KeyValuePair<string, bool>>();
            public int Count => Items.Count;
            public void Add(string message, bool isHtml = false) => Items.Add(new KeyValuePair<string, bool>(message, isHtml));
        }

        public BCErrorMessagesMode Mode { get; set; }
        public ErrorList Errors { get; } = new ErrorList();

        protected override void Render(HtmlTextWriter w)
        {
            if (Errors.Count == 0) return;
            w.Write("<div id=\"{0}\" class=\"{1}\">", ClientID, Mode == BCErrorMessagesMode.Message ? "message" : "errors");
            foreach (var e in Errors.Items) w.Write("<div>{0}</div>", e.Value ? e.Key : HttpUtility.HtmlEncode(e.Key));
            w.Write("</div>");
        }
    }

    /// <summary>Base of the input fields.</summary>
    public abstract class FieldBase : CaptionControl
    {
        object value;
        bool hasValue;

        public bool Enabled { get; set; } = true;
        public bool Valid { get; set; } = true;
        public string ValidationError { get; set; }
        public bool StartFocus { get; set; }
        public bool AutoPostBack { get; set; }

        public virtual object Value
        {
            get
            {
                if (!hasValue) { value = Posted(ID); hasValue = true; }
                return value;
            }
            set { this.value = value; hasValue = true; }
        }

        /// <summary>The value a BCDataSource stores for this field.</summary>
        public virtual object BoundValue => Value;

        protected static object Posted(string name)
        {
            var request = HttpContext.Current.Request;
            var v = request.Form[name] ?? request.QueryString[name];
            return string.IsNullOrEmpty(v) ? null : v;
        }

        protected string Attributes => string.Format("id=\"{0}\" name=\"{0}\"{1}{2}", ID, Enabled ? "" : " disabled", AutoPostBack ? " onchange=\"SysSubmit();\"" : "");

        protected string ValueText => Value is DateTime d ? d.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture) : Convert.ToString(Value, CultureInfo.InvariantCulture);

        /// <summary>A disabled field posts nothing: a hidden twin keeps its value in the post.</summary>
        protected void RenderDisabledValue(HtmlTextWriter w)
        {
            if (!Enabled) w.Write("<input type=\"hidden\" name=\"{0}\" value=\"{1}\" />", ID, Encode(ValueText));
        }

        protected void RenderValidation(HtmlTextWriter w)
        {
            if (!Valid && !string.IsNullOrEmpty(ValidationError)) w.Write(" <span class=\"validation\">{0}</span>", Encode(ValidationError));
        }
    }

    public class InputField : FieldBase
    {
        public bool Hidden { get; set; }
        public int Size { get; set; } = 40;

        protected override void Render(HtmlTextWriter w)
        {
            w.Write("<input type=\"{0}\" {1} value=\"{2}\" size=\"{3}\" />", Hidden ? "hidden" : "text", Attributes, Encode(ValueText), Size);
            RenderDisabledValue(w);
            RenderValidation(w);
        }
    }

    public class DateField : InputField
    {
        public override object Value
        {
            get { var v = base.Value; return v is string s ? (object)DateTime.Parse(s, CultureInfo.InvariantCulture) : v; }
            set => base.Value = value;
        }
    }

    public class MemoField : FieldBase
    {
        public int Rows { get; set; } = 4;

        protected override void Render(HtmlTextWriter w)
        {
            w.Write("<textarea {0} rows=\"{1}\" cols=\"80\">{2}</textarea>", Attributes, Rows, Encode(ValueText));
            RenderDisabledValue(w);
            RenderValidation(w);
        }
    }

    public class CheckBox : FieldBase
    {
        /// <summary>True when ticked. An unticked box posts nothing, so on a post its absence is False.</summary>
        public override object Value
        {
            get
            {
                var v = base.Value;
                if (v == null && Page != null && Page.IsPostBack) return false;
                return v is string s ? (object)(s == "1" || s.Equals("true", StringComparison.OrdinalIgnoreCase) || s == "on") : v;
            }
            set => base.Value = value;
        }

        protected override void Render(HtmlTextWriter w)
        {
            bool on = Value is bool b && b;
            w.Write("<input type=\"checkbox\" {0} value=\"1\"{1} />", Attributes, on ? " checked" : "");
            if (!Enabled && on) w.Write("<input type=\"hidden\" name=\"{0}\" value=\"1\" />", ID);
        }
    }

    public class ListItem : CaptionControl
    {
        public string Value { get; set; }
        public ListItemStyles ListItemStyle { get; set; }
        internal string Display => Text;
    }

    /// <summary>A drop-down list: the ListItems, the ListItem controls inside it, then the rows of the
    /// ListValues query (value, caption, caption term ID). An empty first choice stands for Nothing.</summary>
    public class ComboBox : FieldBase
    {
        public List<ListItem> ListItems { get; } = new List<ListItem>();
        public string ListValues { get; set; }
        public bool Multiple { get; set; }

        protected IEnumerable<KeyValuePair<string, string>> Choices()
        {
            foreach (var item in ListItems.Concat(Controls.OfType<ListItem>()))
            {
                if (item.Page == null) item.Page = Page;
                yield return new KeyValuePair<string, string>(item.Value, item.Display);
            }
            if (string.IsNullOrEmpty(ListValues)) yield break;
            var host = (Exact.Web.UI.Page.Base)Page;
            var rows = host.conn.QueryText(ListValues);
            for (int i = 0; rows != null && i <= rows.GetUpperBound(0); i++)
            {
                int termID = rows.GetLength(1) > 2 && rows[i, 2] != null ? Convert.ToInt32(rows[i, 2]) : 0;
                yield return new KeyValuePair<string, string>(Convert.ToString(rows[i, 0], CultureInfo.InvariantCulture), host.term.String(termID, Convert.ToString(rows[i, 1])));
            }
        }

        protected virtual IEnumerable<string> Selected() => new[] { ValueText };

        protected override void Render(HtmlTextWriter w)
        {
            var selected = Selected().ToList();
            w.Write("<select {0}{1}>", Attributes, Multiple ? " multiple" : "");
            if (!Multiple) w.Write("<option value=\"\"></option>");
            foreach (var c in Choices())
                w.Write("<option value=\"{0}\"{1}>{2}</option>", Encode(c.Key), selected.Contains(c.Key) ? " selected" : "", Encode(c.Value));
            w.Write("</select>");
            if (!Enabled) foreach (var s in selected) w.Write("<input type=\"hidden\" name=\"{0}\" value=\"{1}\" />", ID, Encode(s));
            RenderValidation(w);
        }
    }

    public class ImageButtonList : ComboBox { }

    /// <summary>A browse field: the choices of its ListValues query; with Multiple, several values.
    /// StorageValue keeps them as one text, the values separated by commas.</summary>
    public class BrowseField : ComboBox
    {
        public override object Value
        {
            get
            {
                if (!Multiple) return base.Value;
                var v = base.Value;
                if (v is string s) return s.Split(',');
                return v;
            }
            set => base.Value = value;
        }

        public object StorageValue
        {
            get
            {
                var v = Value;
                if (v is Array a) return a.Length == 0 ? null : string.Join(",", a.Cast<object>());
                return v;
            }
        }

        public override object BoundValue => StorageValue;

        protected override IEnumerable<string> Selected()
        {
            var v = Value;
            return v is Array a ? a.Cast<object>().Select(o => Convert.ToString(o, CultureInfo.InvariantCulture)) : base.Selected();
        }
    }

    /// <summary>A period: posted as ID_From and ID_To.</summary>
    public class DateRange : FieldBase
    {
        public object ValueFrom => Date(ID + "_From");
        public object ValueTo => Date(ID + "_To");
        public override object Value { get => ValueFrom ?? ValueTo; set { } }

        static object Date(string name)
        {
            var v = Posted(name) as string;
            return v != null && DateTime.TryParse(v, CultureInfo.InvariantCulture, DateTimeStyles.None, out var d) ? (object)d : null;
        }

        protected override void Render(HtmlTextWriter w)
        {
            w.Write("<input type=\"date\" id=\"{0}_From\" name=\"{0}_From\" value=\"{1:yyyy-MM-dd}\" /> - <input type=\"date\" id=\"{0}_To\" name=\"{0}_To\" value=\"{2:yyyy-MM-dd}\" />", ID, ValueFrom, ValueTo);
        }
    }

    public class CardTabSection : CardSection
    {
        public bool ShowAddTab { get; set; }
    }

    public class TabPage : ListItem
    {
        public bool Checked { get; set; }
        public bool ShowDelete { get; set; }
    }

    /// <summary>Tabs: a header per tab page, the first one shown.</summary>
    public class TabStrip : CaptionControl
    {
        public List<ListItem> ListItems { get; } = new List<ListItem>();
        public bool ShowCheckbox { get; set; }

        protected override void Render(HtmlTextWriter w)
        {
            var pages = ListItems.Where(p => p.Visible).ToList();
            w.Write("<div id=\"{0}\" class=\"tabstrip\"><div class=\"tabs\">", ClientID);
            for (int i = 0; i < pages.Count; i++)
                w.Write("<a href=\"#\" class=\"tab\" onclick=\"SysShowTab('{0}', '{1}'); return false;\">{2}</a> ", ClientID, pages[i].ClientID, Encode(pages[i].Display));
            w.Write("</div>");
            for (int i = 0; i < pages.Count; i++)
            {
                w.Write("<div id=\"{0}\" class=\"tabpage\"{1}>", pages[i].ClientID, i == 0 ? "" : " style=\"display:none\"");
                pages[i].RenderControl(w);
                w.Write("</div>");
            }
            w.Write("</div>");
        }
    }

    public class CardMonitor : CardSection
    {
        public enum ControlStyles { Default, DeskWebIntegration }
        public ControlStyles ControlStyle { get; set; }

        protected override void Render(HtmlTextWriter w) => RenderBlock(w, "div", "cardmonitor", ShowHeader ? Text : null);
    }

    public class CardMonitorItem : CaptionControl
    {
        public Exact.Web.Standard.MonitorImage StandardImage { get; set; }
        public string HRef { get; set; }

        protected override void Render(HtmlTextWriter w) =>
            w.Write("<div id=\"{0}\" class=\"monitoritem {1}\"><a href=\"{2}\"><span>{3}</span></a></div>", ClientID, StandardImage, HRef, Encode(Text));
    }
}

namespace Exact.Web.Standard
{
    public enum MonitorImage { Employee, AbsenceReasons }
}
