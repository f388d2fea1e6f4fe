/*
 * Serves an endpoint and tag tree for the console and handles the tree's server-side operations:
 * lazy node loading, drag-and-drop between tags, removing tags or tag memberships, checking and
 * removing endpoints, adding endpoints to tags, and cancelling search-now tasks. Client node IDs
 * are strings that NodesIdsHelper parses into a node type and an integer ID before any database
 * work is done. NodesDrop and AddToTag both build NodeChangeParentInfo lists and pass them to
 * ChangeNodesParents. That method checks permissions and writes the changes in a single DataHelper
 * transaction. Each Ajax method catches its exceptions, passes them to a helper and returns null,
 * false, true or Failed instead of throwing.
 */
#region Using Directives

using System;
using System.Linq;
using System.Collections.Generic;
using System.Text;
using System.Data;
using System.Security;
using System.Configuration;

using Coolite.Ext.Web;
using EvneNo.Server.Data;
using EvneNo.Server.Data.Security;
using EvneNo.Server.Data.SqlBuilder;
using EvneNo.Server.Data.Tags;

using EvneNo.Console.Processing;
using EvneNo.Console.Web;
using EvneNo.Console.Processing.Management;
using EvneNo.Server.Data.Processing;
using EvneNo.Server.Data.ServiceJobs;
using EvneNo.Web;
using EndpointsData = EvneNo.Console.Processing.EndpointsData;

#endregion

namespace EvneNo.Console.Controls
{
    /// <summary>
    /// Publishes the [AjaxMethod] members of this control to client script under the alias
    /// Endpoints.
    /// </summary>
    [AjaxMethodProxyID(IDMode = AjaxMethodProxyIDMode.Explicit, Alias = "Endpoints")]
    public class EndpointsTree : System.Web.UI.UserControl
    {
        /// <summary>
        /// Database function that returns the endpoint rows for a tree level or a search. LoadNodes
        /// calls it with a parent ID, a filter and a policy-mode flag.
        /// </summary>
        private const string FuncGetEndpoints = "func_Console_GetEndpoints";
        /// <summary>
        /// Stored procedure that reparents a tag. It is called with the tag ID, the new parent ID
        /// (or null for top level) and 1.
        /// </summary>
        private const string SpMoveTag = "Console_MoveTag";
        /// <summary>
        /// Column names returned by FuncGetEndpoints. LoadNodes adds them in this order and reads
        /// them by ordinal 0 to 3, so the order must stay in step with those reads.
        /// </summary>
        private static class FuncGetEndpointsSchema
        {
            public const string Id = "Id";
            public const string Name = "Name";
            public const string IsRegistered = "IsRegistered";
            public const string State = "State";
        }

        protected Menu dropMenu;
        /// <summary>
        /// The tree whose single root node is created in Page_Load. Its children are then requested
        /// through the node-load handler.
        /// </summary>
        protected TreePanel tree;

        protected void Page_Load(object sender, EventArgs e)
        {
            // The root node is added only on the first request. On postbacks the tree keeps the
            // node it already has, so no second root is created.
            if (!Page.IsPostBack)
            {
                TreeNodeCollection tnc = tree.Root;
                TreeNode root = new TreeNode("root", string.Empty, Icon.None);
                root.Expanded = true;
                root.AllowDrop = false;
                root.AllowDrag = false;
                tnc.Add(root);
            }
        }

        /// <summary>
        /// Expansion handler for the tree. It loads nodes without checkboxes in Endpoints mode
        /// through the shared static LoadNodes.
        /// </summary>
        protected void TreeNodeLoad(object sender, NodeLoadEventArgs e)
        {
            LoadNodes(e, false, EndpointsData.LoadNodesMode.Endpoints);
        }


