// Stand-in for a VMware vSphere server: a small in-memory inventory (a datacenter with VM, template and host folders,
// a cluster with one host (AddHost adds more) and its resource pool, a datastore, a network, two VMs and a template) that the property
// collector walks and the virtual machine calls change. Servers are registered by VSphereServers.Register or by the
// environment variable VSPHERE_STANDIN="server;user;password".
using System;
using System.Collections.Generic;
using System.Linq;

namespace Vim25Api.StandIn
{
    public static class VSphereServers
    {
        private static readonly Dictionary<string, VSphereServer> s_servers = new Dictionary<string, VSphereServer>(StringComparer.OrdinalIgnoreCase);

        static VSphereServers()
        {
            string[] parts = Environment.GetEnvironmentVariable("VSPHERE_STANDIN")?.Split(';');
            if (parts != null && parts.Length == 3) Register(parts[0], parts[1], parts[2]);
        }

        /// <summary>Registers a server reachable under that name, with one account and a fresh inventory.</summary>
        public static VSphereServer Register(string serverName, string userName, string password)
        {
            lock (s_servers) return s_servers[serverName] = new VSphereServer(userName, password);
        }

        internal static VSphereServer Find(string serverName)
        {
            lock (s_servers) return s_servers.TryGetValue(serverName, out VSphereServer server) ? server : null;
        }
    }

    /// <summary>A managed object: its reference and its properties by path.</summary>
    internal sealed class ManagedObject
    {
        internal readonly ManagedObjectReference Ref;
        internal readonly Dictionary<string, object> Properties = new Dictionary<string, object>();
        internal ManagedObject(string type, string value) { Ref = new ManagedObjectReference(type, value); }

        internal object this[string path]
        {
            get => Properties.TryGetValue(path, out object value) ? value : null;
            set => Properties[path] = value;
        }

        internal VirtualMachinePowerState PowerState => (VirtualMachinePowerState)this["runtime.powerState"];

        /// <summary>
        /// Tools turn to toolsOk as soon as the machine powers on, whereas on a real server the
        /// tools report running only after the guest has booted. Templates and starting states
        /// outside from throw InvalidOperationException, and a task records only its message.
        /// </summary>
        internal void SetPower(VirtualMachinePowerState target, params VirtualMachinePowerState[] from)
        {
            if (true.Equals(this["config.template"])) throw new InvalidOperationException("The operation is not supported on a template.");
            if (!from.Contains(PowerState)) throw new InvalidOperationException($"The attempted operation cannot be performed in the current state ({PowerState}).");
            this["runtime.powerState"] = target;
            this["guest.toolsStatus"] = target == VirtualMachinePowerState.poweredOn ? VirtualMachineToolsStatus.toolsOk : VirtualMachineToolsStatus.toolsNotRunning;
        }

        /// <summary>
        /// A shutdown powers the machine off before returning, while the real ShutdownGuest returns
        /// at once and the power state changes only when the guest has shut down. A reboot checks
        /// the state and changes nothing.
        /// </summary>
        internal void GuestOperation(bool shutdown)
        {
            if (PowerState != VirtualMachinePowerState.poweredOn || !VirtualMachineToolsStatus.toolsOk.Equals(this["guest.toolsStatus"]))
                throw VimService.Fault("Cannot complete operation because VMware Tools is not running in this virtual machine.", "ToolsUnavailable");
            if (shutdown) SetPower(VirtualMachinePowerState.poweredOff, VirtualMachinePowerState.poweredOn);
        }

        internal void MarkAsTemplate(bool template, ManagedObjectReference pool = null, ManagedObjectReference host = null)
        {
            if (template && PowerState != VirtualMachinePowerState.poweredOff)
                throw VimService.Fault($"The attempted operation cannot be performed in the current state ({PowerState}).", "InvalidPowerState");
            if (!template && (pool == null || !true.Equals(this["config.template"])))
                throw VimService.Fault("A specified parameter was not correct: pool", "InvalidArgument");
            this["config.template"] = template;
            this["resourcePool"] = pool;
            if (host != null) this["runtime.host"] = host;
        }
    }

    public sealed class VSphereServer
    {
        private readonly string m_userName, m_password;
        private readonly Dictionary<string, ManagedObject> m_objects = new Dictionary<string, ManagedObject>();
        private readonly Dictionary<string, Action> m_pendingTasks = new Dictionary<string, Action>();
        private int m_nextId = 100;
        internal readonly ServiceContent Content;

