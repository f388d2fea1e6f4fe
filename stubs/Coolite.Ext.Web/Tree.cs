// Stand-in for Coolite.Ext.Web (Coolite Toolkit, not served): tree panels, nodes and loaders. A GET renders the root
// nodes as nested lists; a node load (event "NodeLoad" with the posted `node` id) answers the loader's nodes as JSON
// `data`: [{id, text, leaf, expanded, iconCls, qtip, children, ...the [ClientConfig] properties}].
using System;
using System.Collections.ObjectModel;
using System.Linq;
using System.Reflection;
using System.Web.UI;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace Coolite.Ext.Web
{
    /// <summary>
    /// Nodes become JSON with iconCls taken from IconCls, else "icon-" plus the lower-cased Icon
    /// name (Icon.FolderEdit gives "icon-folderedit"). allowDrag is true only when AllowDrag and
    /// Draggable both are, and checked is written only when not Undefined. Custom attributes and
    /// [ClientConfig] properties (camel-cased) follow and can overwrite earlier keys. TreeNode
    /// nests its children recursively, while AsyncTreeNode has none. On "NodeLoad" the first
    /// PageTreeLoader's handler fills the args: its Success is and-ed into the request, and its
    /// message is used only if none is set. Other events, or a panel without a PageTreeLoader, go
    /// to the base panel.
    /// </summary>
    public enum ThreeStateBool
    {
        Undefined,
        True,
        False
    }

    public abstract class TreeNodeBase
    {
        protected TreeNodeBase()
        {
            this.CustomAttributes = new ConfigItemCollection();
            this.AllowDrag = this.AllowDrop = this.Draggable = true;
        }

        protected TreeNodeBase(string nodeID, string text)
            : this()
        {
            this.NodeID = nodeID;
            this.Text = text;
        }

        public string NodeID { get; set; }

        public string Text { get; set; }

        public Icon Icon { get; set; }

        public string IconCls { get; set; }

        public string Qtip { get; set; }

        public bool Leaf { get; set; }

        public bool Expanded { get; set; }

        public string Cls { get; set; }

        public bool AllowDrag { get; set; }

        public bool AllowDrop { get; set; }

        public bool Draggable { get; set; }

        public ThreeStateBool Checked { get; set; }

        /// <summary>Extra attributes of the node's JSON: Value items as strings, Raw items as JSON.</summary>
        public ConfigItemCollection CustomAttributes { get; private set; }

        internal virtual JObject ToJson()
        {
            JObject node = new JObject();
            node["id"] = this.NodeID;
            node["text"] = this.Text;
            node["leaf"] = this.Leaf;
            node["expanded"] = this.Expanded;
            node["iconCls"] = this.IconCls ?? (this.Icon == Icon.None ? null : "icon-" + this.Icon.ToString().ToLowerInvariant());
            node["qtip"] = this.Qtip;
            node["cls"] = this.Cls;
            node["allowDrag"] = this.AllowDrag && this.Draggable;
            node["allowDrop"] = this.AllowDrop;
            if (this.Checked != ThreeStateBool.Undefined)
            {
                node["checked"] = this.Checked == ThreeStateBool.True;
            }
            foreach (ConfigItem item in this.CustomAttributes)
            {
                node[item.Name] = item.Mode == ParameterMode.Raw ? JToken.Parse(item.Value) : item.Value;
            }
            foreach (PropertyInfo property in this.GetType().GetProperties().Where(p => p.IsDefined(typeof(ClientConfigAttribute), true)))
            {
                object value = property.GetValue(this, null);
                node[Char.ToLowerInvariant(property.Name[0]) + property.Name.Substring(1)] = value == null ? null : JToken.FromObject(value);
            }
            return node;
        }

        internal virtual void Render(HtmlTextWriter writer)
        {
            writer.AddAttribute(HtmlTextWriterAttribute.Id, this.NodeID);
            writer.RenderBeginTag(HtmlTextWriterTag.Li);
            writer.WriteEncodedText(this.Text ?? String.Empty);
            writer.RenderEndTag();
        }
    }

    public class TreeNode : TreeNodeBase
    {
        public TreeNode()
            : this(null, null, Icon.None)
        {
        }

        public TreeNode(string text)
            : this(null, text, Icon.None)
        {
        }

        public TreeNode(string nodeID, string text, Icon icon)
            : base(nodeID, text)
        {
            this.Icon = icon;
            this.Nodes = new TreeNodeCollection();
        }

        public TreeNodeCollection Nodes { get; private set; }

        internal override JObject ToJson()
        {
            JObject node = base.ToJson();
            if (this.Nodes.Count > 0)
            {
                node["children"] = this.Nodes.ToJArray();
            }
            return node;
        }

        internal override void Render(HtmlTextWriter writer)
        {
            writer.AddAttribute(HtmlTextWriterAttribute.Id, this.NodeID);
            writer.RenderBeginTag(HtmlTextWriterTag.Li);
            writer.WriteEncodedText(this.Text ?? String.Empty);
            this.Nodes.Render(writer);
            writer.RenderEndTag();
        }
    }

    /// <summary>A node whose children are loaded on demand.</summary>
    public class AsyncTreeNode : TreeNodeBase
    {
        public AsyncTreeNode()
        {
        }

        public AsyncTreeNode(string text)
            : base(null, text)
        {
        }

        public AsyncTreeNode(string nodeID, string text)
            : base(nodeID, text)
        {
        }
    }

    public class TreeNodeCollection : Collection<TreeNodeBase>
    {
        public TreeNodeCollection()
        {
        }

        public TreeNodeCollection(bool single)
        {
        }

        internal JArray ToJArray()
        {
            return new JArray(this.Select(n => n.ToJson()));
        }

        public string ToJson()
        {
            return this.ToJArray().ToString(Formatting.None);
        }

        internal void Render(HtmlTextWriter writer)
        {
            if (this.Count > 0)
            {
                writer.RenderBeginTag(HtmlTextWriterTag.Ul);
                foreach (TreeNodeBase node in this)
                {
                    node.Render(writer);
                }
                writer.RenderEndTag();
            }
        }
    }

    public class NodeLoadEventArgs : EventArgs
    {
        public NodeLoadEventArgs(string nodeID, ParameterCollection extraParams)
        {
            this.NodeID = nodeID;
            this.ExtraParams = extraParams;
            this.Nodes = new TreeNodeCollection();
            this.Success = true;
        }

        public string NodeID { get; private set; }

        public ParameterCollection ExtraParams { get; private set; }

        public bool Success { get; set; }

        public string ErrorMessage { get; set; }

        public TreeNodeCollection Nodes { get; private set; }
    }

    public abstract class TreeLoaderBase
    {
    }

    public class TreeLoader : TreeLoaderBase
    {
        public TreeLoader()
        {
            this.BaseParams = new ParameterCollection();
        }

        public string DataUrl { get; set; }

        public ParameterCollection BaseParams { get; private set; }
    }

    public class PageTreeLoader : TreeLoaderBase
    {
        public delegate void NodeLoadEventHandler(object sender, NodeLoadEventArgs e);

        public PageTreeLoader()
        {
            this.EventMask = new EventMask();
            this.BaseParams = new ParameterCollection();
        }

        public ParameterCollection BaseParams { get; private set; }

        public event NodeLoadEventHandler NodeLoad;

        public EventMask EventMask { get; private set; }

        internal void Raise(object sender, NodeLoadEventArgs e)
        {
            if (this.NodeLoad != null)
            {
                this.NodeLoad(sender, e);
            }
        }
    }

    public class TreeLoaderCollection : Collection<TreeLoaderBase>
    {
    }

    public class TreePanel : PanelBase
    {
        public TreePanel()
        {
            this.Root = new TreeNodeCollection();
            this.Loader = new TreeLoaderCollection();
        }

        public TreeNodeCollection Root { get; private set; }

        public TreeLoaderCollection Loader { get; private set; }

        public bool RootVisible { get; set; }

        public bool UseArrows { get; set; }

        public bool EnableDD { get; set; }

        public bool DDAppendOnly { get; set; }

        /// <summary>Event "NodeLoad": the PageTreeLoader's handler fills the nodes of the posted `node`.</summary>
        public override void RaisePostBackEvent(string eventArgument)
        {
            PageTreeLoader loader = this.Loader.OfType<PageTreeLoader>().FirstOrDefault();
            if (eventArgument != "NodeLoad" || loader == null)
            {
                base.RaisePostBackEvent(eventArgument);
                return;
            }
            AjaxRequest request = AjaxRequest.Current;
            NodeLoadEventArgs e = new NodeLoadEventArgs(this.Page.Request.Form["node"], ParameterCollection.Parse(this.Page.Request.Form["extraParams"]));
            request.Run(() => loader.Raise(this, e));
            request.Success &= e.Success;
            request.ErrorMessage = request.ErrorMessage ?? e.ErrorMessage;
            request.Data = e.Nodes.ToJArray();
        }

        protected override void RenderContents(HtmlTextWriter writer)
        {
            base.RenderContents(writer);
            this.Root.Render(writer);
        }
    }
}
