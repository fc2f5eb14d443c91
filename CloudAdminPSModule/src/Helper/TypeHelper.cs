/*
 * Maps a user-supplied item type name to a node type ID, and through the ref parameter to that
 * type's default image ID. Get-RDBaseItemChilds uses it as a child filter, and New-RDBaseItem uses
 * it to pick the new item's type and icon. Empty or unrecognized names return Guid.Empty and leave
 * imgId untouched.
 */
using System;

using CloudAdminAPI;
using CloudAdminAPI.Interfaces;
using static CloudAdminAPI.BaseIds;

namespace CloudAdminPSModule.Helper
{
    public class TypeHelper
    {
        #region Public methods

        public static Guid GetNodeTypeByString(string nodeTypeString, IBaseItem parentItem, ref Guid imgId)
        {
            Guid ret = Guid.Empty;
            if (!string.IsNullOrEmpty(nodeTypeString))
            {
                // Matching is case-insensitive via ToLower, so "Folder" and "FOLDER" both reach
                // the folder case.
                switch (nodeTypeString.ToLower())
                {
                    case "connection":
                        ret = NodeTypeIds.Connection;
                        imgId = ImageIds.Connection;
                        break;
                    case "application":
                        ret = NodeTypeIds.Application;
                        imgId = ImageIds.Application;
                        break;
                    case "credential":
                        ret = NodeTypeIds.Credential;
                        imgId = ImageIds.Credential;
                        break;
                    case "folder":
                        imgId = ImageIds.Folder;
                        // Folder has no single node type and takes the parent's folder type:
                        // "folder" under a FolderApplications item gives FolderApplications. Under
                        // any other parent the folder image is still assigned, but Guid.Empty is
                        // returned.
                        if (parentItem.NodeTypeId == NodeTypeIds.FolderConnections)
                            ret = NodeTypeIds.FolderConnections;
                        else if (parentItem.NodeTypeId == NodeTypeIds.FolderApplications)
                            ret = NodeTypeIds.FolderApplications;
                        else if (parentItem.NodeTypeId == NodeTypeIds.FolderCredentials)
                            ret = NodeTypeIds.FolderCredentials;
                        else if (parentItem.NodeTypeId == NodeTypeIds.FavoritesFolder)
                            ret = NodeTypeIds.FavoritesFolder;

                        break;
                }
            }

            return ret;
        }

        #endregion
    }
}
