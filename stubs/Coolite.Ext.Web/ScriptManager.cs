// Stand-in for Coolite.Ext.Web (Coolite Toolkit, not served): the script manager, icons and utilities. On a GET the
// script manager renders the scripts added so far as one plain <script> element; no JavaScript library is written.
using System;
using System.Web.UI;
using Newtonsoft.Json;

namespace Coolite.Ext.Web
{
    public enum Icon
    {
        None,
        Accept,
        Add,
        ApplicationDelete,
        ApplicationUpdate,
        ArrowBranch,
        ArrowDivide,
        ArrowJoin,
        Bricks,
        FolderEdit,
        FolderStar,
        Funnel,
        ImageDelete,
        Package,
        PageSide,
        Time
    }

    public enum StateProvider
    {
        None,
        Cookie,
        PostBack
    }

    public enum ScriptMode
    {
        Release,
        Development
    }

    public class ScriptManagerAjaxEvents : ComponentAjaxEvents
    {
        internal ScriptManagerAjaxEvents(ScriptManager scriptManager)
        {
            this.ScriptManager = scriptManager;
        }

        public ScriptManager ScriptManager { get; private set; }
    }

    public class ScriptManager : Observable
    {
        public ScriptManager()
        {
            this.AjaxEvents = new ScriptManagerAjaxEvents(this);
        }

        public ScriptManagerAjaxEvents AjaxEvents { get; private set; }

        public bool CleanResourceUrl { get; set; }

        public StateProvider StateProvider { get; set; }

        public ScriptMode ScriptMode { get; set; }

        public bool SourceFormatting { get; set; }

        /// <summary>A script as written, or formatted with the arguments given.</summary>
        public void AddScript(string format, params object[] args)
        {
            base.AddScript(args.Length == 0 ? format : String.Format(format, args));
        }

        public void RegisterIcon(Icon icon)
        {
        }

        protected override void Render(HtmlTextWriter writer)
        {
            writer.AddAttribute(HtmlTextWriterAttribute.Type, "text/javascript");
            writer.RenderBeginTag(HtmlTextWriterTag.Script);
            writer.Write(String.Join("\n", AjaxRequest.Current.Scripts).Replace("</", "<\\/"));
            writer.RenderEndTag();
        }
    }

    /// <summary>Where Coolite put its scripts; here the ScriptManager renders them.</summary>
    public class ScriptContainer : Control
    {
    }
}

namespace Coolite.Ext.Web.ScriptConfig
{
    /// <summary>The namespace is imported by the console; nothing in it is used.</summary>
    internal static class Namespace
    {
    }
}

namespace Coolite.Utilities
{
    public static class EscapeUtils
    {
        /// <summary>Escapes a string for a JavaScript string literal (without the quotes).</summary>
        public static string Escape(string value)
        {
            string quoted = JsonConvert.ToString(value ?? String.Empty);
            return quoted.Substring(1, quoted.Length - 2).Replace("'", "\\'");
        }
    }
}