        [AjaxMethod]
        public object[] NodesDrop(DropNodeInfo[] infos, string newParentId, bool copy)
        {
            try
            {
                // The context dictionary records the target ID and every dropped node as "Node 0",
                // "Node 1" and so on. The log is only written on the error paths below.
                LogHelper log = new LogHelper(LogHelper.InternalCategory, dict =>
                {
                    dict.Add("New Parent ID", newParentId);
                    for (int i = 0; i < infos.Length; i++)
                    {
                        DropNodeInfo info = infos[i];
                        dict.Add(string.Format("Node {0}", i), info.ToString());
                    }
                });

                int newParentIntId;
                EndpointsData.NodeType newParentNodeType = NodesIdsHelper.ParseNodeId(newParentId, out newParentIntId);
                List<int> destinationTags;
                // A tag target becomes a one-element destination list. A root target becomes null,
                // which sends ChangeNodesParents down its top-level branch, where only tags are
                // accepted. Any other target type is logged and rejected.
                if (NodesIdsHelper.IsTagType(newParentNodeType))
                    destinationTags = new List<int>(1) { newParentIntId };
                else if (newParentNodeType == EndpointsData.NodeType.Root)
                    destinationTags = null;
                else
                {
                    log.LogError("A tag or root node type was expected.");
                    return null;
                }

                // A drop onto a dynamic tag is refused with null before any node is examined.
                if (newParentNodeType == EndpointsData.NodeType.DynamicTag)
                    return null;

                List<NodeChangeParentInfo> nodesInfos = new List<NodeChangeParentInfo>();
                foreach (DropNodeInfo info in infos)
                {
                    int childNodeIntId, oldParentIntId;
                    EndpointsData.NodeType childNodeType = NodesIdsHelper.ParseNodeId(info.NodeId, out childNodeIntId);
                    EndpointsData.NodeType parentNodeType = NodesIdsHelper.ParseNodeId(info.OldParentId, out oldParentIntId);

                    bool isCopy;
                    // An endpoint taken from All Endpoints or from a dynamic tag is always copied,
                    // because its source is not a simple-tag row that could be moved. From a
                    // simple tag it follows the client's copy flag. Any other source aborts the
                    // whole drop.
                    if (childNodeType == EndpointsData.NodeType.Endpoint)
                    {
                        if (parentNodeType == EndpointsData.NodeType.AllEndpoints || parentNodeType == EndpointsData.NodeType.DynamicTag)
                            isCopy = true;
                        else if (parentNodeType == EndpointsData.NodeType.SimpleTag)
                            isCopy = copy;
                        else
                        {
                            log.LogError("An unexpected endpoint parent node type.");
                            return null;
                        }
                    }
                    else if (childNodeType == EndpointsData.NodeType.SimpleTag || childNodeType == EndpointsData.NodeType.DynamicTag)
                    {
                        if (parentNodeType != EndpointsData.NodeType.SimpleTag && parentNodeType != EndpointsData.NodeType.Root)
                        {
                            log.LogError("An unexpected tag parent node type.");
                            return null;
                        }
                        isCopy = false;
                    }
                    else
                    {
                        log.LogError("An unexpected node type.");
                        return null;
                    }
                    // Sources of type AllEndpoints or Root get a null old parent because they are
                    // not tag rows. Every other source passes its parsed tag ID, which Move and
                    // Remove use in their WHERE clauses.
                    nodesInfos.Add(new NodeChangeParentInfo(
                        childNodeIntId,
                        parentNodeType == EndpointsData.NodeType.AllEndpoints || parentNodeType == EndpointsData.NodeType.Root ? (int?)null : oldParentIntId,
                        isCopy,
                        childNodeType == EndpointsData.NodeType.Endpoint));
                }

                // If infos is empty, the list stays empty and the method falls through to return
                // null.
                if (nodesInfos.Count > 0)
                {
                    // ChangeNodesParents may change the State of entries but must not add or
                    // remove any. The results below are paired with infos by index.
                    ChangeNodesParents(nodesInfos, destinationTags, WebHelper.Authorization);

                    // Guards the index pairing between nodesInfos and infos. If the counts differ,
                    // the exception is caught below and null is returned.
                    if (nodesInfos.Count != infos.Length)
                        throw new ApplicationException("The NodeChangeParentInfo list has been affected.");

                    List<object> ret = new List<object>();
                    for (int i = 0; i < nodesInfos.Count; i++)
                    {
                        NodeChangeParentInfo info = nodesInfos[i];
                        string nodeId;
                        // A moved or copied endpoint gets a fresh node ID built from its endpoint
                        // ID and the target tag. For example, endpoint 7 dropped on tag 3 gives
                        // GenerateEndpointNodeId(7, 3). A tag keeps its dropped node ID, and every
                        // other entry gets an empty string.
                        if (info.IsMoveOrCopy)
                        {
                            if (info.IsEndpoint)
                                nodeId = NodesIdsHelper.GenerateEndpointNodeId(info.NodeId, newParentIntId);
                            else
                                nodeId = infos[i].NodeId;
                        }
                        else
                            nodeId = string.Empty;
                        // Per-node result for the client. isMoveOrRemove is true when the State
                        // ended as Move or Remove, and oldNodeId carries the ID chosen above.
                        ret.Add(new
                        {
                            isMoveOrCopy = info.IsMoveOrCopy,
                            isMoveOrRemove = info.State == NodeChangeParentInfoState.Move || info.State == NodeChangeParentInfoState.Remove,
                            oldNodeId = nodeId
                        });
                    }

                    return ret.ToArray();
                }
            }
            catch (Exception ex)
            {
                ExceptionHelper.HandleException(ex);
            }

            return null;
        }

