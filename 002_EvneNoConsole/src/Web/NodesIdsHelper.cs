/*
 * Builds and parses the string ids of endpoint and tag tree nodes and gives their prefixes to
 * client script. A tag id is one prefix letter plus a number. An endpoint id also carries its
 * parent after a '#'. The root uses a fixed name, and "0" stands for all endpoints. ParseNodeId
 * turns an id back into a node type and a number, and BuildNodesState applies it to a list that
 * must hold a single type.
 */
using System;
using System.Collections.Generic;
using EvneNo.Server.Data.Tags;
using EvneNo.Console.Processing.EndpointsData;

namespace EvneNo.Console.Web
{
  public static class NodesIdsHelper
  {
    /// <summary>
    /// ParseNodeId chooses the type from the first character, so each prefix must differ from the
    /// others.
    /// </summary>
    public const string AllEndpointsNodeName = "All Endpoints";
    public const string RootNodeId = "root";
    public const int AllEndpointsNodeId = 0;
    public const char EndpointNodeIdPrefix = 'e';
    public const char RegularTagNodeIdPrefix = 't';
    public const char IPRangeTagNodeIdPrefix = 'i';
    public const char LdapTagNodeIdPrefix = 'l';
    public const char AutoTagNodeIdPrefix = 'a';

    /// <summary>
    /// Resolves data JS constants
    /// </summary>
    public static Dictionary<String, Object> GetDataPropsForScript()
    {
      return new Dictionary<string, object>
      {
        { "AllEndpoints", AllEndpointsNodeId.ToString() },
        { "Endpoint", EndpointNodeIdPrefix},
        { "Tag", RegularTagNodeIdPrefix},
        { "IPTag", IPRangeTagNodeIdPrefix },
        { "LdapTag", LdapTagNodeIdPrefix },
        { "AutoTag", AutoTagNodeIdPrefix }
      };
    }

    /// <summary>
    /// Resolves tree JS constants
    /// </summary>
    public static Dictionary<String, Object> GetTreePropsForScript()
    {
      return new Dictionary<string, object>
      {
        { "RootId", RootNodeId },
      };
    }

    public static String GenerateEndpointNodeId(Int32 nodeId, Int32 parentNodeId)
    {
      // Node 5 under parent 12 gives "e5#12", so one endpoint under two parents gets two distinct
      // ids.
      return String.Format("{0}{1}#{2}", EndpointNodeIdPrefix, nodeId, parentNodeId);
    }

    public static String GenerateTagNodeId(int nodeId, TagType type)
    {
      char prefix;
      switch (type)
      {
        case TagType.Regular:
          prefix = RegularTagNodeIdPrefix;
          break;

        case TagType.IPRange:
          prefix = IPRangeTagNodeIdPrefix;
          break;

        case TagType.Ldap:
          prefix = LdapTagNodeIdPrefix;
          break;

        case TagType.Auto:
          prefix = AutoTagNodeIdPrefix;
          break;

        default:
          throw new ApplicationException("Invalid tag type.");
      }

      // Tag 7 of type Ldap gives "l7".
      return prefix.ToString() + nodeId.ToString();
    }

    /// <summary>
    /// Stops at the first invalid id, or at the first id whose type differs from the first one, and
    /// returns the numbers collected so far without setting NodesType. A null list gives an empty
    /// state.
    /// </summary>
    public static NodesState BuildNodesState(IEnumerable<String> nodes)
    {
      var state = new NodesState();
      if (nodes == null)
        return state;

      NodeType? currentNodeType = null;
      foreach (String nodeIdStr in nodes)
      {
        int nodeId;
        var nodeType = NodesIdsHelper.ParseNodeId(nodeIdStr, out nodeId);
        if (nodeType == NodeType.Invalid)
          return state;

        if (currentNodeType != null) {
          if (nodeType != currentNodeType)
            return state;
        } else {
          currentNodeType = nodeType;
        }
        state.Nodes.Add(nodeId);
      }
      state.NodesType = currentNodeType.Value;
      return state;
    }

    public static NodesState BuildNodesState(string list)
    {
      return BuildNodesState(string.IsNullOrEmpty(list) ? null : list.Split(','));
    }

    /// <summary>
    /// Examples: "t15" gives SimpleTag 15. "i3", "l3" and "a3" all give DynamicTag 3. "e5#12" gives
    /// Endpoint 5 and drops the parent. "0" gives AllEndpoints, and "42" gives Invalid.
    /// </summary>
    public static NodeType ParseNodeId(String value, out Int32 id)
    {
      id = 0;
      if (String.IsNullOrEmpty(value))
        return NodeType.Invalid;

      if (value == RootNodeId)
        return NodeType.Root;

      NodeType nodeType;
      if (value[0] == RegularTagNodeIdPrefix)
      {
        nodeType = NodeType.SimpleTag;
        value = value.Substring(1);
      }
      else if (value[0] == IPRangeTagNodeIdPrefix
        || value[0] == LdapTagNodeIdPrefix
        || value[0] == AutoTagNodeIdPrefix)
      {
        nodeType = NodeType.DynamicTag;
        value = value.Substring(1);
      }
      else if (value[0] == EndpointNodeIdPrefix)
      {
        nodeType = NodeType.Endpoint;
        int parentIdSeparatorIndex = value.IndexOf('#');
        // A '#' at index 0 or 1 would leave no digits between the prefix and the separator, so
        // such an id is rejected.
        if (parentIdSeparatorIndex == -1
          || parentIdSeparatorIndex < 2)
        {
          return NodeType.Invalid;
        }

        // For "e5#12" the separator is at index 2, so Substring(1, 1) keeps "5".
        value = value.Substring(1, parentIdSeparatorIndex - 1);
      }
      else
        nodeType = NodeType.Invalid;

      int nodeId;
      if (!Int32.TryParse(value, out nodeId))
        return NodeType.Invalid;

      // A number with no prefix is accepted only when it equals the all-endpoints id; any other
      // number stays Invalid.
      if (nodeType == NodeType.Invalid
        && nodeId == NodesIdsHelper.AllEndpointsNodeId)
      {
        return NodeType.AllEndpoints;
      }

      id = nodeId;
      return nodeType;
    }

    public static bool IsTagType(NodeType type)
    {
      return (type == NodeType.SimpleTag || type == NodeType.DynamicTag);
    }
  }
}