        /// <summary>Seconds a task runs before it completes.</summary>
        public static double TaskSeconds { get; set; } = 3;

        internal VSphereServer(string userName, string password)
        {
            m_userName = userName;
            m_password = password;
            Content = new ServiceContent
            {
                rootFolder = new ManagedObjectReference("Folder", "group-d1"),
                propertyCollector = new ManagedObjectReference("PropertyCollector", "propertyCollector"),
                sessionManager = new ManagedObjectReference("SessionManager", "SessionManager"),
                taskManager = new ManagedObjectReference("TaskManager", "TaskManager"),
            };
            Seed();
        }

        internal bool Authenticate(string userName, string password) =>
            string.Equals(userName, m_userName, StringComparison.OrdinalIgnoreCase) && password == m_password;

        #region Inventory

        private ManagedObject Add(string type, string value, string name, ManagedObject parent)
        {
            var mo = new ManagedObject(type, value);
            mo["name"] = name;
            mo["parent"] = parent?.Ref;
            m_objects[value] = mo;
            return mo;
        }

        private static void Append(ManagedObject owner, string path, ManagedObjectReference child) =>
            owner[path] = ((ManagedObjectReference[])owner[path] ?? new ManagedObjectReference[0]).Concat(new[] { child }).ToArray();

        private static void Remove(ManagedObject owner, string path, ManagedObjectReference child)
        {
            if (owner?[path] is ManagedObjectReference[] list) owner[path] = list.Where(r => r.Value != child.Value).ToArray();
        }

        private void Seed()
        {
            ManagedObject root = Add("Folder", "group-d1", "Datacenters", null);
            root["childType"] = new[] { "Folder", "Datacenter" };
            ManagedObject dc = Add("Datacenter", "datacenter-2", "DC1", root);
            Append(root, "childEntity", dc.Ref);
            ManagedObject vmFolder = Add("Folder", "group-v3", "vm", dc);
            vmFolder["childType"] = new[] { "Folder", "VirtualMachine", "VirtualApp" };
            ManagedObject hostFolder = Add("Folder", "group-h4", "host", dc);
            hostFolder["childType"] = new[] { "Folder", "ComputeResource" };
            dc["vmFolder"] = vmFolder.Ref;
            dc["hostFolder"] = hostFolder.Ref;
            ManagedObject templates = Add("Folder", "group-v20", "Templates", vmFolder);
            templates["childType"] = vmFolder["childType"];
            Append(vmFolder, "childEntity", templates.Ref);

            ManagedObject cluster = Add("ClusterComputeResource", "domain-c5", "Cluster1", hostFolder);
            Append(hostFolder, "childEntity", cluster.Ref);
            ManagedObject host = Add("HostSystem", "host-6", "esx01.contoso.local", cluster);
            host["runtime.connectionState"] = "connected";
            host["summary.hardware.numCpuCores"] = (short)16;
            host["summary.hardware.memorySize"] = 128L << 30;
            Append(cluster, "host", host.Ref);
            ManagedObject pool = Add("ResourcePool", "resgroup-7", "Resources", cluster);
            cluster["resourcePool"] = pool.Ref;
            ManagedObject datastore = Add("Datastore", "datastore-8", "datastore1", dc);
            datastore["summary.capacity"] = 2048L << 30;
            datastore["summary.freeSpace"] = 1200L << 30;
            datastore["summary.accessible"] = true;
            datastore["summary.type"] = "VMFS";
            ManagedObject network = Add("Network", "network-9", "VM Network", dc);
            foreach (ManagedObject owner in new[] { dc, cluster, host })
            {
                Append(owner, "datastore", datastore.Ref);
                Append(owner, "network", network.Ref);
            }
            // Every task is appended to recentTask and never dropped, whereas vSphere keeps only
            // recent, running and queued tasks there.
            Add("TaskManager", "TaskManager", "TaskManager", null)["recentTask"] = new ManagedObjectReference[0];

            AddVM("web01", vmFolder, pool, host, VirtualMachinePowerState.poweredOn, false);
            AddVM("db01", vmFolder, pool, host, VirtualMachinePowerState.poweredOff, false);
            AddVM("W2019-Template", templates, null, host, VirtualMachinePowerState.poweredOff, true);
        }

