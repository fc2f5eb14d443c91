// Stand-in for an SCVMM server reached through PowerShell remoting: a small in-memory inventory (host group, hosts
// with volumes, a library server and share, logical and VM networks, VMs, a template, run-as accounts, operating
// systems, jobs) that the command text reads and changes. Servers are registered by ScvmmServers.Register or by the
// environment variable SCVMM_STANDIN="server;user;password".
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Management.Automation;

namespace ScvmmStandIn
{
    public static class ScvmmServers
    {
        private static readonly Dictionary<string, ScvmmServer> s_servers = new Dictionary<string, ScvmmServer>(StringComparer.OrdinalIgnoreCase);

        static ScvmmServers()
        {
            string setting = Environment.GetEnvironmentVariable("SCVMM_STANDIN");
            string[] parts = setting?.Split(';');
            if (parts != null && parts.Length == 3) Register(parts[0], parts[1], parts[2]);
        }

        /// <summary>Registers a server reachable under that name, with one account and a fresh inventory.</summary>
        public static ScvmmServer Register(string serverName, string userName, string password)
        {
            lock (s_servers)
            {
                var server = new ScvmmServer(serverName, userName, password);
                s_servers[serverName] = server;
                return server;
            }
        }

        internal static ScvmmServer Find(string serverName)
        {
            lock (s_servers) { return s_servers.TryGetValue(serverName ?? string.Empty, out ScvmmServer server) ? server : null; }
        }
    }

    /// <summary>One SCVMM server with its inventory.</summary>
    public sealed class ScvmmServer
    {
        private const string TypePrefix = "Microsoft.SystemCenter.VirtualMachineManager.";
        private readonly string m_userName, m_password;

        internal readonly PSObject Connection;
        internal readonly List<PSObject> Hosts = new List<PSObject>(), LibraryServers = new List<PSObject>(),
            LibraryShares = new List<PSObject>(), LogicalNetworks = new List<PSObject>(), VMNetworks = new List<PSObject>(), VMSubnets = new List<PSObject>(),
            VMs = new List<PSObject>(), Templates = new List<PSObject>(), HardwareProfiles = new List<PSObject>(), RunAsAccounts = new List<PSObject>(),
            OperatingSystems = new List<PSObject>(), Jobs = new List<PSObject>(), CPUTypes = new List<PSObject>(),
            CapabilityProfiles = new List<PSObject>();
        /// <summary>Hardware parts made with -JobGroup, waiting for the profile of that group.</summary>
        internal readonly Dictionary<string, List<PSObject>> JobGroups = new Dictionary<string, List<PSObject>>(StringComparer.OrdinalIgnoreCase);
        internal string ExecutionPolicy = "RemoteSigned";
        internal PSObject LastJob;
        private readonly Dictionary<PSObject, Action> m_pendingJobs = new Dictionary<PSObject, Action>();

        /// <summary>Seconds an asynchronous job runs before it completes.</summary>
        public static double JobSeconds { get; set; } = 3;

        internal ScvmmServer(string name, string userName, string password)
        {
            m_userName = userName;
            m_password = password;
            Connection = Entity("VMMServer", name).Set("FQDN", name).Set("ProductVersion", "10.19.1013.0");
            Seed();
        }

        internal string Name => Connection.ToString();

        internal bool Authenticate(string userName, string password) =>
            string.Equals(ShortUser(userName), ShortUser(m_userName), StringComparison.OrdinalIgnoreCase) && password == m_password;

        private static string ShortUser(string user) => user?.Substring(user.LastIndexOf('\\') + 1);

        internal PSObject Entity(string type, string name)
        {
            var entity = new PSObject();
            entity.TypeName = TypePrefix + type;
            entity.Set("Name", name).Set("ID", Guid.NewGuid()).Set("ObjectType", type).Set("ServerConnection", Connection);
            return entity;
        }

        #region Inventory

