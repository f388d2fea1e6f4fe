// Stand-in for Coolite.Ext.Web (Coolite Toolkit, not served): base controls, panels, windows and layouts as plain
// System.Web.UI controls. A GET renders them as plain HTML; on an AJAX request, calls that change the client
// (Show, Hide, Text, Title, ...) add a script of the form `ClientID.method(args);` to the answer.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Web.UI;
using System.Web.UI.WebControls;
using Newtonsoft.Json;

namespace Coolite.Ext.Web
{
    /// <summary>Items of a control; those that are controls become its children, so they render, post and are found.</summary>
    public class ItemsCollection<T> : Collection<T>
    {
        private readonly Control owner;

        public ItemsCollection()
        {
        }

        public ItemsCollection(Control owner)
        {
            this.owner = owner;
        }

        protected override void InsertItem(int index, T item)
        {
            base.InsertItem(index, item);
            if (this.owner != null && item is Control)
            {
                this.owner.Controls.Add((Control)(object)item);
            }
        }

        protected override void RemoveItem(int index)
        {
            if (this.owner != null && this[index] is Control)
            {
                this.owner.Controls.Remove((Control)(object)this[index]);
            }
            base.RemoveItem(index);
        }

        protected override void ClearItems()
        {
            while (this.Count > 0)
            {
                this.RemoveItem(0);
            }
        }
    }

    public class PluginsCollection<T> : Collection<T>
    {
    }

    public class ConfigItem
    {
        public ConfigItem()
        {
        }

        public ConfigItem(string name, string value)
            : this(name, value, ParameterMode.Value)
        {
        }

        public ConfigItem(string name, string value, ParameterMode mode)
        {
            this.Name = name;
            this.Value = value;
            this.Mode = mode;
        }

        public string Name { get; set; }

        public string Value { get; set; }

        public ParameterMode Mode { get; set; }
    }

    public class ConfigItemCollection : Collection<ConfigItem>
    {
    }

    public abstract class Observable : WebControl, IPostBackEventHandler
    {
        private bool initialized;

        protected Observable()
            : base(HtmlTextWriterTag.Div)
        {
        }

        protected override void OnInit(EventArgs e)
        {
            base.OnInit(e);
            AjaxRequest.Hook(this.Page);
            this.initialized = true;
        }

        /// <summary>On an AJAX request, once the control is set up, adds `ClientID.method(args);` to the answer.</summary>
        protected void Call(string method, params object[] args)
        {
            if (this.initialized && Ext.IsAjaxRequest)
            {
                this.AddScript(this.ClientID + "." + method + "(" + String.Join(",", Array.ConvertAll(args, a => JsonConvert.SerializeObject(a))) + ");");
            }
        }

        public void AddScript(string script)
        {
            AjaxRequest.AddScript(script);
        }

        /// <summary>The page's script manager (any instance adds to the same answer).</summary>
        public ScriptManager ScriptManager
        {
            get { return this as ScriptManager ?? new ScriptManager(); }
        }

        /// <summary>The control's AJAX events, looked up by the posted event name.</summary>
        protected virtual ComponentAjaxEvents AjaxEventsOf
        {
            get { return null; }
        }

        /// <summary>__EVENTTARGET names this control and __EVENTARGUMENT the event.</summary>
        public virtual void RaisePostBackEvent(string eventArgument)
        {
            ComponentAjaxEvent ajaxEvent = this.AjaxEventsOf == null ? null : this.AjaxEventsOf.Find(eventArgument);
            if (ajaxEvent == null || !ajaxEvent.Raise(this))
            {
                AjaxRequest.Current.Fail(new InvalidOperationException("The control " + this.ID + " has no " + eventArgument + " event handler."));
            }
        }

        protected override void AddAttributesToRender(HtmlTextWriter writer)
        {
            base.AddAttributesToRender(writer);
            if (this.ID == null)
            {
                writer.AddAttribute(HtmlTextWriterAttribute.Id, this.ClientID);
            }
            if (this.IsHidden)
            {
                // Hidden markup always gets display:none and HideMode is never read, while an Ext
                // JS component with hideMode 'visibility' hides with visibility:hidden and keeps
                // its space in the layout.
                writer.AddStyleAttribute(HtmlTextWriterStyle.Display, "none");
            }
        }