        /// <summary>
        /// Applies reparenting in one transaction. It first drops duplicates, then either adds the
        /// nodes to each tag in destinationTags or, when that list is null, moves tags to the top
        /// level. Entries left in Skip state are not touched. Callers read each entry's final State
        /// afterwards. Any exception leaves the transaction uncommitted.
        /// </summary>
        private static void ChangeNodesParents(List<NodeChangeParentInfo> infos, List<int> destinationTags, Authorization authorization)
        {
            if (infos == null)
                throw new ArgumentNullException("infos");

            //prevent many endpoints with the same Id
            for (int i = 0; i < infos.Count; i++)
            {
                // For each entry that moves or copies, every later entry with the same NodeId is
                // set to Skip. For example, endpoint 5 dropped twice keeps only its first entry.
                // Only NodeId is compared here.
                NodeChangeParentInfo infoI = infos[i];
                if (infoI.IsMoveOrCopy)
                    for (int j = i + 1; j < infos.Count; j++)
                    {
                        NodeChangeParentInfo infoJ = infos[j];
                        if (infoI.NodeId == infoJ.NodeId)
                            infoJ.Skip();
                    }
            }

            using (DataHelper ctx = new DataHelper())
            {
                // All writes below, including the policy recalculation marks, share this
                // transaction and take effect only at CommitTransaction.
                ctx.BeginTransaction();
                if (destinationTags != null)
                {
                    //check rights
                    TagPermissions checkedDestination;
                    // Snapshot of the states taken after de-duplication. Each destination tag
                    // restores these states first, so a Skip set for one tag does not carry over
                    // to the next. For example, with tags [3, 4] and an endpoint already in tag 3,
                    // it is skipped for tag 3 but still copied into tag 4.
                    List<NodeChangeParentInfoState> initialStates = infos.Select(info => info.State).ToList();
                    foreach (int tagId in destinationTags)
                    {
                        for (int k = 0; k < infos.Count; k++)
                            infos[k].State = initialStates[k];
                        // Any destination tag without permissions aborts the whole operation,
                        // including the tags already processed in this loop.
                        checkedDestination = authorization.Check(tagId);
                        if (checkedDestination == TagPermissions.None)
                            throw new InformationException("You do not have enough permissions for the target node.");
                        //compare each endpoint's permissions with checkedDestination
                        foreach (EndpointPermissions endpointPerms in
                            PermissionsHelper.GetEndpointsPermissions(ctx, infos.Where(info => info.IsEndpoint).Select(info => info.NodeId)))
                        {
                            // The OR leaves the endpoint's flags unchanged only when the
                            // destination's flags are a subset of them. With endpoint flags 011
                            // and destination 001 the result is 011, so the drop is allowed. With
                            // destination 100 the result is 111, so it throws.
                            if ((endpointPerms.Permissions | checkedDestination) != endpointPerms.Permissions)
                                throw new InformationException("An element cannot be dropped to the node in which it has greater permissions.");
                        }
                        // The same subset rule applies to each moved tag, using the current user's
                        // permissions on that tag.
                        foreach (var info in infos.Where(info => !info.IsEndpoint))
                        {
                            TagPermissions movedTagPerms = authorization.Check(info.NodeId);
                            if ((movedTagPerms | checkedDestination) != movedTagPerms)
                                throw new InformationException("An element cannot be dropped to the node in which it has greater permissions.");
                        }

                        foreach (NodeChangeParentInfo info in infos)
                        {
                            if (info.State == NodeChangeParentInfoState.Skip)
                                continue;

                            if (info.IsEndpoint)
                            {
                                int usedCounter;
                                // Counts existing rows for this tag and endpoint. A non-zero count
                                // sets Skip, so a copy creates no duplicate row and a move into a
                                // tag the endpoint already has leaves its old row alone.
                                var sel = new SqlSelect(DbSchema.TagsEndpoints);
                                sel.Fields.Add(new SqlAggregateField(DbSchema.TagsEndpoints.TagId, SqlAggregateFieldType.Count));
                                sel.Where.Add(DbSchema.TagsEndpoints.TagId, SqlComparisonOperator.Equal, tagId);
                                sel.Where.Add(DbSchema.TagsEndpoints.EndpointId, SqlComparisonOperator.Equal, info.NodeId);
                                usedCounter = ctx.ExecuteIntScalar(sel);
                                //prevent two identical associations
                                if (usedCounter > 0)
                                    info.State = NodeChangeParentInfoState.Skip;

                                ISqlClause statement;
                                // Copy inserts a new membership row. Move rewrites the TagId of
                                // the row for the old parent. Remove deletes that row. Any other
                                // state, such as Skip, is passed over without a recalculation
                                // mark.
                                if (info.State == NodeChangeParentInfoState.Copy)
                                {
                                    var insertStatement = new SqlInsert(DbSchema.TagsEndpoints);
                                    insertStatement.AddField(DbSchema.TagsEndpoints.EndpointId, info.NodeId);
                                    insertStatement.AddField(DbSchema.TagsEndpoints.TagId, tagId);
                                    statement = insertStatement;
                                }
                                else if (info.State == NodeChangeParentInfoState.Move)
                                {
                                    var updateStatement = new SqlUpdate(DbSchema.TagsEndpoints);
                                    updateStatement.AddField(DbSchema.TagsEndpoints.TagId, tagId);
                                    statement = updateStatement;

                                    updateStatement.Where.Add(DbSchema.TagsEndpoints.EndpointId, SqlComparisonOperator.Equal, info.NodeId);
                                    updateStatement.Where.Add(DbSchema.TagsEndpoints.TagId, SqlComparisonOperator.Equal, info.OldParentId);
                                }
                                else if (info.State == NodeChangeParentInfoState.Remove)
                                {
                                    var delStatement = new SqlDelete(DbSchema.TagsEndpoints);
                                    statement = delStatement;

                                    delStatement.Where.Add(DbSchema.TagsEndpoints.EndpointId, SqlComparisonOperator.Equal, info.NodeId);
                                    delStatement.Where.Add(DbSchema.TagsEndpoints.TagId, SqlComparisonOperator.Equal, info.OldParentId);
                                }
                                else
                                    continue;

                                ctx.ExecuteNonQuery(statement);
                                // The endpoint's tag memberships changed, so it is marked for
                                // policy recalculation inside the same transaction.
                                PolicyRecalculationHandler.SetPolicyRecalculation(ctx, info.NodeId);
                            }
                            else
                            {
                                int usedCounter;
                                // Looks for the destination among the tags returned for the moved
                                // tag's nesting. A hit sets Skip, so a tag is not placed under one
                                // of the tags nested in it.
                                var sel = new SqlSelect(TagProcessor.GetFuncGetNestedTags(info.NodeId));
                                sel.AddField("TagId");
                                sel.Where.Add("TagId", SqlComparisonOperator.Equal, tagId);
                                sel.Exists = true;
                                usedCounter = ctx.ExecuteIntScalar(sel);
                                if (usedCounter > 0)
                                    info.State = NodeChangeParentInfoState.Skip;

                                // NodesDrop always creates tag entries with copy false, so this
                                // exception only fires if a caller passes a copying tag entry. It
                                // abandons the whole transaction.
                                if (info.State == NodeChangeParentInfoState.Copy)
                                    throw new ApplicationException("The tag copy operation is not supported.");
                                else if (info.State == NodeChangeParentInfoState.Move)
                                {
                                    // Checks whether the old parent has a tag policy in its upward
                                    // direction. Only if it has none is the destination checked
                                    // the same way after the move. If either check is true, the
                                    // endpoints under the moved tag are marked for recalculation.
                                    bool checkOldBranch = info.OldParentId != null ? PolicyRecalculationHandler.HasTagPolicy(
                                        ctx, info.OldParentId.Value, SearchDirection.Up) : false;
                                    ctx.ExecuteStoredProcedure(SpMoveTag, info.NodeId, tagId, 1);

                                    if (!checkOldBranch)
                                        checkOldBranch = PolicyRecalculationHandler.HasTagPolicy(
                                        ctx, tagId, SearchDirection.Up);
                                    if (checkOldBranch)
                                        PolicyRecalculationHandler.SetPolicyRecalculationByTag(ctx, info.NodeId);
                                }
                            }
                        }
                    }
                }
                else
                {
                    // Top-level drop: only tags can take part, and endpoints or copies raise
                    // exceptions. The old parent's upward branch is marked for recalculation, and
                    // then the tag is moved with a null parent.
                    foreach (NodeChangeParentInfo info in infos)
                    {
                        if (info.State == NodeChangeParentInfoState.Skip)
                            continue;

                        if (info.IsEndpoint)
                            throw new ApplicationException("Moving endpoints to root is unsupported.");

                        if (info.State == NodeChangeParentInfoState.Copy)
                            throw new ApplicationException("The tag copy operation is not supported.");

                        // OldParentId is null when the tag was already at the top level, so there
                        // is no old branch to mark.
                        if (info.OldParentId != null)
                            PolicyRecalculationHandler.SetPolicyRecalculationByTag(ctx, info.OldParentId.Value, SearchDirection.Up);

                        ctx.ExecuteStoredProcedure(SpMoveTag, info.NodeId, null, 1);
                    }
                }

                ctx.CommitTransaction();

                // Only a tag that was actually moved, not skipped, invalidates the authorization
                // object. Endpoint-only changes leave it as it is.
                if (infos.Where(info => !info.IsEndpoint && info.State != NodeChangeParentInfoState.Skip).Any())
                    authorization.Invalidate();
            }
        }

