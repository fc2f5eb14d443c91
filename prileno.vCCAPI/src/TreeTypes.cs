namespace prileno.vCCAPI
{
    /// <summary>
    /// Tab pages with a special meaning for the tree.
    /// </summary>
    public enum TabControlTypes
    {
        Link = 1,
        LinkRoleClient,
        GroupWorkflow,
        ReferenceToTemplateTreeNodeRoleClient,
        ReferenceToTemplateTreeNodeRoleServer,
        SubTreeChartPrint,
        ServerApprovalState,
        ClientApprovalState,
    }

    /// <summary>
    /// How the menu shows a locked item.
    /// </summary>
    public enum MenuDisplayType
    {
        Nothing = 0,
        Lock,
        Unlock,
    }

    /// <summary>
    /// Commands the tree executes on a new item.
    /// </summary>
    public enum ExecuteCommands
    {
        ACTIVATE_WDS = 1,
        START_VM,
        ACTIVATE_PVS,
    }

    /// <summary>
    /// Groups of tab pages.
    /// </summary>
    public enum DataItemGroup
    {
        CommonTabs = 0,
    }
}
