using prileno.vCCAPI;

namespace prileno.vRDCommonLib.Params
{
    /// <summary>
    /// What the console and the power actions of a virtual machine connection need: the sync
    /// settings of its ESX folder (server and credentials), the connection and its tree item.
    /// </summary>
    public class ESXConsoleParam
    {
        public FolderSyncParams SyncParams;
        public ConnectionParams ConnectionParams;
        public ITreeNodeItem TreeNodeItem;
    }
}
