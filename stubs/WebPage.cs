// Stand-in for the host framework (namespace Exact.Web.UI.Page): the page base, its sign-in and
// the application extensions that run after Load.
using System;
using System.Collections.Generic;
using System.Configuration;
using System.IO;
using System.Text;
using System.Web;
using Exact.Common;
using Exact.Core;
using Exact.Data;

namespace Exact.Web.UI.Page
{
    public class Base : System.Web.UI.Page
    {
        /// <summary>The cookie that names the host user a request runs as; without it, "admin".</summary>
        public const string UserCookie = "ExactUser";

        Exact.Core.Environment environment;
        readonly StringBuilder startUpScript = new StringBuilder();

        public Exact.Core.Environment env => environment ?? (environment = new Exact.Core.Environment(DatabasePath, CurrentUser(Context)));
        public Connection conn => env.Connection;
        public Term term => env.Term;

        public bool MultiBrowserSupport { get; set; }
        public int AppSecurityLevel { get; set; }
        public UserLicenseType AppUserLicenseType { get; set; }
        public bool IgnoreCallStack { get; set; }
        public bool ReadOnly { get; set; }

        /// <summary>Opened in a modal popup (the popup adds Modal=1 to the URL).</summary>
        public bool IsModal => Request.QueryString["Modal"] == "1";

        /// <summary>The page's file name, as BribeNoSupportedPages lists it.</summary>
        public string AppName => Path.GetFileName(Request.FilePath);

        /// <summary>The SQLite database: appSetting Database of web.config, relative to the site.</summary>
        public static string DatabasePath
        {
            get
            {
                var path = ConfigurationManager.AppSettings["Database"] ?? "App_Data/exact.db";
                return Path.IsPathRooted(path) ? path : Path.Combine(HttpRuntime.AppDomainAppPath, path);
            }
        }

        /// <summary>The user named by ?SysUser=NAME (remembered in the cookie from then on), else the cookie's.</summary>
        public static string CurrentUser(HttpContext context)
        {
            var asked = context.Request.QueryString["SysUser"];
            if (!string.IsNullOrEmpty(asked))
            {
                context.Response.Cookies.Add(new HttpCookie(UserCookie, asked));
                return asked;
            }
            var cookie = context.Request.Cookies[UserCookie];
            return string.IsNullOrEmpty(cookie?.Value) ? "admin" : cookie.Value;
        }

        public void AccessDenied()
        {
            Response.Clear();
            Response.StatusCode = 403;
            Response.Write("Access denied.");
            Response.End();
        }

        static void DisableFields(System.Web.UI.Control parent)
        {
            foreach (System.Web.UI.Control c in parent.Controls)
            {
                if (c is Exact.Web.UI.Controls.FieldBase field) field.Enabled = false;
                DisableFields(c);
            }
        }

        public void AppendStartUpScript(string script) => startUpScript.AppendLine(script);

        public void RedirectClient(string url, bool endResponse) => Response.Redirect(url, endResponse);

        /// <summary>Runs the application extensions named in appSetting ApplicationExtensions (type names, ';' between).</summary>
        protected override void OnLoadComplete(EventArgs e)
        {
            base.OnLoadComplete(e);
            var names = ConfigurationManager.AppSettings["ApplicationExtensions"] ?? "";
            foreach (var name in names.Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries))
            {
                var extension = (ApplicationExtensionBase)Activator.CreateInstance(Type.GetType(name.Trim(), true));
                extension.page = this;
                extension.AfterLoad();
            }
        }

        /// <summary>A page that sent a file in its place (Response.End) renders nothing more. Under Mono the end of
        /// the request can be lost when the page's own Catch takes the abort that Response.End raises.</summary>
        protected override void Render(System.Web.UI.HtmlTextWriter writer)
        {
            if (Response.ContentType == "text/html") base.Render(writer);
        }

        /// <summary>A read-only page shows its fields disabled.</summary>
        protected override void OnPreRender(EventArgs e)
        {
            base.OnPreRender(e);
            if (ReadOnly) DisableFields(this);
            if (startUpScript.Length > 0)
                ClientScript.RegisterStartupScript(GetType(), "startup", "window.onload = function() {\n" + startUpScript + "};", true);
        }
    }

    /// <summary>Base of an application extension: the host runs AfterLoad on every page.</summary>
    public abstract class ApplicationExtensionBase
    {
        public Base page { get; internal set; }
        public Exact.Core.Environment env => page.env;
        public Connection conn => page.conn;
        public Term term => page.term;

        public virtual void AfterLoad() { }
    }
}