        [AjaxMethod]
        public bool RemoveTag(string tagId)
        {
            try
            {
                WebHelper.Authorization.Verify(Permission.TagsRemove);

                int intId;
                if (!NodesIdsHelper.IsTagType(NodesIdsHelper.ParseNodeId(tagId, out intId)))
                    return false;

                return RemoveTag(intId);
            }
            catch (Exception ex)
            {
                ExceptionHelper.HandleException(ex);
            }

            return false;
        }

        /// <summary>
        /// Deletes a tag and its endpoint memberships in one transaction, after first marking
        /// recalculation in both directions from the tag. Returns false when the tag delete does
        /// not affect exactly one row.
        /// </summary>
        internal static bool RemoveTag(int id)
        {
            using (DataHelper ctx = new DataHelper())
            {
                ctx.BeginTransaction();

                //when a tag is removed, we must reevaluate all endpoints in the subtree
                PolicyRecalculationHandler.SetPolicyRecalculationByTag(ctx, id, SearchDirection.Both);

                var remAssoc = new SqlDelete(DbSchema.TagsEndpoints);
                remAssoc.Where.Add(DbSchema.TagsEndpoints.TagId, SqlComparisonOperator.Equal, id);
                ctx.ExecuteNonQuery(remAssoc);

                remAssoc = new SqlDelete(DbSchema.Tags);
                remAssoc.Where.Add(DbSchema.Tags.Id, SqlComparisonOperator.Equal, id);
                // Returning here leaves the using block without CommitTransaction, so the
                // recalculation marks and the membership deletes are not committed either.
                if (ctx.ExecuteNonQuery(remAssoc) != 1)
                    return false;

                ctx.CommitTransaction();
            }

            return true;
        }

        /// <summary>
        /// Deletes each endpoint and tag membership in the list and marks every affected endpoint
        /// for recalculation, all in one transaction. An empty list commits an empty transaction.
        /// Returns true whenever no exception is thrown.
        /// </summary>
        internal static bool RemoveFromTag(List<EndpointsData.RemoveFromTagData> list)
        {
            using (DataHelper ctx = new DataHelper())
            {
                ctx.BeginTransaction();

                foreach (var elm in list)
                {
                    var delStatement = new SqlDelete(DbSchema.TagsEndpoints);
                    delStatement.Where.Add(DbSchema.TagsEndpoints.EndpointId, SqlComparisonOperator.Equal, elm.Id);
                    delStatement.Where.Add(DbSchema.TagsEndpoints.TagId, SqlComparisonOperator.Equal, elm.ParentId);
                    ctx.ExecuteNonQuery(delStatement);

                    PolicyRecalculationHandler.SetPolicyRecalculation(ctx, elm.Id);
                }

                ctx.CommitTransaction();
            }

            return true;
        }

        [AjaxMethod]
        public bool RemoveFromTag(RemoveFromTagInfo[] infos)
        {
            try
            {
                List<EndpointsData.RemoveFromTagData> dbInfos = new List<EndpointsData.RemoveFromTagData>();
                foreach (RemoveFromTagInfo elm in infos)
                {
                    int intId;
                    EndpointsData.NodeType type = NodesIdsHelper.ParseNodeId(elm.Id, out intId);
                    if (type != EndpointsData.NodeType.Endpoint)
                        throw new ApplicationException("The expected node type is not of an endpoints type.");

                    int intParentId;
                    type = NodesIdsHelper.ParseNodeId(elm.ParentId, out intParentId);
                    if (type == EndpointsData.NodeType.DynamicTag)
                        return false;
                    else if (type != EndpointsData.NodeType.SimpleTag)
                        throw new ApplicationException("The expected node type is not of a Tag type.");
                    if (WebHelper.Authorization.Check(intParentId) == TagPermissions.None)
                        throw new InformationException("You do not have enough permissions for the target node.");

                    dbInfos.Add(new EndpointsData.RemoveFromTagData(intId, intParentId));
                }

                return RemoveFromTag(dbInfos);
            }
            catch (Exception ex)
            {
                ExceptionHelper.HandleException(ex);
            }

            return false;
        }