        protected virtual bool IsHidden
        {
            get { return false; }
        }
    }

    public enum HideMode
    {
        Display,
        Visibility
    }

    public class Plugin : Observable
    {
    }

    public class GenericPlugin : Plugin
    {
        public GenericPlugin()
        {
            this.CustomConfig = new ConfigItemCollection();
        }

        public string InstanceOf { get; set; }

        public ConfigItemCollection CustomConfig { get; private set; }
    }

    public abstract class Component : Observable
    {
        private bool hidden;
        private bool disabled;
        internal bool shown;

        protected Component()
        {
            // Plugins sit in a plain collection that never makes them child controls, so they are
            // neither initialized nor rendered and add no behaviour. In Ext JS a plugin extends
            // its component on the client. GroupingSummary and GenericPlugin are held the same
            // way.
            this.Plugins = new PluginsCollection<Plugin>();
            this.CustomConfig = new ConfigItemCollection();
            this.ToolTips = new ItemsCollection<ToolTip>(this);
        }

        public bool Hidden
        {
            get { return this.hidden; }
            set { this.hidden = value; this.Call("setVisible", !value); }
        }

        public bool Disabled
        {
            get { return this.disabled; }
            set { this.disabled = value; this.Call("setDisabled", value); }
        }

        public string Cls { get; set; }

        public string CtCls { get; set; }

        public string StyleSpec { get; set; }

        public bool AutoWidth { get; set; }

        public bool AutoHeight { get; set; }

        public HideMode HideMode { get; set; }

        public PluginsCollection<Plugin> Plugins { get; private set; }

        public ConfigItemCollection CustomConfig { get; private set; }

        public ItemsCollection<ToolTip> ToolTips { get; private set; }

        protected override bool IsHidden
        {
            get { return this.hidden; }
        }

        public override string CssClass
        {
            get { return (base.CssClass + " " + this.Cls).Trim(); }
            set { base.CssClass = value; }
        }

        public void Show()
        {
            this.hidden = false;
            this.shown = true;
            this.Call("show");
        }

        public void Hide()
        {
            this.hidden = true;
            this.Call("hide");
        }
    }

    public class ToolTip : Component
    {
        public string Title { get; set; }

        public string Html { get; set; }

        protected override bool IsHidden
        {
            // A tooltip always renders with display:none, even after Show, because nothing here
            // reacts to the mouse; an Ext JS tooltip appears while the pointer is over its target.
            get { return true; }
        }
    }

    /// <summary>A container: its Body template is instantiated at once into it, then its Items follow.</summary>
    public abstract class ContainerBase : Component
    {
        private ITemplate body;

        protected ContainerBase()
        {
            this.Items = new ItemsCollection<Component>(this);
        }

        public ItemsCollection<Component> Items { get; private set; }

        public ITemplate Body
        {
            get { return this.body; }
            set
            {
                this.body = value;
                value.InstantiateIn(this);
            }
        }
    }

    public enum Alignment
    {
        Left,
        Center,
        Right
    }

    public abstract class PanelBase : ContainerBase
    {
        private string title;
        private string iconCls;

        protected PanelBase()
        {
            this.TopBar = new ToolbarCollection(this);
            this.BottomBar = new ToolbarCollection(this);
            this.Buttons = new ItemsCollection<ButtonBase>(this);
            this.AjaxEvents = new PanelAjaxEvents();
        }

        public string Title
        {
            get { return this.title; }
            set { this.title = value; this.Call("setTitle", value); }
        }

        public string IconCls
        {
            get { return this.iconCls; }
            set { this.iconCls = value; this.Call("setIconClass", value); }
        }

        public Icon Icon { get; set; }

        public bool Border { get; set; }

        public bool Header { get; set; }

        public bool Frame { get; set; }

        public bool Collapsible { get; set; }

        public bool Collapsed { get; set; }

        public bool TitleCollapse { get; set; }

        public bool AutoScroll { get; set; }

        public bool FormGroup { get; set; }

        public string BodyStyle { get; set; }

        public Alignment ButtonAlign { get; set; }

        public ToolbarCollection TopBar { get; private set; }

        public ToolbarCollection BottomBar { get; private set; }

        public ItemsCollection<ButtonBase> Buttons { get; private set; }

        public void Expand()
        {
            this.Collapsed = false;
            this.Call("expand");
        }

