using System;
using System.Collections.Generic;
using static CloudAdminAPI.BaseIds;
using CloudAdminAPI.Interfaces;

namespace CloudAdminAPI.Access
{
    /// <summary>
    /// A node type and the node types allowed below it.
    /// </summary>
    public class NodeType : INodeRelation
    {
        public Guid NodeTypeId { get; }
        public List<INodeRelation> Childs { get; } = new List<INodeRelation>();

        public NodeType(Guid nodeTypeId, params Guid[] childTypeIds)
        {
            NodeTypeId = nodeTypeId;
            foreach (Guid childTypeId in childTypeIds)
                Childs.Add(new NodeType(childTypeId));
        }
    }

    /// <summary>
    /// The node types of the item tree: each folder kind holds its own folders and items.
    /// </summary>
    public static class NodeTypesAccessor
    {
        private static readonly List<NodeType> m_NodeTypes = new List<NodeType>
        {
            new NodeType(NodeTypeIds.FolderConnections, NodeTypeIds.FolderConnections, NodeTypeIds.Connection),
            new NodeType(NodeTypeIds.FolderApplications, NodeTypeIds.FolderApplications, NodeTypeIds.Application),
            new NodeType(NodeTypeIds.FolderCredentials, NodeTypeIds.FolderCredentials, NodeTypeIds.Credential),
            new NodeType(NodeTypeIds.FavoritesFolder, NodeTypeIds.FavoritesFolder, NodeTypeIds.FavoritesLink)
        };

        /// <summary>
        /// Returns the node type; a type that holds no children gets an empty child list.
        /// </summary>
        public static NodeType GetNodeType(Guid nodeTypeId)
        {
            return m_NodeTypes.Find(t => t.NodeTypeId == nodeTypeId) ?? new NodeType(nodeTypeId);
        }
    }
}