        /// <summary>
        /// Result codes returned as int by CanRemoveEndpoints.
        /// </summary>
        public enum CanRemoveEndpoint
        {
            InLdap = 0,
            Yes = 1,
            HasData = 2
        }

        [AjaxMethod]
        public int? CanRemoveEndpoints(List<string> idsList)
        {
            try
            {
                var state = NodesIdsHelper.BuildNodesState(idsList);
                if (!state.IsValid || state.NodesType != EndpointsData.NodeType.Endpoint)
                    throw new ApplicationException("Nodes IDs are invalid.");
                if (state.Nodes.Count == 0)
                    return (int)CanRemoveEndpoint.Yes;

                using (DataHelper ctx = new DataHelper())
                {
                    ctx.BeginTransaction(IsolationLevel.Serializable);

                    //1. if exist in Ldap return InLdap

                    SqlSelect sel = new SqlSelect(DbSchema.TagsEndpoints);
                    sel.Exists = true;
                    sel.AddField(DbSchema.TagsEndpoints.TagId);
                    sel.Joins.Add(new SqlJoin(DbSchema.Tags, DbSchema.Tags.Id, DbSchema.TagsEndpoints.TagId));
                    // Restricts the check to memberships in tags of type LdapQuery or Auto.
                    sel.Where.Add(DbSchema.Tags.Type, SqlComparisonOperator.In, ValueMode.Default, new int[] { (int)TagType.LdapQuery, (int)TagType.Auto /*LDAP Types*/});
                    sel.Where.Add(DbSchema.TagsEndpoints.EndpointId, SqlComparisonOperator.In, ValueMode.Default, state.Nodes);
                    // Early returns leave without committing. This transaction only reads.
                    if (ctx.ExecuteIntScalar(sel) > 0)
                        return (int)CanRemoveEndpoint.InLdap;

                    //2. elms in Log Tables

                    sel = new SqlSelect(DbSchema.LogData);
                    sel.Exists = true;
                    sel.AddField(DbSchema.LogData.Id);
                    sel.Where.Add(DbSchema.LogData.EndpointId, SqlComparisonOperator.In, ValueMode.Default, state.Nodes);
                    if (ctx.ExecuteIntScalar(sel) > 0)
                        return (int)CanRemoveEndpoint.HasData;

                    sel = new SqlSelect(DbSchema.MatchData);
                    sel.Exists = true;
                    sel.AddField(DbSchema.MatchData.Id);
                    // OR joins the two conditions, so a match row counts when the endpoint appears
                    // as either the endpoint or the source endpoint.
                    sel.Where.Aggregate = SqlLogicalOperator.Or;
                    sel.Where.Add(DbSchema.MatchData.EndpointId, SqlComparisonOperator.In, ValueMode.Default, state.Nodes);
                    sel.Where.Add(DbSchema.MatchData.SourceEndpointId, SqlComparisonOperator.In, ValueMode.Default, state.Nodes);
                    if (ctx.ExecuteIntScalar(sel) > 0)
                        return (int)CanRemoveEndpoint.HasData;
                    
                    ctx.CommitTransaction();
                    return (int)CanRemoveEndpoint.Yes;
                }
            }
            catch (Exception ex)
            {
                ExceptionHelper.HandleException(ex);
            }

            return null;
        }

        /// <summary>
        /// Result codes returned as int by RemoveEndpoints.
        /// </summary>
        public enum RemoveEndpointResult
        {
            None,
            Removed,
            Scheduled,
            Failed
        }