        public void Collapse()
        {
            this.Collapsed = true;
            this.Call("collapse");
        }

        public PanelAjaxEvents AjaxEvents { get; protected set; }

        protected override ComponentAjaxEvents AjaxEventsOf
        {
            get { return this.AjaxEvents; }
        }

        /// <summary>
        /// The body content renders whether or not Collapsed is set, and Collapsible, Frame, Border
        /// and IconCls leave the markup unchanged; an Ext JS panel that starts collapsed shows only
        /// its header.
        /// </summary>
        protected override void RenderContents(HtmlTextWriter writer)
        {
            if (!String.IsNullOrEmpty(this.title))
            {
                writer.AddAttribute(HtmlTextWriterAttribute.Class, "x-panel-header");
                writer.RenderBeginTag(HtmlTextWriterTag.Div);
                writer.WriteEncodedText(this.title);
                writer.RenderEndTag();
            }
            base.RenderContents(writer);
        }
    }

    public class Panel : PanelBase
    {
    }

    public class Portlet : Panel
    {
    }

    public class Portal : Panel
    {
    }

    public class PortalColumn : ContainerBase
    {
    }

    /// <summary>With CheckboxToggle, its check box posts under its UniqueID: checked ("true"/"on") expands it, else it collapses.</summary>
    public class FieldSet : PanelBase, IPostBackDataHandler
    {
        public bool CheckboxToggle { get; set; }

        public bool LoadPostData(string postDataKey, System.Collections.Specialized.NameValueCollection postCollection)
        {
            this.Collapsed = !Checkbox.IsChecked(postCollection[postDataKey]);
            return false;
        }

        public void RaisePostDataChangedEvent()
        {
        }

        protected override void RenderContents(HtmlTextWriter writer)
        {
            if (this.CheckboxToggle)
            {
                writer.AddAttribute(HtmlTextWriterAttribute.Type, "checkbox");
                writer.AddAttribute(HtmlTextWriterAttribute.Name, this.UniqueID);
                writer.AddAttribute(HtmlTextWriterAttribute.Value, "true");
                if (!this.Collapsed)
                    writer.AddAttribute(HtmlTextWriterAttribute.Checked, "checked");
                writer.RenderBeginTag(HtmlTextWriterTag.Input);
                writer.RenderEndTag();
            }
            base.RenderContents(writer);
        }
    }

    public class Tab : PanelBase
    {
    }

    public class TabPanel : PanelBase
    {
        public TabPanel()
        {
            this.Tabs = new ItemsCollection<Tab>(this);
        }

        public ItemsCollection<Tab> Tabs { get; private set; }

        /// <summary>
        /// ActiveTabIndex and DeferredRender are not read, so every tab renders in full, one after
        /// another, where an Ext JS tab panel shows only the active tab.
        /// </summary>
        public int ActiveTabIndex { get; set; }

        public bool DeferredRender { get; set; }
    }

    public class ViewPort : ContainerBase
    {
    }

    public class MenuPanel : PanelBase
    {
        public MenuPanel()
        {
            this.Menu = new Menu();
            this.Controls.Add(this.Menu);
        }

        public Menu Menu { get; private set; }
    }

    /// <summary>A window is hidden until shown unless ShowOnLoad.</summary>
    public class Window : PanelBase
    {
        public Window()
        {
            this.ShowOnLoad = true;
            this.AjaxEvents = new WindowAjaxEvents();
        }

        public new WindowAjaxEvents AjaxEvents
        {
            get { return (WindowAjaxEvents)base.AjaxEvents; }
            private set { base.AjaxEvents = value; }
        }

        public WindowListeners Listeners { get; } = new WindowListeners();

        public bool ShowOnLoad { get; set; }

        public bool Modal { get; set; }

        public bool Closable { get; set; }

        public bool Resizable { get; set; }

        public bool Draggable { get; set; }

        public bool Minimizable { get; set; }

        public bool CenterOnLoad { get; set; }

        public string DefaultButton { get; set; }

        public Unit MinWidth { get; set; }

        public Unit MinHeight { get; set; }

        public int Y { get; set; }

        protected override bool IsHidden
        {
            get { return base.IsHidden || !(this.ShowOnLoad || this.shown); }
        }
    }

