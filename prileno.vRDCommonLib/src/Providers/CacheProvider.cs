/*
 * Holds the items a store has loaded, in four public lists plus an icon list, and answers lookups,
 * child lists and tree changes on them. The Set methods replace any entry with the same id, so
 * each list holds at most one item per id. The Get and list methods hand out the cached objects
 * themselves, so a caller that changes them changes the cache. The tree methods change order
 * numbers, parents, sorting flags and inherited tab colours in place, and ClearCache replaces the
 * lists and resets the flags.
 */
using System;
using System.Collections.Generic;
using prileno.vCCAPI;
using prileno.vRDCommonLib.Params;

namespace prileno.vRDCommonLib.Providers
{
    /// <summary>
    /// Keeps the items a store provider has read, by id. Ids come from one index table, so an id
    /// names one item whatever its type. The ReadAll* flags tell that every item of a kind has
    /// been loaded, so lists can be served from here.
    /// </summary>
    public class CacheProvider
    {
        #region Member
        /// <summary>
        /// ClearCache assigns new lists, so a reference taken before it keeps pointing at the old
        /// contents.
        /// </summary>
        public List<ConnectionParams> CachedConnections = new List<ConnectionParams>();
        public List<CredentialsParams> CachedCredentials = new List<CredentialsParams>();
        public List<ExternalAppParams> CachedExternalApps = new List<ExternalAppParams>();
        public List<FolderParams> CachedFolders = new List<FolderParams>();
        /// <summary>
        /// Null until the icons have been read.
        /// </summary>
        public List<IconParams> CachedIcons = null;

        public bool Caching = true;
        /// <summary>
        /// Within this class only ClearCache touches these flags, and it resets them all to false.
        /// </summary>
        public bool ReadAllSubConnections = false;
        public bool ReadAllSubCredentials = false;
        public bool ReadAllSubExternalApps = false;
        public bool ReadAllSubFoldersConn = false;
        public bool ReadAllSubFoldersCred = false;
        public bool ReadAllSubFoldersApp = false;
        #endregion

        #region set / get / remove
        public void SetConnectionInCache(ConnectionParams connParams)
        {
            // Removing by id first keeps one entry per id. The new object goes to the end, so a
            // replaced item moves to the last place in the list.
            CachedConnections.RemoveAll(c => c.Id == connParams.Id);
            CachedConnections.Add(connParams);
        }

        public void SetCredentialsInCache(CredentialsParams credsParams)
        {
            CachedCredentials.RemoveAll(c => c.Id == credsParams.Id);
            CachedCredentials.Add(credsParams);
        }

        public void SetExternalAppInCache(ExternalAppParams exAppParams)
        {
            CachedExternalApps.RemoveAll(a => a.Id == exAppParams.Id);
            CachedExternalApps.Add(exAppParams);
        }

        public void SetFolderInCache(FolderParams folderParams)
        {
            CachedFolders.RemoveAll(f => f.Id == folderParams.Id);
            CachedFolders.Add(folderParams);
        }

        public ConnectionParams GetConnectionFromCache(int itemId)
        {
            // Find returns the first match or null, and the object returned is the cached one, not
            // a copy.
            return CachedConnections.Find(c => c.Id == itemId);
        }

        public CredentialsParams GetCredentialsFromCache(int itemId)
        {
            return CachedCredentials.Find(c => c.Id == itemId);
        }

        public ExternalAppParams GetExternalAppFromCache(int itemId)
        {
            return CachedExternalApps.Find(a => a.Id == itemId);
        }

        public FolderParams GetFolderFromCache(int itemId)
        {
            return CachedFolders.Find(f => f.Id == itemId);
        }

        public void RemoveConnectionFromCache(int itemId)
        {
            // Nothing happens when no item has the id.
            CachedConnections.RemoveAll(c => c.Id == itemId);
        }

        public void RemoveCredentialsFromCache(int itemId)
        {
            CachedCredentials.RemoveAll(c => c.Id == itemId);
        }

        public void RemoveExternalAppFromCache(int itemId)
        {
            CachedExternalApps.RemoveAll(a => a.Id == itemId);
        }

        public void RemoveFolderFromCache(int itemId)
        {
            CachedFolders.RemoveAll(f => f.Id == itemId);
        }
        #endregion

        #region lists
        public List<ConnectionParams> GetConnectionListFromCache(int parentItemId)
        {
            // Only direct children match, and FindAll builds a new list of the same objects.
            return CachedConnections.FindAll(c => c.ParentId == parentItemId);
        }

        public List<CredentialsParams> GetCredentialListFromCache(int parentItemId)
        {
            return CachedCredentials.FindAll(c => c.ParentId == parentItemId);
        }

        public List<ExternalAppParams> GetExternalAppListFromCache(int parentItemId)
        {
            return CachedExternalApps.FindAll(a => a.ParentId == parentItemId);
        }

        /// <summary>
        /// A root folder, whose parent id is its own, is not one of its own sub folders.
        /// </summary>
        public List<FolderParams> GetFolderListFromCache(int parentItemId, FolderTypes folderType)
        {
            return CachedFolders.FindAll(f => f.ParentId == parentItemId && f.Id != parentItemId && f.FolderType == folderType);
        }
        #endregion

