namespace prileno.vCCAPI.TabPage
{
    /// <summary>
    /// Types of the tab pages shown in the detail panel. The module structure files
    /// give the ids of their tab pages.
    /// </summary>
    public enum TabPageTypes
    {
        None = 0,
        Clone,
        EditCustomItemData,
        EditCustomItemImageData,
        GeneralCustomItemImage,
        GeneralCustomItemReference,
        GeneralCustomItemText,
        NotificationApp,
        Notifications,
        OrderType,
        ReferencedItem,
        SelectCustomItemGrid,
        ServerDeployment,
        ServerDeploymentServers,
        TABPAGE_DP_QUOTA,
        TABPAGE_SP_QUOTA,
        TemplateTab,
        Variables,
        VarsApp,
        VersionTab,
    }

    /// <summary>
    /// Tab pages that a security role leaves visible for an object type.
    /// </summary>
    public enum TabPageSecurityTypes
    {
        All = 0,
        allow = All,
    }

    /// <summary>
    /// Extended kinds of tab pages.
    /// </summary>
    public enum TabPageExtendedTypes
    {
        None = 0,
        Reference,
        IntendedAction,
    }

    /// <summary>
    /// Results of a tab page when its item is saved.
    /// </summary>
    public enum SaveValidateResults
    {
        OK = 0,
        Success = OK,
        Successful = OK,
        RESULTS_OK = OK,
        Failed = 1,
        Fail = Failed,
        RESULTS_BAD_TEMPLATE = Failed,
        Unchanged = 2,
        NoSave = Unchanged,
        Save = 3,
    }
}
