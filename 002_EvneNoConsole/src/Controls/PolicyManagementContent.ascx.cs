/*
 * Backs the policy management panel's settings grid, associations tree and tasks grid. Store
 * refresh events read a policyId (and, for settings, a pathIndex) from the client parameters, load
 * the policy through PoliciesDataHandler, and bind lists of SettingItem or TaskItem rows to the
 * stores. The settings list combines the category's definitions with the values the policy holds.
 * Edits to one setting, association adds and removes, and task removal arrive as store events or
 * Ajax calls. Each checks the SettingsManagement permission before touching the database.
 * Exceptions go to ExceptionHelper rather than being rethrown, so the Ajax methods report failure
 * through a false return.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using System.Web.UI;
using Coolite.Ext.Web;
using EvneNo.ClientSettings.Core;
using EvneNo.Console.Processing.EndpointsData;
using EvneNo.Console.Web;
using EvneNo.Scheduling;
using EvneNo.Server.Data;
using EvneNo.Server.Data.Processing;
using EvneNo.Server.Data.Security;
using EvneNo.Web;
using DataHelper = EvneNo.Server.Data.DataHelper;
using ListItem = Coolite.Ext.Web.ListItem;
using Task = EvneNo.ClientSettings.Core.Task;
using EvneNo.Console.Processing.Management;

namespace EvneNo.Console.Controls
{   
    /// <summary>
    /// Registers the client proxy for the [AjaxMethod] members under the alias PolicyManagement,
    /// with a static ID mode.
    /// </summary>
    [AjaxMethodProxyID(Alias = "PolicyManagement", IDMode = AjaxMethodProxyIDMode.Static)]
    public class PolicyManagementContent : System.Web.UI.UserControl
    {
        protected Store settingsStore;
        protected Store tasksStore;
        protected TabPanel tabPanel;
        protected Tab settingsTab;
        protected GridPanel settingsGrid;
        protected Tab associationsTab;
        protected TreePanel assocTreePanel;
        protected Tab tasksTab;
        protected GridPanel tasksGrid;

        /// <summary>
        /// Row shape for the settings grid: either a category row (IsCategory set, Name and
        /// Category both the category name) or a setting row built from its definition, whose Value
        /// is filled in later from the policy.
        /// </summary>
        public class SettingItem
        {
            #region Constructor

            public SettingItem()
            {
            }

            /// <summary>
            /// Category holds the parent's PathIndex, which SetStoreDataSource matches against each
            /// policy setting's parent. Options becomes a JSON array, or an empty string when there
            /// are none, and that emptiness later decides whether a StringList is shown and parsed
            /// as lines or as a comma list.
            /// </summary>
            internal SettingItem(SettingDefinition setting)
            {
                Category = setting.Parent.PathIndex;
                Name = setting.Name;
                Explanation = Coolite.Utilities.EscapeUtils.Escape(setting.Explanation);
                Description = setting.Description;
                Type = (int)setting.SettingType;
                Multi = setting.AllowMultipleValues;
                Options = setting.Options.Count > 0 ? Newtonsoft.Json.JsonConvert.SerializeObject(setting.Options.ToArray()) : string.Empty;
            }

            internal SettingItem(Category<SettingDefinition> category)
            {
                IsCategory = true;
                Category = category.Name;
                Name = category.Name;
                Explanation = string.Empty;
                Description = string.Empty;
            }

            #endregion

            /// <summary>
            /// Comparison callback for List.Sort. Categories sort before settings and always
            /// compare by Name whatever field is chosen; settings compare by the chosen field, and
            /// an unknown CompareBy makes them equal. The sign is flipped last, so a descending
            /// sort also moves categories after settings. Example: categories "A" and "B" by Name
            /// descending give string.Compare = -1, negated to 1, so "B" comes first.
            /// </summary>
            public int CompareTo(SettingItem item, CompareBy by, bool asc)
            {
                int ret;
                if (IsCategory != item.IsCategory)
                {
                    ret = IsCategory ? -1 : 1;
                }
                else if (IsCategory || by == CompareBy.Name)
                {
                    ret = string.Compare(Name, item.Name);
                }
                else if (by == CompareBy.Description)
                {
                    ret = string.Compare(Description, item.Description);
                }
                else if (by == CompareBy.Value)
                {
                    // Value is null until SetStoreDataSource fills it, and string.Compare orders
                    // null before any string.
                    ret = string.Compare(Value, item.Value);
                }
                else
                {
                    ret = 0;
                }
                return !asc ? -ret : ret;
            }

            #region Properties

            public bool IsCategory { get; set; }

            public string Category { get; set; }

            public string Name { get; set; }

            public string Explanation { get; set; }

            public string Description { get; set; }

            public string Value { get; set; }

            public int Type { get; set; }

            public bool Multi { get; set; }

            public string Options { get; set; }

            #endregion

            #region Enums

            public enum CompareBy
            {
                Name = 0,
                Description = 1,
                Value = 2
            }

            #endregion
        }

        /// <summary>
        /// Row shape for the tasks grid; the Id is passed in separately because GetTasksForPolicy
        /// supplies it alongside each task.
        /// </summary>
        public class TaskItem
        {
            #region Constructor

            public TaskItem()
            {
            }

            public TaskItem(Guid id, Task task)
            {
                Id = id;
                Name = task.Name;
                Schedule = task.ScheduleToString();
                Boundaries = task.BoundariesToString();
            }

            #endregion

            #region Properties

            public Guid Id { get; set; }

            public string Name { get; set; }

            public string Schedule { get; set; }

            public string Boundaries { get; set; }

            #endregion
        }

        #region Page Events Handling

        protected void Page_Load(object sender, EventArgs e)
        {
            // The empty root node is added on the initial load only, not on postbacks.
            if (!IsPostBack)
            {
                assocTreePanel.Root.Add(new TreeNode("root", string.Empty, Icon.None));
            }
        }

        #endregion

        #region General

        /// <summary>
        /// A missing or empty policyId is rejected with ApplicationException; a malformed one makes
        /// the Guid constructor throw FormatException. Either way the caller's catch handles it.
        /// </summary>
        private void GetPolicyIdParam(ParameterCollection parameters, out Guid policyId)
        {
            var policyIdStr = parameters["policyId"];
            if (string.IsNullOrEmpty(policyIdStr))
            {
                throw new ApplicationException("Policy ID was not specified.");
            }
            policyId = new Guid(policyIdStr);
        }

        /// <summary>
        /// pathIndex is passed through unchecked and may be null, which the settings refresh treats
        /// as the root level. The method returns true on every path that does not throw.
        /// </summary>
        private bool GetAllParams(ParameterCollection parameters, out string pathIndex, out Guid policyId)
        {
            pathIndex = parameters["pathIndex"];

            GetPolicyIdParam(parameters, out policyId);
            return true;
        }

        #endregion

        #region Settings

        /// <summary>
        /// Answers a settings grid refresh. At the root (null pathIndex) only the top-level
        /// categories are listed. Inside a category, its child categories and its setting
        /// definitions are listed, sorted by the requested column, and then given the values stored
        /// in the policy. Rows come from the default definitions, so settings the policy has not
        /// configured still appear, with a null value.
        /// </summary>
        protected void SettingsStoreOnRefreshData(object sender, StoreRefreshDataEventArgs e)
        {
            try
            {
                Guid policyId;
                string pathIndex;
                Definitions defs;
                List<SettingItem> settings;
                IEnumerable<Category<SettingDefinition>> categories;
                List<SettingItem> items;

                WebHelper.Authorization.Verify(Permission.SettingsManagement);

                Policy policy;

                GetAllParams(e.Parameters, out pathIndex, out policyId);

                using (var db = new DataHelper())
                {
                    policy = PoliciesDataHandler.LoadPolicy(db, policyId);
                }

                defs = PoliciesDataHandler.GetDefaultSettingDefinitions();

                settings = new List<SettingItem>();

                if (pathIndex == null)
                {
                    categories = defs.GetChildCategories();
                    items = categories.Select(s => new SettingItem(s)).ToList();
                    // At the root every row is a category, so only a descending sort on Name
                    // reverses the order. Example: Sort "Description" with a descending Dir still
                    // yields asc true, so the rows sort ascending by name.
                    items.Sort((s1, s2) => s1.CompareTo(s2, SettingItem.CompareBy.Name, CooliteHelper.IsAscendingSort(e.Dir) || e.Sort != "Name"));
                    settings.AddRange(items);

                    settingsStore.DataSource = settings;
                    settingsStore.DataBind();
                }
                else
                {
                    // Child categories come first, then the settings defined directly in this
                    // category; all become rows before sorting.
                    settings.AddRange(defs.GetChildCategories(pathIndex).Select(c => new SettingItem(c)));
                    settings.AddRange(defs.FindCategoryByPath(pathIndex).Settings.Select(s => new SettingItem(s)));

                    SettingItem.CompareBy compareBy;
                    if (e.Sort == "Value")
                    {
                        compareBy = SettingItem.CompareBy.Value;
                    }
                    else if (e.Sort == "Description")
                    {
                        compareBy = SettingItem.CompareBy.Description;
                    }
                    else
                    {
                        compareBy = SettingItem.CompareBy.Name;
                    }
                    settings.Sort((s1, s2) => s1.CompareTo(s2, compareBy, CooliteHelper.IsAscendingSort(e.Dir)));

                    // Overlays the policy's stored values for this category onto the sorted rows
                    // and binds the store.
                    SetStoreDataSource(settings, policy.GetCategorySettings(pathIndex));
                }
            }
            catch (Exception ex)
            {
                ExceptionHelper.HandleException(ex, true);
            }
        }

        /// <summary>
        /// Copies each stored policy value into its row, looked up by parent PathIndex and setting
        /// name; SingleOrDefault throws if two rows match. Settings whose values are unspecified or
        /// empty leave the row's Value null. A StringList without fixed options is joined one value
        /// per line, and everything else is comma-joined, matching how SettingsStoreOnBeforeChanged
        /// splits the edited text. Example: values x and y give "x,y" for a Path setting.
        /// </summary>
        private void SetStoreDataSource(IEnumerable<SettingItem> settingItems, List<PolicySetting> categorySettings)
        {
            if (settingItems != null)
            {
                foreach (var setting in categorySettings)
                {
                    if (setting.ValuesSpecified)
                    {
                        SettingItem item = settingItems.Where(s => s.Category == setting.Parent.PathIndex && s.Name == setting.Name).SingleOrDefault();
                        if (item != null && setting.Values.Count > 0)
                        {
                            if (setting.SettingType == SettingType.StringList && string.IsNullOrEmpty(item.Options))
                            {
                                item.Value = setting.Values.Join(Environment.NewLine);
                            }
                            else
                            {
                                item.Value = setting.Values.Join(",");
                            }
                        }
                    }
                }
                settingsStore.DataSource = settingItems;
            }

            // With no rows and no earlier source, an empty list is bound so the grid still gets an
            // empty result.
            if (settingsStore.DataSource == null)
            {
                settingsStore.DataSource = new List<object>();
            }
            settingsStore.DataBind();
        }

        /// <summary>
        /// Saves one edited setting row back into the policy inside a transaction. Exactly one
        /// updated record is accepted. A null Value removes the policy's setting; otherwise the
        /// setting is created if absent and its values are rebuilt from the row. The policy is then
        /// saved with the negated draft flag and the transaction committed.
        /// </summary>
        protected void SettingsStoreOnBeforeChanged(object sender, BeforeStoreChangedEventArgs e)
        {
            try
            {
                WebHelper.Authorization.Verify(Permission.SettingsManagement);

                Guid policyId;
                string pathIndex;
                if (!GetAllParams(e.Parameters, out pathIndex, out policyId))
                {
                    throw new ApplicationException("Store update event parameters were not specified.");
                }

                using (var db = new DataHelper())
                {
                    db.BeginTransaction();

                    // bool.Parse throws on a missing or non-boolean draft parameter, which the
                    // catch handles.
                    bool isDraft = bool.Parse(e.Parameters["draft"]);

                    Policy policy = PoliciesDataHandler.LoadPolicy(db, policyId);
                    ChangeRecords<SettingItem> changedSetting = e.DataHandler.ObjectData<SettingItem>();
                    if (changedSetting.Updated.Count != 1)
                    {
                        throw new ApplicationException("No settings have been updated");
                    }

                    SettingItem newSetting = changedSetting.Updated[0];

                    // The lookup path joins pathIndex and the row name with Path.Combine, so it
                    // uses the platform's directory separator.
                    PolicySetting oldSetting = policy.FindPolicySettingByPath(Path.Combine(pathIndex, newSetting.Name));
                    // A cleared value arrives as null and removes the setting from the policy.
                    if (newSetting.Value == null)
                    {
                        if (oldSetting != null)
                        {
                            policy.RemoveSetting(oldSetting);
                        }
                        else
                        {
                            // Nothing to do
                            return;
                        }
                    }
                    else
                    {
                        // Add or modify setting
                        if (oldSetting == null)
                        {
                            // A new setting is created under the row's Category, its parent
                            // PathIndex.
                            oldSetting = policy.CreateSettingByPath(newSetting.Category, newSetting.Name);
                        }
                        // Values are replaced rather than merged: the old list is cleared before
                        // the edited text is parsed.
                        oldSetting.Values.Clear();
                        oldSetting.AllowMultipleValues = newSetting.Multi;
                        // Type holds the enum's integer, so it is parsed back from its numeric
                        // string.
                        oldSetting.SettingType = EnumUtility.Parse<SettingType>(newSetting.Type.ToString());

                        // Multi-valued Path values and option-backed StringList values are comma
                        // lists; a free StringList is split into lines with empty lines dropped.
                        // Example: "a", an empty line, then "b" give the values a and b. A
                        // single-valued setting keeps the whole text as one value.
                        if (oldSetting.AllowMultipleValues)
                        {
                            switch (oldSetting.SettingType)
                            {
                                case SettingType.Path:
                                    oldSetting.Values.AddRange(newSetting.Value.Split(','));
                                    break;
                                case SettingType.StringList:
                                    if (newSetting.Multi && !string.IsNullOrEmpty(newSetting.Options))
                                    {
                                        oldSetting.Values.AddRange(newSetting.Value.Split(','));
                                    }
                                    else
                                    {
                                        using (var reader = new StringReader(newSetting.Value ?? string.Empty))
                                        {
                                            string line;
                                            while ((line = reader.ReadLine()) != null)
                                            {
                                                if (line != string.Empty)
                                                {
                                                    oldSetting.Values.Add(line);
                                                }
                                            }
                                        }
                                    }
                                    break;
                            }
                        }
                        else
                        {
                            oldSetting.Values.Add(newSetting.Value);
                        }
                    }

                    // A false result from UpdatePolicy becomes an InformationException, which is
                    // raised before CommitTransaction.
                    if (changedSetting.Updated.Count == 1 && !PoliciesDataHandler.UpdatePolicy(db, policy, !isDraft))
                    {
                        throw new InformationException("The policy could not be saved.");
                    }

                    db.CommitTransaction();
                }

            }
            catch (Exception ex)
            {
                ExceptionHelper.HandleException(ex, true);
            }
            finally
            {
                // Runs on every path, including the early return and handled errors, so this
                // handler leaves the store change uncancelled.
                e.Cancel = false;
            }
        }

        #endregion

        #region Associations

        /// <summary>
        /// Associates the policy with each selected tree node inside one transaction. Tag-type
        /// nodes become Group associations and endpoint nodes become Endpoint associations; any
        /// other type throws, and the handled exception yields false. The first association that
        /// reports failure returns false before CommitTransaction. A null ids array returns true
        /// without touching the database.
        /// </summary>
        [AjaxMethod]
        public bool AddAssociation(string policyIdStr, string[] ids)
        {
            try
            {
                WebHelper.Authorization.Verify(Permission.SettingsManagement);

                if (ids == null)
                {
                    return true;
                }

                int dbId;
                var policyId = new Guid(policyIdStr);
                using (var db = new DataHelper())
                {
                    db.BeginTransaction();
                    foreach (var id in ids)
                    {
                        NodeType nodeType = NodesIdsHelper.ParseNodeId(id, out dbId);
                        bool ret;
                        if (NodesIdsHelper.IsTagType(nodeType))
                        {
                            ret = PoliciesDataHandler.AddPolicyAssociation(db, policyId, dbId, DataAssociationType.Group);
                        }
                        else if (nodeType == NodeType.Endpoint)
                        {
                            ret = PoliciesDataHandler.AddPolicyAssociation(db, policyId, dbId, DataAssociationType.Endpoint);
                        }
                        else
                        {
                            throw new ApplicationException(string.Format("The node type {0} is unexpected. ID: {1}", nodeType, id));
                        }

                        if (!ret)
                        {
                            return false;
                        }
                    }
                    db.CommitTransaction();
                }

                return true;
            }
            catch (Exception ex)
            {
                ExceptionHelper.HandleException(ex);
            }
            return false;
        }

        /// <summary>
        /// Removes one association, choosing Group or Endpoint from the parsed node type as
        /// AddAssociation does. No DataHelper is passed, so the call runs outside any transaction
        /// opened here. An empty node ID returns true without doing anything.
        /// </summary>
        [AjaxMethod]
        public bool RemoveAssociation(string policyIdStr, string nodeIdStr)
        {
            try
            {
                WebHelper.Authorization.Verify(Permission.SettingsManagement);

                if (string.IsNullOrEmpty(nodeIdStr))
                {
                    return true;
                }

                var policyId = new Guid(policyIdStr);
                int dbId;
                NodeType nodeType = NodesIdsHelper.ParseNodeId(nodeIdStr, out dbId);
                bool ret;
                if (NodesIdsHelper.IsTagType(nodeType))
                {
                    ret = PoliciesDataHandler.RemovePolicyAssociation(policyId, dbId, DataAssociationType.Group);
                }
                else if (nodeType == NodeType.Endpoint)
                {
                    ret = PoliciesDataHandler.RemovePolicyAssociation(policyId, dbId, DataAssociationType.Endpoint);
                }
                else
                {
                    throw new ApplicationException(string.Format("The node type {0} is unexpected. ID: {1}", nodeType, nodeIdStr));
                }

                return ret;
            }
            catch (Exception ex)
            {
                ExceptionHelper.HandleException(ex);
            }
            return false;
        }

        #endregion

        #region Tasks

        protected void TasksStoreOnRefreshData(object sender, StoreRefreshDataEventArgs e)
        {
            try
            {
                WebHelper.Authorization.Verify(Permission.SettingsManagement);

                Guid policyId;

                GetPolicyIdParam(e.Parameters, out policyId);

                using (var db = new DataHelper())
                {
                    // The lambda turns each task and its ID into a TaskItem row.
                    tasksStore.DataSource = TasksDataHandler.GetTasksForPolicy<TaskItem>(
                        db, policyId,
                        (task, taskId) => new TaskItem(taskId, task));
                }

                tasksStore.DataBind();
            }
            catch (Exception ex)
            {
                ExceptionHelper.HandleException(ex, true);
            }
        }

        /// <summary>
        /// Deletes a task in its own transaction, passing the negated draft flag. The commit
        /// happens only when RemoveTask reports success; otherwise false is returned. A malformed
        /// taskIdStr throws from the Guid constructor and also ends in false.
        /// </summary>
        [AjaxMethod]
        public bool RemoveTask(string taskIdStr, bool isDraft)
        {
            try
            {
                WebHelper.Authorization.Verify(Permission.SettingsManagement);

                using (var db = new DataHelper())
                {
                    db.BeginTransaction();
                    if (TasksDataHandler.RemoveTask(db, new Guid(taskIdStr), !isDraft))
                    {
                        db.CommitTransaction();
                        return true;
                    }
                }
                return false;
            }
            catch (Exception ex)
            {
                ExceptionHelper.HandleException(ex);
            }
            return false;
        }

        #endregion
    }
}