        /// <summary>Adds a connected host to the cluster, with the datastore and network of the first host.</summary>
        public void AddHost(string name)
        {
            lock (this)
            {
                ManagedObject cluster = m_objects["domain-c5"], first = m_objects["host-6"];
                ManagedObject host = Add("HostSystem", "host-" + m_nextId++, name, cluster);
                foreach (string path in new[] { "runtime.connectionState", "summary.hardware.numCpuCores", "summary.hardware.memorySize", "datastore", "network" }) host[path] = first[path];
                Append(cluster, "host", host.Ref);
            }
        }

        private ManagedObject AddVM(string name, ManagedObject folder, ManagedObject pool, ManagedObject host, VirtualMachinePowerState state, bool template)
        {
            ManagedObject vm = Add("VirtualMachine", "vm-" + m_nextId++, name, folder);
            Append(folder, "childEntity", vm.Ref);
            if (pool != null) Append(pool, "vm", vm.Ref);
            Append(host, "vm", vm.Ref);
            vm["resourcePool"] = pool?.Ref;
            vm["runtime.host"] = host.Ref;
            vm["runtime.powerState"] = state;
            vm["guest.toolsStatus"] = state == VirtualMachinePowerState.poweredOn ? VirtualMachineToolsStatus.toolsOk : VirtualMachineToolsStatus.toolsNotRunning;
            vm["guest.hostName"] = name + ".contoso.local";
            vm["guest.net"] = new[] { new GuestNicInfo { macAddress = $"00:50:56:00:00:{m_nextId % 256:x2}", ipAddress = new[] { $"10.0.0.{m_nextId % 256}", "fe80::1" } } };
            vm["config.template"] = template;
            vm["config.uuid"] = Guid.NewGuid().ToString();
            vm["config.guestFullName"] = "Microsoft Windows Server 2019 (64-bit)";
            vm["config.hardware.numCPU"] = 2;
            vm["config.hardware.memoryMB"] = 4096;
            vm["config.annotation"] = string.Empty;
            vm["summary.config.vmPathName"] = $"[datastore1] {name}/{name}.vmx";
            vm["datastore"] = ((ManagedObjectReference[])host["datastore"]).ToArray();
            vm["network"] = ((ManagedObjectReference[])host["network"]).ToArray();
            return vm;
        }

        internal ManagedObject Object(ManagedObjectReference mor)
        {
            if (mor == null || !m_objects.TryGetValue(mor.Value, out ManagedObject mo))
                throw VimService.Fault("The object has already been deleted or has not been completely created", "ManagedObjectNotFound");
            return mo;
        }

        internal void Destroy(ManagedObject vm)
        {
            if (vm.PowerState != VirtualMachinePowerState.poweredOff) throw new InvalidOperationException($"The attempted operation cannot be performed in the current state ({vm.PowerState}).");
            foreach (ManagedObject owner in m_objects.Values.ToList()) { Remove(owner, "childEntity", vm.Ref); Remove(owner, "vm", vm.Ref); }
            m_objects.Remove(vm.Ref.Value);
        }

        internal ManagedObject Clone(ManagedObject source, ManagedObjectReference folder, string name, VirtualMachineCloneSpec spec)
        {
            ManagedObject target = Object(folder);
            // Names must be unique among all virtual machines of the inventory here, while vSphere
            // looks for duplicates only in the target folder. spec.location.datastore is ignored.
            if (m_objects.Values.Any(o => o.Ref.type == "VirtualMachine" && Equals(o["name"], name)))
                throw new InvalidOperationException($"The name '{name}' already exists.");
            ManagedObject host = spec?.location?.host != null ? Object(spec.location.host) : Object((ManagedObjectReference)source["runtime.host"]);
            ManagedObject pool = spec?.location?.pool != null ? Object(spec.location.pool) : (source["resourcePool"] is ManagedObjectReference p ? Object(p) : null);
            bool template = spec?.template == true;
            ManagedObject clone = AddVM(name, target, template ? null : pool, host,
                spec?.powerOn == true && !template ? VirtualMachinePowerState.poweredOn : VirtualMachinePowerState.poweredOff, template);
            foreach (string path in new[] { "config.guestFullName", "config.hardware.numCPU", "config.hardware.memoryMB", "config.annotation" }) clone[path] = source[path];
            return clone;
        }

