using System;

namespace PlugInVMware.DataObjects
{
    /// <summary>
    /// What a folder sync reads from the host: its hosts and clusters with their machines, or the machines by host.
    /// </summary>
    public enum SyncType
    {
        HostAndClusters,
        VMs
    }

    /// <summary>
    /// How a machine's connection is named and reached: by its name, or by its name and first IPv4 address.
    /// </summary>
    public enum SyncMapping
    {
        NameName,
        NameIPv4
    }

    /// <summary>
    /// What connections are matched on.
    /// </summary>
    public enum SyncField
    {
        Identifier,
        Name
    }

    /// <summary>
    /// Settings of a Hyper-V folder sync.
    /// </summary>
    public class HyperVSyncProperties : ICloneable
    {
        public string HyperVHost;
        public Guid CredId;
        public SyncType SyncType;
        public CloudAdminCommon.Helper.SyncOptions.SyncDeleteOptions DeleteOption;
        public DateTime LastSync = DateTime.MinValue;

        public object Clone()
        {
            return MemberwiseClone();
        }
    }

    /// <summary>
    /// A machine synced from a Hyper-V host: the sync folder, its console identifier and the host that runs it.
    /// </summary>
    public class HyperVMachineProperties : ICloneable
    {
        public Guid HyperVHostId = Guid.Empty;
        public string ConsoleIdentifier = string.Empty;
        public string HyperVRealHost = string.Empty;

        public object Clone()
        {
            return MemberwiseClone();
        }
    }
}