        [AjaxMethod]
        public int RemoveEndpoints(List<StringsPair> idsList)
        {
            try
            {
                if (idsList == null || idsList.Count == 0)
                    return (int)RemoveEndpointResult.None;
                WebHelper.Authorization.Verify(Permission.EndpointsRemove);

                var state = idsList.Select(p =>
                    {
                        int id;
                        if (NodesIdsHelper.ParseNodeId(p.First, out id) != EndpointsData.NodeType.Endpoint)
                            throw new ApplicationException("Nodes ID is invalid.");

                        return new IntStringPair(id, p.Second);
                    }).ToList();

                bool scheduleRemoval = true;
                int rowsThreshold;
                using (DataHelper ctx = new DataHelper())
                {
                    // ids is a deferred query over state and is re-enumerated each time a
                    // statement uses it.
                    var ids = state.Select(e => e.First);
                    // A missing, non-numeric or non-positive threshold leaves scheduleRemoval
                    // true, so removal is always queued. Otherwise match-location rows are
                    // counted, and log rows are added only if that count is still below the
                    // threshold. For example, with a threshold of 1000, 600 + 300 = 900 removes at
                    // once, while 600 + 500 = 1100 is queued.
                    if (int.TryParse(ConfigurationManager.AppSettings["RemoveEndpointsDataThreshold"], out rowsThreshold) && rowsThreshold > 0)
                    {
                        var rowCountSelect = new SqlSelect(DbSchema.MatchLocations);
                        rowCountSelect.Fields.Add(new SqlAggregateField(DbSchema.MatchLocations.Id, SqlAggregateFieldType.Count));
                        rowCountSelect.Where.Aggregate = SqlLogicalOperator.Or;
                        rowCountSelect.Where.Add(DbSchema.MatchLocations.EndpointId, SqlComparisonOperator.In, ValueMode.Default, ids);
                        rowCountSelect.Where.Add(DbSchema.MatchLocations.SourceEndpointId, SqlComparisonOperator.In, ValueMode.Default, ids);
                        int dataRowCount = ctx.ExecuteIntScalar(rowCountSelect);

                        if (dataRowCount < rowsThreshold)
                        {
                            rowCountSelect = new SqlSelect(DbSchema.LogData);
                            rowCountSelect.Fields.Add(new SqlAggregateField(DbSchema.LogData.Id, SqlAggregateFieldType.Count));
                            rowCountSelect.Where.Add(DbSchema.LogData.EndpointId, SqlComparisonOperator.In, ValueMode.Default, ids);
                            dataRowCount += ctx.ExecuteIntScalar(rowCountSelect);

                            if (dataRowCount < rowsThreshold)
                                scheduleRemoval = false;
                        }
                    }

                    if (scheduleRemoval)
                    {
                        // The enqueue and the ToRemove state changes commit together. A null
                        // enqueue result throws, so neither is kept. LoadNodes shows endpoints in
                        // the ToRemove state with the removal icon.
                        ctx.BeginTransaction();

                        var res = ServicesHelper.Enqueue(ctx, new RemoveEndpointsContract(state));
                        if (res == null)
                            throw new InformationException("Scheduling of the data purging failed.");

                        foreach (IntStringPair elm in state)
                            EndpointsDataHandler.SetEndpointState(
                                ctx, elm.First, 
                                EndpointState.ToRemove, EndpointState.None);

                        ctx.CommitTransaction();

                        return (int)RemoveEndpointResult.Scheduled;
                    }

                    // Immediate removal runs without an explicit transaction opened here.
                    EndpointsDataHandler.RemoveEndpoints(ctx, ids, null);
                    return (int)RemoveEndpointResult.Removed;
                }
            }
            catch (Exception ex)
            {
                ExceptionHelper.HandleException(ex);
            }

            return (int)RemoveEndpointResult.Failed;
        }

        [AjaxMethod]
        public bool AddToTag(string endpointIds, string[] tagIds)
        {
            try
            {
                var state = NodesIdsHelper.BuildNodesState(endpointIds);
                if (!state.IsValid || state.NodesType != EndpointsData.NodeType.Endpoint)
                    throw new ApplicationException("The nodes IDs are invalid.");

                List<int> tags = new List<int>();
                foreach (var tagId in tagIds)
                {
                    int id;
                    if (NodesIdsHelper.ParseNodeId(tagId, out id) != EndpointsData.NodeType.SimpleTag)
                        throw new ApplicationException("Unexpected tag node type.");

                    tags.Add(id);
                }

                var list = state.Nodes.Select(node =>
                    new NodeChangeParentInfo(
                        node,
                        0,
                        true,
                        true)).ToList();
                ChangeNodesParents(list, tags, WebHelper.Authorization);

                return true;
            }
            catch (Exception ex)
            {
                ExceptionHelper.HandleException(ex);
            }

            return false;
        }

        [AjaxMethod]
        public bool CancelSearchNow(string endpointId)
        {
            try
            {
                int id;
                var type = NodesIdsHelper.ParseNodeId(endpointId, out id);
                if (type != EndpointsData.NodeType.Endpoint)
                    throw new ApplicationException("The node ID is invalid.");

                using (DataHelper ctx = new DataHelper())
                {
                    ctx.BeginTransaction();

                    var tasks = TasksDataHandler.GetSearchNowTasks(ctx, id, false);
                    foreach (var policyId in tasks.Select(ti => ti.PolicyId))
                        PoliciesDataHandler.RemovePolicy(ctx, policyId);

                    ctx.CommitTransaction();

                    return tasks.Any(ti => ti.LastState != TaskHistoryState.Finished);
                }
            }
            catch (Exception ex)
            {
                ExceptionHelper.HandleException(ex, true);
            }

            return true;
        }

        /// <summary>
        /// Client payload for RemoveFromTag. Both properties hold tree node ID strings.
        /// </summary>
        public class RemoveFromTagInfo
        {
            public string Id { get; set; }
            public string ParentId { get; set; }
        }

        /// <summary>
        /// Client payload for NodesDrop. Both properties hold tree node ID strings, parsed with
        /// NodesIdsHelper.
        /// </summary>
        public class DropNodeInfo
        {
            public string NodeId { get; set; }
            public string OldParentId { get; set; }
        }

