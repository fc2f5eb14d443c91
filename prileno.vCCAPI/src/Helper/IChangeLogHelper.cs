namespace prileno.vCCAPI.Helper
{
    /// <summary>
    /// Writes the change log.
    /// </summary>
    public interface IChangeLogHelper
    {
        /// <summary>
        /// Writes a change that is not bound to an item.
        /// </summary>
        /// <param name="topicType">topic of the change</param>
        /// <param name="moduleType">module of the change</param>
        /// <param name="action">what was done</param>
        /// <param name="resourceKey">key of the change log text</param>
        /// <param name="details">values for the text, separated by '|'</param>
        void InsertChangeLog(TopicTypes topicType, Modules.ModuleTypes moduleType, ChangeLogActions action, string resourceKey, string details);

        /// <summary>
        /// Writes a change of an item given by its id.
        /// </summary>
        void InsertChangeLog(int itemId, TopicTypes topicType, Modules.ModuleTypes moduleType, ChangeLogActions action, string resourceKey, string details);

        /// <summary>
        /// Writes a change of an item given by its name.
        /// </summary>
        void InsertChangeLog(string itemName, TopicTypes topicType, Modules.ModuleTypes moduleType, ChangeLogActions action, string resourceKey, string details);

        /// <summary>
        /// Writes a change of an item with all its data.
        /// </summary>
        void InsertChangeLog(int itemId, string itemName, int objectType, string externalId, TopicTypes topicType, Modules.ModuleTypes moduleType, ChangeLogActions action, string resourceKey, string details);
    }

    /// <summary>
    /// What a change log entry tells was done. A name that stands beside another with
    /// the same value is a second name of that action.
    /// </summary>
    public enum ChangeLogActions
    {
        Add,
        AddItem = Add,
        Create = Add,
        Insert = Add,
        TREENODEITEMNEW = Add,
        Update,
        Change = Update,
        Changed = Update,
        Edit = Update,
        ValueChanged = Update,
        Delete,
        Remove = Delete,
        Rename,
        Move,
        Copy,
        ChangeSubType,
        Import,
        Export,
        Backup,
        Restore,
        Preferences,
        Security,
        SyncAction,
        TreeView,
        Execute,
        Start,
        Stop,
        Reset,
        Reboot,
        Shutdown,
        Logon,
        Logoff,
        Logoff2 = Logoff,
        SendMsg2,
        WakeOnLan,
        CancelCloneVM,
    }
}
