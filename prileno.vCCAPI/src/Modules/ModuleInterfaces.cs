using System.Collections.Generic;
using System.Resources;
using System.Security.Principal;

namespace prileno.vCCAPI.Modules
{
    /// <summary>
    /// A module with its own database part.
    /// </summary>
    public interface IModuleInstall
    {
        /// <summary>
        /// Compares the installed database version with the module version.
        /// </summary>
        /// <param name="installedVersion">version in the database, empty if not installed</param>
        /// <returns>what has to be done</returns>
        InstallValidation CheckModuleVersion(string installedVersion);

        /// <summary>
        /// Installs or upgrades the database part of the module.
        /// </summary>
        bool InstallModule(string connectionString, string accessUser, string installedVersion, bool silent);
    }

    /// <summary>
    /// A module with its own change log texts.
    /// </summary>
    public interface IModuleChangeLogs
    {
        ResourceManager ChangeLogResources { get; }
    }

    /// <summary>
    /// A module that can tell if its data is in use.
    /// </summary>
    public interface IModuleIsInUse
    {
        bool IsInUse();
    }

    /// <summary>
    /// A module that initializes itself after loading.
    /// </summary>
    public interface IModuleInit
    {
        bool InitializeModule();
    }

    /// <summary>
    /// A module that is told when the desktop closes.
    /// </summary>
    public interface IModuleExit
    {
        bool ExitModule();
    }

    /// <summary>
    /// A module that is told when the license changes.
    /// </summary>
    public interface IModuleLicenseChange
    {
        bool LicenseChanged();
    }

    /// <summary>
    /// A module that is asked before one of its topics is selected.
    /// </summary>
    public interface IModuleTopicSelect
    {
        bool CanChangeToTopic(TopicTypes topicType);
    }

    /// <summary>
    /// A module that initializes a topic.
    /// </summary>
    public interface IModuleTopicInitialize
    {
        void InitializeTopic(TopicTypes topicType, ITopicTreeView currentTopic);
    }

    /// <summary>
    /// A module that is asked before a topic is left.
    /// </summary>
    public interface IModuleTopicLeave
    {
        bool LeaveTopic(TopicTypes topicType);
    }

    /// <summary>
    /// A module that is told when the logged on user changes.
    /// </summary>
    public interface IModuleChangeLoginUser
    {
        bool ChangeUserData(string userNew, IPrincipal princ, bool switchToStandalone);
    }

    /// <summary>
    /// A module that loads and saves its data around a change of the login password.
    /// </summary>
    public interface IModuleChangeLoginPwd
    {
        bool LoadDataBefore();

        void SaveDataAfter();
    }

    /// <summary>
    /// A module that can work offline.
    /// </summary>
    public interface IModuleOffline
    {
        void SwitchOfflineMode(bool offline);

        bool CanSwitchToOfflineMode();
    }

    /// <summary>
    /// A module that is told before a topic view refreshes.
    /// </summary>
    public interface IModuleRefreshView
    {
        void PreRefreshView(TopicTypes topicType);
    }

    /// <summary>
    /// A module that resets its user settings.
    /// </summary>
    public interface IModuleResetUserSettings
    {
        void ResetUserSettings();
    }

    /// <summary>
    /// A module that keeps the data items of its object types itself.
    /// </summary>
    public interface IModuleDynamicDataItems
    {
        List<ITreeNodeItem> GetDynamicDataItems(ObjectTypes objectType, ITreeNodeItem parentItem);

        bool UpdateDynamicDataItem(ITreeNodeItem dataItem);

        bool DeleteDynamicDataItem(ObjectTypes objectType, int dataItemId, string externalId);

        bool InsertDynamicDataItem(ITreeNodeItem newItem, object extensionObject, ref int newItemId, ref string newExtensionId);

        int GetObjectTypeAmount(ObjectTypes objectType);
    }

    /// <summary>
    /// A module that gives all its data items of a type.
    /// </summary>
    public interface IModuleDynamicDataItemsExtensions
    {
        List<ITreeNodeItem> GetAllDataItemsOfType(ObjectTypes type);
    }

    /// <summary>
    /// A module that gives the sub items of an item to delete.
    /// </summary>
    public interface IModuleDynamicDataItemsDelete
    {
        List<ITreeNodeItem> GetSubItemsWithoutSecurity(ITreeNodeItem deleteItem);
    }

    /// <summary>
    /// A module that loads the childs of an item when it is selected.
    /// </summary>
    public interface IModuleLoadChildsOnSelect
    {
        bool InitializeTreeNodeItem(ITreeNodeItem treeNodeItem);
    }

    /// <summary>
    /// A module that deletes an item with locked childs itself.
    /// </summary>
    public interface IModuleDeleteTreeNodeItem
    {
        bool DeleteTreeNodeItemWithLockChilds(ITreeNodeItem treeNodeItem);
    }
}