        /// <summary>
        /// The inventory is a fixed seed built in memory when the server is registered: two hosts,
        /// one library server, two VMs and one template. A real VMM server instead reports the
        /// hosts, library and machines it actually manages.
        /// </summary>
        private void Seed()
        {
            PSObject group = Entity("VMHostGroup", "All Hosts").Set("Path", "All Hosts");

            PSObject logical = Entity("LogicalNetwork", "Datacenter").Set("NetworkVirtualizationEnabled", false).Set("IsLogicalNetworkDefinitionIsolated", false);
            PSObject definition = Entity("LogicalNetworkDefinition", "Datacenter_0").Set("LogicalNetwork", logical).Set("VMHostGroups", new List<object> { group });
            logical.Set("LogicalNetworkDefinitions", new List<object> { definition });
            LogicalNetworks.Add(logical);
            PSObject vmNetwork = Entity("VMNetwork", "Production").Set("LogicalNetwork", logical).Set("IsolationType", "NoIsolation").Set("IsPrivateVlan", false);
            PSObject subnet = Entity("VMSubnet", "Production_0").Set("VMNetwork", vmNetwork).Set("SubnetVLans", new List<object>());
            vmNetwork.Set("VMSubnet", new List<object> { subnet });
            VMNetworks.Add(vmNetwork);
            VMSubnets.Add(subnet);

            foreach (string hostName in new[] { "HV01", "HV02" })
            {
                PSObject volume = Entity("VMHostVolume", "C:\\").Set("VolumeLabel", "System").Set("Capacity", 500UL << 30).Set("FreeSpace", 320UL << 30)
                    .Set("IsAvailableForPlacement", true).Set("IsSANMigrationPossible", false);
                PSObject host = Entity("VMHost", hostName).Set("ComputerName", hostName).Set("FullyQualifiedDomainName", hostName.ToLowerInvariant() + ".contoso.local")
                    .Set("OverallState", "OK").Set("VirtualizationPlatform", "HyperV").Set("SupportsLiveMigration", true).Set("VMHostGroup", group)
                    .Set("DiskVolumes", new List<object> { volume }).Set("VMPaths", new List<object> { "C:\\ProgramData\\Microsoft\\Windows\\Hyper-V" })
                    .Set("TotalStorageCapacity", 500UL << 30).Set("AvailableStorageCapacity", 320UL << 30).Set("UsedStorageCapacity", 180UL << 30)
                    .Set("LocalStorageTotalCapacity", 500UL << 30).Set("LocalStorageAvailableCapacity", 320UL << 30)
                    .Set("VirtualServerState", "Running").Set("MinimumMemoryPerVM", 32).Set("MaximumMemoryPerVM", 1048576).Set("SuggestedMaximumMemoryPerVM", 28672)
                    .Set("LogicalNetworks", new List<object> { logical }).Set("VMs", new List<object>());
                volume.Set("VMHost", host);
                Hosts.Add(host);
            }

            PSObject library = Entity("LibraryServer", "LIB01").Set("ComputerName", "LIB01").Set("FQDN", "lib01.contoso.local");
            LibraryServers.Add(library);
            LibraryShares.Add(Entity("LibraryShare", "MSSCVMMLibrary").Set("LibraryServer", library).Set("Path", "\\\\lib01.contoso.local\\MSSCVMMLibrary"));

            foreach (string os in new[] { "Windows Server 2019 Datacenter", "Ubuntu Linux 18.04 (64 bit)" })
                OperatingSystems.Add(Entity("OperatingSystem", os).Set("Architecture", "amd64").Set("Edition", os).Set("Version", "10.0")
                    .Set("IsWindows", os.StartsWith("Windows")).Set("Description", os));
            RunAsAccounts.Add(Entity("RunAsAccount", "Domain Admin").Set("UserName", "CONTOSO\\vmmadmin").Set("Description", "Domain join account").Set("Enabled", true));

            AddVM("web01", Hosts[0], "Running", VMNetworks[0]);
            AddVM("db01", Hosts[1], "PowerOff", VMNetworks[0]);

            CPUTypes.Add(Entity("CPUType", "3.60 GHz Xeon (2 cores)"));
            CapabilityProfiles.Add(Entity("CapabilityProfile", "Hyper-V"));
            PSObject profile = Entity("HardwareProfile", "Standard 2 CPU").Set("CPUCount", 2).Set("Memory", 4096).Set("Generation", 2);
            HardwareProfiles.Add(profile);
            PSObject template = Entity("VMTemplate", "W2019-Template").Set("ObjectType", "Template").Set("ComputerName", "*").Set("CPUCount", 2).Set("Memory", 4096).Set("Generation", 2)
                .Set("Description", "Windows Server 2019").Set("HasVMAdditions", true).Set("IsCustomizable", false).Set("Status", "Normal")
                .Set("OperatingSystem", OperatingSystems[0]).Set("HardwareProfile", profile).Set("LibraryServer", library)
                .Set("VirtualNetworkAdapters", new List<object> { Adapter(VMNetworks[0]) })
                .Set("VirtualHardDisks", new List<object> { Disk("W2019.vhdx", null, library) });
            Templates.Add(template);
        }

