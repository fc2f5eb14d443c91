/*
 * Keeps one store provider in a static field and routes reads, history trimming, cache clearing,
 * multi-edit merging and XML import or export through it. Most provider calls here are wrapped in
 * their own OpenConnection/CloseConnection pair, and Initialize or the StoreProvider setter must
 * assign the provider before any of them run. Import and export build an XMLStoreProvider over the
 * file and copy between it and the main provider through recursive helpers. These helpers share id
 * maps that rewrite credentials and application references, and name tables that decide whether a
 * same-named item is renamed or overwritten. They also write static progress fields that the
 * export error message reports.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.Text;
using prileno.vCCCommonLib.Database;
using prileno.vRDCommonLib.Params;
using prileno.vRDCommonLib.Interfaces;
using prileno.vCCCommonLib.Security;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.ModuleAccess;
using System.Reflection;
using prileno.vCCCommonLib;
using System.Windows.Forms;
using System.IO;
using prileno.vRDCommonLib.Providers;
using prileno.vCCAPI;
using prileno.vSIT2;
using prileno.vCCCommonLib.Factory.Preferences;
using Factory = prileno.vCCCommonLib.Factory;

namespace prileno.vRDCommonLib
{
    /// <summary>
    /// All members are static, so the provider, the image-id table and the copy progress fields are
    /// shared by every caller in the process.
    /// </summary>
    public static class StoreManager
    {
        #region Member
        /// <summary>
        /// Null until Initialize or the StoreProvider setter assigns it; every method that reaches
        /// the provider through this field throws NullReferenceException before then.
        /// </summary>
        private static IStoreProvider m_StoreProvider;
        /// <summary>
        /// Maps an item id to an extended image id; created once in the static constructor, so the
        /// accessors further down never find it null.
        /// </summary>
        private static Hashtable m_ExtendedImageIds;
        #endregion

        #region Copy Infos
        /// <summary>
        /// The copy helpers overwrite these fields as they walk the data, so when an exception
        /// escapes during Export the message can name the table, the zero-based row in the current
        /// list, the source id and the display name last recorded.
        /// </summary>
        private static string m_CurrTable = "";
        private static int m_CurrRow = 0;
        private static int m_CurrRowId = -1;
        private static string m_CurrRowName = string.Empty;
        /// <summary>
        /// Backing field for ConnStates; stays null until the getter first runs or the setter
        /// assigns a list.
        /// </summary>
        private static List<ConnStateParams> m_ConnStates = null;
        /// <summary>
        /// Running totals of connections and folders read by the copy; the partial CopyAll resets
        /// both to 0, while the full CopyAll adds to whatever they already held.
        /// </summary>
        private static int m_CopyConnections = 0;
        private static int m_CopyFolders = 0;
        /// <summary>
        /// The getter creates the list on first read, so callers never get null; assigning null
        /// through the setter only makes the next read create a fresh empty list.
        /// </summary>
        public static List<ConnStateParams> ConnStates
        {
            get
            {
                if (m_ConnStates == null)
                    m_ConnStates = new List<ConnStateParams>();
                return m_ConnStates;
            }
            set
            {
                m_ConnStates = value;
            }
        }
        #endregion

        #region ctor
        //---------------------------------------------------------------------
        // Methode    : StoreManager (ctor)
        //
        // Aufgabe    : -
        // Seiteneff. : -
        // Eingabe    : -
        // Ausgabe    : -
        //---------------------------------------------------------------------
        static StoreManager()
        {
            // Runs before the first use of any StoreManager member, so the image-id table exists
            // even if Initialize is never called.
            m_ExtendedImageIds = new Hashtable();
        }
        #endregion

        #region public methods
        /// <summary>
        /// initialize the store provider
        /// </summary>
        /// <param name="storeProvider">store provider to initialize</param>
        /// <param name="rootFolderName">name for the public root folder</param>
        /// <param name="rootCredFolderName">name for the public root credentials folder</param>
        /// <param name="rootAppFolderName">name for the public root application folder</param>
        public static void Initialize(IStoreProvider storeProvider, String rootFolderName, String rootCredFolderName, String rootAppFolderName)
        {
            // Stored first, so this provider is the one every later StoreManager call uses,
            // whatever its own Initialize below does.
            m_StoreProvider = storeProvider;
            FolderParams rootFolderParams = new FolderParams();
            rootFolderParams.Name = rootFolderName;
            // Only the connection root is given Personal credentials usage; the credentials and
            // application roots keep whatever FolderParams sets by default.
            rootFolderParams.CredentialsUsage = CredentialsUsage.Personal;
            // Each root is stamped with the current local time and the user name ConfigDb reports.
            rootFolderParams.LastUpdate = DateTime.Now;
            rootFolderParams.LastUpdateBy = ConfigDb.CurrentUserName;

            FolderParams rootCredFolderParams = new FolderParams();
            rootCredFolderParams.Name = rootCredFolderName;
            rootCredFolderParams.LastUpdate = DateTime.Now;
            rootCredFolderParams.LastUpdateBy = ConfigDb.CurrentUserName;

            FolderParams rootAppFolderParams = new FolderParams();
            rootAppFolderParams.Name = rootAppFolderName;
            rootAppFolderParams.LastUpdate = DateTime.Now;
            rootAppFolderParams.LastUpdateBy = ConfigDb.CurrentUserName;

            // The roots go to the provider in the order connection folder, credentials folder,
            // application folder; the full copy calls the same method on the target with roots
            // read from the source.
            m_StoreProvider.Initialize(rootFolderParams, rootCredFolderParams, rootAppFolderParams);
        }

        /// <summary>
        /// gets the credentials of the given connection <br>
        /// NOTE: the credentials are cached at the StoreProvider, for clearing see ClearCache
        /// </summary>
        /// <param name="p">ConnectionParams</param>
        /// <returns></returns>
        public static CredentialsParams GetCredentialsFromHost(ConnectionParams p)
        {
            //who's the owner of credentials ?
            m_StoreProvider.OpenConnection();
            // Two separate round trips: first the provider is asked for the id of the credentials
            // record used by this connection, then that record is loaded.
            int credId = m_StoreProvider.GetCredentialsUsedByHost(p);
            m_StoreProvider.CloseConnection();
            //get credentials ...
            m_StoreProvider.OpenConnection();
            // An id of 0 yields null, though the second open/close pair still runs; any other id,
            // negative ones included, is passed to GetCredentials.
            CredentialsParams retVal = (credId == 0 ? null : m_StoreProvider.GetCredentials(credId));
            m_StoreProvider.CloseConnection();
            return retVal;
        }
        /// <summary>
        /// gets the credentials of the given folder <br>
        /// NOTE: the credentials are cached at the StoreProvider, for clearing see ClearCache
        /// </summary>
        /// <param name="p">FolderParams</param>
        /// <returns></returns>
        public static CredentialsParams GetCredentialsFromHost(FolderParams p)
        {
            //who's the owner of credentials ?
            m_StoreProvider.OpenConnection();
            // Same two-step lookup as the connection overload, keyed by a folder instead.
            int credId = m_StoreProvider.GetCredentialsUsedByHost(p);
            m_StoreProvider.CloseConnection();
            //get credentials ...
            m_StoreProvider.OpenConnection();
            CredentialsParams retVal = (credId == 0 ? null : m_StoreProvider.GetCredentials(credId));
            m_StoreProvider.CloseConnection();
            return retVal;
        }
        /// <summary>
        /// gets the credentials of the given id <br>
        /// NOTE: the credentials are cached at the StoreProvider, for clearing see ClearCache
        /// </summary>
        /// <param name="itemId">id</param>
        /// <param name="isConnection">true = connection, false = folder</param>
        /// <returns></returns>
        public static CredentialsParams GetCredentialsFromHost(int itemId, bool isConnection)
        {
            //who's the owner of credentials ?
            m_StoreProvider.OpenConnection();
            // isConnection tells the provider whether itemId names a connection (true) or a folder
            // (false).
            int credId = m_StoreProvider.GetCredentialsUsedByHost(itemId, isConnection);
            m_StoreProvider.CloseConnection();
            //get credentials ...
            m_StoreProvider.OpenConnection();
            // Unlike the two overloads above, only a positive id is looked up; 0 and negative ids
            // both return null.
            CredentialsParams retVal = (credId > 0 ? m_StoreProvider.GetCredentials(credId) : null);
            m_StoreProvider.CloseConnection();
            return retVal;
        }

        /// <summary>
        /// gets all subcredentials and sorts them<br>
        /// NOTE: the data are cached at the StoreProvider, for clearing see ClearCache
        /// </summary>
        /// <param name="parentItemId">parent folder id</param>
        /// <returns></returns>
        public static List<CredentialsParams> GetSubCredentialsSorted(int parentItemId)
        {
            m_StoreProvider.OpenConnection();
            // The parent is read only for its SortAlpha flag; if the provider returns null for the
            // id, the flag falls back to false.
            FolderParams parent = m_StoreProvider.GetFolder(parentItemId);
            m_StoreProvider.CloseConnection();
            bool sortAlpha = (parent != null ? parent.SortAlpha : false);
            m_StoreProvider.OpenConnection();
            List<CredentialsParams> subs = m_StoreProvider.GetSubCredentials(parentItemId);
            m_StoreProvider.CloseConnection();
            // Every child gets the parent's flag before List.Sort, which uses the element type's
            // default comparison, so all items carry the same setting into it. Example: a parent
            // with SortAlpha true marks all five of its children true before the list is sorted.
            foreach (CredentialsParams c in subs)
                c.SortAlpha = sortAlpha;
            subs.Sort();
            return subs;
        }
        /// <summary>
        /// gets all subexternalapps and sorts them<br>
        /// NOTE: the data are cached at the StoreProvider, for clearing see ClearCache
        /// </summary>
        /// <param name="parentItemId">parent folder id</param>
        /// <returns></returns>
        public static List<ExternalAppParams> GetSubExternalAppsSorted(int parentItemId)
        {
            // Same pattern as GetSubCredentialsSorted: the parent's flag, or false for an unknown
            // parent, is set on each application before the default sort.
            m_StoreProvider.OpenConnection();
            FolderParams parent = m_StoreProvider.GetFolder(parentItemId);
            m_StoreProvider.CloseConnection();
            bool sortAlpha = (parent != null ? parent.SortAlpha : false);
            m_StoreProvider.OpenConnection();
            List<ExternalAppParams> subs = m_StoreProvider.GetSubExternalApps(parentItemId);
            m_StoreProvider.CloseConnection();
            foreach (ExternalAppParams c in subs)
                c.SortAlpha = sortAlpha;
            subs.Sort();
            return subs;
        }
        /// <summary>
        /// gets all subfolders and sorts them<br>
        /// NOTE: the data are cached at the StoreProvider, for clearing see ClearCache
        /// </summary>
        /// <param name="parentItemId">parent folder id</param>
        /// <param name="folderType">folder type (ConnectionFolder, CredFolder, AppFolder)</param>
        /// <returns></returns>
        public static List<FolderParams> GetSubFoldersSorted(int parentItemId, FolderTypes folderType)
        {
            m_StoreProvider.OpenConnection();
            // No parent flag is applied here; folders sort by FolderParams' own comparison with
            // whatever SortAlpha each already carries, and folderType limits the children to one
            // folder kind.
            List<FolderParams> subs = m_StoreProvider.GetSubFolders(parentItemId, folderType);
            m_StoreProvider.CloseConnection();
            subs.Sort();
            return subs;
        }
        /// <summary>
        /// gets all subconnections and sorts them<br>
        /// NOTE: the data are cached at the StoreProvider, for clearing see ClearCache
        /// </summary>
        /// <param name="parentItemId">parent folder id</param>
        /// <returns></returns>
        public static List<ConnectionParams> GetSubConnectionsSorted(int parentItemId)
        {
            // Loads full connection data; calling the two-argument overload with true skips
            // properties and preferences.
            return GetSubConnectionsSorted(parentItemId, false);
        }

        /// <summary>
        /// gets all subconnections and sorts them<br>
        /// NOTE: the data are cached at the StoreProvider, for clearing see ClearCache
        /// </summary>
        /// <param name="parentItemId">parent folder id</param>
        /// <param name="loadStructureDataOnly">load data without properties/preferences</param>
        /// <returns></returns>
        public static List<ConnectionParams> GetSubConnectionsSorted(int parentItemId, bool loadStructureDataOnly)
        {
            m_StoreProvider.OpenConnection();
            // loadStructureDataOnly is passed to both the parent read and the children read, so
            // the lighter load applies to the whole call.
            FolderParams parent = m_StoreProvider.GetFolder(parentItemId, loadStructureDataOnly);
            m_StoreProvider.CloseConnection();
            bool sortAlpha = (parent != null ? parent.SortAlpha : false);
            m_StoreProvider.OpenConnection();
            List<ConnectionParams> subs = m_StoreProvider.GetSubConnections(parentItemId, loadStructureDataOnly);
            m_StoreProvider.CloseConnection();
            // The parent's flag is copied onto each connection before the sort, as in the other
            // sorted readers.
            foreach (ConnectionParams c in subs)
                c.SortAlpha = sortAlpha;
            subs.Sort();
            return subs;
        }
        /// <summary>
        /// adjust the history size (depending on preferences)
        /// </summary>
        public static void AdjustConnectionHistorySize()
        {
            // When both limits are 0 the provider is not called at all; either one being non-zero
            // trims the history.
            if (Factory.Preferences.GetPreferences.GetValueAsInt32(PreferencesTypes.ConnHistorySize_MaxAge) != 0 ||
                Factory.Preferences.GetPreferences.GetValueAsInt32(PreferencesTypes.ConnHistorySize_MaxCount) != 0)
            {
                int maxCount = Factory.Preferences.GetPreferences.GetValueAsInt32(PreferencesTypes.ConnHistorySize_MaxCount);
                // MaxAge 0 passes DateTime.MinValue as the cutoff; otherwise the cutoff is now
                // minus MaxAge whole days, e.g. MaxAge 7 builds TimeSpan(7,0,0,0) and so a cutoff
                // 168 hours before now.
                DateTime maxAge = DateTime.MinValue;
                if (Factory.Preferences.GetPreferences.GetValueAsInt32(PreferencesTypes.ConnHistorySize_MaxAge) != 0)
                    maxAge = DateTime.Now - new TimeSpan(Factory.Preferences.GetPreferences.GetValueAsInt32(PreferencesTypes.ConnHistorySize_MaxAge),
                                                         0, 0, 0);
                m_StoreProvider.OpenConnection();
                // maxCount is passed unchanged, 0 included, when only the age limit is set; how
                // each bound is applied is decided by ClearHistory.
                m_StoreProvider.ClearHistory(maxCount, maxAge);
                m_StoreProvider.CloseConnection();
            }
        }
        #endregion

        #region import ... / export ...
        /// <summary>
        /// Copies one credentials record from fromProvider into folder toParentId of toProvider and
        /// records the source id with its target id in credIDs. credNames maps a target folder id
        /// to a List&lt;CredentialsParams&gt; already there, the shape GetCredNames stores; a
        /// matching name selects the record to overwrite, reuses an identical record, or triggers a
        /// rename.
        /// </summary>
        private static void CopyOneCredentials(IStoreProvider fromProvider, int fromCredId, IStoreProvider toProvider, int toParentId, 
                                               Hashtable credIDs, Hashtable credNames, bool overwriteData)
        {
            fromProvider.OpenConnection();
            CredentialsParams cnew;
            cnew = fromProvider.GetCredentials(fromCredId);
            fromProvider.CloseConnection();
            int overwriteId = -1;
            //
            // same name within same folder => rename new self to name (<counter>)
            //
            if (credNames.ContainsKey(toParentId))
            {
                List<CredentialsParams> params2;
                params2 = (List<CredentialsParams>)credNames[toParentId];
                // df keeps the original name so each retry builds from it: with 'Admin' and 'Admin
                // (1)' present, a new 'Admin' becomes 'Admin (1)' on the first pass and 'Admin
                // (2)' on the second, never 'Admin (1) (1)'.
                string df = cnew.Name;
                int df2 = 0;
                bool retry;
                do
                {
                    retry = false;
                    foreach (CredentialsParams c in params2)
                    {
                        // With overwriteData the first same-named record wins and no rename
                        // happens; the break leaves retry false, so the do-while ends.
                        if (c.Name == cnew.Name)
                        {
                            if (overwriteData)
                            {
                                overwriteId = c.Id;
                                break;
                            }
                            else if (c.UserName == cnew.UserName &&
                                     c.Domain == cnew.Domain &&
                                     c.PasswordPrompt == cnew.PasswordPrompt)
                            {
                                //if same name may use the same credentials
                                if ((c.Password == null && cnew.Password == null) ||
                                    (c.Password != null && cnew.Password != null && vSecureIT2.GetClearTextPassword(c.Password) == vSecureIT2.GetClearTextPassword(cnew.Password)))
                                {
                                    // A same-named record with equal user name, domain and prompt
                                    // flag and an equal password (both null, or equal clear text
                                    // from GetClearTextPassword) is reused: the source id maps to
                                    // it and nothing is written. Hashtable.Add throws if the
                                    // source id is already mapped.
                                    credIDs.Add(cnew.Id, c.Id);
                                    return;
                                }
                            }
                            // Any other same-named record forces a rename and a full rescan of the
                            // list against the new name.
                            df2++;
                            cnew.Name = df + " (" + df2 + ")";
                            retry = true;
                            break;
                        }
                    }
                }
                while (retry);
            }
            else
                credNames.Add(toParentId, new List<CredentialsParams>());
            //
            // insert over toProvider
            //
            if (overwriteId == -1)
            { // insert
                // The id AddNewCredential returns is the new record's id despite the variable
                // name; it is mapped from the source id before cnew.Id is replaced, because the
                // map key must stay the source id.
                toProvider.OpenConnection();
                int newParentId = toProvider.AddNewCredential(toParentId, cnew);
                toProvider.CloseConnection();
                credIDs.Add(cnew.Id, newParentId);
                cnew.Id = newParentId;
                ((List<CredentialsParams>)credNames[toParentId]).Add(cnew);
            }
            else
            { // set/update
                // On overwrite the existing record keeps its id and the source id maps to it; the
                // name list is not extended since the name is already in it.
                toProvider.OpenConnection();
                toProvider.SetCredentials(overwriteId, cnew);
                toProvider.CloseConnection();
                credIDs.Add(cnew.Id, overwriteId);
            }
        }
        /// <summary>
        /// Copies the credentials directly in fromParentId into toParentId with no name checks. A
        /// source id already in credIDs is skipped, so a record reached twice is written once, and
        /// each new target id is recorded for the folder and connection copies that rewrite
        /// references later.
        /// </summary>
        private static void CopySubCredentials(IStoreProvider fromProvider, int fromParentId, IStoreProvider toProvider, 
                                               int toParentId, Hashtable credIDs)
        {
            m_CurrTable = "Credentials";
            fromProvider.OpenConnection();
            List<CredentialsParams> credParams;
            credParams = fromProvider.GetSubCredentials(fromParentId);
            fromProvider.CloseConnection();
            int j = 0;
            foreach (CredentialsParams c in credParams)
            {
                // Progress fields for the export error message: zero-based position in this list,
                // source id and display name.
                m_CurrRow = j++;
                m_CurrRowId = c.Id;
                m_CurrRowName = c.DisplayName;
                // toProvider is opened and closed for every item, also when the item is skipped.
                toProvider.OpenConnection();
                if (!credIDs.ContainsKey(c.Id))
                {
                    // The provider receives a clone of c; the returned id is what references to
                    // c.Id are later rewritten to.
                    int nid = toProvider.AddNewCredential(toParentId, (CredentialsParams)c.Clone());
                    credIDs.Add(c.Id, nid);
                }
                toProvider.CloseConnection();
            }
        }

        /// <summary>
        /// Copies the external applications directly in fromParentId into toParentId, renaming or
        /// overwriting on name clashes as the folder copies do, and records each source id with its
        /// target id in appIDs.
        /// </summary>
        private static void CopySubExtApps(IStoreProvider fromProvider, int fromParentId, IStoreProvider toProvider, 
                                           int toParentId, Hashtable appIDs, Hashtable appNames, bool overwriteData)
        {
            m_CurrTable = "ExternalApps";
            fromProvider.OpenConnection();
            List<ExternalAppParams> appParams;
            appParams = fromProvider.GetSubExternalApps(fromParentId);
            fromProvider.CloseConnection();
            int j = 0;
            foreach (ExternalAppParams p in appParams)
            {
                m_CurrRow = j++;
                m_CurrRowId = p.Id;
                m_CurrRowName = p.DisplayName;
                // oldAppId keeps the source id because p.Id is rewritten next and appIDs must be
                // keyed by the source id.
                int oldAppId = p.Id;
                //
                // schon kopiert ?
                //
                if(p.Id!=0)
                    p.Id = (appIDs.ContainsKey(p.Id) ? (int)appIDs[p.Id] : 0);
                //
                // test exists
                //
                int overwriteId = -1;
                // Without a name list for this target folder an empty one is created in the else
                // branch, so applications inserted in this loop are still checked against each
                // other when overwriteData is false.
                if (appNames.ContainsKey(toParentId))
                {
                    // Names are compared on DisplayName and oldName anchors the numbering, so
                    // 'Editor' meeting 'Editor' and 'Editor (1)' ends as 'Editor (2)'.
                    List<NameWithID> names2 = (List<NameWithID>)appNames[toParentId];
                    string oldName = p.DisplayName;
                    int i = 0;
                    bool retry;
                    do
                    {
                        retry = false;
                        foreach (NameWithID nn in names2)
                        {
                            if (nn.Name == p.DisplayName)
                            {
                                // With overwriteData the first match supplies the id to update and
                                // the search stops without renaming.
                                if (overwriteData)
                                {
                                    overwriteId = nn.Id;
                                    break;
                                }
                                i++;
                                p.DisplayName = oldName + " (" + i + ")";
                                retry = true;
                                break;
                            }
                        }
                    }
                    while (retry);
                }
                else
                    appNames.Add(toParentId, new List<NameWithID>());
                //
                // insert over toProvider
                //
                int cRetVal;
                if (overwriteId == -1)
                {
                    toProvider.OpenConnection();
                    // Only the first mapping of a source id is kept; the Add is guarded, so a
                    // repeated source id does not throw.
                    cRetVal = toProvider.AddNewExternalApplication(toParentId, (ExternalAppParams)p.Clone());
                    if (!appIDs.ContainsKey(oldAppId))
                        appIDs.Add(oldAppId, cRetVal);
                    toProvider.CloseConnection();
                    // With overwriteData the new name is not recorded, so later items match only
                    // names the target held before the copy, as in the folder copies.
                    if (!overwriteData)
                        ((List<NameWithID>)appNames[toParentId]).Add(new NameWithID(p.DisplayName, cRetVal));
                }
                else
                {
                    toProvider.OpenConnection();
                    // The update writes p itself, whose Id was rewritten above, under the existing
                    // target id.
                    toProvider.SetExternalApplication(overwriteId, p);
                    toProvider.CloseConnection();
                    cRetVal = overwriteId;
                }
            }

        }
        /// <summary>
        /// Depth-first copy of connection folders: each folder under fromParentId is inserted or
        /// overwritten under toParentId, then its subfolders and its connections are copied beneath
        /// the resulting id. Folder credential ids are rewritten through credIDs, so any mapping
        /// wanted must be in it before the call; appIDs and connNames are passed on to the
        /// connection copy.
        /// </summary>
        private static void CopySubFolders(IStoreProvider fromProvider, int fromParentId, IStoreProvider toProvider,
                                           int toParentId, Hashtable credIDs, Hashtable appIDs, 
                                           Hashtable credNames, Hashtable folderNames, Hashtable connNames, bool overwriteData, bool makePublic)
        {
            m_CurrTable = "Folders";
            fromProvider.OpenConnection();
            List<FolderParams> folderParams;
            folderParams = fromProvider.GetSubFolders(fromParentId, FolderTypes.ConnectionFolder);
            fromProvider.CloseConnection();
            // Adds this level's folder count to the running total; deeper levels add theirs as the
            // recursion reaches them.
            m_CopyFolders += folderParams.Count;
            int j = 0;
            foreach (FolderParams p in folderParams)
            {
                m_CurrRow = j++;
                m_CurrRowId = p.Id;
                m_CurrRowName = p.Name;
                // A folder's credentials id becomes its mapped target id, or 0 when the source id
                // was not copied; 0 stays 0.
                if (p.CredentialsId != 0)
                    p.CredentialsId = (credIDs.ContainsKey(p.CredentialsId) ? (int)credIDs[p.CredentialsId] : 0);
                //
                // test exists
                //
                int overwriteId = -1;
                // folderNames is keyed by target parent id; GetFolderNames may have prefilled it
                // from the target tree, and a parent without an entry gets an empty list in the
                // else branch.
                if (folderNames.ContainsKey(toParentId))
                {
                    List<NameWithID> names2 = (List<NameWithID>)folderNames[toParentId];
                    // Renaming always builds from oldName: with 'Servers' and 'Servers (1)'
                    // present, a new 'Servers' becomes 'Servers (1)', clashes again and ends as
                    // 'Servers (2)'.
                    string oldName = p.Name;
                    int i = 0;
                    bool retry;
                    do
                    {
                        retry = false;
                        foreach (NameWithID nn in names2)
                        {
                            if (nn.Name == p.Name)
                            {
                                // Overwriting picks the first folder with the same name; its id
                                // becomes the parent for the recursion below, so the copied
                                // subtree merges into the existing one.
                                if (overwriteData)
                                {
                                    overwriteId = nn.Id;
                                    break;
                                }
                                i++;
                                p.Name = oldName + " (" + i + ")";
                                retry = true;
                                break;
                            }
                        }
                    }
                    while (retry);
                }
                else
                    folderNames.Add(toParentId, new List<NameWithID>());
                //
                // insert over toProvider
                //
                int fRetVal;
                if (overwriteId == -1)
                { // insert
                    toProvider.OpenConnection();
                    // The provider receives a clone, and p keeps the source Id that the recursive
                    // calls below use to read this folder's children from fromProvider.
                    fRetVal = toProvider.AddNewFolder(toParentId, (FolderParams)p.Clone());
                    toProvider.CloseConnection();
                    // Overwriting matches only the names the target held before, so items of
                    // the same name copied here don't overwrite each other.
                    if (!overwriteData)
                        ((List<NameWithID>)folderNames[toParentId]).Add(new NameWithID(p.Name, fRetVal));
                }
                else
                { // set/update
                    toProvider.OpenConnection();
                    // The existing same-named folder is updated with p's data instead of a new one
                    // being inserted.
                    toProvider.SetFolder(overwriteId, p);
                    toProvider.CloseConnection();
                    fRetVal = overwriteId;
                }

                // Subfolders are copied before this folder's connections; both read the children
                // of source id p.Id and write under fRetVal, the inserted or overwritten target
                // folder.
                CopySubFolders(fromProvider, p.Id, toProvider, fRetVal, credIDs, appIDs, credNames, folderNames, connNames, overwriteData, makePublic);
                CopySubConnections(fromProvider, p.Id, toProvider, fRetVal, credIDs, appIDs, credNames, connNames, overwriteData, makePublic);
            }
        }
        /// <summary>
        /// Same depth-first scheme as CopySubFolders for credentials folders: each folder is
        /// inserted or overwritten by name, then its subfolders and its credentials are copied
        /// under the resulting id. The credentials themselves are added by CopySubCredentials,
        /// which fills credIDs.
        /// </summary>
        private static void CopySubCredFolders(IStoreProvider fromProvider, int fromParentId, IStoreProvider toProvider,
                                           int toParentId, Hashtable credIDs, Hashtable credNames, Hashtable folderNames, 
                                           Hashtable connNames, bool overwriteData, bool makePublic)
        {
            m_CurrTable = "CredFolders";
            fromProvider.OpenConnection();
            List<FolderParams> folderParams;
            folderParams = fromProvider.GetSubFolders(fromParentId, FolderTypes.CredFolder);
            fromProvider.CloseConnection();
            int j = 0;
            foreach (FolderParams p in folderParams)
            {
                m_CurrRow = j++;
                m_CurrRowId = p.Id;
                //
                // test exists
                //
                int overwriteId = -1;
                if (folderNames.ContainsKey(toParentId))
                {
                    List<NameWithID> names2 = (List<NameWithID>)folderNames[toParentId];
                    string oldName = p.Name;
                    int i = 0;
                    bool retry;
                    do
                    {
                        retry = false;
                        foreach (NameWithID nn in names2)
                        {
                            if (nn.Name == p.Name)
                            {
                                if (overwriteData)
                                {
                                    overwriteId = nn.Id;
                                    break;
                                }
                                i++;
                                p.Name = oldName + " (" + i + ")";
                                retry = true;
                                break;
                            }
                        }
                    }
                    while (retry);
                }
                else
                    folderNames.Add(toParentId, new List<NameWithID>());
                //
                // insert over toProvider
                //
                int fRetVal;
                if (overwriteId == -1)
                { // insert
                    toProvider.OpenConnection();
                    // The type is forced to CredFolder before cloning, so an inserted folder is
                    // stored as a credentials folder; the update path writes p without this
                    // change.
                    p.FolderType = FolderTypes.CredFolder;
                    fRetVal = toProvider.AddNewFolder(toParentId, (FolderParams)p.Clone());
                    toProvider.CloseConnection();
                    if (!overwriteData)
                        ((List<NameWithID>)folderNames[toParentId]).Add(new NameWithID(p.Name, fRetVal));
                }
                else
                { // set/update
                    toProvider.OpenConnection();
                    toProvider.SetFolder(overwriteId, p);
                    toProvider.CloseConnection();
                    fRetVal = overwriteId;
                }

                CopySubCredFolders(fromProvider, p.Id, toProvider, fRetVal, credIDs, credNames, folderNames, connNames, overwriteData, makePublic);
                // Nested credentials folders are copied before the credentials at this level.
                CopySubCredentials(fromProvider, p.Id, toProvider, fRetVal, credIDs);
            }
        }
        /// <summary>
        /// Application-folder version of the same scheme: insert or overwrite by name, then recurse
        /// into subfolders and copy each folder's applications through CopySubExtApps, which
        /// records their ids in appIDs.
        /// </summary>
        private static void CopySubAppFolders(IStoreProvider fromProvider, int fromParentId, IStoreProvider toProvider,
                                           int toParentId, Hashtable appIDs, Hashtable appNames, Hashtable folderNames, bool overwriteData)
        {
            m_CurrTable = "AppFolders";
            fromProvider.OpenConnection();
            List<FolderParams> folderParams;
            folderParams = fromProvider.GetSubFolders(fromParentId, FolderTypes.AppFolder);
            fromProvider.CloseConnection();
            int j = 0;
            foreach (FolderParams p in folderParams)
            {
                m_CurrRow = j++;
                m_CurrRowId = p.Id;
                m_CurrRowName = p.Name;
                //
                // test exists
                //
                int overwriteId = -1;
                if (folderNames.ContainsKey(toParentId))
                {
                    List<NameWithID> names2 = (List<NameWithID>)folderNames[toParentId];
                    string oldName = p.Name;
                    int i = 0;
                    bool retry;
                    do
                    {
                        retry = false;
                        foreach (NameWithID nn in names2)
                        {
                            if (nn.Name == p.Name)
                            {
                                if (overwriteData)
                                {
                                    overwriteId = nn.Id;
                                    break;
                                }
                                i++;
                                p.Name = oldName + " (" + i + ")";
                                retry = true;
                                break;
                            }
                        }
                    }
                    while (retry);
                }
                else
                    folderNames.Add(toParentId, new List<NameWithID>());
                //
                // insert over toProvider
                //
                int fRetVal;
                if (overwriteId == -1)
                { // insert
                    toProvider.OpenConnection();
                    // AppFolder is forced on inserts only; an overwritten folder is updated with p
                    // as it was read.
                    p.FolderType = FolderTypes.AppFolder;
                    fRetVal = toProvider.AddNewFolder(toParentId, (FolderParams)p.Clone());
                    toProvider.CloseConnection();
                    if (!overwriteData)
                        ((List<NameWithID>)folderNames[toParentId]).Add(new NameWithID(p.Name, fRetVal));
                }
                else
                { // set/update
                    toProvider.OpenConnection();
                    toProvider.SetFolder(overwriteId, p);
                    toProvider.CloseConnection();
                    fRetVal = overwriteId;
                }

                // Nested application folders are copied before the applications at this level, so
                // deeper applications are mapped first.
                CopySubAppFolders(fromProvider, p.Id, toProvider, fRetVal, appIDs, appNames, folderNames, overwriteData);
                CopySubExtApps(fromProvider, p.Id, toProvider, fRetVal, appIDs, appNames, overwriteData);
            }
        }
        /// <summary>
        /// Copies the connections directly in fromParentId into toParentId. Before writing, each
        /// credentials and application reference is rewritten through credIDs or appIDs, a name
        /// clash is resolved by overwrite or numbered rename, and makePublic clears the private
        /// flag.
        /// </summary>
        private static void CopySubConnections(IStoreProvider fromProvider, int fromParentId, IStoreProvider toProvider,
                                           int toParentId, Hashtable credIDs, Hashtable appIDs, Hashtable credNames, Hashtable connNames, bool overwriteData, bool makePublic)
        {
            m_CurrTable = "Connections";
            fromProvider.OpenConnection();
            List<ConnectionParams> cParams;
            cParams = fromProvider.GetSubConnections(fromParentId);
            // The count is taken while fromProvider is still open and added to the running total.
            m_CopyConnections += cParams.Count;
            fromProvider.CloseConnection();
            int j = 0;
            foreach (ConnectionParams p in cParams)
            {
                m_CurrRow = j++;
                m_CurrRowId = p.Id;
                m_CurrRowName = p.GeneralParams.ConnectionName;
                // A non-zero credentials id becomes its mapped target id, or 0 when unmapped; a
                // connection with no credentials id is switched to Inherit usage. Example: source
                // id 7 mapped to 42 becomes 42, while source id 9 with no entry becomes 0 and
                // keeps its usage.
                if (p.CredentialsParams.CredentialsId != 0)
                    p.CredentialsParams.CredentialsId = (credIDs.ContainsKey(p.CredentialsParams.CredentialsId) ? (int)credIDs[p.CredentialsParams.CredentialsId] : 0);
                else
                    p.CredentialsParams.CredentialsUsage = CredentialsUsage.Inherit;
                // Gateway credentials, proxy credentials and the pre, post and external
                // application ids follow the same rule: a non-zero id is mapped or zeroed, and 0
                // stays 0.
                if (p.RDPAdvancedParams.TSGCredentialsId != 0)
                    p.RDPAdvancedParams.TSGCredentialsId = (credIDs.ContainsKey(p.RDPAdvancedParams.TSGCredentialsId) ? (int)credIDs[p.RDPAdvancedParams.TSGCredentialsId] : 0);
                if (p.VNCParams.ProxyCredentialsId != 0)
                    p.VNCParams.ProxyCredentialsId = (credIDs.ContainsKey(p.VNCParams.ProxyCredentialsId) ? (int)credIDs[p.VNCParams.ProxyCredentialsId] : 0);
                if (p.GeneralParams.PreExtAppId != 0)
                    p.GeneralParams.PreExtAppId = (appIDs.ContainsKey(p.GeneralParams.PreExtAppId) ? (int)appIDs[p.GeneralParams.PreExtAppId] : 0);
                if (p.GeneralParams.PostExtAppId != 0)
                    p.GeneralParams.PostExtAppId = (appIDs.ContainsKey(p.GeneralParams.PostExtAppId) ? (int)appIDs[p.GeneralParams.PostExtAppId] : 0);
                if (p.ExtAppParams.ExternalAppId != 0)
                    p.ExtAppParams.ExternalAppId = (appIDs.ContainsKey(p.ExtAppParams.ExternalAppId) ? (int)appIDs[p.ExtAppParams.ExternalAppId] : 0);
                //
                // test exists
                //
                int overwriteId = -1;
                // Clash handling mirrors the folder copy but compares ConnectionName; e.g. 'Web'
                // with 'Web' and 'Web (1)' present becomes 'Web (2)'.
                if (connNames.ContainsKey(toParentId))
                {
                    List<NameWithID> names2 = (List<NameWithID>)connNames[toParentId];
                    string oldName = p.GeneralParams.ConnectionName;
                    int i = 0;
                    bool retry;
                    do
                    {
                        retry = false;
                        foreach (NameWithID nn in names2)
                        {
                            if (nn.Name == p.GeneralParams.ConnectionName)
                            {
                                if (overwriteData)
                                {
                                    overwriteId = nn.Id;
                                    break;
                                }
                                i++;
                                p.GeneralParams.ConnectionName = oldName + " (" + i + ")";
                                retry = true;
                                break;
                            }
                        }
                    }
                    while (retry);
                }
                else
                    connNames.Add(toParentId, new List<NameWithID>());

                // Applied after the name step and before both the insert and the update, so
                // overwritten connections are made public too.
                if (makePublic)
                    p.GeneralParams.Private = false;

                //
                // insert over toProvider
                //
                int cRetVal;
                if (overwriteId == -1)
                {
                    toProvider.OpenConnection();
                    cRetVal = toProvider.AddNewConnection(toParentId, (ConnectionParams)p.Clone());
                    toProvider.CloseConnection();
                    // An id of -1 from AddNewConnection records no name; with overwriteData no
                    // name is recorded either, so later items match only names the target held
                    // before.
                    if (cRetVal != -1 && !overwriteData)
                    {
                        ((List<NameWithID>)connNames[toParentId]).Add(new NameWithID(p.GeneralParams.ConnectionName, cRetVal));
                    }
                }
                else
                {
                    toProvider.OpenConnection();
                    // The update writes p directly under the existing id; no name bookkeeping is
                    // needed since the name already matched.
                    toProvider.SetConnection(overwriteId, p);
                    toProvider.CloseConnection();
                }
            }

        }

        /// <summary>
        /// Replaces everything in toProvider with fromProvider's content: roots are read from the
        /// source, the target is cleared and reinitialised with them, then credentials,
        /// applications, connection folders, connections and icons are copied in that order.
        /// Credentials and applications go first so credIDs and appIDs are complete when folders
        /// and connections rewrite their references. Every name table starts empty with
        /// overwriteData true, so nothing matches and copied names stay as they are.
        /// </summary>
        private static void CopyAll(IStoreProvider fromProvider, IStoreProvider toProvider)
        {
            // While the roots are read, an XML source is told to ignore errors for root folders;
            // the flag is reset once all three are read.
            if (fromProvider is XMLStoreProvider)
                ((XMLStoreProvider)fromProvider).IgnoreErrorOnRootFolders = true;
            fromProvider.OpenConnection();
            // Ids 0, -1 and -2 are the connection, credentials and application roots, the same
            // parent ids the copies below start from.
            FolderParams rootFolderParams = fromProvider.GetFolder(0);
            fromProvider.CloseConnection();
            fromProvider.OpenConnection();
            FolderParams rootCredFolderParams = fromProvider.GetFolder(-1);
            // A source without a credentials root gets one named from the resource string, stamped
            // with the current time and user.
            if (rootCredFolderParams == null)
            {
                rootCredFolderParams = new FolderParams();
                Assembly a = Assembly.Load("vRDResources");
                System.Resources.ResourceManager tmpRm = new System.Resources.ResourceManager("prileno.vRDResources.ModulResources", a);
                rootCredFolderParams.Name = tmpRm.GetString("RemoteDesktop.Credentials.Text");
                rootCredFolderParams.LastUpdate = DateTime.Now;
                rootCredFolderParams.LastUpdateBy = ConfigDb.CurrentUserName;
            }
            fromProvider.CloseConnection();
            fromProvider.OpenConnection();
            FolderParams rootAppFolderParams = fromProvider.GetFolder(-2);
            // Same fallback for a missing application root, with its own resource string.
            if (rootAppFolderParams == null)
            {
                rootAppFolderParams = new FolderParams();
                Assembly a = Assembly.Load("vRDResources");
                System.Resources.ResourceManager tmpRm = new System.Resources.ResourceManager("prileno.vRDResources.ModulResources", a);
                rootAppFolderParams.Name = tmpRm.GetString("RemoteDesktop.ExternalApps.Text");
                rootAppFolderParams.LastUpdate = DateTime.Now;
                rootAppFolderParams.LastUpdateBy = ConfigDb.CurrentUserName;
            }
            fromProvider.CloseConnection();
            if (fromProvider is XMLStoreProvider)
                ((XMLStoreProvider)fromProvider).IgnoreErrorOnRootFolders = false;

            toProvider.OpenConnection();
            // ClearAll gets false when the source is XML and true otherwise; what the flag
            // controls is decided by the provider.
            if (fromProvider is XMLStoreProvider)
                toProvider.ClearAll(false);
            else
                toProvider.ClearAll(true);
            toProvider.CloseConnection();

            // Runs before any child is added, so the copies below write under roots built from the
            // source's data.
            toProvider.Initialize(rootFolderParams, rootCredFolderParams, rootAppFolderParams);

            Hashtable credIDs = new Hashtable();
            Hashtable appIDs = new Hashtable();
            // Source caching is switched off before the first child is read.
            if (fromProvider.CacheProvider != null)
                fromProvider.CacheProvider.Caching = false;
            // Credentials folders and credentials are copied first and fill credIDs, which the
            // folder and connection copies read afterwards.
            CopySubCredFolders(fromProvider, -1,toProvider, -1, credIDs, new Hashtable(), new Hashtable(), new Hashtable(), true, false); CopySubCredentials(fromProvider, -1, toProvider, -1, credIDs);
            // Application folders and applications fill appIDs before connections need it for
            // their pre, post and external application ids.
            CopySubAppFolders(fromProvider, -2, toProvider, -2, appIDs, new Hashtable(), new Hashtable(), true); CopySubExtApps(fromProvider, -2, toProvider, -2, appIDs, new Hashtable(), true);
            CopySubFolders(fromProvider, 0, toProvider, 0, credIDs, appIDs, new Hashtable(), new Hashtable(), new Hashtable(), true, false); CopySubConnections(fromProvider, 0, toProvider, 0, credIDs, appIDs, new Hashtable(), new Hashtable(), true, false);
            // Icons are copied as one list after all items.
            CopyIcons(fromProvider, toProvider);
            //
            // assign new rootFolderCredentials 
            //
            rootFolderParams.CredentialsId = (credIDs.ContainsKey(rootFolderParams.CredentialsId) ? (int)credIDs[rootFolderParams.CredentialsId] : 0);
            toProvider.OpenConnection();
            toProvider.SetFolder(0, rootFolderParams);
            toProvider.CloseConnection();
        }

        /// <summary>
        /// Reads all icons from the source in one call and hands the whole list to the target's
        /// SetIcons.
        /// </summary>
        private static void CopyIcons(IStoreProvider fromProvider, IStoreProvider toProvider)
        {
            //
            // copy icons
            //
            fromProvider.OpenConnection();
            List<IconParams> icons = fromProvider.GetIcons();
            fromProvider.CloseConnection();
            toProvider.OpenConnection();
            toProvider.SetIcons(icons);
            toProvider.CloseConnection();
        }

        /// <summary>
        /// Copies the subtree under fromParentId into toParentId without clearing the target.
        /// Connection folders and the root use the connection copies, application folders and the
        /// application root use the application copies, and any other object type copies nothing.
        /// Target names are read first so that clashes rename or overwrite according to
        /// overwriteData.
        /// </summary>
        private static void CopyAll(IStoreProvider fromProvider, int fromParentId, ObjectTypes fromObjectType, IStoreProvider toProvider, int toParentId, bool overwriteData, bool makePublic)
        {
            if (fromProvider is XMLStoreProvider)
                ((XMLStoreProvider)fromProvider).IgnoreErrorOnRootFolders = true;
            // The counters restart at 0 for each partial copy.
            m_CopyConnections = 0;
            m_CopyFolders = 0;
            if (fromObjectType == ObjectTypes.ConnectionFolder ||
                fromObjectType == ObjectTypes.Root)
            {
                Hashtable credNames = new Hashtable();
                Hashtable folderNames = new Hashtable();
                Hashtable connNames = new Hashtable();
                //
                // get names
                //
                GetCredNames(toProvider, -1, credNames);
                // GetFolderNames walks the whole target subtree below toParentId and also fills
                // connNames for every folder it finds; GetConnNames then adds the connections
                // directly in toParentId.
                GetFolderNames(toProvider, toParentId, folderNames, connNames);
                GetConnNames(toProvider, toParentId, connNames);

                //
                // copy
                //
                Hashtable credIDs = new Hashtable();
                Hashtable appIDs = new Hashtable();
                CopySubFolders(fromProvider, fromParentId, toProvider, toParentId, credIDs, appIDs, credNames, folderNames, connNames, overwriteData, makePublic);
                CopySubConnections(fromProvider, fromParentId, toProvider, toParentId, credIDs, appIDs, credNames, connNames, overwriteData, makePublic);
            }
            else if (fromObjectType == ObjectTypes.AppFolder ||
                     fromObjectType == ObjectTypes.ExternalAppFolderRoot)
            {
                Hashtable folderNames = new Hashtable();
                Hashtable appNames = new Hashtable();
                //
                // get names
                //
                GetAppFolderNames(toProvider, toParentId, folderNames, appNames);
                GetExtAppNames(toProvider, toParentId, appNames);

                //
                // copy
                //
                Hashtable appIDs = new Hashtable();
                CopySubAppFolders(fromProvider, fromParentId, toProvider, toParentId, appIDs, appNames, folderNames, overwriteData);
                CopySubExtApps(fromProvider, fromParentId, toProvider, toParentId, appIDs, appNames, overwriteData);
            }
            // Resets the error flag set at the start for an XML source.
            if (fromProvider is XMLStoreProvider)
                ((XMLStoreProvider)fromProvider).IgnoreErrorOnRootFolders = false;
        }

        /// <summary>
        /// Stores the target's credentials list for toParentId only when it has entries; an empty
        /// folder gets its list later from the copy that first inserts there.
        /// </summary>
        private static void GetCredNames(IStoreProvider toProvider, int toParentId, Hashtable credNames)
        {
            toProvider.OpenConnection();
            List<CredentialsParams> subs = toProvider.GetSubCredentials(toParentId);
            toProvider.CloseConnection();
            if (subs != null && subs.Count > 0)
                credNames.Add(toParentId, subs);
        }
        /// <summary>
        /// Recursively records, for toParentId and every connection folder below it, the child
        /// folder names with ids and the connection names of each child folder. A parent with no
        /// child folders gets no entry.
        /// </summary>
        private static void GetFolderNames(IStoreProvider toProvider, int toParentId, Hashtable folderNames, Hashtable connNames)
        {
            toProvider.OpenConnection();
            List<FolderParams> subF = toProvider.GetSubFolders(toParentId, FolderTypes.ConnectionFolder);
            toProvider.CloseConnection();
            List<NameWithID> fwn = new List<NameWithID>();
            if (subF != null)
                foreach (FolderParams fp in subF)
                {
                    //
                    // folder names
                    //
                    fwn.Add(new NameWithID(fp.Name, fp.Id));
                    //
                    // subsub folder names
                    //
                    GetFolderNames(toProvider, fp.Id, folderNames, connNames);
                    // Each child's connections are listed after its whole subtree; the caller
                    // lists the connections of the starting folder itself.
                    GetConnNames(toProvider, fp.Id, connNames);
                }
            // Only non-empty lists are stored; Hashtable.Add throws if the key is already present.
            if (fwn.Count > 0)
                folderNames.Add(toParentId, fwn);
        }
        /// <summary>
        /// Application-folder counterpart of GetFolderNames, filling appNames for each child
        /// folder.
        /// </summary>
        private static void GetAppFolderNames(IStoreProvider toProvider, int toParentId, Hashtable folderNames, Hashtable appNames)
        {
            toProvider.OpenConnection();
            List<FolderParams> subF = toProvider.GetSubFolders(toParentId, FolderTypes.AppFolder);
            toProvider.CloseConnection();
            List<NameWithID> fwn = new List<NameWithID>();
            if (subF != null)
                foreach (FolderParams fp in subF)
                {
                    //
                    // folder names
                    //
                    fwn.Add(new NameWithID(fp.Name, fp.Id));
                    //
                    // subsub folder names
                    //
                    GetAppFolderNames(toProvider, fp.Id, folderNames, appNames);
                    // Each child's applications are listed after its subtree, keyed by the child's
                    // id.
                    GetExtAppNames(toProvider, fp.Id, appNames);
                }
            if (fwn.Count > 0)
                folderNames.Add(toParentId, fwn);
        }
        /// <summary>
        /// Lists the names and ids of the connections directly in toParentId, storing nothing when
        /// there are none.
        /// </summary>
        private static void GetConnNames(IStoreProvider toProvider, int toParentId, Hashtable connNames)
        {
            toProvider.OpenConnection();
            List<ConnectionParams> subC = toProvider.GetSubConnections(toParentId);
            toProvider.CloseConnection();
            List<NameWithID> fwn = new List<NameWithID>();
            if (subC != null)
                foreach (ConnectionParams fp in subC)
                {
                    //
                    // connection names
                    //
                    fwn.Add(new NameWithID(fp.GeneralParams.ConnectionName, fp.Id));
                }
            if (fwn.Count > 0)
                connNames.Add(toParentId, fwn);
        }

        /// <summary>
        /// Same for external applications, keyed by DisplayName, which is also the name
        /// CopySubExtApps compares.
        /// </summary>
        private static void GetExtAppNames(IStoreProvider toProvider, int toParentId, Hashtable appNames)
        {
            toProvider.OpenConnection();
            List<ExternalAppParams> subE = toProvider.GetSubExternalApps(toParentId);
            toProvider.CloseConnection();
            List<NameWithID> fwn = new List<NameWithID>();
            if (subE != null)
                foreach (ExternalAppParams fp in subE)
                {
                    //
                    // external app names
                    //
                    fwn.Add(new NameWithID(fp.DisplayName, fp.Id));
                }
            if (fwn.Count > 0)
                appNames.Add(toParentId, fwn);
        }

        /// <summary>
        /// Writes the store, or part of it, to an XML file and returns the provider's result.
        /// fromParentId -100 selects the full copy; any other value copies the subtree of that id
        /// as fromObjectType into the file with overwrite on and makePublic off.
        /// </summary>
        public static SPResult Export(int fromParentId, ObjectTypes fromObjectType, string fileName)
        {
            try
            {
                // An existing file is removed first so the export starts from an empty file;
                // File.Delete does not throw when the file is missing.
                System.IO.File.Delete(fileName);
                // The third argument is true only for the full export.
                XMLStoreProvider xsp = new XMLStoreProvider(fileName, true, (fromParentId == -100));
                // A failed open is returned as it is, before anything is copied.
                SPResult retval = xsp.OpenConnection();
                if (retval != SPResult.No_Error)
                    return retval;
                if (fromParentId == -100)
                    CopyAll(m_StoreProvider, xsp);
                else
                    CopyAll(m_StoreProvider, fromParentId, fromObjectType, xsp, -2, true, false);
                // The result of closing the file is the export result.
                return xsp.CloseConnection();
            }
            catch (Exception ex)
            {
                // The message appends the table, row, id and name last recorded by the copy
                // helpers to locate the failing item; the method then returns Fail.
                MessageHandler.ShowMessage(vRDCommonLib.Properties.Resources.MessageBox_Backup_Error +
                                           "\r\nDetails: " +
                                           "CurrTable: " + m_CurrTable + ", " +
                                           "CurrRow: " + m_CurrRow + ", " +
                                           "CurrID: " + m_CurrRowId + ", " +
                                           "CurrName: " + m_CurrRowName, MessageTypes.Error, ex, true, true);
                return SPResult.Fail;
            }
        }
        /// <summary>
        /// Reads an XML file into the main store. toParentId -100 replaces the whole store through
        /// the full copy; otherwise the file's connection tree (source parent 0) or, for
        /// application targets, its application tree (source parent -2) is merged under toParentId.
        /// </summary>
        public static SPResult Import(int toParentId, ObjectTypes parentObjectType, string fileName, 
                                      bool overwriteData, bool makePublic)
        {
            // The wait cursor is restored in finally on every exit path.
            Cursor.Current = Cursors.WaitCursor;
            try
            {
                // A file that isn't there can't be opened: the store stays as it is.
                if (!System.IO.File.Exists(fileName))
                    return SPResult.Fail_FileFormat;
                XMLStoreProvider xsp = new XMLStoreProvider(fileName, true, (toParentId == -100));
                // The caching flag is remembered, the cache emptied and caching switched off for
                // the copy; when the copy returns normally the cache is cleared again and the flag
                // restored.
                bool cache = m_StoreProvider.CacheProvider.Caching;
                m_StoreProvider.ClearCache();
                m_StoreProvider.CacheProvider.Caching = false;
                SPResult retval = xsp.OpenConnection();
                // A plain Fail when opening is reported as Fail_FileFormat; any other non-success
                // result is returned unchanged.
                if (retval == SPResult.Fail)
                    retval = SPResult.Fail_FileFormat;
                if (retval != SPResult.No_Error)
                    return retval;
                // The full path clears and rebuilds the main store from the file.
                if (toParentId == -100)
                    CopyAll(xsp, m_StoreProvider);
                else
                {
                    // destParentId is the source parent in the file: 0 for connection targets, -2
                    // for application targets.
                    int destParentId = 0;
                    if (parentObjectType == ObjectTypes.AppFolder ||
                        parentObjectType == ObjectTypes.ExternalAppFolderRoot)
                        destParentId = -2;
                    CopyAll(xsp, destParentId, parentObjectType, m_StoreProvider, toParentId, overwriteData, makePublic);
                }
                // Emptied again so reads after the import go to the provider instead of entries
                // cached before it.
                m_StoreProvider.ClearCache();
                m_StoreProvider.CacheProvider.Caching = cache;
                // The result of closing the file is the import result.
                return xsp.CloseConnection();
            }
            catch (Exception ex)
            {
                // Any exception is shown and reported as Fail_FileFormat.
                MessageHandler.ShowMessage("Error on importing data", MessageTypes.Error, ex, true, true);
                return SPResult.Fail_FileFormat;
            }
            finally
            {
                Cursor.Current = Cursors.Default;
            }
        }
        #endregion

        #region impex methods
        /// <summary>
        /// The indexer adds a new entry or replaces the id already stored for itemId.
        /// </summary>
        public static void SetExtendedImageId(int itemId, int extendedImageId)
        {
            m_ExtendedImageIds[itemId] = extendedImageId;
        }
        /// <summary>
        /// Returns 0 for an item with no entry.
        /// </summary>
        public static int GetExtendedImageId(int itemId)
        {
            if (!m_ExtendedImageIds.ContainsKey(itemId))
                return 0;
            return (int)m_ExtendedImageIds[itemId];
        }
        /// <summary>
        /// Removing an item that has no entry does nothing.
        /// </summary>
        public static void DeleteExtendedImageId(int itemId)
        {
            if (m_ExtendedImageIds.ContainsKey(itemId))
                m_ExtendedImageIds.Remove(itemId);
        }
        public static void DeleteAllExtendedImageIds()
        {
            m_ExtendedImageIds.Clear();
        }
        #endregion

        #region Properties

        /// <summary>
        /// Setting the provider here skips Initialize, so no root folders are built through this
        /// path.
        /// </summary>
        public static IStoreProvider StoreProvider
        {
            get { return m_StoreProvider; }
            set { m_StoreProvider = value; }
        }
        #endregion

        #region Store Services

        /// <summary>
        /// Registers each stored icon with five tree node types: connection, connection history,
        /// connection folder, application folder and external application. Each icon's 16 and 24
        /// pixel images are read once and added under the icon's Id to all five.
        /// </summary>
        public static void SetExtendedIconsForTreeview()
        {
            List<IconParams> iconParams = StoreProvider.GetIcons();
            NodeObjectTypeCollection nodeObject = ModuleAccessor.GetNodeObjectTypeCollection(TopicTypes.RemoteDektop);
            NodeObjectType ntConnection = nodeObject.GetItem(ObjectTypes.Connection);
            NodeObjectType ntConnectionHistory = nodeObject.GetItem(ObjectTypes.ConnectionHistory);
            NodeObjectType ntFolder = nodeObject.GetItem(ObjectTypes.ConnectionFolder);
            NodeObjectType ntAppFolder = nodeObject.GetItem(ObjectTypes.AppFolder);
            NodeObjectType ntApp = nodeObject.GetItem(ObjectTypes.ExternalApp);
            System.Drawing.Image i16, i24;
            foreach (IconParams i in iconParams)
            {
                i16 = i.GetImage16();
                i24 = i.GetImage24();
                ModuleAccessor.AddImageToNodeObjectType(ntConnection, nodeObject, i.Id, i16,
                                                             i24, true);
                ModuleAccessor.AddImageToNodeObjectType(ntFolder, nodeObject, i.Id, i16,
                                                             i24, true);
                ModuleAccessor.AddImageToNodeObjectType(ntAppFolder, nodeObject, i.Id, i16,
                                                             i24, true);
                ModuleAccessor.AddImageToNodeObjectType(ntApp, nodeObject, i.Id, i16,
                                                           i24, true);
                ModuleAccessor.AddImageToNodeObjectType(ntConnectionHistory, nodeObject, i.Id, i16,
                                                             i24, true);
            }
        }

        /// <summary>
        /// Forwards to the current provider; throws if none has been set.
        /// </summary>
        public static void ClearCache()
        {
            m_StoreProvider.ClearCache();
        }

        /// <summary>
        /// Copies into oldParams only the settings named in multiEditProperties, taking each from
        /// newParams; settings not named keep their old values, and names matching no check are
        /// ignored. The keys are fixed strings, several differing from the property they select,
        /// such as PersonalCredId for CredentialsId and RDPConnectToConsole for Console. Example: a
        /// list holding ServerName and RDPPort changes exactly those two values.
        /// </summary>
        public static void SetMultiEditConnectionParams(ConnectionParams oldParams, ConnectionParams newParams, List<string> multiEditProperties)
        {
            // General settings: server name, MAC address, board URL, description, place, sizing,
            // resolution, protocol, icon, pre and post application ids, monitor and tab colours.
            if (multiEditProperties.Contains("ServerName"))
            {
                oldParams.GeneralParams.ServerName = newParams.GeneralParams.ServerName;
            }
            if (multiEditProperties.Contains("MACAddress"))
            {
                oldParams.GeneralParams.MACAddress = newParams.GeneralParams.MACAddress;
            }
            if (multiEditProperties.Contains("MgmtBoardUrl"))
            {
                oldParams.GeneralParams.MgmtBoardUrl = newParams.GeneralParams.MgmtBoardUrl;
            }
            if (multiEditProperties.Contains("Description"))
            {
                oldParams.GeneralParams.Description = newParams.GeneralParams.Description;
            }
            if (multiEditProperties.Contains("ConnectionPlace"))
            {
                oldParams.GeneralParams.ConnectionPlace = newParams.GeneralParams.ConnectionPlace;
            }
            if (multiEditProperties.Contains("AutoSize"))
            {
                oldParams.GeneralParams.AutoSize = newParams.GeneralParams.AutoSize;
            }
            // ResolutionX and ResolutionY are separate keys, so one can change without the other,
            // and AutoSize is not adjusted with them.
            if (multiEditProperties.Contains("ResolutionX"))
            {
                oldParams.GeneralParams.ResolutionX = newParams.GeneralParams.ResolutionX;
            }
            if (multiEditProperties.Contains("ResolutionY"))
            {
                oldParams.GeneralParams.ResolutionY = newParams.GeneralParams.ResolutionY;
            }
            if (multiEditProperties.Contains("DefaultProtocol"))
            {
                oldParams.GeneralParams.DefaultProtocol = newParams.GeneralParams.DefaultProtocol;
            }
            if (multiEditProperties.Contains("IconId"))
            {
                oldParams.GeneralParams.IconId = newParams.GeneralParams.IconId;
            }
            if (multiEditProperties.Contains("PreExtAppId"))
            {
                oldParams.GeneralParams.PreExtAppId = newParams.GeneralParams.PreExtAppId;
            }
            if (multiEditProperties.Contains("PostExtAppId"))
            {
                oldParams.GeneralParams.PostExtAppId = newParams.GeneralParams.PostExtAppId;
            }
            if (multiEditProperties.Contains("Monitor"))
            {
                oldParams.GeneralParams.Monitor = newParams.GeneralParams.Monitor;
            }
            if (multiEditProperties.Contains("TabColorStyle"))
            {
                oldParams.GeneralParams.TabColorStyle = newParams.GeneralParams.TabColorStyle;
            }
            if (multiEditProperties.Contains("TabColor"))
            {
                oldParams.GeneralParams.TabColor = newParams.GeneralParams.TabColor;
            }
            // Security assignments are replaced as a whole: null copies null, otherwise a new list
            // of clones is built so oldParams does not share the list with newParams.
            if (multiEditProperties.Contains("SecurityAssignments"))
            {
                if (newParams.SecurityParams == null)
                {
                    oldParams.SecurityParams = null;
                }
                else
                {
                    oldParams.SecurityParams = new List<SecurityGroupAssignments>();
                    foreach (SecurityGroupAssignments s in newParams.SecurityParams)
                    {
                        oldParams.SecurityParams.Add((SecurityGroupAssignments)s.Clone());
                    }
                }
            }

            // Credentials: DefaultCredId, PersonalCredId (stored in CredentialsId) and the usage
            // mode are independent keys.
            if (multiEditProperties.Contains("DefaultCredId"))
            {
                oldParams.CredentialsParams.DefaultCredId = newParams.CredentialsParams.DefaultCredId;
            }
            if (multiEditProperties.Contains("PersonalCredId"))
            {
                oldParams.CredentialsParams.CredentialsId = newParams.CredentialsParams.CredentialsId;
            }
            if (multiEditProperties.Contains("CredentialsUsage"))
            {
                oldParams.CredentialsParams.CredentialsUsage = newParams.CredentialsParams.CredentialsUsage;
            }

            // RDP settings; RDPMultimon sets UseMultimon, RDPDisplayConnBar sets
            // DisplayConnectionBar and RDPReconnect sets ReconnectIfDropped.
            if (multiEditProperties.Contains("RDPPort"))
            {
                oldParams.RDPParams.Port = newParams.RDPParams.Port;
            }
            if (multiEditProperties.Contains("RDPConnectToConsole"))
            {
                oldParams.RDPParams.Console = newParams.RDPParams.Console;
            }
            if (multiEditProperties.Contains("RDPCompression"))
            {
                oldParams.RDPParams.Compression = newParams.RDPParams.Compression;
            }
            if (multiEditProperties.Contains("RDPMultimon"))
            {
                oldParams.RDPParams.UseMultimon = newParams.RDPParams.UseMultimon;
            }
            if (multiEditProperties.Contains("DisableCredSspSupport"))
            {
                oldParams.RDPParams.DisableCredSspSupport = newParams.RDPParams.DisableCredSspSupport;
            }
            if (multiEditProperties.Contains("RDPClipBoard"))
            {
                oldParams.RDPParams.ClipBoard = newParams.RDPParams.ClipBoard;
            }
            if (multiEditProperties.Contains("RDPPrinter"))
            {
                oldParams.RDPParams.Printer = newParams.RDPParams.Printer;
            }
            if (multiEditProperties.Contains("RDPSerial"))
            {
                oldParams.RDPParams.Serial = newParams.RDPParams.Serial;
            }
            if (multiEditProperties.Contains("RDPLocalDrives"))
            {
                oldParams.RDPParams.LocalDrives = newParams.RDPParams.LocalDrives;
            }
            if (multiEditProperties.Contains("RDPPlugAndPlayDevices"))
            {
                oldParams.RDPParams.PlugAndPlayDevices = newParams.RDPParams.PlugAndPlayDevices;
            }
            if (multiEditProperties.Contains("RDPSmartCard"))
            {
                oldParams.RDPParams.SmartCard = newParams.RDPParams.SmartCard;
            }
            if (multiEditProperties.Contains("RDPDisplayConnBar"))
            {
                oldParams.RDPParams.DisplayConnectionBar = newParams.RDPParams.DisplayConnectionBar;
            }
            if (multiEditProperties.Contains("RDPDesktopBackground"))
            {
                oldParams.RDPParams.DesktopBackground = newParams.RDPParams.DesktopBackground;
            }
            if (multiEditProperties.Contains("RDPWindowDrag"))
            {
                oldParams.RDPParams.WindowDrag = newParams.RDPParams.WindowDrag;
            }
            if (multiEditProperties.Contains("RDPThemes"))
            {
                oldParams.RDPParams.Themes = newParams.RDPParams.Themes;
            }
            if (multiEditProperties.Contains("RDPBitmapCaching"))
            {
                oldParams.RDPParams.BitmapCaching = newParams.RDPParams.BitmapCaching;
            }
            if (multiEditProperties.Contains("RDPReconnect"))
            {
                oldParams.RDPParams.ReconnectIfDropped = newParams.RDPParams.ReconnectIfDropped;
            }
            if (multiEditProperties.Contains("RDPDirectX"))
            {
                oldParams.RDPParams.DirectX = newParams.RDPParams.DirectX;
            }
            if (multiEditProperties.Contains("RDPEnableDesktopComposition"))
            {
                oldParams.RDPParams.EnableDesktopComposition = newParams.RDPParams.EnableDesktopComposition;
            }
            if (multiEditProperties.Contains("RDPSmartSizing"))
            {
                oldParams.RDPParams.SmartSizing = newParams.RDPParams.SmartSizing;
            }
            if (multiEditProperties.Contains("RDPEnableFontSmoothing"))
            {
                oldParams.RDPParams.EnableFontSmoothing = newParams.RDPParams.EnableFontSmoothing;
            }
            if (multiEditProperties.Contains("RDPRemoteAudioPlayback"))
            {
                oldParams.RDPParams.RemoteAudioPlayback = newParams.RDPParams.RemoteAudioPlayback;
            }
            if (multiEditProperties.Contains("RDPRemoteAudioRecording"))
            {
                oldParams.RDPParams.RemoteAudioRecording = newParams.RDPParams.RemoteAudioRecording;
            }
            if (multiEditProperties.Contains("RDPKeyboardMode"))
            {
                oldParams.RDPParams.KeyboardMode = newParams.RDPParams.KeyboardMode;
            }
            if (multiEditProperties.Contains("RDPColorDepth"))
            {
                oldParams.RDPParams.ColorDepth = newParams.RDPParams.ColorDepth;
            }

            // Gateway and advanced RDP settings; TSGCredId sets TSGCredentialsId and
            // RDPAuthentication sets AuthenticationLevel.
            if (multiEditProperties.Contains("TSGUsageMethod"))
            {
                oldParams.RDPAdvancedParams.TSGUsageMethod = newParams.RDPAdvancedParams.TSGUsageMethod;
            }
            if (multiEditProperties.Contains("TSGServerName"))
            {
                oldParams.RDPAdvancedParams.TSGServerName = newParams.RDPAdvancedParams.TSGServerName;
            }
            if (multiEditProperties.Contains("TSGBypass"))
            {
                oldParams.RDPAdvancedParams.TSGBypass = newParams.RDPAdvancedParams.TSGBypass;
            }
            if (multiEditProperties.Contains("TSGCredId"))
            {
                oldParams.RDPAdvancedParams.TSGCredentialsId = newParams.RDPAdvancedParams.TSGCredentialsId;
            }
            if (multiEditProperties.Contains("TSGCredMode"))
            {
                oldParams.RDPAdvancedParams.TSGCredMode = newParams.RDPAdvancedParams.TSGCredMode;
            }
            if (multiEditProperties.Contains("RDPAuthentication"))
            {
                oldParams.RDPAdvancedParams.AuthenticationLevel = newParams.RDPAdvancedParams.AuthenticationLevel;
            }
            if (multiEditProperties.Contains("RDPUseStartProgram"))
            {
                oldParams.RDPAdvancedParams.UseStartProgram = newParams.RDPAdvancedParams.UseStartProgram;
            }
            if (multiEditProperties.Contains("RDPStartProgram"))
            {
                oldParams.RDPAdvancedParams.StartProgram = newParams.RDPAdvancedParams.StartProgram;
            }
            if (multiEditProperties.Contains("RDPWorkDir"))
            {
                oldParams.RDPAdvancedParams.WorkDir = newParams.RDPAdvancedParams.WorkDir;
            }


            // ICA settings, each key being the property name with an ICA prefix except ICALPTPort
            // and ICACOMPort, which match LPTPort and COMPort.
            if (multiEditProperties.Contains("ICAPort"))
            {
                oldParams.ICAParams.Port = newParams.ICAParams.Port;
            }
            if (multiEditProperties.Contains("ICAEncryption"))
            {
                oldParams.ICAParams.Encryption = newParams.ICAParams.Encryption;
            }
            if (multiEditProperties.Contains("ICALocalDrives"))
            {
                oldParams.ICAParams.LocalDrives = newParams.ICAParams.LocalDrives;
            }
            if (multiEditProperties.Contains("ICAPrinter"))
            {
                oldParams.ICAParams.Printer = newParams.ICAParams.Printer;
            }
            if (multiEditProperties.Contains("ICALPTPort"))
            {
                oldParams.ICAParams.LPTPort = newParams.ICAParams.LPTPort;
            }
            if (multiEditProperties.Contains("ICACOMPort"))
            {
                oldParams.ICAParams.COMPort = newParams.ICAParams.COMPort;
            }
            if (multiEditProperties.Contains("ICASmartSizing"))
            {
                oldParams.ICAParams.SmartSizing = newParams.ICAParams.SmartSizing;
            }
            if (multiEditProperties.Contains("ICACompression"))
            {
                oldParams.ICAParams.Compression = newParams.ICAParams.Compression;
            }
            if (multiEditProperties.Contains("ICABitmapCaching"))
            {
                oldParams.ICAParams.BitmapCaching = newParams.ICAParams.BitmapCaching;
            }
            if (multiEditProperties.Contains("ICAQueue"))
            {
                oldParams.ICAParams.Queue = newParams.ICAParams.Queue;
            }
            if (multiEditProperties.Contains("ICASessionReliability"))
            {
                oldParams.ICAParams.SessionReliability = newParams.ICAParams.SessionReliability;
            }
            if (multiEditProperties.Contains("ICARemoteAudio"))
            {
                oldParams.ICAParams.RemoteAudio = newParams.ICAParams.RemoteAudio;
            }
            if (multiEditProperties.Contains("ICAColorDepth"))
            {
                oldParams.ICAParams.ColorDepth = newParams.ICAParams.ColorDepth;
            }

            // VNC settings; VNCProxyCredId sets ProxyCredentialsId, and the other keys use the
            // property name with a VNC prefix.
            if (multiEditProperties.Contains("VNCPort"))
            {
                oldParams.VNCParams.Port = newParams.VNCParams.Port;
            }
            if (multiEditProperties.Contains("VNCAuthentication"))
            {
                oldParams.VNCParams.Authentication = newParams.VNCParams.Authentication;
            }
            if (multiEditProperties.Contains("VNCEncoding"))
            {
                oldParams.VNCParams.Encoding = newParams.VNCParams.Encoding;
            }
            if (multiEditProperties.Contains("VNCCopyRect"))
            {
                oldParams.VNCParams.CopyRect = newParams.VNCParams.CopyRect;
            }
            if (multiEditProperties.Contains("VNCSharedConnection"))
            {
                oldParams.VNCParams.SharedConnection = newParams.VNCParams.SharedConnection;
            }
            if (multiEditProperties.Contains("VNCViewOnly"))
            {
                oldParams.VNCParams.ViewOnly = newParams.VNCParams.ViewOnly;
            }
            if (multiEditProperties.Contains("VNCCursor"))
            {
                oldParams.VNCParams.Cursor = newParams.VNCParams.Cursor;
            }
            if (multiEditProperties.Contains("VNCCursorShape"))
            {
                oldParams.VNCParams.CursorShape = newParams.VNCParams.CursorShape;
            }
            if (multiEditProperties.Contains("VNCAutoSizeMode"))
            {
                oldParams.VNCParams.AutoSizeMode = newParams.VNCParams.AutoSizeMode;
            }
            // Each compression switch and its value are separate keys, so a value can change
            // without touching its switch.
            if (multiEditProperties.Contains("VNCCustomCompression"))
            {
                oldParams.VNCParams.CustomCompression = newParams.VNCParams.CustomCompression;
            }
            if (multiEditProperties.Contains("VNCCustomCompressionValue"))
            {
                oldParams.VNCParams.CustomCompressionValue = newParams.VNCParams.CustomCompressionValue;
            }
            if (multiEditProperties.Contains("VNCJPEGCompression"))
            {
                oldParams.VNCParams.JPEGCompression = newParams.VNCParams.JPEGCompression;
            }
            if (multiEditProperties.Contains("VNCJPEGCompressionValue"))
            {
                oldParams.VNCParams.JPEGCompressionValue = newParams.VNCParams.JPEGCompressionValue;
            }
            if (multiEditProperties.Contains("VNCEnable8BitColor"))
            {
                oldParams.VNCParams.Enable8BitColor = newParams.VNCParams.Enable8BitColor;
            }
            if (multiEditProperties.Contains("VNCEmulate3Button"))
            {
                oldParams.VNCParams.Emulate3Button = newParams.VNCParams.Emulate3Button;
            }
            if (multiEditProperties.Contains("VNCSwapButtons"))
            {
                oldParams.VNCParams.SwapButtons = newParams.VNCParams.SwapButtons;
            }
            if (multiEditProperties.Contains("VNCClipboard"))
            {
                oldParams.VNCParams.Clipboard = newParams.VNCParams.Clipboard;
            }
            if (multiEditProperties.Contains("VNCProxyType"))
            {
                oldParams.VNCParams.ProxyType = newParams.VNCParams.ProxyType;
            }
            if (multiEditProperties.Contains("VNCProxyIP"))
            {
                oldParams.VNCParams.ProxyIP = newParams.VNCParams.ProxyIP;
            }
            if (multiEditProperties.Contains("VNCProxyPort"))
            {
                oldParams.VNCParams.ProxyPort = newParams.VNCParams.ProxyPort;
            }
            if (multiEditProperties.Contains("VNCProxyCredId"))
            {
                oldParams.VNCParams.ProxyCredentialsId = newParams.VNCParams.ProxyCredentialsId;
            }
            if (multiEditProperties.Contains("VNCDSMKeyStorage"))
            {
                oldParams.VNCParams.DSMKeyStorage = newParams.VNCParams.DSMKeyStorage;
            }
            if (multiEditProperties.Contains("VNCDSMKeyPath"))
            {
                oldParams.VNCParams.DSMKeyPath = newParams.VNCParams.DSMKeyPath;
            }
            if (multiEditProperties.Contains("VNCDSMKeyHex"))
            {
                oldParams.VNCParams.DSMKeyHex = newParams.VNCParams.DSMKeyHex;
            }
            

            // SSH and Telnet use the same key shapes for PuTTYSession and Port but write to their
            // own parameter groups.
            if (multiEditProperties.Contains("SSHPuTTYSession"))
            {
                oldParams.SSHParams.PuTTYSession = newParams.SSHParams.PuTTYSession;
            }
            if (multiEditProperties.Contains("SSHPort"))
            {
                oldParams.SSHParams.Port = newParams.SSHParams.Port;
            }
            if (multiEditProperties.Contains("SSHCompression"))
            {
                oldParams.SSHParams.Compression = newParams.SSHParams.Compression;
            }

            if (multiEditProperties.Contains("TelnetPuTTYSession"))
            {
                oldParams.TelnetParams.PuTTYSession = newParams.TelnetParams.PuTTYSession;
            }
            if (multiEditProperties.Contains("TelnetPort"))
            {
                oldParams.TelnetParams.Port = newParams.TelnetParams.Port;
            }

            // External application settings: ExtAppId sets ExternalAppId and ExtAppPort sets Port.
            if (multiEditProperties.Contains("ExtAppId"))
            {
                oldParams.ExtAppParams.ExternalAppId = newParams.ExtAppParams.ExternalAppId;
            }
            if (multiEditProperties.Contains("ExtAppPort"))
            {
                oldParams.ExtAppParams.Port = newParams.ExtAppParams.Port;
            }
        }
        #endregion
    }
}