        /// <summary>
        /// Fills e.Nodes for an expanded node or for a search. An empty "filter" extra parameter
        /// expands e.NodeID normally. A non-empty one searches from parentId 0 with dragging
        /// disabled. checkBoxes checks every produced node, and mode controls which kinds of node
        /// are loaded. Errors are reported through e.Success and e.ErrorMessage rather than thrown.
        /// </summary>
        public static void LoadNodes(NodeLoadEventArgs e, bool checkBoxes, EndpointsData.LoadNodesMode mode)
        {
            try
            {
                string filter = e.ExtraParams["filter"] ?? string.Empty;
                int? parentId;
                bool dragAllowed;
                if (string.IsNullOrEmpty(filter))
                {
                    dragAllowed = true;

                    int intId;
                    EndpointsData.NodeType type = NodesIdsHelper.ParseNodeId(e.NodeID, out intId);
                    // Root maps to a null parent, which makes the private LoadNodes return the
                    // authorized top-level tags. Tag and All Endpoints nodes need some permission
                    // on their ID before their children load.
                    if (type == EndpointsData.NodeType.Root)
                        parentId = null;
                    else if (NodesIdsHelper.IsTagType(type) || type == EndpointsData.NodeType.AllEndpoints)
                    {
                        if (WebHelper.Authorization.Check(intId) == TagPermissions.None)
                        {
                            e.Success = false;
                            e.ErrorMessage = "You do not have enough permissions for the node.";
                            return;
                        }
                        parentId = intId;
                    }
                    else
                    {
                        // Unexpected node types are logged with the node ID and returned to the
                        // client as a failed load.
                        string err;
                        switch (type)
                        {
                            case EndpointsData.NodeType.Invalid:
                                err = "The node ID could not be parsed.";
                                break;
                            case EndpointsData.NodeType.Endpoint:
                                err = "The expanding node is an endpoint node.";
                                break;
                            default:
                                err = "The node type was not expected at this point";
                                break;
                        }
                        LogHelper err_log = LogHelper.CreateInternalLog();
                        err_log.Context.Add("Node ID", e.NodeID);
                        err_log.LogError(err);
                        e.Success = false;
                        e.ErrorMessage = err;
                        return;
                    }
                }
                else
                {
                    // In search mode the private LoadNodes queries no tag children, because
                    // parentId is not above 0. It calls the endpoint function with a NULL parent
                    // and the filter instead.
                    parentId = 0; //search mode - search in all of the tags
                    dragAllowed = false;
                }

                Authorization auth = WebHelper.Authorization;
                List<EndpointsData.DataNode> serverNodes = LoadNodes(auth, parentId, filter, mode);
                // A null result means the user has no visible tags or endpoints for this request.
                // The load then succeeds with no nodes, and no All Endpoints node is added either.
                if (serverNodes == null)
                    return;

                // The All Endpoints node is added only when expanding the root, outside SimpleTags
                // mode, and only for users with some permission on it.
                if (!parentId.HasValue && mode != EndpointsData.LoadNodesMode.SimpleTags && auth.Check(PermissionsHelper.AllEndpointsPermissionId) != TagPermissions.None)
                    e.Nodes.Add(new AsyncTreeNode(NodesIdsHelper.AllEndpointsNodeId.ToString(), "All Endpoints")
                    {
                        IconCls = "iconNone",
                        AllowDrag = false,
                        AllowDrop = false
                    });

                foreach (EndpointsData.DataNode node in serverNodes)
                {
                    EndpointsData.EndpointTreeDataNode eptdn = node as EndpointsData.EndpointTreeDataNode;
                    if (eptdn != null)
                    {
                        var nn = new TreeNode(node.Name);
                        // parentId has a value here because endpoint rows are only loaded when a
                        // parent is given or when searching, where it is 0. A search result
                        // therefore gets a node ID built with parent 0.
                        nn.NodeID = NodesIdsHelper.GenerateEndpointNodeId(eptdn.ID, parentId.Value);
                        nn.Leaf = true;
                        nn.AllowDrop = false;
                        nn.AllowDrag = dragAllowed;

                        if (eptdn.Registered)
                            nn.CustomAttributes.Add(new ConfigItem("isRegistered", "1", ParameterMode.Value));

                        if (EnumUtility.IsFlagSet(eptdn.State, EndpointState.ToRemove))
                        {
                            nn.IconCls = "iconEndpointRemove";
                            nn.CustomAttributes.Add(new ConfigItem("isRemoved", "1", ParameterMode.Value));
                        }
                        else
                            nn.IconCls = "iconEndpoint";

                        if (checkBoxes)
                            nn.Checked = ThreeStateBool.True;

                        e.Nodes.Add(nn);
                    }
                    else
                    {
                        // The private LoadNodes returns only endpoint and tag data nodes, so every
                        // node that is not an endpoint is treated as a tag.
                        EndpointsData.TagDataNode tdn = node as EndpointsData.TagDataNode;
                        var tn = new AsyncTreeNode(node.Name);
                        tn.NodeID = NodesIdsHelper.GenerateTagNodeId(node.ID, tdn.Type);
                        switch (tdn.Type)
                        {
                            case TagType.IPRange:
                                tn.IconCls = "iconTagIPRange";
                                break;
                            case TagType.Ldap:
                                tn.IconCls = "iconTagLdap";
                                break;
                            default:
                                tn.IconCls = "iconTagDefault";
                                break;
                        }

                        // Default, IPRange and Ldap tags can be dragged, but only Default tags
                        // accept drops. This matches NodesDrop, which moves tags only under simple
                        // tags.
                        tn.AllowDrag = tdn.Type == TagType.Default || tdn.Type == TagType.IPRange || tdn.Type == TagType.Ldap;
                        tn.AllowDrop = tdn.Type == TagType.Default;

                        if (checkBoxes)
                            tn.Checked = ThreeStateBool.True;

                        e.Nodes.Add(tn);
                    }
                }
            }
            catch (Exception ex)
            {
                // Load errors are reported onto the event arguments, so the client sees a failed
                // expansion rather than an exception.
                CooliteHelper.HandleException(ex, e);
            }
        }