        internal PSObject Adapter(PSObject vmNetwork) =>
            Entity("VirtualNetworkAdapter", "Network Adapter").Set("VirtualNetworkAdapterType", "Synthetic").Set("MACAddressType", "Dynamic")
                .Set("MACAddress", "00:15:5D:" + string.Join(":", Guid.NewGuid().ToByteArray().Take(3).Select(b => b.ToString("X2"))))
                .Set("VMNetwork", vmNetwork).Set("LogicalNetwork", vmNetwork?.Get("LogicalNetwork")).Set("SlotID", 0).Set("VLanEnabled", false);

        internal PSObject Disk(string name, PSObject host, PSObject library)
        {
            PSObject volume = host == null ? null : ((IEnumerable)host.Get("DiskVolumes")).Cast<PSObject>().First();
            PSObject disk = Entity("VirtualHardDisk", name).Set("Location", (host != null ? "C:\\ProgramData\\Microsoft\\Windows\\Hyper-V\\" : "\\\\lib01\\MSSCVMMLibrary\\") + name)
                .Set("MaximumSize", 40UL << 30).Set("Size", 9UL << 30).Set("VHDType", "DynamicallyExpanding").Set("VHDFormatType", "VHDX")
                .Set("HostType", host != null ? "VMHost" : "LibraryServer").Set("HostName", (host ?? library)?.ToString());
            if (volume != null) disk.Set("HostVolume", volume.ToString()).Set("HostVolumeId", volume.Get("ID"));
            if (library != null) { PSObject share = LibraryShares.FirstOrDefault(); disk.Set("LibraryShareName", share?.ToString()).Set("LibraryShareId", share?.Get("ID")); }
            return disk;
        }

        internal PSObject AddVM(string name, PSObject host, string status, PSObject vmNetwork)
        {
            PSObject vm = Entity("VM", name).Set("ComputerName", name).Set("CPUCount", 2).Set("Memory", 4096).Set("Generation", 2).Set("Description", string.Empty)
                .Set("HasVMAdditions", true).Set("VMAddition", "6.3.9600.16384").Set("VMId", Guid.NewGuid().ToString().ToUpperInvariant())
                .Set("OperatingSystem", OperatingSystems[0]).Set("Status", status).Set("StatusString", status)
                .Set("VirtualNetworkAdapters", new List<object> { Adapter(vmNetwork) }).Set("VirtualHardDisks", new List<object> { Disk(name + ".vhdx", host, null) })
                .Set("TotalSize", 9UL << 30).Set("PerfMemory", status == "Running" ? 4096 : 0).Set("PerfCPUUtilization", 0);
            PlaceVM(vm, host);
            VMs.Add(vm);
            return vm;
        }

        /// <summary>Adds a virtual machine on the first host in the state another client of the server left it in (e.g. "MigrationFailed").</summary>
        public void AddVirtualMachine(string name, string status) => AddVM(name, Hosts[0], status, VMNetworks[0]);

        internal void PlaceVM(PSObject vm, PSObject host)
        {
            vm.Set("VMHost", host).Set("HostName", host.ToString()).Set("HostId", host.Get("ID")).Set("HostType", "VMHost")
              .Set("Location", "C:\\ProgramData\\Microsoft\\Windows\\Hyper-V\\" + vm);
            ((List<object>)host.Get("VMs")).Add(vm);
        }

