namespace prileno.vRDControls.TabPages
{
    /// <summary>
    /// Tags of the connection context menu items that are enabled by the state of the connection.
    /// </summary>
    public enum ContextMenuItemTags
    {
        Connect,
        ConnectRoot,
        ConnectAsRoot,
        ConnectWithProtocolsRoot,
        Disconnect,
        Reconnect,
        WakeOnLan
    }

    /// <summary>
    /// The items of the remote desktop tree that the notification area menu lists, by object
    /// type.
    /// </summary>
    public enum TreeNodeObjects
    {
        ConnectionGroup = prileno.vCCAPI.ObjectTypes.vRD_Connections_Root,
        ExtAppsGroup = prileno.vCCAPI.ObjectTypes.vRD_ExternalApplications_Root,
        Connection = prileno.vCCAPI.ObjectTypes.vRD_Connection,
        ExternalApp = prileno.vCCAPI.ObjectTypes.vRD_ExternalApplications
    }
}
