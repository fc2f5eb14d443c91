/*
 * Fixed Guid identifiers grouped by use: node types of the item tree, property roles of an item,
 * and default images. Items carry these values in their NodeTypeId and ImageId, and
 * NodeTypesAccessor compares them with == to decide which node types may sit under which.
 */
using System;

namespace CloudAdminAPI
{
    /// <summary>
    /// Fixed ids of node types, property roles and images.
    /// </summary>
    public static class BaseIds
    {
        /// <summary>
        /// Node types of the item tree.
        /// </summary>
        public static class NodeTypeIds
        {
            /// <summary>
            /// Guid cannot be const, so each id is a static readonly field built once from its
            /// string. Items that hold an old value stop matching if the string is changed.
            /// </summary>
            public static readonly Guid Connection = new Guid("6a1c0001-0000-4000-8000-000000000001");
            public static readonly Guid Application = new Guid("6a1c0001-0000-4000-8000-000000000002");
            public static readonly Guid Credential = new Guid("6a1c0001-0000-4000-8000-000000000003");
            /// <summary>
            /// NodeTypesAccessor lets a connections folder hold further connections folders and
            /// Connection items.
            /// </summary>
            public static readonly Guid FolderConnections = new Guid("6a1c0001-0000-4000-8000-000000000004");
            /// <summary>
            /// Holds further application folders and Application items.
            /// </summary>
            public static readonly Guid FolderApplications = new Guid("6a1c0001-0000-4000-8000-000000000005");
            /// <summary>
            /// Holds further credential folders and Credential items.
            /// </summary>
            public static readonly Guid FolderCredentials = new Guid("6a1c0001-0000-4000-8000-000000000006");
            /// <summary>
            /// Holds further favourites folders and FavoritesLink items.
            /// </summary>
            public static readonly Guid FavoritesFolder = new Guid("6a1c0001-0000-4000-8000-000000000007");
            public static readonly Guid FavoritesLink = new Guid("6a1c0001-0000-4000-8000-000000000008");
            /// <summary>
            /// Has no entry in NodeTypesAccessor, so GetNodeType returns it with an empty child
            /// list, as it does for the leaf item types above.
            /// </summary>
            public static readonly Guid Settings = new Guid("6a1c0001-0000-4000-8000-000000000009");
        }

        /// <summary>
        /// Property roles stored for an item.
        /// </summary>
        public static class NodeRolePropertyIds
        {
            /// <summary>
            /// The role ids name groups of properties stored for an item. Each value must stay
            /// unique within this class so that one role is never read as another.
            /// </summary>
            public static readonly Guid ConnectionProperties = new Guid("6a1c0002-0000-4000-8000-000000000001");
            public static readonly Guid CredentialProperties = new Guid("6a1c0002-0000-4000-8000-000000000002");
            public static readonly Guid ExtAppProperties = new Guid("6a1c0002-0000-4000-8000-000000000003");
            public static readonly Guid EnvironmentSettings_PuttySessions = new Guid("6a1c0002-0000-4000-8000-000000000004");
            public static readonly Guid Sync_Folder_ActiveDirectory = new Guid("6a1c0002-0000-4000-8000-000000000005");
            public static readonly Guid Sync_Folder_Csv = new Guid("6a1c0002-0000-4000-8000-000000000006");
            public static readonly Guid VMware_Folder_Sync = new Guid("6a1c0002-0000-4000-8000-000000000007");
            public static readonly Guid VMware_Connection = new Guid("6a1c0002-0000-4000-8000-000000000008");
            public static readonly Guid HyperV_Folder_Sync = new Guid("6a1c0002-0000-4000-8000-000000000009");
            public static readonly Guid HyperV_Connection = new Guid("6a1c0002-0000-4000-8000-00000000000a");
        }

        /// <summary>
        /// Default icons of the node types.
        /// </summary>
        public static class ImageIds
        {
            /// <summary>
            /// Image ids are kept apart from node type ids. Folder here is a single image id, while
            /// NodeTypeIds has several folder kinds.
            /// </summary>
            public static readonly Guid Connection = new Guid("6a1c0003-0000-4000-8000-000000000001");
            public static readonly Guid Application = new Guid("6a1c0003-0000-4000-8000-000000000002");
            public static readonly Guid Credential = new Guid("6a1c0003-0000-4000-8000-000000000003");
            public static readonly Guid Folder = new Guid("6a1c0003-0000-4000-8000-000000000004");
            public static readonly Guid Deleted = new Guid("6a1c0003-0000-4000-8000-000000000005");
        }
    }
}