        /// <summary>Moves a virtual machine to another host and/or resource pool.</summary>
        internal void Migrate(ManagedObject vm, ManagedObjectReference pool, ManagedObjectReference host)
        {
            if (true.Equals(vm["config.template"])) throw new InvalidOperationException("The operation is not supported on a template.");
            if (pool == null && host == null) throw new InvalidOperationException("A specified parameter was not correct: host");
            foreach (var move in new[] { ("runtime.host", host), ("resourcePool", pool) })
            {
                if (move.Item2 == null) continue;
                ManagedObject target = Object(move.Item2);
                if (vm[move.Item1] is ManagedObjectReference current && m_objects.TryGetValue(current.Value, out ManagedObject source)) Remove(source, "vm", vm.Ref);
                Append(target, "vm", vm.Ref);
                vm[move.Item1] = target.Ref;
            }
        }

        internal ManagedObject Create(ManagedObject folder, VirtualMachineConfigSpec config, ManagedObjectReference pool, ManagedObjectReference host)
        {
            if (string.IsNullOrEmpty(config?.name)) throw new InvalidOperationException("A specified parameter was not correct: spec.name");
            if (m_objects.Values.Any(o => o.Ref.type == "VirtualMachine" && Equals(o["name"], config.name)))
                throw new InvalidOperationException($"The name '{config.name}' already exists.");
            ManagedObject resourcePool = Object(pool);
            ManagedObjectReference owner = (ManagedObjectReference)resourcePool["parent"];
            ManagedObject vm = AddVM(config.name, folder, resourcePool, Object(host ?? ((ManagedObjectReference[])Object(owner)["host"]).First()), VirtualMachinePowerState.poweredOff, false);
            // Stores guestId, an identifier, where vSphere's config.guestFullName holds the
            // guest's full descriptive name. config.files is ignored.
            vm["config.guestFullName"] = config.guestId;
            vm["config.annotation"] = config.annotation ?? string.Empty;
            if (config.numCPUsSpecified) vm["config.hardware.numCPU"] = config.numCPUs;
            if (config.memoryMBSpecified) vm["config.hardware.memoryMB"] = (int)config.memoryMB;
            return vm;
        }

        #endregion

        #region Tasks

        internal ManagedObjectReference RunTask(string descriptionId, ManagedObjectReference entity, Action<ManagedObject> work) =>
            RunTask(descriptionId, entity, o => { work(o); return null; });

        /// <summary>Starts a task whose work makes an object: the task's result once it has succeeded.</summary>
        internal ManagedObjectReference RunTask(string descriptionId, ManagedObjectReference entity, Func<ManagedObject, ManagedObject> work)
        {
            lock (this)
            {
                ManagedObject target = Object(entity);
                ManagedObject task = Add("Task", "task-" + m_nextId++, descriptionId, null);
                var info = new TaskInfo
                {
                    key = task.Ref.Value, task = task.Ref, descriptionId = descriptionId, entity = entity, entityName = (string)target["name"],
                    state = TaskInfoState.running, cancelable = true, queueTime = DateTime.Now, startTime = DateTime.Now, progressSpecified = true,
                };
                task["info"] = info;
                Append(m_objects["TaskManager"], "recentTask", task.Ref);
                m_pendingTasks[task.Ref.Value] = () => info.result = work(target)?.Ref;
                // The work runs only when the TaskSeconds delay ends, so a wrong state or
                // duplicate name shows up only as a task error at completion. Progress jumps from
                // 0 to 100 with no steps between, unlike a real task, which reports progress as it
                // goes.
                System.Threading.Tasks.Task.Delay(TimeSpan.FromSeconds(TaskSeconds)).ContinueWith(_ => CompleteTask(info));
                return task.Ref;
            }
        }

        /// <summary>Completes a task when its time has come, as the server does on its own: the change is made, or the task ends in error.</summary>
        private void CompleteTask(TaskInfo info)
        {
            lock (this)
            {
                if (!m_pendingTasks.TryGetValue(info.key, out Action work)) return;
                m_pendingTasks.Remove(info.key);
                try { work(); info.state = TaskInfoState.success; }
                catch (Exception ex) { info.state = TaskInfoState.error; info.error = new LocalizedMethodFault { localizedMessage = ex.Message }; }
                info.progress = 100;
                info.cancelable = false;
                info.completeTime = DateTime.Now;
                info.completeTimeSpecified = true;
            }
        }

