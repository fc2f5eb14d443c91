using System;
using System.Collections.Generic;
using prileno.vCCAPI;
using prileno.vRDCommonLib.Params;
using prileno.vRDCommonLib.Providers;

namespace prileno.vRDCommonLib.Interfaces
{
    /// <summary>
    /// A store of the module's connections, credentials, folders and external applications.
    /// Root folder ids: 0 connections, -1 credentials, -2 external applications.
    /// </summary>
    public interface IStoreProvider
    {
        SPResult OpenConnection();
        SPResult CloseConnection();
        void Initialize(FolderParams rootFolderParams, FolderParams rootCredFolderParams, FolderParams rootAppFolderParams);

        CacheProvider CacheProvider { get; }
        /// <summary>
        /// While set, GetSubCredentials returns every credentials set of the user.
        /// </summary>
        bool GetAllCredentialsForPwdChange { set; }

        int AddNewConnection(int parentItemId, ConnectionParams connParams);
        int AddNewCredential(int parentItemId, CredentialsParams credsParams);
        int AddNewFolder(int parentItemId, FolderParams folderParams);
        int AddNewExternalApplication(int parentItemId, ExternalAppParams exAppParams);

        void SetConnection(int itemId, ConnectionParams connParams);
        void SetCredentials(int itemId, CredentialsParams credsParams);
        void SetFolder(int itemId, FolderParams folderParams);
        void SetExternalApplication(int itemId, ExternalAppParams exAppParams);
        void SetAllCredentials(List<CredentialsParams> creds);

        void DeleteConnection(int itemId);
        void DeleteCredentials(int itemId);
        void DeleteFolder(int itemId);
        void DeleteExternalApplication(int itemId);

        ConnectionParams GetConnection(int itemId);
        ConnectionParams GetConnection(int itemId, bool loadStructureDataOnly);
        CredentialsParams GetCredentials(int itemId);
        FolderParams GetFolder(int itemId);
        FolderParams GetFolder(int itemId, bool loadStructureDataOnly);
        ExternalAppParams GetExternalApplication(int itemId);

        List<ConnectionParams> GetSubConnections(int parentItemId);
        List<ConnectionParams> GetSubConnections(int parentItemId, bool loadStructureDataOnly);
        List<CredentialsParams> GetSubCredentials(int parentItemId);
        List<FolderParams> GetSubFolders(int parentItemId, FolderTypes folderType);
        List<ExternalAppParams> GetSubExternalApps(int parentItemId);

        ConnectionParams GetDefaultConnection();
        int SetDefaultConnection(ConnectionParams connParams);

        int GetCredentialsUsedByHost(ConnectionParams connParam);
        int GetCredentialsUsedByHost(FolderParams folderParams);
        int GetCredentialsUsedByHost(int itemId, bool isConnection);
        List<int> GetConnectionsOfCredentials(int credentialsId);
        List<int> GetInheritedSubConnections(int parentItemId);
        bool HasFolderPrivateCredsFromOtherUser(int parentItemId);

        int GetItemOrderNum(int itemId, ObjectTypes itemType);
        void SetIndexTableOrderNum(int itemId, int orderNum, ObjectTypes objectType);
        void SetIndexTableSort(int itemId, bool sortAlpha);
        void SetSortingInCache(ObjectTypes parentType, int parentId, bool sorted);
        void InheritTabColor(int parentId, FolderTypes type, string tabColor);
        void MoveItem(int itemId, int parentItemId, ObjectTypes itemType, ObjectTypes parentObjectType);

        List<IconParams> GetIcons();
        void SetIcons(List<IconParams> icons);

        void ClearCache();
        void ClearAll(bool includeSecurityGroups);
        void ClearHistory(int maxItems, DateTime olderThanDate);
        int GetNumberOfObjects(string type);
    }
}
