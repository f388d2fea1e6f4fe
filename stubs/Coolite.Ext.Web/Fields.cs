// Stand-in for Coolite.Ext.Web (Coolite Toolkit, not served): form fields, buttons, toolbars and menus.
// A field renders as an HTML input named with its UniqueID and takes its posted value back (IPostBackDataHandler);
// a field that is not posted keeps the value of its markup.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.Globalization;
using System.Linq;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace Coolite.Ext.Web
{
    /// <summary>
    /// This stub renders each field as a bare HTML element, preceded by a label when FieldLabel is
    /// set. Coolite renders an Ext JS component created by script instead.
    /// </summary>
    public abstract class Field : Component, IPostBackDataHandler
    {
        public string FieldLabel { get; set; }

        public string LabelCls { get; set; }

        public bool ReadOnly { get; set; }

        /// <summary>Takes the posted value without scripting it back to the client.</summary>
        protected abstract void LoadValue(string value);

        public bool LoadPostData(string postDataKey, NameValueCollection postCollection)
        {
            this.LoadValue(postCollection[postDataKey]);
            return false;
        }

        public void RaisePostDataChangedEvent()
        {
        }

        protected override HtmlTextWriterTag TagKey
        {
            get { return HtmlTextWriterTag.Input; }
        }

        protected override void AddAttributesToRender(HtmlTextWriter writer)
        {
            base.AddAttributesToRender(writer);
            writer.AddAttribute(HtmlTextWriterAttribute.Name, this.UniqueID);
            if (this.ReadOnly)
            {
                writer.AddAttribute(HtmlTextWriterAttribute.ReadOnly, "readonly");
            }
        }

        protected override void Render(HtmlTextWriter writer)
        {
            if (!String.IsNullOrEmpty(this.FieldLabel))
            {
                writer.AddAttribute(HtmlTextWriterAttribute.For, this.ClientID);
                writer.RenderBeginTag(HtmlTextWriterTag.Label);
                writer.WriteEncodedText(this.FieldLabel);
                writer.RenderEndTag();
            }
            base.Render(writer);
        }
    }

    public enum InputType
    {
        Text,
        Password
    }

    public class TextFieldListeners
    {
        public ComponentListener Change { get; } = new ComponentListener();
    }

    public abstract class TextFieldBase : Field
    {
        private string text = String.Empty;

        protected TextFieldBase()
        {
            this.AllowBlank = true;
        }

        public virtual string Text
        {
            get { return this.text; }
            set { this.text = value ?? String.Empty; this.Call("setValue", this.text); }
        }

        protected override void LoadValue(string value)
        {
            this.text = value ?? String.Empty;
        }

        /// <summary>
        /// EmptyText, AllowBlank, Vtype and VtypeText are only stored here, so nothing shows a
        /// placeholder or checks the value. In Coolite they drive the Ext field's empty text and
        /// its client-side validation.
        /// </summary>
        public string EmptyText { get; set; }

        public bool AllowBlank { get; set; }

        public string Vtype { get; set; }

        public string VtypeText { get; set; }

        public InputType InputType { get; set; }

        public bool EnableKeyEvents { get; set; }

        protected override void AddAttributesToRender(HtmlTextWriter writer)
        {
            base.AddAttributesToRender(writer);
            writer.AddAttribute(HtmlTextWriterAttribute.Type, this.InputType == InputType.Password ? "password" : "text");
            writer.AddAttribute(HtmlTextWriterAttribute.Value, this.text);
        }
    }

    public class TextField : TextFieldBase
    {
        public TextField()
        {
            this.Listeners = new TextFieldListeners();
        }

        public TextFieldListeners Listeners { get; private set; }
    }

    public class TextArea : TextFieldBase
    {
        protected override HtmlTextWriterTag TagKey
        {
            get { return HtmlTextWriterTag.Textarea; }
        }

        protected override void RenderContents(HtmlTextWriter writer)
        {
            writer.WriteEncodedText(this.Text);
        }
    }

    public class HtmlEditor : TextArea
    {
        /// <summary>
        /// The Enable flags are only stored: this stub renders a plain textarea with no toolbar.
        /// Coolite renders an Ext rich text editor, and these flags switch parts of its toolbar on.
        /// </summary>
        public bool EnableAlignments { get; set; }

        public bool EnableColors { get; set; }

        public bool EnableFont { get; set; }

        public bool EnableFontSize { get; set; }

        public bool EnableFormat { get; set; }

        public bool EnableLinks { get; set; }

        public bool EnableLists { get; set; }

        public bool EnableSourceEdit { get; set; }
    }

    public class NumberField : TextFieldBase
    {
        public NumberField()
        {
            this.AllowDecimals = true;
            this.AllowNegative = true;
        }

        public bool AllowDecimals { get; set; }

        public bool AllowNegative { get; set; }

        public double Number
        {
            get
            {
                double number;
                return Double.TryParse(this.Text, NumberStyles.Float, CultureInfo.InvariantCulture, out number) ? number : Double.MinValue;
            }
            set { this.Text = value.ToString(CultureInfo.InvariantCulture); }
        }
    }

    public enum TemplateTriggerIcon
    {
        Combo
    }

    public class FieldTrigger
    {
        public TemplateTriggerIcon Icon { get; set; }

        public string Qtip { get; set; }
    }

    public class FieldTrigerCollection : Collection<FieldTrigger>
    {
    }

    public class TriggerFieldListeners
    {
        public ComponentListener TriggerClick { get; } = new ComponentListener();
    }

    public class TriggerField : TextFieldBase
    {
        public TriggerField()
        {
            this.Triggers = new FieldTrigerCollection();
            this.Listeners = new TriggerFieldListeners();
        }

        public FieldTrigerCollection Triggers { get; private set; }

        public TriggerFieldListeners Listeners { get; private set; }
    }

    /// <summary>Dates are posted and scripted as yyyy-MM-dd.</summary>
    public class DateField : TextFieldBase
    {
        public DateField()
        {
            this.Listeners = new DateFieldListeners();
        }

        public DateFieldListeners Listeners { get; private set; }

        public bool IsNull
        {
            get { return String.IsNullOrEmpty(this.Text); }
        }

        public void Clear()
        {
            this.Text = String.Empty;
        }

        public DateTime SelectedDate
        {
            get
            {
                DateTime date;
                return DateTime.TryParse(this.Text, CultureInfo.InvariantCulture, DateTimeStyles.None, out date) ? date : DateTime.MinValue;
            }
            set { this.Text = value.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture); }
        }
    }

    public class ListItem
    {
        private string value;
        internal Action<string> Changed;

        public ListItem()
        {
        }

        public ListItem(string text, string value)
        {
            this.Text = text;
            this.value = value;
        }

        public string Text { get; set; }

        public string Value
        {
            get { return this.value; }
            set
            {
                this.value = value;
                if (this.Changed != null)
                {
                    this.Changed(value);
                }
            }
        }
    }

    /// <summary>Posts and scripts the selected value; renders as a select of its Items.</summary>
    public class ComboBox : TextFieldBase
    {
        public ComboBox()
        {
            this.Items = new List<ListItem>();
            this.Listeners = new ComboBoxListeners();
            this.SelectedItem = new ListItem { Changed = v => this.Text = v };
        }

        public List<ListItem> Items { get; private set; }

        public ListItem SelectedItem { get; private set; }

        public bool IsNull
        {
            get { return String.IsNullOrEmpty(this.Text); }
        }

        public void Clear()
        {
            this.Text = String.Empty;
        }

        public ComboBoxListeners Listeners { get; private set; }

        /// <summary>
        /// StoreID, DisplayField and ValueField are only stored, so options come from Items alone.
        /// Coolite fills the list from the records of the named Store.
        /// </summary>
        public string StoreID { get; set; }

        public string DisplayField { get; set; }

        public string ValueField { get; set; }

        public bool Editable { get; set; }

        public bool ForceSelection { get; set; }

        public bool TypeAhead { get; set; }

        protected override void LoadValue(string value)
        {
            base.LoadValue(value);
            this.SelectedItem.Changed = null;
            this.SelectedItem.Value = value;
            this.SelectedItem.Changed = v => this.Text = v;
        }

        protected override HtmlTextWriterTag TagKey
        {
            get { return HtmlTextWriterTag.Select; }
        }

        /// <summary>
        /// Skips the base attributes, so ReadOnly is not rendered for a combo box in this stub,
        /// although Coolite applies ReadOnly to combo boxes too.
        /// </summary>
        protected override void AddAttributesToRender(HtmlTextWriter writer)
        {
            writer.AddAttribute(HtmlTextWriterAttribute.Name, this.UniqueID);
            writer.AddAttribute(HtmlTextWriterAttribute.Id, this.ClientID);
        }

        protected override void RenderContents(HtmlTextWriter writer)
        {
            foreach (ListItem item in this.Items)
            {
                writer.AddAttribute(HtmlTextWriterAttribute.Value, item.Value);
                if (item.Value == this.Text)
                {
                    writer.AddAttribute(HtmlTextWriterAttribute.Selected, "selected");
                }
                writer.RenderBeginTag(HtmlTextWriterTag.Option);
                writer.WriteEncodedText(item.Text);
                writer.RenderEndTag();
            }
        }
    }

    /// <summary>Times are posted and scripted as HH:mm.</summary>
    public class TimeField : ComboBox
    {
        /// <summary>
        /// Format is only stored: SelectedTime always reads and writes hh:mm. In Coolite, Format
        /// sets how the Ext time field shows its times.
        /// </summary>
        public string Format { get; set; }

        public TimeSpan SelectedTime
        {
            get
            {
                TimeSpan time;
                return TimeSpan.TryParse(this.Text, CultureInfo.InvariantCulture, out time) ? time : TimeSpan.Zero;
            }
            set { this.Text = value.ToString(@"hh\:mm", CultureInfo.InvariantCulture); }
        }
    }

    public class Hidden : TextFieldBase
    {
        protected override void AddAttributesToRender(HtmlTextWriter writer)
        {
            base.AddAttributesToRender(writer);
            writer.AddAttribute(HtmlTextWriterAttribute.Type, "hidden");
        }
    }

    /// <summary>A label: rendered as text, never posted.</summary>
    public class Label : Field
    {
        private string text;

        public string Text
        {
            get { return this.text; }
            set { this.text = value; this.Call("setText", value); }
        }

        protected override void LoadValue(string value)
        {
        }

        protected override HtmlTextWriterTag TagKey
        {
            get { return HtmlTextWriterTag.Span; }
        }

        protected override void AddAttributesToRender(HtmlTextWriter writer)
        {
            writer.AddAttribute(HtmlTextWriterAttribute.Id, this.ClientID);
        }

        protected override void RenderContents(HtmlTextWriter writer)
        {
            writer.WriteEncodedText(this.text ?? String.Empty);
        }
    }

    public class HyperLink : Label
    {
        public string NavigateUrl { get; set; }

        public string Target { get; set; }

        protected override HtmlTextWriterTag TagKey
        {
            get { return HtmlTextWriterTag.A; }
        }

        protected override void AddAttributesToRender(HtmlTextWriter writer)
        {
            base.AddAttributesToRender(writer);
            writer.AddAttribute(HtmlTextWriterAttribute.Href, this.ResolveUrl(this.NavigateUrl ?? String.Empty));
        }
    }

    public class CheckboxListeners
    {
        public ComponentListener Check { get; } = new ComponentListener();
    }

    /// <summary>Posted as "true"/"on" when checked; any other posted value unchecks it.</summary>
    public class Checkbox : Field
    {
        private bool isChecked;

        public Checkbox()
        {
            this.Listeners = new CheckboxListeners();
            this.AjaxEvents = new CheckboxAjaxEvents();
        }

        public bool Checked
        {
            get { return this.isChecked; }
            set { this.isChecked = value; this.Call("setValue", value); }
        }

        public string BoxLabel { get; set; }

        public CheckboxListeners Listeners { get; private set; }

        public CheckboxAjaxEvents AjaxEvents { get; private set; }

        public void SuspendEvents()
        {
            this.Call("suspendEvents");
        }

        public void ResumeEvents()
        {
            this.Call("resumeEvents");
        }

        protected override ComponentAjaxEvents AjaxEventsOf
        {
            get { return this.AjaxEvents; }
        }

        protected override void LoadValue(string value)
        {
            this.isChecked = IsChecked(value);
        }

        internal static bool IsChecked(string posted)
        {
            return posted == "on" || String.Equals(posted, "true", StringComparison.OrdinalIgnoreCase);
        }

        protected override void AddAttributesToRender(HtmlTextWriter writer)
        {
            base.AddAttributesToRender(writer);
            writer.AddAttribute(HtmlTextWriterAttribute.Type, this is Radio ? "radio" : "checkbox");
            writer.AddAttribute(HtmlTextWriterAttribute.Value, "true");
            if (this.isChecked)
            {
                writer.AddAttribute(HtmlTextWriterAttribute.Checked, "checked");
            }
        }

        protected override void Render(HtmlTextWriter writer)
        {
            base.Render(writer);
            writer.WriteEncodedText(this.BoxLabel ?? String.Empty);
        }
    }

    public class Radio : Checkbox
    {
        public string GroupName { get; set; }
    }

    /// <summary>A group of check boxes; each box posts on its own.</summary>
    public abstract class CheckboxGroupBase<T> : Field
        where T : Checkbox
    {
        protected CheckboxGroupBase()
        {
            this.Items = new ItemsCollection<T>(this);
        }

        public ItemsCollection<T> Items { get; private set; }

        public List<T> CheckedItems
        {
            get { return this.Items.Where(i => i.Checked).ToList(); }
        }

        /// <summary>
        /// ColumnsNumber, ColumnsWidths and Vertical are only stored, so no column layout is
        /// applied. Coolite lays the boxes out in those columns.
        /// </summary>
        public int ColumnsNumber { get; set; }

        public string[] ColumnsWidths { get; set; }

        public bool Vertical { get; set; }

        protected override void LoadValue(string value)
        {
        }

        protected override HtmlTextWriterTag TagKey
        {
            get { return HtmlTextWriterTag.Div; }
        }

        protected override void AddAttributesToRender(HtmlTextWriter writer)
        {
            writer.AddAttribute(HtmlTextWriterAttribute.Id, this.ClientID);
        }
    }

    public class CheckboxGroup : CheckboxGroupBase<Checkbox>
    {
    }

    public class RadioGroup : CheckboxGroupBase<Radio>
    {
    }

    /// <summary>Posted as the selected values, comma separated.</summary>
    public class MultiSelect : Field
    {
        public MultiSelect()
        {
            this.Items = new List<ListItem>();
            this.SelectedItems = new List<ListItem>();
        }

        public List<ListItem> Items { get; private set; }

        public List<ListItem> SelectedItems { get; private set; }

        public string StoreID { get; set; }

        public string DisplayField { get; set; }

        public string ValueField { get; set; }

        public bool SubmitText { get; set; }

        protected override void LoadValue(string value)
        {
            this.SelectedItems.Clear();
            this.SelectedItems.AddRange((value ?? String.Empty).Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries)
                .Select(v => this.Items.FirstOrDefault(i => i.Value == v) ?? new ListItem(v, v)));
        }

        protected override HtmlTextWriterTag TagKey
        {
            get { return HtmlTextWriterTag.Select; }
        }

        protected override void AddAttributesToRender(HtmlTextWriter writer)
        {
            base.AddAttributesToRender(writer);
            writer.AddAttribute(HtmlTextWriterAttribute.Multiple, "multiple");
        }

        /// <summary>
        /// Options come from Items only and none is marked selected, so SelectedItems is not shown
        /// after a postback. Coolite's MultiSelect can fill from its Store and shows the selection.
        /// </summary>
        protected override void RenderContents(HtmlTextWriter writer)
        {
            foreach (ListItem item in this.Items)
            {
                writer.AddAttribute(HtmlTextWriterAttribute.Value, item.Value);
                writer.RenderBeginTag(HtmlTextWriterTag.Option);
                writer.WriteEncodedText(item.Text);
                writer.RenderEndTag();
            }
        }
    }

    public class ColorPaletteListeners
    {
        public ComponentListener Select { get; } = new ComponentListener();
    }

    public class ColorPalette : Component
    {
        public ColorPalette()
        {
            this.Listeners = new ColorPaletteListeners();
            this.AjaxEvents = new ColorPaletteAjaxEvents();
        }

        public ColorPaletteListeners Listeners { get; private set; }

        public ColorPaletteAjaxEvents AjaxEvents { get; private set; }

        protected override ComponentAjaxEvents AjaxEventsOf
        {
            get { return this.AjaxEvents; }
        }
    }

    public abstract class ButtonBase : Component
    {
        private string text;

        protected ButtonBase()
        {
            this.Listeners = new ButtonListeners();
            this.AjaxEvents = new ButtonAjaxEvents();
            this.Menu = new MenuCollection(this);
        }

        public string Text
        {
            get { return this.text; }
            set { this.text = value; this.Call("setText", value); }
        }

        /// <summary>
        /// Icon, IconCls, EnableToggle and ToggleGroup are only stored, so the button shows no icon
        /// and does not toggle. Coolite shows the icon and lets a toggle button stay pressed, one
        /// at a time within its ToggleGroup.
        /// </summary>
        public Icon Icon { get; set; }

        public string IconCls { get; set; }

        public bool EnableToggle { get; set; }

        public string ToggleGroup { get; set; }

        public ButtonListeners Listeners { get; private set; }

        public ButtonAjaxEvents AjaxEvents { get; private set; }

        public MenuCollection Menu { get; private set; }

        protected override ComponentAjaxEvents AjaxEventsOf
        {
            get { return this.AjaxEvents; }
        }

        protected override HtmlTextWriterTag TagKey
        {
            get { return HtmlTextWriterTag.Button; }
        }

        protected override void AddAttributesToRender(HtmlTextWriter writer)
        {
            base.AddAttributesToRender(writer);
            writer.AddAttribute(HtmlTextWriterAttribute.Type, "button");
            writer.AddAttribute(HtmlTextWriterAttribute.Name, this.UniqueID);
        }

        protected override void RenderContents(HtmlTextWriter writer)
        {
            writer.WriteEncodedText(this.text ?? String.Empty);
            base.RenderContents(writer);
        }
    }

    public class Button : ButtonBase
    {
    }

    public class ToolbarButton : ButtonBase
    {
    }

    public class LinkButton : ButtonBase
    {
    }

    public class ToolbarSeparator : Observable
    {
    }

    public abstract class ToolbarBase : Component
    {
    }

    public class Toolbar : ToolbarBase
    {
        public Toolbar()
        {
            this.Items = new ItemsCollection<Observable>(this);
        }

        public ItemsCollection<Observable> Items { get; private set; }
    }

    public class PagingToolbar : Toolbar
    {
        /// <summary>
        /// PageSize, StoreID and DisplayInfo are only stored, so no paging buttons or record count
        /// appear. Coolite's paging toolbar pages the named Store and shows the count when
        /// DisplayInfo is set.
        /// </summary>
        public int PageSize { get; set; }

        public string StoreID { get; set; }

        public bool DisplayInfo { get; set; }
    }

    public class ToolbarCollection : ItemsCollection<ToolbarBase>
    {
        public ToolbarCollection(Control owner)
            : base(owner)
        {
        }
    }

    public abstract class MenuBase : Component
    {
    }

    public class Menu : MenuBase
    {
        public Menu()
        {
            this.Items = new ItemsCollection<BaseMenuItem>(this);
        }

        public ItemsCollection<BaseMenuItem> Items { get; private set; }
    }

    public class MenuCollection : ItemsCollection<MenuBase>
    {
        public MenuCollection(Control owner)
            : base(owner)
        {
        }
    }

    public abstract class BaseMenuItem : Component
    {
        protected BaseMenuItem()
        {
            this.Listeners = new BaseMenuItemListeners();
        }

        public BaseMenuItemListeners Listeners { get; private set; }
    }

    public class MenuItem : BaseMenuItem
    {
        public string Text { get; set; }

        public Icon Icon { get; set; }

        public string IconCls { get; set; }

        protected override void RenderContents(HtmlTextWriter writer)
        {
            writer.WriteEncodedText(this.Text ?? String.Empty);
            base.RenderContents(writer);
        }
    }

    public class ElementMenuItem : BaseMenuItem
    {
        public string Target { get; set; }

        public bool Shift { get; set; }
    }
}