        /// <summary>
        /// Cancelling drops the pending work, so the change never happens; on a real server
        /// cancellation is a request that a running task may not honour in time.
        /// </summary>
        internal void Cancel(ManagedObjectReference task)
        {
            lock (this)
            {
                var info = (TaskInfo)Object(task)["info"];
                if (!m_pendingTasks.Remove(task.Value)) throw VimService.Fault("The operation is not allowed in the current state.", "InvalidState");
                info.state = TaskInfoState.error;
                info.cancelled = true;
                info.cancelable = false;
                info.error = new LocalizedMethodFault { localizedMessage = "The task was canceled by a user." };
                info.completeTime = DateTime.Now;
                info.completeTimeSpecified = true;
            }
        }

        #endregion

        #region Property collector

        internal ObjectContent[] Collect(PropertyFilterSpec[] specs)
        {
            lock (this)
            {
                var result = new List<ObjectContent>();
                foreach (PropertyFilterSpec spec in specs ?? new PropertyFilterSpec[0])
                {
                    var reached = new List<ManagedObject>();
                    var visited = new HashSet<string>();
                    var named = new Dictionary<string, TraversalSpec>();
                    foreach (ObjectSpec objectSpec in spec.objectSet ?? new ObjectSpec[0]) Collect(objectSpec.selectSet, named);
                    foreach (ObjectSpec objectSpec in spec.objectSet ?? new ObjectSpec[0])
                        Walk(Object(objectSpec.obj), objectSpec.skip, objectSpec.selectSet, named, reached, visited);
                    foreach (ManagedObject mo in reached.Distinct())
                    {
                        // A spec for ManagedEntity matches the TaskManager object too, which in
                        // vSphere is not a managed entity.
                        PropertySpec[] matching = (spec.propSet ?? new PropertySpec[0]).Where(p => IsOfType(mo.Ref.type, p.type)).ToArray();
                        if (matching.Length == 0) continue;
                        // With all set, the stored dotted paths such as runtime.powerState come
                        // back rather than the top-level properties vSphere returns. Unknown or
                        // unset paths are left out silently, where vSphere faults with
                        // InvalidProperty on an unknown path.
                        var properties = matching.SelectMany(p => p.all ? mo.Properties.Keys.ToArray() : (p.pathSet ?? new string[0]))
                            .Distinct().Where(path => mo[path] != null).Select(path => new DynamicProperty { name = path, val = mo[path] });
                        result.Add(new ObjectContent { obj = mo.Ref, propSet = properties.ToArray() });
                    }
                }
                return result.Count == 0 ? null : result.ToArray();
            }
        }

        private static void Collect(SelectionSpec[] selectSet, Dictionary<string, TraversalSpec> named)
        {
            foreach (TraversalSpec traversal in (selectSet ?? new SelectionSpec[0]).OfType<TraversalSpec>())
            {
                if (traversal.name == null || named.ContainsKey(traversal.name)) continue;
                named[traversal.name] = traversal;
                Collect(traversal.selectSet, named);
            }
        }

        private void Walk(ManagedObject mo, bool skip, SelectionSpec[] selectSet, Dictionary<string, TraversalSpec> named, List<ManagedObject> reached, HashSet<string> visited)
        {
            if (!skip) reached.Add(mo);
            foreach (SelectionSpec selection in selectSet ?? new SelectionSpec[0])
            {
                TraversalSpec traversal = selection as TraversalSpec ?? (selection.name != null && named.TryGetValue(selection.name, out TraversalSpec t) ? t : null);
                if (traversal == null || !IsOfType(mo.Ref.type, traversal.type) || !visited.Add(mo.Ref.Value + "/" + traversal.name)) continue;
                object next = mo[traversal.path];
                var children = next as ManagedObjectReference[] ?? (next is ManagedObjectReference single ? new[] { single } : new ManagedObjectReference[0]);
                foreach (ManagedObjectReference child in children)
                    if (m_objects.TryGetValue(child.Value, out ManagedObject childObject))
                        Walk(childObject, traversal.skip, traversal.selectSet, named, reached, visited);
            }
        }

        /// <summary>A cluster is a compute resource, a virtual app a resource pool.</summary>
        private static bool IsOfType(string type, string wanted) =>
            type == wanted || (wanted == "ComputeResource" && type == "ClusterComputeResource") || (wanted == "ResourcePool" && type == "VirtualApp") || (wanted == "ManagedEntity" && type != "Task");

        #endregion
    }
}
