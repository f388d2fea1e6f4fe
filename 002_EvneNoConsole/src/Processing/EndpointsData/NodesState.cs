/*
 * Holds a list of node IDs together with a NodeType, and the property setters normalize bad input.
 * A null list becomes an empty one, and a type that EnumUtility.IsDefined rejects becomes Invalid.
 * As a result Nodes is never null, and IsValid depends only on the type.
 */
using System;
using System.Collections.Generic;

namespace EvneNo.Console.Processing.EndpointsData
{
    public class NodesState
    {
        private List<int> nodes;
        private NodeType nodesType;

        public NodesState()
        {
            Nodes = new List<int>();
            NodesType = NodeType.Invalid;
        }

        public NodesState(List<int> nodes, NodeType type)
        {
            // The caller's list is stored itself, not a copy, so later changes through either
            // reference are shared, ClearNodes included.
            Nodes = nodes;
            NodesType = type;
        }

        public List<int> Nodes
        {
            get { return nodes; }
            set { nodes = value ?? new List<int>(); }
        }

        public NodeType NodesType
        {
            get { return nodesType; }
            set { nodesType = EnumUtility.IsDefined(value) ? value : NodeType.Invalid; }
        }

        public bool IsValid { get { return nodesType != NodeType.Invalid; } }
        public bool HasNodes { get { return Nodes.Count > 0; } }
        public bool IsAllEndpoints { get { return nodesType == NodeType.AllEndpoints; } }
        public void ClearNodes() { Nodes.Clear(); }

        public int FirstNode
        {
            get
            {
                // Throws instead of returning a default when the list is empty, so check HasNodes
                // first.
                if (!HasNodes) throw new ApplicationException("The nodes collecion is empty.");
                return Nodes[0];
            }
        }
    }
}
