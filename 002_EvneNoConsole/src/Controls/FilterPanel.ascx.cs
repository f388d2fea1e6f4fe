/*
 * Keeps a list of filterable columns (Config) and a group of conditions (Filter) across postbacks
 * by serializing each one, deflate-compressing it and Base64-encoding it into a hidden field, then
 * reading it back lazily the first time it is needed in a request. ShowPanel raises OnShow so the
 * host can supply the columns and a starting filter, then binds the condition rows and the
 * drop-down of unused columns. Each per-row handler finds its condition by the row's index,
 * updates it and writes the filter back to its hidden field. Accepting raises OnChange with the
 * cleaned filter and then resets all state, while the save popup raises OnSave. Buttons call
 * methods on a client-side controller whose constructor call is built by
 * GetCreateControllerScript.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Runtime.Serialization;
using System.Text;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;

using EvneNo.Console.Processing.Filtering;
using EvneNo.Console.Processing.Reports;
using EvneNo.Console.Web;
using EvneNo.Server.Data.Security;
using EvneNo.Web;

namespace EvneNo.Console.Controls
{
    public partial class FilterPanel : System.Web.UI.UserControl, INamingContainer
    {
        /// <summary>
        /// Length cap used in stringValueTextBox_DataBinding; longer text is cut to this many
        /// characters and " ..." is appended.
        /// </summary>
        private const int MaxTextBoxStringLength = 256;

        /// <summary>
        /// Backing delegates for the three public events; the event accessors only add and remove
        /// handlers here, and each raise site checks for null first.
        /// </summary>
        private FilterPanelEventHandler onShow;
        private FilterPanelEventHandler onChange;
        private SaveFilterPanelEventHandler onSave;

        /// <summary>
        /// Filled lazily from the stateConfig hidden field by the Config getter; null means it has
        /// not been read yet in this request.
        /// </summary>
        private List<FilterItem> config;
        /// <summary>
        /// Filled lazily from the stateFilter hidden field by the Filter getter; it stays in step
        /// with that field through CacheFilter.
        /// </summary>
        private FilterGroup filter;

        private bool allowSave;

        #region Events

        [PersistenceMode(PersistenceMode.InnerProperty)]
        public event FilterPanelEventHandler OnShow
        {
            add { this.onShow += value; }
            remove { this.onShow -= value; }
        }

        [PersistenceMode(PersistenceMode.InnerProperty)]
        public event FilterPanelEventHandler OnChange
        {
            add { this.onChange += value; }
            remove { this.onChange -= value; }
        }

        [PersistenceMode(PersistenceMode.InnerProperty)]
        public event SaveFilterPanelEventHandler OnSave
        {
            add { this.onSave += value; }
            remove { this.onSave -= value; }
        }

        #endregion

        #region Properties

        public List<FilterItem> Config
        {
            get
            {
                if (config == null)
                {
                    // Read returns a new empty list when deserialization yields null.
                    config = new ConfigSerializer().Read(stateConfig.Value);
                }
                return config;
            }

            private set
            {
                // The field and the hidden field are set together, so later reads in this request
                // and reads in the next request see the same value; null empties the hidden field.
                this.config = value;
                if (value == null)
                    stateConfig.Value = String.Empty;
                else
                    stateConfig.Value = new ConfigSerializer().Write(value);
            }
        }

        public FilterGroup Filter
        {
            get
            {
                if (filter == null)
                {
                    filter = new FilterSerializer().Read(stateFilter.Value);
                }
                return filter;
            }
            private set
            {
                filter = value;
                // Only CacheFilter writes the hidden field, and it stores an empty string for a
                // null or invalid filter.
                CacheFilter();
            }
        }

        [System.ComponentModel.DefaultValue(false)]
        public bool RequiresNodes
        {
            get;
            set;
        }

        [System.ComponentModel.DefaultValue(false)]
        public bool AllowSave
        {
            get
            {
                return this.allowSave;
            }
            set
            {
                // Setting the property also shows or hides the save link right away, so the two
                // never disagree.
                this.saveFilterLink.Visible = value;
                this.allowSave = value;
            }
        }

        [System.ComponentModel.DefaultValue(null)]
        public string AcceptFilterScript
        {
            get;
            set;
        }

        #endregion

        #region Page cycle

        /// <summary>
        /// On the first request the client-side script calls are attached to the buttons once. On
        /// postbacks the filter rows are rebound only when needed: when the async postback check
        /// passes, or when the client has put a reset marker in stateInfo.
        /// </summary>
        protected void Page_Load(object sender, EventArgs e)
        {
            var updateFilterPanel = false;
            if (!IsPostBack)
            {
                defaultButtonPanel.Visible = true;
                // GetScriptWithMethod builds a call to the named method on this control's client
                // controller.
                showFilterImageButton.OnClientClick = this.GetScriptWithMethod("toggle");
                if (String.IsNullOrEmpty(AcceptFilterScript))
                    acceptButton.OnClientClick = this.GetScriptWithMethod("onAcceptFilter");
                else
                    acceptButton.OnClientClick = AcceptFilterScript;
                AddOnClickToControl(this.addButton, "addFilterListItem");
                AddOnClickToControl(this.removeButton, "removeFilterListItem");
               
                acceptListButton.OnClientClick = this.GetScriptWithMethod("acceptFilterList");
                cancelListButton.OnClientClick = this.GetScriptWithMethod("cancelFilterList");

                // The script passes the title box's current client-side value to onSaveFilter,
                // using the box's ClientID inside the expression.
                okSaveFilterButton.OnClientClick = this.GetScriptWithMethod(String.Format("onSaveFilter({0}.value)", saveFilterTitle.ClientID));

                if (this.AllowSave)
                {
                    // Without TaskPublic the access list stays hidden and empty, so its
                    // SelectedValue is empty and okSaveFilterButton_Click falls back to Private.
                    if (WebHelper.Authorization.Check(Permission.TaskPublic))
                    {
                        this.saveFilterAccessLabel.Visible = true;
                        this.saveFilterAccessList.Visible = true;

                        foreach (SavedFilterAccess access in Enum.GetValues(typeof(SavedFilterAccess)))
                        {
                            // The item text comes from EnumUtility.GetNameFromValue, and the value
                            // is the enum name that EnumUtility.Parse reads back when saving.
                            this.saveFilterAccessList.Items.Add(new System.Web.UI.WebControls.ListItem(EnumUtility.GetNameFromValue(access), access.ToString()));
                        }
                    }
                    else
                    {
                        this.saveFilterAccessLabel.Visible = false;
                        this.saveFilterAccessList.Visible = false;
                    }
                }
            }
            else
            {
                // The filter rows are rebound when WebHelper.CheckAsyncPostBack returns true for
                // this control and these two update panels.
                if (WebHelper.CheckAsyncPostBack(this, showFilterButtonUpdatePanel, filterUpdatePanel))
                    updateFilterPanel = true;
            }
            // A non-empty stateInfo (its ClientID is given to the client controller) drops config
            // and filter, tells the host through OnChange with null nodes and filter, and clears
            // the marker so the reset runs only once.
            if (!string.IsNullOrEmpty(stateInfo.Value))
            {
                this.Config = null;
                this.Filter = null;
                this.RaiseOnChange(null, null);
                this.stateInfo.Value = string.Empty;
                updateFilterPanel = true;
            }
            if (updateFilterPanel)
                BindFilter();
        }

        /// <summary>
        /// Builds a statement such as "id = new Melviza.FilterPanel('a','b',...,true);". The
        /// argument order must match the client constructor: the client IDs come quoted, and
        /// RequiresNodes is appended as a bare lower-case literal.
        /// </summary>
        protected virtual string GetCreateControllerScript()
        {
            // Construct controller constructor
            ControllerScriptCreator sb = new ControllerScriptCreator(this.ClientID, "Melviza.FilterPanel");
            sb.AppendString(this.ClientID);
            sb.AppendString(filterWindow.ClientID);
            sb.AppendString(this.stateInfo.ClientID);
            sb.AppendString(showFilterImageButton.ClientID);
            sb.AppendString(selectedNodes.ClientID);
            sb.AppendString(availableItemsList.ClientID);
            sb.AppendString(chosenItemsList.ClientID);
            sb.AppendString(this.panelsInfo.ClientID);
            sb.AppendString(this.currentListItemIndex.ClientID);
            sb.Append(this.RequiresNodes.ToString().ToLower());
            return sb.ToString();
        }

        private string GetScriptWithMethod(string methodName)
        {
            return this.GetScriptWithMethod(methodName, GetScriptReturnType.None);
        }

        private string GetScriptWithMethod(string methodName, GetScriptReturnType retType)
        {
            return ScriptHelper.GetScript(this.ClientID, methodName, retType).ToString();
        }

        /// <summary>
        /// HTML input buttons have no OnClientClick property, so the script goes in as a raw
        /// onclick attribute, using the ReturnFalse form of the script.
        /// </summary>
        private void AddOnClickToControl(HtmlControl control, string methodName)
        {
            control.Attributes.Add("onclick",
                this.GetScriptWithMethod(methodName, GetScriptReturnType.ReturnFalse));
        }

        private T GetControl<T>(object sender) where T : Control
        {
            // Throws with the expected type's name when the sender is null or of another type,
            // instead of failing later with a null reference.
            var control = sender as T;
            if (control == null)
                throw new ApplicationException(String.Format("{0} control was expected at this point.", typeof(T).Name));
            return control;
        }

        private void ThrowControlNotFound(string controlId)
        {
            throw new ApplicationException(String.Format("The control with ID: '{0}' was not found.", controlId));
        }

        private void CacheFilter()
        {
            // A missing or invalid filter is not round-tripped; the hidden field is emptied
            // instead.
            if (filter == null || !filter.IsValid)
            {
                stateFilter.Value = String.Empty;
                return;
            }
            stateFilter.Value = new FilterSerializer().Write(filter);
        }

        private void CacheAndBindFilter()
        {
            // The filter is cached before rebinding so that the hidden field already holds the
            // change when the rows and column list are rebuilt.
            CacheFilter();
            BindFilter();
            BindColumnsList();
        }

        private void BindFilter()
        {
            filterList.DataSource = this.Filter.Conditions;
            filterList.DataBind();
        }

        private void BindColumnsList()
        {
            // Offers only the columns no condition uses yet. For example, config ids 1, 2 and 3
            // with a condition on 2 leave 1 and 3; when none are left the add button is disabled.
            List<FilterItem> toBind = Filter == null
                ? Config
                : Config.Where(fi => !Filter.Conditions.Exists(c => c.Item.Id == fi.Id)).ToList();
            addFilterButton.Enabled = toBind.Count > 0;
            columnsList.DataSource = toBind;
            columnsList.DataBind();
            // A Conditional update panel refreshes only when Update is called explicitly.
            if (filterUpdatePanel.UpdateMode == System.Web.UI.UpdatePanelUpdateMode.Conditional)
                filterUpdatePanel.Update();
        }

        /// <summary>
        /// Shows the filter panel modal window.
        /// </summary>
        /// <remarks>
        /// This procedure should be called when the page is loaded and
        /// when the filter button should be shown - this procedure will raise
        /// the OnShow event.
        /// </remarks>
        public void ShowPanel()
        {
            // When nodes are required but none are selected, the method returns before OnShow is
            // raised.
            if (RequiresNodes && String.IsNullOrEmpty(selectedNodes.Value))
                return;//the button should not be shown on this page.

                // Without an OnShow handler nothing is loaded or bound; the handler supplies
                // args.Config and args.Filter.
                if (onShow != null)
                {
                    var args = new FilterPanelEventArgs(selectedNodes.Value, this.ClientID);
                    onShow(this, args);
                    var cfg = args.Config;
                    if (cfg != null)
                    {
                        // should not contain the same id more than once
                        for (int i = 0; i < cfg.Count; i++)
                            for (int j = i + 1; j < cfg.Count; j++)
                                if (cfg[i].Id == cfg[j].Id)
                                    throw new ApplicationException(String.Format("The filter item ID duplicated: {0}",
                                        cfg[i].Id));
                    }
                    // The config is stored (and serialized) even when it is null or empty, so a
                    // reopened panel does not keep the previous columns.
                    this.Config = cfg;
                    if (cfg == null || cfg.Count == 0)
                    {
                        addFilterButton.Enabled = false;
                        this.Filter = null; // cannot filter on an empty dataset
                    }
                    else
                    {
                        addFilterButton.Enabled = true;
                        // SetItems receives the validated config before the host's filter is
                        // stored.
                        if (args.Filter != null)
                            args.Filter.SetItems(cfg);
                        this.Filter = args.Filter;
                    }
                    this.BindFilter();
                    this.BindColumnsList();
                }
        }

        protected void showFilterImageButton_Click(object sender, ImageClickEventArgs e)
        {
            ShowPanel();
        }

        protected void addFilterButton_Click(object sender, EventArgs e)
        {
            // The selected value is a FilterItem id; Int32.Parse throws if it is empty or not a
            // number.
            int itemId = Int32.Parse(columnsList.SelectedValue);
            var item = Config.Find(delegate(FilterItem it) { return it.Id == itemId; });
            if (item == null)
                throw new ApplicationException("The selected column could not be found in the Config list.");
            // CacheAndBindFilter persists the new condition and takes its column out of the
            // drop-down.
            Filter.Conditions.Add(item.CreateCondition());
            CacheAndBindFilter();
        }

        protected void removeLink_Click(object sender, EventArgs e)
        {
            Filter.Conditions.Remove(GetConditionFromControl<IFilterCondition>(sender as Control));
            CacheAndBindFilter();
        }

        private T GetConditionFromControl<T>(Control sender) where T : class, IFilterCondition
        {
            // The row's ItemIndex is used directly as an index into Filter.Conditions. This relies
            // on filterList being bound from that list in the same order; an index out of range or
            // a condition of another type throws.
            var item = GetControl<DataListItem>(sender.NamingContainer);
            var f = Filter;
            if (item.ItemIndex >= f.Conditions.Count)
                throw new ApplicationException("The number of filter conditions is larger than expected.");
            var c = f.Conditions[item.ItemIndex] as T;
            if (c == null)
                throw new ApplicationException("The filter condition item was not of the expected type.");
            return c;
        }

        private T GetConditionFromList<T>(object sender, out int value) where T : class, IFilterCondition
        {
            var list = GetControl<DropDownList>(sender);
            // The operator list's SelectedIndex is later cast to an operator enum, so the list
            // items must follow the enum's declaration order; index 2 becomes the enum value 2.
            value = list.SelectedIndex;
            return GetConditionFromControl<T>(list);
        }

        protected void intOperatorsList_IndexChanged(object sender, EventArgs e)
        {
            int index;
            var condition = GetConditionFromList<IntFilterCondition>(sender, out index);
            condition.Operator = (IntConditionOperator)index;
            CacheFilter();
        }

        protected void intValueTextBox_TextChanged(object sender, EventArgs e)
        {
            var tb = GetControl<TextBox>(sender);
            int value;
            // Text that does not parse leaves the value at 0; for example "abc" stores 0.
            Int32.TryParse(tb.Text, out value);
            GetConditionFromControl<IntFilterCondition>(tb).Value = value;
            CacheFilter();
        }

        protected void stringOperatorsList_IndexChanged(object sender, EventArgs e)
        {
            int index;
            var condition = GetConditionFromList<StringFilterCondition>(sender, out index);
            condition.Operator = (StringConditionOperator)index;
            CacheFilter();
        }

        /// <summary>
        /// Shared by the string and date rows; T is the operator enum of the
        /// BaseStringFilterCondition&lt;T&gt; the row must hold.
        /// </summary>
        protected void UpdateStringValue<T>(object sender)
        {
            var tb = GetControl<TextBox>(sender);
            GetConditionFromControl<BaseStringFilterCondition<T>>(tb).Value = tb.Text;
            CacheFilter();
        }

        protected void stringValueTextBox_TextChanged(object sender, EventArgs e)
        {
            this.UpdateStringValue<StringConditionOperator>(sender);
        }

        protected void dateValueTextBox_TextChanged(object sender, EventArgs e)
        {
            this.UpdateStringValue<DateConditionOperator>(sender);
        }

        protected void RebindItem(object sender, IFilterCondition condition)
        {
            var control = GetControl<Control>(sender);
            var item = GetControl<DataListItem>(control.NamingContainer);
            RebindItem(item, condition);
        }

        protected void RebindItem(DataListItem item, IFilterCondition condition)
        {
            // The filter is cached before the single row is rebound, so the hidden field already
            // contains the change.
            CacheFilter();
            item.DataItem = condition;
            item.DataBind();
        }

        protected void dateOperatorsList_IndexChanged(object sender, EventArgs e)
        {
            int index;
            var condition = GetConditionFromList<DateFilterCondition>(sender, out index);
            condition.Operator = (DateConditionOperator)index;
            // A new date operator clears the old value, and the row is rebound so its controls
            // reflect the emptied value.
            condition.Value = String.Empty;
            RebindItem(sender, condition);
        }

        protected void listOperatorsList_IndexChanged(object sender, EventArgs e)
        {
            int index;
            var condition = GetConditionFromList<ListFilterCondition>(sender, out index);
            condition.Operator = (ListConditionOperator)index;
            CacheFilter();
        }

        /// <summary>
        /// For list conditions the text box shows the condition's ToString text; a 300-character
        /// text shows its first 256 characters plus " ...".
        /// </summary>
        protected void stringValueTextBox_DataBinding(object sender, EventArgs e)
        {
            var tb = GetControl<TextBox>(sender);
            var condition = GetConditionFromControl<ListFilterCondition>(tb);
            var s = condition.ToString();
            tb.Text = s.Length > MaxTextBoxStringLength 
                ? s.Substring(0, MaxTextBoxStringLength) + " ..."
                : s;
        }

        protected void showCalendarImageButton_DataBinding(object sender, EventArgs e)
        {
            var image = this.GetControl<ImageButton>(sender);
            // The calendar script targets the text box in the same row, found through the row's
            // naming container.
            var textBox = image.NamingContainer.FindControl("stringValueTextBox");
            image.OnClientClick = ScriptHelper.GetScript(null, String.Format("Melviza.FilterPanel.callendarController.show('{0}')", textBox.ClientID), GetScriptReturnType.ReturnFalse).ToString();
        }

        protected void showListButton_Click(object sender, EventArgs e)
        {
            var condition = this.GetConditionFromControl<ListFilterCondition>(sender as Control);

            // The condition's position is kept in a hidden field so that acceptListButton_Click
            // can find it again on the later postback.
            this.currentListItemIndex.Value = Filter.Conditions.IndexOf(condition).ToString();

            this.availableItemsList.DataSource = condition.Available;
            this.availableItemsList.DataBind();
            this.chosenItemsList.DataSource = condition.Selected;
            this.chosenItemsList.DataBind();
            this.listModalPopup.Show();

            // panelsInfo is emptied so it holds only the ids the client writes while this popup is
            // open.
            this.panelsInfo.Value = string.Empty;
        }

        private void EmptyPanelsState()
        {
            this.panelsInfo.Value = String.Empty;
            this.currentListItemIndex.Value = String.Empty;
        }

        private void EmptyListFilterState()
        {
            this.availableItemsList.DataSource = null;
            this.availableItemsList.DataBind();
            this.chosenItemsList.DataSource = null;
            this.chosenItemsList.DataBind();

            this.EmptyPanelsState();
        }

        protected void acceptListButton_Click(object sender, EventArgs e)
        {
            var select = GetControl<Button>(sender);

            // Each guard (no stored index, index past the end, not a list condition) returns
            // silently without changing anything.
            if (String.IsNullOrEmpty(this.currentListItemIndex.Value))
                return;
            int index = Int32.Parse(this.currentListItemIndex.Value);
            if (Filter.Conditions.Count <= index)
                return;
            var condition = Filter.Conditions[index] as ListFilterCondition;
            if (condition == null)
                return;
            String s = this.panelsInfo.Value;
            // panelsInfo holds comma-separated ids; "3,7,12" becomes [3, 7, 12] and an empty value
            // becomes null. Any part that is not a number makes Int32.Parse throw.
            condition.Value = string.IsNullOrEmpty(s) ? null : s.Split(',').Select(id => Int32.Parse(id)).ToList();

            // The row at the same index is rebound, which again relies on the rows following the
            // order of Filter.Conditions.
            this.RebindItem(this.filterList.Items[index], condition);

            this.EmptyListFilterState();
        }

        protected void cancelListButton_Click(object sender, EventArgs e)
        {
            this.EmptyListFilterState();
        }

        protected void saveFilterLink_Click(object sender, EventArgs e)
        {
            // Sets currentListItemIndex to "0" while the save popup is open; both save buttons
            // clear it again through EmptyPanelsState.
            this.currentListItemIndex.Value = "0";
            this.saveFilterModalPopup.Show();
        }

        protected void okSaveFilterButton_Click(object sender, EventArgs e)
        {
            // Hidden state is cleared first, so it is reset even when the save is skipped below.
            this.EmptyPanelsState();

            var title = saveFilterTitle.Text.Trim();
            // A blank title or no selected nodes returns without raising OnSave.
            if (String.IsNullOrEmpty(title) || String.IsNullOrEmpty(selectedNodes.Value))
                return;

            if (onSave != null)
            {
                var args = new SaveFilterPanelEventArgs(selectedNodes.Value, title);
                if (!String.IsNullOrEmpty(saveFilterAccessList.SelectedValue))
                {
                    args.Access = EnumUtility.Parse<SavedFilterAccess>(saveFilterAccessList.SelectedValue);
                }
                else
                {
                    args.Access = SavedFilterAccess.Private;   
                }
                args.Config = this.Config;

                // ClearItems is applied to the result of Filter.GetCopy rather than to Filter
                // itself.
                var filterGroup = Filter.GetCopy();
                filterGroup.ClearItems();
                args.Filter = filterGroup;

                onSave(this, args);
            }
        }

        protected void cancelSaveFilterButton_Click(object sender, EventArgs e)
        {
            this.EmptyPanelsState();
        }

        /// <summary>
        /// The host gets the current Config together with the filter passed in, which may be null,
        /// as on the stateInfo reset.
        /// </summary>
        private void RaiseOnChange(string nodesId, FilterGroup filter)
        {
            if (onChange != null)
            {
                var args = new FilterPanelEventArgs(nodesId, this.ClientID);
                args.Config = Config;
                args.Filter = filter;
                onChange(this, args);
            }
        }

        protected void acceptButton_Click(object sender, EventArgs e)
        {
                // Cleanup runs before the host sees the filter. Afterwards config, filter and the
                // bound lists are reset, so the next ShowPanel starts from the host's values
                // again.
                Filter.Cleanup();
                RaiseOnChange(this.selectedNodes.Value, this.Filter);
                this.Config = null;
                this.Filter = null;
                filterList.DataSource = null;
                filterList.DataBind();
                columnsList.Items.Clear();
                this.EmptyListFilterState();
        }

        protected void clearButton_Click(object sender, EventArgs e)
        {
            // Setting null empties stateFilter, and the two binds then re-read the filter through
            // the Filter getter.
            this.Filter = null;
            BindFilter();
            BindColumnsList();
        }

        #endregion

        #region Classes

        /// <summary>
        /// On write, the serialized bytes are deflate-compressed and Base64-encoded so they fit a
        /// hidden field; on read, these steps run in reverse.
        /// </summary>
        private abstract class StateSerializer<T> : ObjectSerializer<T> where T : class, new()
        {
            /// <summary>
            /// Makes compressed and encoded string from state value.
            /// </summary>
            public string Write(T value)
            {
                using (var ms = new MemoryStream())
                {
                    // The DeflateStream is disposed before ms.ToArray runs, which writes out the
                    // final compressed data; calling ToArray earlier could return a truncated
                    // result.
                    using (var ds = new DeflateStream(ms, CompressionMode.Compress))
                    {
                        var buf = this.Serialize(value);
                        ds.Write(buf, 0, buf.Length);
                    }
                    return Convert.ToBase64String(ms.ToArray());
                }
            }

            /// <summary>
            /// Makes the state value from an encoded and compressed string.
            /// </summary>
            public T Read(string value)
            {
                using (var ms = new MemoryStream(Convert.FromBase64String(value)))
                using (var ds = new DeflateStream(ms, CompressionMode.Decompress))
                using (var os = new MemoryStream())
                {
                    // The decompressed bytes are copied in 1024-byte chunks until Read returns 0.
                    var buf = new byte[1024];
                    while (true)
                    {
                        int len = ds.Read(buf, 0, buf.Length);
                        if (len == 0)
                            break;
                        os.Write(buf, 0, len);
                    }
                    T val = this.Deserialize(os.ToArray());
                    // A null result is replaced with new T(), which is why T needs a parameterless
                    // constructor.
                    if (val == null)
                        val = new T();
                    return val;
                }
            }
        }

        private class ConfigSerializer : StateSerializer<List<FilterItem>>
        {
            protected override XmlObjectSerializer CreateSerializer()
            {
                // The serializer is given FilterSerializationInfo.ItemTypes as the types it knows
                // for the list's items.
                return CreateDefaultSerializer(FilterSerializationInfo.ItemTypes);
            }
        }

        private class FilterSerializer : StateSerializer<FilterGroup>
        {
            protected override XmlObjectSerializer CreateSerializer()
            {
                // The serializer is given FilterSerializationInfo.ConditionTypes as the types it
                // knows for the group's conditions.
                return CreateDefaultSerializer(FilterSerializationInfo.ConditionTypes);
            }
        }

        /// <summary>
        /// Builds one constructor-call statement in a single pass, First to Adding to Finished. For
        /// example, ("c1", "X") followed by AppendString("a") and Append("true") gives "c1 = new
        /// X('a',true);".
        /// </summary>
        protected class ControllerScriptCreator
        {
            enum Stage
            {
                First,
                Adding,
                Finished
            }
            Stage stage;
            StringBuilder sb = new StringBuilder();

            public ControllerScriptCreator(string clientId, string controller)
            {
                sb.Append(clientId);
                sb.Append(" = new ");
                sb.Append(controller);
                sb.Append("(");
                this.stage = Stage.First;
            }

            public void AppendString(string argument)
            {
                // The argument is wrapped in single quotes so it arrives as a script string
                // literal.
                Append(String.Format("'{0}'", argument));
            }

            public void Append(string argument)
            {
                // A comma goes before every argument except the first; appending after ToString
                // has closed the call throws.
                if (this.stage == Stage.First)
                    this.stage = Stage.Adding;
                else
                    if (this.stage == Stage.Adding)
                        sb.Append(",");
                    else
                        throw new InvalidOperationException("The object cannot be reused.");
                // A null argument is written as the script literal null.
                if (argument == null)
                    sb.Append("null");
                else
                    sb.Append(argument);
            }

            public override string ToString()
            {
                // The closing ");" is added only once, so repeated ToString calls return the same
                // text.
                if (this.stage == Stage.Adding)
                {
                    sb.Append(");");
                    stage = Stage.Finished;
                }
                return sb.ToString();
            }
        }
        #endregion
    }
}