        /// <summary>
        /// Queries the data nodes for one tree level. With a parent or a filter it returns the
        /// child tags (when the parent is above 0 and there is no search) followed by endpoints
        /// from FuncGetEndpoints. Without either it returns the top-level tags the user holds
        /// permissions for. Returns null when the user's permissions leave nothing to show.
        /// </summary>
        private static List<EndpointsData.DataNode> LoadNodes(Authorization auth, int? parentId, string filter, EndpointsData.LoadNodesMode mode)
        {
            List<EndpointsData.DataNode> ret = new List<EndpointsData.DataNode>();

            bool querySearch = !string.IsNullOrEmpty(filter);
            if (parentId != null || querySearch)
            {
                // These stay as the SQL literal NULL when no filter or parent applies.
                string searchedFilter = "NULL";
                string searchedParentId = "NULL";
                using (DataHelper ctx = new DataHelper())
                {
                    ctx.BeginTransaction(IsolationLevel.Snapshot);

                    // A lifted comparison: a null parentId is not above 0, so it never reaches
                    // this query.
                    if (!querySearch && parentId > 0)
                    {
                        SqlSelect tagChildrenSelect = new SqlSelect(DbSchema.Tags);
                        tagChildrenSelect.Order.Add(new SqlOrder(DbSchema.Tags.Name));

                        tagChildrenSelect.AddField(DbSchema.Tags.Id);
                        tagChildrenSelect.AddField(DbSchema.Tags.Name);
                        tagChildrenSelect.AddField(DbSchema.Tags.Type);

                        tagChildrenSelect.Where.Add(DbSchema.Tags.ParentId, SqlComparisonOperator.Equal, (int)parentId);

                        // SimpleTags mode limits the child tags to the Default type, and further
                        // down it skips endpoints altogether.
                        if (mode == EndpointsData.LoadNodesMode.SimpleTags)
                            tagChildrenSelect.Where.Add(DbSchema.Tags.Type, SqlComparisonOperator.Equal, (int)TagType.Default);

                        using (var reader = new RowReader(tagChildrenSelect, ctx))
                            while (reader.Read())
                                ret.Add(new EndpointsData.TagDataNode(reader.GetInt(0), reader.GetString(1), (TagType)reader.GetByte(2)));
                    }


                    if (mode != EndpointsData.LoadNodesMode.SimpleTags) //only simple tags without endpoints
                    {
                        SqlSelect select = new SqlSelect(); //where can be only part of >= WHERE< expression
                        select.Order.Add(new SqlOrder("Name"));

                        select.AddField(FuncGetEndpointsSchema.Id);
                        select.AddField(FuncGetEndpointsSchema.Name);
                        select.AddField(FuncGetEndpointsSchema.IsRegistered);
                        select.AddField(FuncGetEndpointsSchema.State);

                        if (querySearch)
                        {
                            // A search by a user without All Endpoints permission is limited to
                            // endpoints they hold permissions for. If there are none, null is
                            // returned.
                            if (auth.Check(PermissionsHelper.AllEndpointsPermissionId) == TagPermissions.None)
                            {
                                var endpointsIds = PermissionsHelper.GetEndpointsPermissions(auth, ctx, null).Select(e => e.Id).ToList();
                                if (endpointsIds.Count == 0)
                                    return null;
                                select.Where.Add(DbSchema.Endpoints.Id, SqlComparisonOperator.In, ValueMode.Default, endpointsIds);
                            }

                            // The filter is wrapped in % wildcards and quoted. For example, "srv"
                            // becomes a quoted '%srv%' literal.
                            searchedFilter = SqlHelper.GetValue("%" + filter + "%", ValueMode.StringForcedQuotas);
                        }
                        else if (parentId > 0)
                            searchedParentId = parentId.ToString();

                        // Builds the FROM clause. For example, parent 12 with no filter in
                        // Endpoints mode gives func_Console_GetEndpoints(12,NULL,0) followed by
                        // the Endpoints table name as an alias. Policy mode passes 1 as the third
                        // argument.
                        select.From.Add(
                            string.Format("{0}({1},{2},{3}) {4}",
                            FuncGetEndpoints, searchedParentId, searchedFilter, mode == EndpointsData.LoadNodesMode.Policy ? 1 : 0, DbSchema.Endpoints.TableName));
                        using (var reader = new RowReader(select, ctx))
                            while (reader.Read())
                                ret.Add(new EndpointsData.EndpointTreeDataNode(reader.GetInt(0), reader.GetNString(1), reader.GetInt(2) == 1, (EndpointState)reader.GetInt(3)));
                    }
                }
            }
            else
            {
                SqlSelect tagSelect = new SqlSelect(DbSchema.Tags);
                tagSelect.Order.Add(new SqlOrder(DbSchema.Tags.Name));

                tagSelect.AddField(DbSchema.Tags.Id);
                tagSelect.AddField(DbSchema.Tags.Name);
                tagSelect.AddField(DbSchema.Tags.Type);

                if (mode == EndpointsData.LoadNodesMode.SimpleTags)
                    tagSelect.Where.Add(DbSchema.Tags.Type, SqlComparisonOperator.Equal, (int)TagType.Default);

                tagSelect.Where.Add(DbSchema.Tags.ParentId, SqlComparisonOperator.IsNull);
                // Only top-level tags whose IDs appear in the user's tag permissions are shown. If
                // the user has no tag permissions at all, null is returned.
                var authorizedTags = auth.Infos.GetTagsPermissions().Select(info => info.Id).ToList();
                if (authorizedTags.Count == 0)
                    return null;
                tagSelect.Where.Add(DbSchema.Tags.Id, SqlComparisonOperator.In, ValueMode.Default, authorizedTags);

                using (DataHelper ctx = new DataHelper())
                {
                    ctx.BeginTransaction(IsolationLevel.Snapshot);

                    using (var reader = new RowReader(tagSelect, ctx))
                        while (reader.Read())
                            ret.Add(new EndpointsData.TagDataNode(reader.GetInt(0), reader.GetString(1), (TagType)reader.GetByte(2)));
                }
            }

            return ret;
        }
    }
}
