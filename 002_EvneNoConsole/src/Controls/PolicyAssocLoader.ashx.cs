/*
 * Returns one level of a policy's association tree as JSON. After a permission check, it reads the
 * policy's current version. It then turns each stored-procedure row for the expanded node into a
 * tree node: endpoints become leaves whose state compares their row value with that version, and
 * tags become asynchronous nodes that can be expanded in turn.
 */
using System;
using System.Web;
using System.Web.SessionState;
using System.Web.Services;
using Coolite.Ext.Web;
using EvneNo.Server.Data;
using EvneNo.Server.Data.SqlBuilder;
using EvneNo.Console.Processing.Management;
using EvneNo.Console.Web;
using EvneNo.Server.Data.Processing;
using EvneNo.Server.Data.Security;

namespace EvneNo.Console.Controls {
  [WebService(Namespace = "http://www.evneno.com/Services/Console")]
  [WebServiceBinding(ConformsTo = WsiProfiles.BasicProfile1_1)]
  public class PolicyAssocLoader : IHttpHandler, IRequiresSessionState {

    private const string SpGetElementsForPolicy = "Console_GetElementsForPolicy";

    /// <summary>
    /// Sent to the client as uiProvider on both node kinds through their ClientConfig properties.
    /// </summary>
    private const string UiProviderName = "col";
    
    class TagTreeNode : AsyncTreeNode {
      [ClientConfig]
      public string UiProvider { get { return UiProviderName; } }
    }

    class EndpointTreeNode : TreeNode {
      public EndpointTreeNode() {
        this.Leaf = true;
      }
      [ClientConfig]
      public string UiProvider { get { return UiProviderName; } }

      [ClientConfig]
      public string State { get; set; }
    }

    public void ProcessRequest(HttpContext context) {
      try {
        context.Response.ContentType = "text/json";
        var rawNodeId = context.Request["node"];
        var policyId = context.Request["policyId"];

        // A missing policy, the literal string null, or a user without ManagePolicies ends the
        // request with an empty body and no error.
        if (string.IsNullOrEmpty(policyId) || policyId == "null" || !WebHelper.Authorization.Check(Permission.ManagePolicies)) {
          return;
        }

        var mostRecentPolicyVersion = new SqlSelect(DbSchema.Policies);
        mostRecentPolicyVersion.AddField(DbSchema.Policies.Version);
        // A malformed policyId makes the Guid constructor throw, and the request then ends in the
        // catch block.
        var policyGuid = new Guid(policyId);
        mostRecentPolicyVersion.Where.Add(DbSchema.Policies.Id, SqlComparisonOperator.Equal, policyGuid.ToString());

        int? container;
        // Root expansion passes a null container to the procedure; any other node id must parse as
        // a tag type, otherwise an exception ends the request.
        if (rawNodeId == "root") {
          container = null;
        }
        else {
          int nodeId;
          var type = NodesIdsHelper.ParseNodeId(rawNodeId, out nodeId);
          if (!NodesIdsHelper.IsTagType(type)) {
            throw new System.ApplicationException(string.Format("The node ID ({0}) could not be parsed.", rawNodeId));
          }
          container = nodeId;
        }

        using(var helper = new DataHelper()) {
          var mostRecentPolicyVersionValue = helper.ExecuteScalar<long>(mostRecentPolicyVersion);
          var root = new TreeNodeCollection(false);
          using(var reader = new RowReader(SpGetElementsForPolicy, System.Data.CommandBehavior.Default, helper, policyGuid, container, 0, 1)) {
            while(reader.Read()) {
              // Column 0 is the association type, 1 its id, 2 its display name and 3 a nullable
              // long used only for endpoint state; rows of any other type are skipped.
              var associationType = (DataAssociationType)reader.GetByte(0);
              var associationId = reader.GetInt(1);
              var name = reader.GetString(2);
              switch(associationType) {
                case DataAssociationType.Endpoint:
                  var node = new EndpointTreeNode() {
                    Text = name,
                    State = PoliciesDataHandler.GetState(mostRecentPolicyVersionValue, reader.GetNLong(3))
                  };
                  // At root the container is null, so the endpoint id is generated with 0 as its
                  // container.
                  node.NodeID = NodesIdsHelper.GenerateEndpointNodeId(associationId, container.HasValue ? container.Value : 0);
                  node.IconCls = "iconEndpoint";

                  root.Add(node);
                  break;
                case DataAssociationType.Tag:
                  var tagNode = new TagTreeNode() {
                    Text = name
                  };
                  tagNode.NodeID = NodesIdsHelper.GenerateTagNodeId(associationId, 0);
                  tagNode.IconCls = "iconTagDefault";

                  root.Add(tagNode);
                  break;
              }
            }
          }
          context.Response.Write(root.ToJson());
        }
      }
      catch(Exception ex) {
        ExceptionHelper.HandleException(ex);
      }
    }

    public bool IsReusable {
      get { return false; }
    }
  }
}