        internal void MoveVM(PSObject vm, PSObject host, string path)
        {
            ((List<object>)ScriptEngine.Member(vm.Get("VMHost"), "VMs"))?.Remove(vm);
            PlaceVM(vm, host);
            if (!string.IsNullOrEmpty(path)) vm.Set("Location", path.TrimEnd('\\') + "\\" + vm);
        }

        #endregion

        #region Jobs

        /// <summary>Starts a job; an asynchronous one completes on its own after JobSeconds, a synchronous one at once.</summary>
        internal PSObject StartJob(string cmdlet, string name, PSObject target, bool asynchronous, Action work)
        {
            PSObject job = Entity("Job", name).Set("CmdletName", cmdlet).Set("Description", name).Set("Status", "Running").Set("StatusString", "Running")
                .Set("Progress", "0 %").Set("ProgressValue", 0).Set("StartTime", DateTime.Now).Set("EndTime", null).Set("Owner", m_userName)
                .Set("IsCompleted", false).Set("IsStoppable", true).Set("IsRestartable", false).Set("IsVisible", true)
                .Set("Target", target?.ToString()).Set("TargetObjectID", target?.Get("ID")).Set("TargetObjectType", target?.Get("ObjectType"))
                .Set("ResultName", target?.ToString()).Set("ResultObjectID", target?.Get("ID")).Set("ResultObjectType", target?.Get("ObjectType"))
                .Set("Steps", new List<object>()).Set("AdditionalMessages", new List<object>())
                .Set("ErrorInfo", Entity("ErrorInfo", "Success (0)").Set("Code", "Success").Set("IsSuccess", true).Set("DisplayableErrorCode", 0));
            Jobs.Add(job);
            LastJob = job;
            // An asynchronous job here finishes after the fixed JobSeconds, whatever the work is.
            // Its work delegate runs only at that moment, either from the delayed task or from
            // AdvanceJobs. In SCVMM, the job runs on the server for as long as the operation
            // takes, and its progress moves in steps.
            if (asynchronous)
            {
                m_pendingJobs[job] = work;
                System.Threading.Tasks.Task.Delay(TimeSpan.FromSeconds(JobSeconds)).ContinueWith(_ => { lock (this) { if (m_pendingJobs.Remove(job)) Finish(job, work); } });
            }
            else Finish(job, work);
            return job;
        }

        private void Finish(PSObject job, Action work)
        {
            try
            {
                work?.Invoke();
                job.Set("Status", "Completed").Set("StatusString", "Completed");
            }
            catch (Exception ex)
            {
                // Any exception thrown by the work fails the job with the single code 1700 and the
                // exception message as the problem. SCVMM instead reports an error code and
                // recommended action specific to the failure.
                job.Set("Status", "Failed").Set("StatusString", "Failed")
                   .Set("ErrorInfo", Entity("ErrorInfo", "Error").Set("Problem", ex.Message).Set("RecommendedAction", "Check the state of the object and try again.")
                   .Set("ErrorCodeString", "1700").Set("DisplayableErrorCode", 1700));
            }
            job.Set("Progress", "100 %").Set("ProgressValue", 100).Set("EndTime", DateTime.Now).Set("IsCompleted", true).Set("IsStoppable", false);
        }

        /// <summary>Completes the asynchronous jobs whose time has come.</summary>
        internal void AdvanceJobs()
        {
            foreach (var pending in m_pendingJobs.ToList())
            {
                if ((DateTime.Now - (DateTime)pending.Key.Get("StartTime")).TotalSeconds < JobSeconds) continue;
                m_pendingJobs.Remove(pending.Key);
                Finish(pending.Key, pending.Value);
            }
        }

        internal bool Cancel(PSObject job)
        {
            if (!m_pendingJobs.Remove(job)) return false;
            job.Set("Status", "Canceled").Set("StatusString", "Canceled").Set("EndTime", DateTime.Now).Set("IsCompleted", true).Set("IsStoppable", false);
            return true;
        }

        #endregion
    }
}