        #region tree changes
        public void ChangeItemOrderNum(int itemId, int orderNum, ObjectTypes objectType)
        {
            // Every list is searched by id, so objectType is not needed to find the item.
            CachedConnections.FindAll(c => c.Id == itemId).ForEach(c => c.OrderNum = orderNum);
            CachedCredentials.FindAll(c => c.Id == itemId).ForEach(c => c.OrderNum = orderNum);
            CachedExternalApps.FindAll(a => a.Id == itemId).ForEach(a => a.OrderNum = orderNum);
            CachedFolders.FindAll(f => f.Id == itemId).ForEach(f => f.OrderNum = orderNum);
        }

        public void MoveItem(int itemId, int parentItemId, int orderNum, ObjectTypes itemType)
        {
            // Parent and order number are set together on whichever list holds the id, and no list
            // is re-sorted.
            CachedConnections.FindAll(c => c.Id == itemId).ForEach(c => { c.ParentId = parentItemId; c.OrderNum = orderNum; });
            CachedCredentials.FindAll(c => c.Id == itemId).ForEach(c => { c.ParentId = parentItemId; c.OrderNum = orderNum; });
            CachedExternalApps.FindAll(a => a.Id == itemId).ForEach(a => { a.ParentId = parentItemId; a.OrderNum = orderNum; });
            CachedFolders.FindAll(f => f.Id == itemId).ForEach(f => { f.ParentId = parentItemId; f.OrderNum = orderNum; });
        }

        /// <summary>
        /// Sets the sorting of folder parentId: its own flag and the flag its items sort by.
        /// </summary>
        public void SetSorting(ObjectTypes parentType, int parentId, bool sorted)
        {
            // Example: SetSorting(t, 5, true) sets folder 5's SortAlpha, the ParentSortAlpha of
            // folders whose parent is 5, and the SortAlpha of the connections, credentials and
            // applications in 5. Folders compare on ParentSortAlpha and the other items on
            // SortAlpha. The Id check keeps a root, which is its own parent, from being marked as
            // its own child.
            CachedFolders.FindAll(f => f.Id == parentId).ForEach(f => f.SortAlpha = sorted);
            CachedFolders.FindAll(f => f.ParentId == parentId && f.Id != parentId).ForEach(f => f.ParentSortAlpha = sorted);
            CachedConnections.FindAll(c => c.ParentId == parentId).ForEach(c => c.SortAlpha = sorted);
            CachedCredentials.FindAll(c => c.ParentId == parentId).ForEach(c => c.SortAlpha = sorted);
            CachedExternalApps.FindAll(a => a.ParentId == parentId).ForEach(a => a.SortAlpha = sorted);
        }

        /// <summary>
        /// Hands tabColor down to the items below parentId, through the folders that inherit their
        /// colour.
        /// </summary>
        public void InheritTabColor(int parentId, FolderTypes type, string tabColor)
        {
            // Each direct sub folder of the type gets the colour, but only those that inherit pass
            // it further down. Only connections directly under parentId are set here. Connections
            // inside an inheriting sub folder are set by the recursive call, and those in other
            // sub folders are not touched.
            foreach (FolderParams f in GetFolderListFromCache(parentId, type))
            {
                f.InheritedTabColor = tabColor;
                if (f.TabColorStyle == TabColorStyle.Inherit)
                    InheritTabColor(f.Id, type, tabColor);
            }
            foreach (ConnectionParams c in GetConnectionListFromCache(parentId))
                c.GeneralParams.InheritedTabColor = tabColor;
        }

        /// <summary>
        /// Sets the inherited colour of every connection folder below parentId, starting with
        /// tabColor; a folder with its own colour hands on that colour, a random one "Random".
        /// </summary>
        public void SetInheritedFolderTabColors(int parentId, string tabColor)
        {
            // Example: SetInheritedFolderTabColors(0, "A") with folder 5 set to Custom and
            // TabColor "B" gives folder 5 InheritedTabColor "A" and its sub folders "B", and a
            // Random folder passes "Random". Unlike InheritTabColor, this visits every sub folder
            // and touches no connections.
            foreach (FolderParams f in GetFolderListFromCache(parentId, FolderTypes.ConnectionFolder))
            {
                f.InheritedTabColor = tabColor;
                string subColor = tabColor;
                if (f.TabColorStyle == TabColorStyle.Random)
                    subColor = "Random";
                else if (f.TabColorStyle != TabColorStyle.Inherit)
                    subColor = f.TabColor;
                SetInheritedFolderTabColors(f.Id, subColor);
            }
        }

        public void ClearCache()
        {
            CachedConnections = new List<ConnectionParams>();
            CachedCredentials = new List<CredentialsParams>();
            CachedExternalApps = new List<ExternalAppParams>();
            CachedFolders = new List<FolderParams>();
            CachedIcons = null;
            ReadAllSubConnections = false;
            ReadAllSubCredentials = false;
            ReadAllSubExternalApps = false;
            ReadAllSubFoldersConn = false;
            ReadAllSubFoldersCred = false;
            ReadAllSubFoldersApp = false;
        }
        #endregion
    }
}