    /// <summary>Base of the layouts: a control that holds its items (directly, or in regions, anchors, columns, cells).</summary>
    public class ContainerLayout : Observable
    {
        public ContainerLayout()
        {
            this.Items = new ItemsCollection<Component>(this);
        }

        public ItemsCollection<Component> Items { get; private set; }

        public bool Hidden { get; set; }

        public string Cls { get; set; }
    }

    public class FitLayout : ContainerLayout
    {
    }

    public class CenterLayout : ContainerLayout
    {
    }

    public class CardLayout : ContainerLayout
    {
        /// <summary>
        /// ActiveItem is kept but never read, so all items render together, whereas an Ext JS card
        /// layout shows one item at a time.
        /// </summary>
        public string ActiveItem { get; set; }

        public bool DeferredRender { get; set; }
    }

    /// <summary>A region, anchor, column, row or cell of a layout.</summary>
    public class LayoutItem : Control
    {
        public LayoutItem()
        {
            this.Items = new ItemsCollection<Component>(this);
        }

        public ItemsCollection<Component> Items { get; private set; }
    }

    public class BorderLayoutRegion : LayoutItem
    {
        public bool Split { get; set; }

        public bool Collapsible { get; set; }

        public Unit MinWidth { get; set; }

        public Unit MinHeight { get; set; }

        public Unit MaxHeight { get; set; }
    }

    public class BorderLayout : ContainerLayout
    {
        public BorderLayout()
        {
            // The five regions are added as children in the order North, West, Center, East,
            // South. A region is a plain Control, so its items render one after another with no
            // region markup, unlike an Ext JS border layout, which places the regions around the
            // center.
            foreach (BorderLayoutRegion region in new[] { this.North, this.West, this.Center, this.East, this.South })
            {
                this.Controls.Add(region);
            }
        }

        public BorderLayoutRegion North { get; } = new BorderLayoutRegion();

        public BorderLayoutRegion South { get; } = new BorderLayoutRegion();

        public BorderLayoutRegion East { get; } = new BorderLayoutRegion();

        public BorderLayoutRegion West { get; } = new BorderLayoutRegion();

        public BorderLayoutRegion Center { get; } = new BorderLayoutRegion();
    }

    public class Anchor : LayoutItem
    {
        public string Horizontal { get; set; }

        public string Vertical { get; set; }
    }

    public class AnchorCollection : ItemsCollection<Anchor>
    {
        public AnchorCollection(Control owner)
            : base(owner)
        {
        }
    }

    public enum LabelAlign
    {
        Left,
        Top
    }

    public class AnchorLayout : ContainerLayout
    {
        public AnchorLayout()
        {
            this.Anchors = new AnchorCollection(this);
        }

        public AnchorCollection Anchors { get; private set; }
    }

    public class FormLayout : AnchorLayout
    {
        public LabelAlign LabelAlign { get; set; }

        public int LabelWidth { get; set; }
    }

    public class LayoutColumn : LayoutItem
    {
        public decimal ColumnWidth { get; set; }
    }

    public class LayoutColumnCollection : ItemsCollection<LayoutColumn>
    {
        public LayoutColumnCollection(Control owner)
            : base(owner)
        {
        }
    }

    public class ColumnLayout : ContainerLayout
    {
        public ColumnLayout()
        {
            this.Columns = new LayoutColumnCollection(this);
        }

        public LayoutColumnCollection Columns { get; private set; }
    }

    public class LayoutRow : LayoutItem
    {
        public decimal RowHeight { get; set; }
    }

    public class LayoutRowCollection : ItemsCollection<LayoutRow>
    {
        public LayoutRowCollection(Control owner)
            : base(owner)
        {
        }
    }

    public class RowLayout : ContainerLayout
    {
        public RowLayout()
        {
            this.Rows = new LayoutRowCollection(this);
        }

        public LayoutRowCollection Rows { get; private set; }
    }

    public class Cell : LayoutItem
    {
        public string CellCls { get; set; }

        public int ColSpan { get; set; }
    }

    public class CellCollection : ItemsCollection<Cell>
    {
        public CellCollection(Control owner)
            : base(owner)
        {
        }
    }

    public class TableLayout : ContainerLayout
    {
        public TableLayout()
        {
            this.Cells = new CellCollection(this);
        }

        public CellCollection Cells { get; private set; }

        public int Columns { get; set; }
    }
}
