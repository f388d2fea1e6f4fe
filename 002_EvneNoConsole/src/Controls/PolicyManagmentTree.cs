/*
 * Shows workspace policies in an Ext tree panel and provides Ajax methods that reorder, remove and
 * publish them. Expanding the root lists the stored policies, and expanding any other node lists
 * the default setting categories as a nested folder tree sorted by name. Editing uses a draft
 * cycle, and Publication runs each step in one database transaction: it copies a policy and its
 * tasks into a linked draft, merges a draft back into its original, or discards the draft. Each
 * handler and Ajax method first checks the ConfigureWorkspace permission, and each turns
 * exceptions into a handled error.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Web.UI;
using System.Web.UI.HtmlControls;

using Coolite.Ext.Web;

using EvneNo.Web;
using EvneNo.Console.Web;
using EvneNo.Server.Data;
using EvneNo.Server.Data.Security;
using EvneNo.Server.Data.SqlBuilder;
using EvneNo.ClientSettings.Core;

namespace EvneNo.Console.Controls
{
  [AjaxMethodProxyID(Alias="Policies", IDMode = AjaxMethodProxyIDMode.Explicit)]
  public class PolicyManagmentTree : System.Web.UI.UserControl
  {
    protected TreePanel tree;

    #region Page Handlers

    protected void Page_Load(object sender, EventArgs e)
    {
      // The placeholder root is added only on the first request, and its id is the value
      // OnNodeLoad compares against to decide what to load.
      if (!IsPostBack)
        this.tree.Root.Add(new TreeNode(NodesIdsHelper.RootNodeId, "No policies defined", Icon.None));
    }

    #endregion

    #region Policies tree handlers

    protected void OnNodeLoad(object sender, NodeLoadEventArgs e)
    {
      try
      {
        if (WebHelper.Authorization.Check(Permission.ConfigureWorkspace))
        {
          // Every node id other than the root, including a policy node, gets the same full default
          // category tree, and the requested id is not used any further.
          if (e.NodeID == NodesIdsHelper.RootNodeId) {
            LoadRootPolicies(e.Nodes);
          } else {
            var definitions = Processing.Management.PoliciesDataHandler.GetDefaultSettingDefinitions();
            if (definitions != null)
              LoadChildNodes(e.Nodes, definitions.Categories);
          }
        }
        // The root shows its placeholder text only when nothing was loaded, which also happens
        // when the permission check fails.
        this.tree.RootVisible = !e.Nodes.Any();
      }
      catch (Exception ex)
      {
        CooliteHelper.HandleException(ex, e);
      }
    }

    static void LoadRootPolicies(TreeNodeCollection root)
    {
      // The callback runs once per policy. A non-null parent id marks the row as a draft of that
      // parent, and Publication expects that same parent id whenever it is given a draft.
      Processing.Management.PoliciesDataHandler.GetPolicies(false, (Guid policyId, String name, Guid? parentId, ContainerType containerType) =>
        {
          var policyNode = new AsyncTreeNode
            {
              NodeID = policyId.ToString(),
              Text = name
            };
          if (parentId != null)
          {
            policyNode.CustomAttributes.Add(new ConfigItem("parentId", parentId.Value.ToString(), ParameterMode.Value));
            policyNode.IconCls = "iconDraftEnter";
          }
          else
          {
            policyNode.IconCls = "iconScript";
            String containerName;
            // Container types missing from the map fall back to the enum member's name for the
            // tooltip.
            if (!Processing.Management.PoliciesDataHandler.ContainerTypeMap.TryGetValue(containerType, out containerName))
              containerName = EnumUtility.GetNameFromValue(containerType);
            policyNode.Qtip = String.Format("Applies to: {0} ", containerName);
          }
          root.Add(policyNode);
        });
    }

    static void LoadChildNodes<T>(TreeNodeCollection root, CategoryList<T> parent) where T : SettingBase
    {
      // Sort reorders the passed list in place and runs again at each recursion level, so siblings
      // at every depth are ordered by name.
      parent.Sort((c1, c2) => c1.Name.CompareTo(c2.Name));
      foreach (var category in parent)
      {
        // A new GUID on every load means a category node's id cannot identify its category.
        var node = new TreeNode
        {
          NodeID = Guid.NewGuid().ToString(),
          Text = category.Name,
          IconCls = "iconFolder",
          Draggable = false,
        };
        // path is a important thing here, since all categories of a same name
        // have the same parent, we need to store the index of the category
        // to simplify our discovery later.
        node.CustomAttributes.Add(new ConfigItem("pathIndex", String.Format("{0}", category.PathIndex), ParameterMode.Value));
        root.Add(node);
        // The whole category hierarchy is built in this one call: categories with subcategories
        // recurse, and the rest become leaves.
        if (!category.Categories.Any())
          node.Leaf = true;
        else
          LoadChildNodes(node.Nodes, category.Categories);
      }
    }

    [Coolite.Ext.Web.AjaxMethod()]
    public bool RePrioritizePolicy(String currentPolicyId, String bumpedToPolicyId, Int32 currentIndex, Int32 bumpedToIndex)
    {
      try
      {
        if (!WebHelper.Authorization.Check(Permission.ConfigureWorkspace))
          return false;
        // True is returned only after the commit. A malformed GUID string throws a
        // FormatException, which is caught, and the method returns false.
        using (var db = new DataHelper())
        {
          db.BeginTransaction();
          Processing.Management.PoliciesDataHandler.RePrioritizePolicy(db, new Guid(currentPolicyId), new Guid(bumpedToPolicyId), currentIndex, bumpedToIndex);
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

    [Coolite.Ext.Web.AjaxMethod()]
    public bool RemovePolicy(String id)
    {
      try
      {
        if (!WebHelper.Authorization.Check(Permission.ConfigureWorkspace))
          return false;
        // A malformed id throws here as well, and the method ends in false.
        return Processing.Management.PoliciesDataHandler.RemovePolicy(new Guid(id));
      }
      catch (Exception ex)
      {
        ExceptionHelper.HandleException(ex);
      }
      return false;
    }

    #endregion

    #region Publication

    /// <summary>
    /// Makes an editable copy of a policy and returns the copy's id. Reader indexes follow the
    /// AddField order: 0 is the name, 1 the definition, 2 the priority and 3 the draft id.
    /// </summary>
    internal static Guid EnterDraftMode(DataHelper db, Guid policyId)
    {
      var read = new SqlSelect(DbSchema.Policies);
      read.AddField(DbSchema.Policies.Name);
      read.AddField(DbSchema.Policies.Definition);
      read.AddField(DbSchema.Policies.Priority);
      read.AddField(DbSchema.Policies.DraftId);
      read.Where.Add(DbSchema.Policies.Id, SqlComparisonOperator.Equal, policyId.ToString());

      Policy policy;
      using (var reader = new RowReader(read, CommandBehavior.SingleRow, db))
      {
        if (!reader.Read())
          throw new InformationException("The policy was not found in the database.");
        // A non-null draft id means a draft is already open, so each policy has at most one draft.
        if (reader.GetNGuid(3) != null)
          throw new InformationException("The policy is already in the draft mode.");

        // An empty or unparsable definition yields a blank Policy instead of a failure.
        policy = (Policy.FromXmlString(reader.GetString(1)) ?? new Policy()); 
        policy.Priority = reader.GetInt(2);
        policy.Name = reader.GetString(0);
      }

      // policy.ID is read after this call, both to link the draft and to own the copied tasks.
      Processing.Management.PoliciesDataHandler.CreatePolicy(db, policy);

      var link = new SqlUpdate(DbSchema.Policies);
      link.AddField(DbSchema.Policies.DraftId, policy.ID.ToString());
      link.Where.Add(DbSchema.Policies.Id, SqlComparisonOperator.Equal, policyId.ToString());
      db.ExecuteNonQuery(link);

      // Each copied task keeps the original task's id in LinkedID, and PublishPolicy matches on it
      // to decide which original tasks to update, delete or add.
      var realTasks = Processing.Management.TasksDataHandler.GetTasksForPolicy(db, policyId, (task, taskId) => { task.LinkedID = taskId; });
      foreach (var task in realTasks)
      {
        if (!Processing.Management.TasksDataHandler.CreateTask(db, task, policy.ID, false))
          throw new ApplicationException("A draft policy task could not be created.");
      }
      return policy.ID;
    }

    /// <summary>
    /// Clears DraftId on the original and then deletes the draft row; each statement must touch
    /// exactly one row or an InformationException is thrown. Cancelling uses it, and it is also the
    /// last step of publishing.
    /// </summary>
    static void EndDraftMode(DataHelper db, Guid policyId, Guid draftPolicyId)
    {
      var unlink = new SqlUpdate(DbSchema.Policies);
      unlink.AddField(DbSchema.Policies.DraftId, null);
      unlink.Where.Add(DbSchema.Policies.Id, SqlComparisonOperator.Equal, policyId.ToString());
      if (db.ExecuteNonQuery(unlink) != 1)
        throw new InformationException("The original policy could not be found.");

      var whack = new SqlDelete(DbSchema.Policies);
      whack.Where.Add(DbSchema.Policies.Id, SqlComparisonOperator.Equal, draftPolicyId.ToString());
      if (db.ExecuteNonQuery(whack) != 1)
        throw new InformationException("The draft policy could not be found.");
    }

    /// <summary>
    /// Replaces the original's definition with the draft's under the original id and reconciles
    /// tasks by LinkedID. Example: the original has tasks A and B, and the draft has A2 linked to A
    /// plus a new C. A is updated with A2's content under A's id, B is removed, and C is created
    /// under the original policy.
    /// </summary>
    static void PublishPolicy(DataHelper db, Guid policyId, Guid draftPolicyId)
    {
      var read = new SqlSelect(DbSchema.Policies);
      read.AddField(DbSchema.Policies.Definition);
      read.Where.Add(DbSchema.Policies.Id, SqlComparisonOperator.Equal, draftPolicyId.ToString());

      Policy policy;
      using (var reader = new RowReader(read, CommandBehavior.SingleRow, db))
      {
        if (!reader.Read())
          throw new InformationException("The draft policy was not found in the database.");

        policy = (Policy.FromXmlString(reader.GetString(0)) ?? new Policy());
        policy.ID = policyId;
      }

      var realTasks = Processing.Management.TasksDataHandler.GetTasksForPolicy(db, policyId, (task, taskId) => { task.ID = taskId; });
      var draftTasks = Processing.Management.TasksDataHandler.GetTasksForPolicy(db, draftPolicyId, null);

      foreach (var realTask in realTasks)
      {
        var draftTask = draftTasks.FirstOrDefault(t => t.LinkedID == realTask.ID);
        if (draftTask == null)
          Processing.Management.TasksDataHandler.RemoveTask(db, realTask.ID, false);
        else
        {
          draftTask.ID = realTask.ID;
          draftTask.LinkedID = Guid.Empty;
          Processing.Management.TasksDataHandler.UpdateTask(db, draftTask, false);
          // Removing matched drafts leaves only draft tasks with no original, and the next loop
          // creates those.
          draftTasks.Remove(draftTask);
        }
      }
      foreach (var draftTask in draftTasks)
      {
        Processing.Management.TasksDataHandler.CreateTask(db, draftTask, policyId, false);
      }

      if (!Processing.Management.PoliciesDataHandler.UpdatePolicy(db, policy, true))
        throw new InformationException("The policy could not be published.");

      // This runs last, so the draft row is deleted only after its contents have been copied.
      EndDraftMode(db, policyId, draftPolicyId);
    }

    /// <summary>
    /// An empty parent id means policyIdStr names an original: a draft is opened and its id
    /// returned. Otherwise policyIdStr is the draft, and cancel decides whether it is discarded or
    /// published; either way the parent id is returned. Null means no permission or a handled
    /// failure.
    /// </summary>
    [Coolite.Ext.Web.AjaxMethod()]
    public String Publication(String policyIdStr, String parentIdStr, Boolean cancel)
    {
      try
      {
        if (!WebHelper.Authorization.Check(Permission.ConfigureWorkspace))
          return null;
        if (String.IsNullOrEmpty(policyIdStr))
          throw new ApplicationException("The policy ID was not provided.");

        var policyId = new Guid(policyIdStr);
        using (var db = new DataHelper())
        {
          db.BeginTransaction();
          String result;
          if (String.IsNullOrEmpty(parentIdStr))
          {
            result = EnterDraftMode(db, policyId).ToString();
          }
          else
          {
            var parentId = new Guid(parentIdStr);
            if (cancel)
              EndDraftMode(db, parentId, policyId);
            else
              PublishPolicy(db, parentId, policyId);
            result = parentIdStr;
          }
          db.CommitTransaction();
          return result;
        }
      }
      catch (Exception ex)
      {
        ExceptionHelper.HandleException(ex, true);
      }
      return null;
    }

    #endregion
  }
}
