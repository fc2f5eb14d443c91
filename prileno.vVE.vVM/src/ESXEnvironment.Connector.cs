/*
 * Connects to a vSphere SDK endpoint through a SOAP VimService, reads the inventory with the
 * property collector, and runs power, create, clone, convert, migrate and delete operations on
 * virtual machines. The connection state lives in m_service and m_sic: ConnectTheEnvironment fills
 * both and DisconnectEnvironment clears the service. Most members begin with EnsureConnected, so a
 * dropped connection is made again on demand. Reads go through GetProperties for one object or
 * FindObjects for a walk from a start object. SetVMProperties then turns the property sets into
 * VirtualMachine objects, looking up parent, pool, datastore and host names through a per-call
 * EsxManagedObjectPropertyCache. Long operations return a task reference that WaitForTask polls,
 * or that ReportPowerStatus follows on a background worker before raising a power status event.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
namespace prileno.vVE.vVM {
	/// <summary>
	/// Defines a connection to an ESX server (4.0 up to now): the connection, the virtual machine
	/// operations and the inventory reads through the vSphere web service.
	/// </summary>
	public partial class ESXEnvironment : VEConnector {

		#region Fields

		/// <summary>The web service; null while not connected.</summary>
		private Vim25Api.VimService m_service;
		/// <summary>The service content of the connected server (root folder, property collector ...).</summary>
		private Vim25Api.ServiceContent m_sic;

		/// <summary>The properties SetVMProperties reads.</summary>
		private static readonly string[] s_vmPathSet = { "name", "parent", "resourcePool", "runtime.powerState", "runtime.host", "config.template", "config.uuid",
			"config.guestFullName", "config.hardware.numCPU", "config.hardware.memoryMB", "config.annotation", "guest.toolsStatus", "guest.hostName", "guest.net", "summary.config.vmPathName", "datastore" };

		#endregion

		#region Constructors

		public ESXEnvironment() { }

		public ESXEnvironment(VirtualEnvironment environmentClass) : base(environmentClass) { }

		#endregion

		public override VirtualEnvironmentType MyType {
			get { return VirtualEnvironmentType.ESX; }
		}

		#region Connection

		/// <summary>
		/// Logs on to the server with the given settings. A wrong address or login throws, so the
		/// caller can show why the settings are not valid.
		/// </summary>
		public override bool CheckEnvironmentSettings(string EnvironmentAddress, string Username, string Password, int Port) {
			// A separate service object is built here, not m_service, so checking settings leaves
			// the current connection untouched. The session it opens is logged out again at once.
			var service = CreateService(EnvironmentAddress, Port);
			// The fixed ServiceInstance reference is the entry point from which the session
			// manager, property collector, root folder and task manager are obtained.
			var content = service.RetrieveServiceContent(new Vim25Api.ManagedObjectReference("ServiceInstance", "ServiceInstance"));
			service.Login(content.sessionManager, Username, Password, null);
			service.Logout(content.sessionManager);
			return true;
		}

		protected override bool ConnectTheEnvironment(string EnvironmentAddress, string Username, string Password, int Port) {
			// The service is cleared first and set only after Login succeeds. A failed login
			// throws and leaves m_service null, so the next EnsureConnected tries again instead of
			// using a half-made connection.
			m_service = null;
			var service = CreateService(EnvironmentAddress, Port);
			m_sic = service.RetrieveServiceContent(new Vim25Api.ManagedObjectReference("ServiceInstance", "ServiceInstance"));
			service.Login(m_sic.sessionManager, Username, Password, null);
			m_service = service;
			// The settings are stored on the environment object only once the login has worked.
			m_clsEnvironment.ServerAddress = EnvironmentAddress;
			m_clsEnvironment.Username = Username;
			m_clsEnvironment.Password = Password;
			m_clsEnvironment.Port = Port;
			ConnectedAddress = EnvironmentAddress;
			return true;
		}

		/// <summary>
		/// The service at the server's SDK address, https://address/sdk; another port only when one is
		/// given other than 443 and the add dialog's default 80 (its port box is hidden for ESX).
		/// </summary>
		private static Vim25Api.VimService CreateService(string address, int port) {
			string authority = port > 0 && port != 443 && port != 80 ? address + ":" + port : address;
			// The cookie container keeps the session cookie that Login sets, so later calls on
			// this same service object run in the logged-in session.
			return new Vim25Api.VimService { Url = "https://" + authority + "/sdk", CookieContainer = new System.Net.CookieContainer() };
		}

		public override void DisconnectEnvironment() {
			if (m_service != null) {
				try {
					// Logging out uses the session manager of the content read at connect time,
					// which belongs to this same service.
					m_service.Logout(m_sic.sessionManager);
				} catch (Exception) {
					// the session may already be gone
				}
			}
			// The service is dropped even when Logout threw, so the next EnsureConnected connects
			// anew.
			m_service = null;
			ConnectedAddress = string.Empty;
		}

		/// <summary>Connects when there is no connection yet; false if that fails.</summary>
		private bool EnsureConnected() {
			// An existing service counts as connected without a round trip. Otherwise
			// ConnectEnvironment is called and its result returned.
			return m_service != null || ConnectEnvironment();
		}

		/// <summary>
		/// Every permission check passes for this environment.
		/// </summary>
		protected override bool CheckEntityPermissions(string PermissionName, VEStructureItem Entity) {
			return true;
		}

		public override void StopThreads() {
		}

		#endregion

		#region Property collector helpers

		private Vim25Api.ObjectContent[] RetrieveProperties(Vim25Api.ManagedObjectReference collector, Vim25Api.PropertyFilterSpec[] specs) {
			return m_service.RetrieveProperties(collector, specs);
		}

		/// <summary>The given properties of one object; null when the object does not exist.</summary>
		private Vim25Api.DynamicProperty[] GetProperties(Vim25Api.ManagedObjectReference mor, params string[] pathSet) {
			// The spec names one object and no traversal, so only that object's own properties are
			// returned, limited to the paths asked for.
			var spec = new Vim25Api.PropertyFilterSpec {
				propSet = new[] { new Vim25Api.PropertySpec { type = mor.type, pathSet = pathSet } },
				objectSet = new[] { new Vim25Api.ObjectSpec { obj = mor } }
			};
			try {
				var oca = RetrieveProperties(m_sic.propertyCollector, new[] { spec });
				// Only one object is asked for, so the first content entry is the one wanted. A
				// null reply yields null.
				return oca == null ? null : oca[0].propSet;
			} catch (System.Web.Services.Protocols.SoapException ex) when (ex.Code.Name == "ManagedObjectNotFound") {
				return null;
			}
		}

		private static object Value(Vim25Api.DynamicProperty[] properties, string name) {
			// The match on the property path ignores case. Both a null property array and a
			// missing path give null, which is why callers add ?? defaults or use "as" casts.
			var property = properties?.FirstOrDefault(p => string.Equals(p.name, name, StringComparison.OrdinalIgnoreCase));
			return property?.val;
		}

		/// <summary>Objects of one type found below the start object, through folders, datacenters, compute resources and hosts.</summary>
		private Vim25Api.ObjectContent[] FindObjects(Vim25Api.ManagedObjectReference start, string type, string[] pathSet) {
			// The traversal specs refer to each other by name. visitFolders recurses into child
			// folders and hands off to the datacenter and compute resource specs, so the walk goes
			// Folder.childEntity, then Datacenter.vmFolder and hostFolder back into folders, then
			// ComputeResource.host and HostSystem.vm.
			var visitFolders = new Vim25Api.TraversalSpec { name = "visitFolders", type = "Folder", path = "childEntity",
				selectSet = new[] { new Vim25Api.SelectionSpec { name = "visitFolders" }, new Vim25Api.SelectionSpec { name = "dcToVmf" },
					new Vim25Api.SelectionSpec { name = "dcToHf" }, new Vim25Api.SelectionSpec { name = "crToH" } } };
			var dcToVmf = new Vim25Api.TraversalSpec { name = "dcToVmf", type = "Datacenter", path = "vmFolder", selectSet = new[] { new Vim25Api.SelectionSpec { name = "visitFolders" } } };
			var dcToHf = new Vim25Api.TraversalSpec { name = "dcToHf", type = "Datacenter", path = "hostFolder", selectSet = new[] { new Vim25Api.SelectionSpec { name = "visitFolders" } } };
			var crToH = new Vim25Api.TraversalSpec { name = "crToH", type = "ComputeResource", path = "host", selectSet = new[] { new Vim25Api.SelectionSpec { name = "hToVm" } } };
			var hToVm = new Vim25Api.TraversalSpec { name = "hToVm", type = "HostSystem", path = "vm" };
			// The propSet type decides which objects are reported. Objects of other types along
			// the way are only walked through, not returned.
			var spec = new Vim25Api.PropertyFilterSpec {
				propSet = new[] { new Vim25Api.PropertySpec { type = type, pathSet = pathSet } },
				objectSet = new[] { new Vim25Api.ObjectSpec { obj = start, selectSet = new Vim25Api.SelectionSpec[] { visitFolders, dcToVmf, dcToHf, crToH, hToVm } } }
			};
			// A null reply, when nothing matches, becomes an empty array so callers can use Length
			// and foreach directly.
			return RetrieveProperties(m_sic.propertyCollector, new[] { spec }) ?? new Vim25Api.ObjectContent[0];
		}

		/// <summary>The managed object reference of an inventory item.</summary>
		private Vim25Api.ManagedObjectReference GetManagedObject(VEStructureItem item) {
			// The item kind is mapped to the vSphere type name, and the item identifier is used as
			// the object id. Both VMorTemplate and Template map to VirtualMachine, because a
			// template is a virtual machine marked as such. Any kind not listed, such as Root, is
			// treated as a Folder.
			string type;
			switch (item.MyType) {
				case VEStructureTypes.VMorTemplate:
				case VEStructureTypes.Template:
					type = "VirtualMachine";
					break;
				case VEStructureTypes.ESXHost:
					type = "HostSystem";
					break;
				case VEStructureTypes.DataCenter:
					type = "Datacenter";
					break;
				case VEStructureTypes.ESXCluster:
					type = "ClusterComputeResource";
					break;
				case VEStructureTypes.ComputeResource:
					type = "ComputeResource";
					break;
				case VEStructureTypes.ESXResourcePool:
					type = "ResourcePool";
					break;
				case VEStructureTypes.Datastore:
					type = "Datastore";
					break;
				case VEStructureTypes.Network:
					type = "Network";
					break;
				default:
					type = "Folder";
					break;
			}
			return new Vim25Api.ManagedObjectReference(type, item.Identifier);
		}

		/// <summary>The reference of an object known by its identifier only (the identifiers carry their kind).</summary>
		private static Vim25Api.ManagedObjectReference ReferenceOf(string identifier) {
			// The type is chosen from the identifier prefix. For example, "domain-c7" gives
			// ClusterComputeResource, "domain-s12" gives ComputeResource, "resgroup-9" gives
			// ResourcePool, and an identifier with no listed prefix falls through to Folder.
			string type = identifier.StartsWith("host-") ? "HostSystem" : identifier.StartsWith("datacenter-") ? "Datacenter"
				: identifier.StartsWith("domain-c") ? "ClusterComputeResource" : identifier.StartsWith("domain-s") ? "ComputeResource"
				: identifier.StartsWith("resgroup-") ? "ResourcePool" : identifier.StartsWith("vm-") ? "VirtualMachine"
				: identifier.StartsWith("datastore-") ? "Datastore" : identifier.StartsWith("network-") ? "Network" : "Folder";
			return new Vim25Api.ManagedObjectReference(type, identifier);
		}

		private VEStructureTypes GetVEStructureType(Vim25Api.ManagedObjectReference mor) {
			// Without child types a folder is always reported as a plain Folder.
			return GetVEStructureType(mor, null);
		}

		private VEStructureTypes GetVEStructureType(Vim25Api.ManagedObjectReference mor, string[] childTypes) {
			switch (mor.type) {
				case "Folder":
					// A folder whose childType includes Datacenter holds datacenters, so it is
					// shown as the Environment level. Other folders stay Folder.
					return childTypes != null && childTypes.Contains("Datacenter") ? VEStructureTypes.Environment : VEStructureTypes.Folder;
				case "Datacenter":
					return VEStructureTypes.DataCenter;
				case "ClusterComputeResource":
					return VEStructureTypes.ESXCluster;
				case "ComputeResource":
					return VEStructureTypes.ComputeResource;
				case "ResourcePool":
				// Virtual apps are shown as resource pools.
				case "VirtualApp":
					return VEStructureTypes.ESXResourcePool;
				case "HostSystem":
					return VEStructureTypes.ESXHost;
				case "VirtualMachine":
					return VEStructureTypes.VMorTemplate;
				case "Datastore":
					return VEStructureTypes.Datastore;
				case "Network":
					return VEStructureTypes.Network;
				default:
					return VEStructureTypes.UnKnown;
			}
		}

		/// <summary>Builds a virtual machine from its properties.</summary>
		private VirtualMachine SetVMProperties(string identifier, Vim25Api.DynamicProperty[] properties, ObjectTypes childType, EsxManagedObjectPropertyCache cache, bool allProperties) {
			var vm = new VirtualMachine();
			vm.Identifier = identifier;
			// The console is addressed by the same identifier as the VM itself.
			vm.ConsoleIdentifier = identifier;
			vm.VMVirtualEnvironment = m_clsEnvironment;
			vm.AllProperties = allProperties;
			vm.Name = (string)Value(properties, "name");
			// A VM is a template when config.template is true, or when the caller is listing
			// templates. true.Equals tolerates a missing value, which counts as not a template.
			vm.IsTemplate = true.Equals(Value(properties, "config.template")) || childType == ObjectTypes.Templates;
			vm.UUID = (string)Value(properties, "config.uuid");
			vm.OSSystemname = (string)Value(properties, "config.guestFullName");
			vm.OSHostName = (string)Value(properties, "guest.hostName");
			foreach (var nic in Value(properties, "guest.net") as Vim25Api.GuestNicInfo[] ?? new Vim25Api.GuestNicInfo[0]) {
				var adapter = new VENetworkAdapter();
				// Order takes the current adapter count, so adapters are numbered 0, 1, 2 in the
				// order the server lists them, and that number is also the dictionary key.
				adapter.Order = vm.NetworkAdapter.Count;
				adapter.MACAddress = nic.macAddress;
				adapter.IP_v4 = nic.ipAddress?.FirstOrDefault(ip => ip.Contains('.'));
				vm.NetworkAdapter.Add(adapter.Order, adapter);
			}
			vm.Description = (string)Value(properties, "config.annotation");
			// A missing CPU count or memory size becomes 0. Convert unboxes the int or long the
			// server sends.
			vm.vCPU = Convert.ToInt32(Value(properties, "config.hardware.numCPU") ?? 0);
			vm.Memory = Convert.ToInt64(Value(properties, "config.hardware.memoryMB") ?? 0);
			vm.FolderPath = (string)Value(properties, "summary.config.vmPathName");
			object powerState = Value(properties, "runtime.powerState");
			// poweredOn maps to PowerOn and suspended to Suspended. Every other reported state
			// maps to PowerOff, and only a missing value gives Unknown.
			vm.PowerStatus = powerState == null ? PowerState.Unknown
				: (Vim25Api.VirtualMachinePowerState)powerState == Vim25Api.VirtualMachinePowerState.poweredOn ? PowerState.PowerOn
				: (Vim25Api.VirtualMachinePowerState)powerState == Vim25Api.VirtualMachinePowerState.suspended ? PowerState.Suspended : PowerState.PowerOff;
			object toolsStatus = Value(properties, "guest.toolsStatus");
			// Switching on a nullable value lets a missing status and any unlisted status fall
			// into the default branch, giving Unknown.
			switch (toolsStatus == null ? (Vim25Api.VirtualMachineToolsStatus?)null : (Vim25Api.VirtualMachineToolsStatus)toolsStatus) {
				case Vim25Api.VirtualMachineToolsStatus.toolsOk:
					vm.ToolsStatus = VMToolsStatus.ToolsOk;
					break;
				case Vim25Api.VirtualMachineToolsStatus.toolsOld:
					vm.ToolsStatus = VMToolsStatus.ToolsOld;
					break;
				case Vim25Api.VirtualMachineToolsStatus.toolsNotRunning:
					vm.ToolsStatus = VMToolsStatus.NotRunning;
					break;
				case Vim25Api.VirtualMachineToolsStatus.toolsNotInstalled:
					vm.ToolsStatus = VMToolsStatus.NotInstalled;
					break;
				default:
					vm.ToolsStatus = VMToolsStatus.Unknown;
					break;
			}
			var parent = Value(properties, "parent") as Vim25Api.ManagedObjectReference;
			if (parent != null) {
				vm.ParentFolderIdentifier = parent.Value;
				// Names come through the cache, so a folder, pool, datastore or host shared by
				// many VMs in one list is read from the server once.
				vm.ParentFolderName = cache.GetName(parent, this);
			}
			var pool = Value(properties, "resourcePool") as Vim25Api.ManagedObjectReference;
			if (pool != null) {
				vm.ResourcePoolIdentifier = pool.Value;
				vm.ResourcePoolName = cache.GetName(pool, this);
			}
			// Only the first datastore in the VM's list is recorded.
			var datastore = (Value(properties, "datastore") as Vim25Api.ManagedObjectReference[])?.FirstOrDefault();
			if (datastore != null) {
				vm.DatastoreIdentifier = datastore.Value;
				vm.DatastoreName = cache.GetName(datastore, this);
			}
			var host = Value(properties, "runtime.host") as Vim25Api.ManagedObjectReference;
			// VMHost is always created, even without a runtime host, so callers can read it
			// without a null check. Its fields are filled only when the host is known.
			vm.VMHost = new VEHost();
			if (host != null) {
				vm.VMHost.HostIdentifier = host.Value;
				vm.VMHost.Name = cache.GetName(host, this);
				vm.VMHost.HostType = VEStructureTypes.ESXHost;
			}
			return vm;
		}

		/// <summary>The name of a managed object, read from the server.</summary>
		internal string ReadName(Vim25Api.ManagedObjectReference mor) {
			// Returns null when the object no longer exists, because GetProperties then returns
			// null and Value passes it through.
			return (string)Value(GetProperties(mor, "name"), "name");
		}

		#endregion

		#region Inventory reads

		/// <summary>
		/// Gets the VM list view content: the folders, virtual apps, resource pools, VMs and templates
		/// below the start object (null for the overall environment).
		/// </summary>
		public override VEStructureItem GetVmAndTemplatesView(VEStructureItem StartObject, bool AllProperties) {
			// The shared VM path set is passed on to the overload that takes a path list.
			return GetVmAndTemplatesView(StartObject, s_vmPathSet);
		}

		protected override Dictionary<string, VirtualMachine> GetObjectChilds(VEStructureItem StartObject, ObjectTypes ChildType) {
			return GetObjectChilds(StartObject, ChildType, false);
		}

		/// <summary>The machines and/or templates below the start object; null when the server can't be connected, as the inventory view.</summary>
		protected override Dictionary<string, VirtualMachine> GetObjectChilds(VEStructureItem StartObject, ObjectTypes ChildType, bool AllProperties) {
			if (!EnsureConnected()) {
				return null;
			}
			var result = new Dictionary<string, VirtualMachine>();
			// A null or Root start object means the whole inventory, walked from the root folder.
			var start = StartObject == null || StartObject.MyType == VEStructureTypes.Root ? m_sic.rootFolder : GetManagedObject(StartObject);
			// A new cache per call keeps names shared within one list but read fresh for each new
			// list.
			var cache = new EsxManagedObjectPropertyCache();
			// FindObjects is called after EnsureConnected, because it relies on m_sic being
			// filled.
			var found = FindObjects(start, "VirtualMachine", s_vmPathSet);
			// The reported count covers every machine found before the template filter below, so
			// it can be larger than the number of entries returned.
			EventObjectChildCount(found.Length);
			foreach (var oc in found) {
				// ObjectTypes.none is passed so that IsTemplate reflects only config.template,
				// which the filter below depends on.
				var vm = SetVMProperties(oc.obj.Value, oc.propSet, ObjectTypes.none, cache, AllProperties);
				// VirtualMachines drops templates and Templates drops plain VMs. Any other child
				// type, such as All, keeps both.
				if ((ChildType == ObjectTypes.VirtualMachines && vm.IsTemplate) || (ChildType == ObjectTypes.Templates && !vm.IsTemplate)) {
					continue;
				}
				result.Add(vm.Identifier, vm);
			}
			return result;
		}

		public override VirtualMachine GetVirtualMachineOrTemplate(string VMIdentifier, bool AllProperties) {
			if (string.IsNullOrEmpty(VMIdentifier) || !EnsureConnected()) {
				return null;
			}
			// An identifier the server does not know makes GetProperties return null, so null is
			// returned instead of an empty VM.
			var properties = GetProperties(new Vim25Api.ManagedObjectReference("VirtualMachine", VMIdentifier), s_vmPathSet);
			return properties == null ? null : SetVMProperties(VMIdentifier, properties, ObjectTypes.none, new EsxManagedObjectPropertyCache(), AllProperties);
		}

		public override VirtualMachine GetVirtualMachineOrTemplateByName(string VMName, bool AllProperties) {
			// Reads every VM and template in the inventory and returns the first whose name
			// matches, ignoring case. It returns null when nothing matches or when the list could
			// not be read.
			return GetObjectChilds(null, ObjectTypes.All, AllProperties)?.Values.FirstOrDefault(vm => string.Equals(vm.Name, VMName, StringComparison.OrdinalIgnoreCase));
		}

		public override bool IsExistsVMOrTemplate(string Name) {
			return GetVirtualMachineOrTemplateByName(Name, false) != null;
		}

		/// <summary>The hosts of the environment, each with its datastores and networks.</summary>
		public override SortedList<string, VEStructureItem> GetEnvironmentInfrastructure() {
			var result = new SortedList<string, VEStructureItem>();
			if (!EnsureConnected()) {
				return result;
			}
			// Only the name is read for each host. The datastores and networks of each host are
			// then fetched with further calls per host.
			foreach (var oc in FindObjects(m_sic.rootFolder, "HostSystem", new[] { "name" })) {
				var host = new VEStructureItem((string)Value(oc.propSet, "name"), oc.obj.Value, VEStructureTypes.ESXHost);
				host.VEType = VirtualEnvironmentType.ESX;
				host.DisplayName = host.Name;
				host.Datastores = GetDatastores(oc.obj.Value);
				host.Networks = GetNetworks(oc.obj.Value);
				// The list is keyed and sorted by host identifier.
				result.Add(host.Identifier, host);
			}
			return result;
		}

		/// <summary>The datastores of a host, cluster or datacenter.</summary>
		public override SortedList<string, VEStructureItem> GetDatastores(string ParentIdentifier) {
			var result = new SortedList<string, VEStructureItem>();
			if (string.IsNullOrEmpty(ParentIdentifier) || !EnsureConnected()) {
				return result;
			}
			// The parent's type comes from its identifier prefix through ReferenceOf. A parent
			// without datastores, or one that does not exist, yields an empty list.
			foreach (var mor in Value(GetProperties(ReferenceOf(ParentIdentifier), "datastore"), "datastore") as Vim25Api.ManagedObjectReference[] ?? new Vim25Api.ManagedObjectReference[0]) {
				var properties = GetProperties(mor, "name", "summary.capacity", "summary.freeSpace", "summary.accessible", "summary.type");
				var datastore = new VEStructureItem((string)Value(properties, "name"), mor.Value, VEStructureTypes.Datastore);
				datastore.VEType = VirtualEnvironmentType.ESX;
				// A missing capacity or free space counts as 0.
				long capacity = Convert.ToInt64(Value(properties, "summary.capacity") ?? 0L), free = Convert.ToInt64(Value(properties, "summary.freeSpace") ?? 0L);
				// Dividing by 1024 three times in decimal gives gibibytes rounded to two places.
				// For example, 1610612736 bytes gives 1.50.
				datastore.CapacityTotal = Math.Round(capacity / 1024m / 1024m / 1024m, 2);
				datastore.CapacityFree = Math.Round(free / 1024m / 1024m / 1024m, 2);
				// Integer division truncates, so 1536 free bytes gives 1 KB.
				datastore.CapacityFreeInKB = free / 1024;
				// A missing accessible flag counts as not accessible.
				datastore.IsAccessible = true.Equals(Value(properties, "summary.accessible"));
				datastore.PhysicalStorageType = (string)Value(properties, "summary.type");
				datastore.DisplayName = datastore.Name;
				result.Add(datastore.Identifier, datastore);
			}
			return result;
		}

		/// <summary>The networks of a host, cluster or datacenter.</summary>
		public override SortedList<string, VEStructureItem> GetNetworks(string ParentIdentifier) {
			var result = new SortedList<string, VEStructureItem>();
			if (string.IsNullOrEmpty(ParentIdentifier) || !EnsureConnected()) {
				return result;
			}
			foreach (var mor in Value(GetProperties(ReferenceOf(ParentIdentifier), "network"), "network") as Vim25Api.ManagedObjectReference[] ?? new Vim25Api.ManagedObjectReference[0]) {
				// Each network's name costs one server read.
				var network = new VEStructureItem(ReadName(mor), mor.Value, VEStructureTypes.Network);
				network.VEType = VirtualEnvironmentType.ESX;
				network.DisplayName = network.Name;
				result.Add(network.Identifier, network);
			}
			return result;
		}

		/// <summary>The VM folders below a datacenter or folder.</summary>
		public override SortedList<string, VEStructureItem> GetVMFolders(string ParentIdentifier) {
			var result = new SortedList<string, VEStructureItem>();
			if (!EnsureConnected()) {
				return result;
			}
			// An empty parent identifier starts the walk at the root folder.
			var start = string.IsNullOrEmpty(ParentIdentifier) ? m_sic.rootFolder : ReferenceOf(ParentIdentifier);
			foreach (var oc in FindObjects(start, "Folder", new[] { "name", "childType" })) {
				// Only folders whose childType lists VirtualMachine are kept, which skips host,
				// datastore and network folders. A folder without childType is skipped too.
				if (!(Value(oc.propSet, "childType") as string[] ?? new string[0]).Contains("VirtualMachine")) {
					continue;
				}
				var folder = new VEStructureItem((string)Value(oc.propSet, "name"), oc.obj.Value, VEStructureTypes.Folder);
				folder.VEType = VirtualEnvironmentType.ESX;
				result.Add(folder.Identifier, folder);
			}
			return result;
		}

		public override VEStructureItem GetInfrastructureChilds(VEStructureItem StartObject) {
			// No infrastructure children are read for this environment.
			return null;
		}

		public override VEStructureItem GetHost(string hostIdentifier, VEStructureTypes hostType) {
			VEStructureItem host;
			// The whole infrastructure list is rebuilt and searched by identifier; hostType is not
			// used. A null identifier is turned into an empty key so the lookup does not throw.
			return GetEnvironmentInfrastructure().TryGetValue(hostIdentifier ?? string.Empty, out host) ? host : null;
		}

		public override List<VEStructureItem> GetInventoryPath(VEHost host) {
			return host == null ? null : GetInventoryPath(new Vim25Api.ManagedObjectReference("HostSystem", host.HostIdentifier));
		}

		public override List<VEStructureItem> GetInventoryPath(VirtualMachine virtualMachine) {
			return virtualMachine == null ? null : GetInventoryPath(new Vim25Api.ManagedObjectReference("VirtualMachine", virtualMachine.Identifier));
		}

		/// <summary>The objects from the root folder down to the given one, following their parents.</summary>
		private List<VEStructureItem> GetInventoryPath(Vim25Api.ManagedObjectReference mor) {
			if (!EnsureConnected()) {
				return null;
			}
			var path = new List<VEStructureItem>();
			// The walk follows parent links upward until an object has no parent, which ends at
			// the root folder. Inserting at index 0 keeps the root first. For example, a VM in a
			// folder of a datacenter yields root, datacenter, folder, then the VM.
			while (mor != null) {
				var properties = GetProperties(mor, "name", "parent", "childType");
				if (properties == null) {
					// If any object on the way cannot be read, the whole path is given up and null
					// is returned.
					return null;
				}
				var item = new VEStructureItem((string)Value(properties, "name"), mor.Value, GetVEStructureType(mor, Value(properties, "childType") as string[]));
				item.VEType = VirtualEnvironmentType.ESX;
				path.Insert(0, item);
				mor = Value(properties, "parent") as Vim25Api.ManagedObjectReference;
			}
			return path;
		}

		public override bool IsExistingItem(VEStructureItem item, ref string message) {
			if (item == null || !EnsureConnected()) {
				return false;
			}
			// The item exists when its name can be read. The message is not set here.
			return GetProperties(GetManagedObject(item), "name") != null;
		}

		/// <summary>Datastore folders are chosen on the datastore itself here; the host file system is not browsed.</summary>
		public override List<string> GetDatastoreSubFolders(VEStructureItem host, string folderPath) {
			// No subfolder list is produced for this environment.
			return null;
		}

		public override VEFilePathPart GetDatastoreFolderPathParts(VEStructureItem hostItem, VEStructureItem dataStoreItem, ref string folderPath, ref string errorMessage, ref Exception ex) {
			return null;
		}

		/// <summary>Datastore clusters are not read from this environment, so no recommendation of one applies.</summary>
		public override bool CanUseStorageDrsRecommendation(List<VirtualMachine> virtualMachines, VEStructureItem datastoreCluster) {
			// Always declines the recommendation here.
			return false;
		}

		/// <summary>The cluster a host or VM runs in; null for a standalone host.</summary>
		public override VEStructureItem GetObjectCluster(VEStructureItem ChildObject) {
			if (ChildObject == null || !EnsureConnected()) {
				return null;
			}
			var host = GetManagedObject(ChildObject);
			// A VM is first resolved to the host it runs on, and the cluster is then looked up
			// from that host.
			if (host.type == "VirtualMachine") {
				host = Value(GetProperties(host, "runtime.host"), "runtime.host") as Vim25Api.ManagedObjectReference;
			}
			var cluster = host == null ? null : Value(GetProperties(host, "parent"), "parent") as Vim25Api.ManagedObjectReference;
			// A host's parent is its compute resource. Only a ClusterComputeResource counts as a
			// cluster; a standalone host's plain ComputeResource parent gives null.
			if (cluster == null || cluster.type != "ClusterComputeResource") {
				return null;
			}
			return new VEStructureItem(ReadName(cluster), cluster.Value, VEStructureTypes.ESXCluster);
		}

		public override VEStructureItem GetObjectDatacenter(VEStructureItem ChildObject) {
			if (ChildObject == null) {
				return null;
			}
			// Hosts and all other items are resolved through different datacenter lookups.
			return ChildObject.MyType == VEStructureTypes.ESXHost ? GetDatacenterOfHost(ChildObject) : GetDatacenterOfVM(ChildObject);
		}

		public override SortedList<int, VEAlarm> GetAlerts(Dictionary<SearchOptions, string> Filter) {
			// No alarms or events are read here; the lists are always empty.
			return new SortedList<int, VEAlarm>();
		}

		public override SortedList<int, VEEvent> GetEvents(Dictionary<SearchOptions, string> Filter) {
			return new SortedList<int, VEEvent>();
		}

		#endregion

		#region Tasks

		private Vim25Api.TaskInfo GetTaskInfo(string taskIdentifier) {
			// The task's info is read through the property collector. A task the server no longer
			// knows gives null.
			return Value(GetProperties(new Vim25Api.ManagedObjectReference("Task", taskIdentifier), "info"), "info") as Vim25Api.TaskInfo;
		}

		private static TaskItemComplete ToTaskItem(Vim25Api.TaskInfo info) {
			var item = new TaskItemComplete();
			item.TaskIdentifier = info.key;
			item.TaskDescription = info.descriptionId;
			item.EntityName = info.entityName;
			// the machine a task made (create, clone), else the one it worked on
			item.EntityIdentifier = (info.result as Vim25Api.ManagedObjectReference)?.Value ?? info.entity?.Value;
			item.Progress = info.progress;
			item.QueuedTime = info.queueTime;
			item.StartTime = info.startTime;
			// The end time is copied only when the server sent one, so running tasks keep their
			// default EndTime.
			if (info.completeTimeSpecified) {
				item.EndTime = info.completeTime;
			}
			switch (info.state) {
				case Vim25Api.TaskInfoState.queued:
					item.State = TaskStatus.Queued;
					break;
				case Vim25Api.TaskInfoState.running:
					item.State = TaskStatus.Running;
					break;
				case Vim25Api.TaskInfoState.success:
					item.State = TaskStatus.Success;
					break;
				default:
					// Every state other than queued, running or success lands here. The cancelled
					// flag tells a cancel apart from a failure, and the error text is kept in both
					// cases.
					item.State = info.cancelled ? TaskStatus.Cancelled : TaskStatus.ErrorOccurred;
					item.ErrorMessage = info.error?.localizedMessage;
					break;
			}
			return item;
		}

		public override TaskItem GetTaskStatus(string TaskIdentifier, string ObjectIdentifier, VEStructureTypes ObjectType) {
			var item = new TaskItemComplete();
			if (string.IsNullOrEmpty(TaskIdentifier)) {
				// An empty task identifier returns a default item with nothing filled in.
				return item;
			}
			if (!EnsureConnected()) {
				item.State = TaskStatus.ErrorOccurred;
				return item;
			}
			var info = GetTaskInfo(TaskIdentifier);
			// A task that has dropped out of the server's list is reported as TaskNotFound, with
			// the identifier kept so the caller can match it.
			if (info == null) {
				item.TaskIdentifier = TaskIdentifier;
				item.State = TaskStatus.TaskNotFound;
				return item;
			}
			return ToTaskItem(info);
		}

		/// <summary>The recent tasks of the server, numbered from 1.</summary>
		public override SortedList<int, TaskItemComplete> GetTasks(Dictionary<SearchOptions, string> Filter) {
			var result = new SortedList<int, TaskItemComplete>();
			if (!EnsureConnected()) {
				return result;
			}
			// The task manager's recentTask list gives the tasks, in server order.
			var recent = Value(GetProperties(m_sic.taskManager, "recentTask"), "recentTask") as Vim25Api.ManagedObjectReference[] ?? new Vim25Api.ManagedObjectReference[0];
			foreach (var task in recent) {
				var info = GetTaskInfo(task.Value);
				if (info != null) {
					// Keys are Count + 1, so entries are numbered 1, 2, 3 without gaps even when a
					// task vanished between the list read and its info read.
					result.Add(result.Count + 1, ToTaskItem(info));
				}
			}
			return result;
		}

		public override VEFunctionsResult CancelTask(string TaskIdentifier, VEStructureItem TaskOwnerObject) {
			if (!EnsureConnected()) {
				return VEFunctionsResult.ConnectionFailed;
			}
			try {
				// The server is only asked to cancel; Executed means the request was accepted, not
				// that the task has already stopped.
				m_service.CancelTask(new Vim25Api.ManagedObjectReference("Task", TaskIdentifier));
				return VEFunctionsResult.Executed;
			} catch (System.Web.Services.Protocols.SoapException ex) {
				LastErrorDescription = ex.Message;
				// An unknown task identifier maps to ObjectNotFound; any other fault maps to
				// ErrorOccurred with its message kept.
				return ex.Code.Name == "ManagedObjectNotFound" ? VEFunctionsResult.ObjectNotFound : VEFunctionsResult.ErrorOccurred;
			}
		}

		/// <summary>Waits until the task has ended; true when it succeeded.</summary>
		private bool WaitForTask(Vim25Api.ManagedObjectReference task) {
			// The loop polls every 500 ms and keeps going as long as the task is queued or
			// running. It returns false for an error state or a task that vanished, true for
			// success.
			while (true) {
				var info = GetTaskInfo(task.Value);
				if (info == null || info.state == Vim25Api.TaskInfoState.error) {
					LastErrorDescription = info?.error?.localizedMessage;
					return false;
				}
				if (info.state == Vim25Api.TaskInfoState.success) {
					return true;
				}
				Thread.Sleep(500);
			}
		}

		#endregion

		#region Power operations

		/// <summary>
		/// Starts a power task when the VM is in one of the allowed states, and waits for it unless
		/// asynchronous.
		/// </summary>
		private VEFunctionsResult ChangePowerState(VirtualMachine VMObject, bool asynchron, Func<Vim25Api.ManagedObjectReference, Vim25Api.ManagedObjectReference> start, params PowerState[] allowed) {
			if (!EnsureConnected()) {
				return VEFunctionsResult.ConnectionFailed;
			}
			// The current state is read from the server rather than taken from VMObject, so a
			// stale PowerStatus on the caller's object does not decide the check.
			var current = GetVirtualMachineOrTemplate(VMObject.Identifier, false);
			if (current == null) {
				return VEFunctionsResult.ObjectNotFound;
			}
			// Templates cannot be powered, and the live state must be one of the allowed ones.
			// Otherwise PowerStateFailed is returned without starting a task.
			if (current.IsTemplate || !allowed.Contains(current.PowerStatus)) {
				return VEFunctionsResult.PowerStateFailed;
			}
			var task = start(new Vim25Api.ManagedObjectReference("VirtualMachine", VMObject.Identifier));
			// The task identifier is stored on the caller's object so the caller can follow or
			// cancel the task.
			VMObject.TaskIdentifier = task.Value;
			if (asynchron) {
				// In the asynchronous case Complete means only that the task was started. The
				// background report waits for the task to end.
				ReportPowerStatus(VMObject.Identifier, task);
				return VEFunctionsResult.Complete;
			}
			var result = WaitForTask(task) ? VEFunctionsResult.Complete : VEFunctionsResult.ErrorOccurred;
			// In the synchronous case the task has already ended, so the report reads the new
			// state at once.
			ReportPowerStatus(VMObject.Identifier, null);
			return result;
		}

		/// <summary>
		/// Once the task (if any) has ended, reads the VM anew and reports its power state
		/// (RefreshVMPowerStatus) to the window thread that started the operation, as the tabs and
		/// grids showing the VM expect it from the monitoring of a connector.
		/// </summary>
		private void ReportPowerStatus(string identifier, Vim25Api.ManagedObjectReference task) {
			// The report is sent only when events are enabled and the call runs on a Windows Forms
			// thread. BackgroundWorker raises RunWorkerCompleted back on that captured context, so
			// the event arrives on the window thread; other callers get no event.
			if (!s_bSendEvents || !(SynchronizationContext.Current is System.Windows.Forms.WindowsFormsSynchronizationContext)) {
				return;
			}
			var monitor = new System.ComponentModel.BackgroundWorker();
			monitor.DoWork += (sender, e) => {
				if (task != null) {
					WaitForTask(task);
				}
				e.Result = GetVirtualMachineOrTemplate(identifier, false);
			};
			monitor.RunWorkerCompleted += (sender, e) => {
				// Errors in the worker and a VM that vanished are dropped silently; no event is
				// raised in either case.
				if (e.Error == null && e.Result != null) {
					EventRefreshVMPowerStatus((VirtualMachine)e.Result);
				}
			};
			monitor.RunWorkerAsync();
		}

		public override VEFunctionsResult StartVM(VirtualMachine VMObject, bool Asynchron) {
			// A start is allowed from off or suspended; a stop from on or suspended; a suspend or
			// reset only from on. Only the start can run asynchronously.
			return ChangePowerState(VMObject, Asynchron, vm => m_service.PowerOnVM_Task(vm, null), PowerState.PowerOff, PowerState.Suspended);
		}

		public override VEFunctionsResult StopVM(VirtualMachine VMObject) {
			return ChangePowerState(VMObject, false, vm => m_service.PowerOffVM_Task(vm), PowerState.PowerOn, PowerState.Suspended);
		}

		public override VEFunctionsResult PauseVM(VirtualMachine VMObject) {
			// Suspend, reset and stop always wait for their task.
			return ChangePowerState(VMObject, false, vm => m_service.SuspendVM_Task(vm), PowerState.PowerOn);
		}

		public override VEFunctionsResult ResetVM(VirtualMachine VMObject) {
			return ChangePowerState(VMObject, false, vm => m_service.ResetVM_Task(vm), PowerState.PowerOn);
		}

		public override VEFunctionsResult GuestSystemReboot(VirtualMachine VMObject) {
			return GuestOperation(VMObject, false);
		}

		public override VEFunctionsResult GuestSystemShutdown(VirtualMachine VMObject) {
			return GuestOperation(VMObject, true);
		}

		/// <summary>A reboot or shutdown through the VMware Tools of a running VM.</summary>
		private VEFunctionsResult GuestOperation(VirtualMachine VMObject, bool shutdown) {
			// Guest reboot and shutdown need a running VM, and the request goes through the tools
			// inside the guest.
			if (!EnsureConnected()) {
				return VEFunctionsResult.ConnectionFailed;
			}
			var current = GetVirtualMachineOrTemplate(VMObject.Identifier, false);
			if (current == null) {
				return VEFunctionsResult.ObjectNotFound;
			}
			if (current.PowerStatus != PowerState.PowerOn) {
				return VEFunctionsResult.PowerStateFailed;
			}
			try {
				if (shutdown) {
					m_service.ShutdownGuest(new Vim25Api.ManagedObjectReference("VirtualMachine", VMObject.Identifier));
				} else {
					m_service.RebootGuest(new Vim25Api.ManagedObjectReference("VirtualMachine", VMObject.Identifier));
				}
				// These calls return no task, so the report reads the state right away. The guest
				// may not have changed state yet at that point.
				ReportPowerStatus(VMObject.Identifier, null);
				return VEFunctionsResult.Complete;
			} catch (System.Web.Services.Protocols.SoapException ex) {
				LastErrorDescription = ex.Message;
				// Any SOAP fault, such as tools not running, is reported as VMToolsFailed.
				return VEFunctionsResult.VMToolsFailed;
			}
		}

		#endregion

		#region Create, clone, convert and delete

		public override bool CreateVM(CreatePropertiesToCommit CreateProperties) {
			if (!EnsureConnected()) {
				return false;
			}
			try {
				// The folder given wins. Otherwise the datacenter's vmFolder is read, which
				// requires the datacenter item to be set.
				var folder = CreateProperties.VMFolder != null && !string.IsNullOrEmpty(CreateProperties.VMFolder.Identifier)
					? ReferenceOf(CreateProperties.VMFolder.Identifier)
					: (Vim25Api.ManagedObjectReference)Value(GetProperties(ReferenceOf(CreateProperties.Datacenter.Identifier), "vmFolder"), "vmFolder");
				var config = new Vim25Api.VirtualMachineConfigSpec {
					name = CreateProperties.VMName, annotation = CreateProperties.VMDescription, guestId = CreateProperties.GuestID,
					numCPUs = CreateProperties.VirtualProcessors, numCPUsSpecified = CreateProperties.VirtualProcessors > 0,
					memoryMB = CreateProperties.MemoryinMB, memoryMBSpecified = CreateProperties.MemoryinMB > 0
				};
				// The pool given wins. Otherwise the cluster's root resource pool is read.
				var pool = CreateProperties.ResourcePool != null && !string.IsNullOrEmpty(CreateProperties.ResourcePool.Identifier)
					? ReferenceOf(CreateProperties.ResourcePool.Identifier)
					: (Vim25Api.ManagedObjectReference)Value(GetProperties(GetManagedObject(CreateProperties.Cluster), "resourcePool"), "resourcePool");
				// The host is optional and is passed as null when not given.
				var host = CreateProperties.Host != null && !string.IsNullOrEmpty(CreateProperties.Host.Identifier) ? ReferenceOf(CreateProperties.Host.Identifier) : null;
				var task = m_service.CreateVM_Task(folder, config, pool, host);
				if (s_bSendEvents) {
					// The task identifier is announced before waiting, so listeners can follow the
					// creation while it runs.
					EventCreateVMTaskIdentifier(CreateProperties.VMName, task.Value);
				}
				if (!WaitForTask(task)) {
					return false;
				}
				// The new machine is found by name because the task's result is not read here.
				var created = GetVirtualMachineOrTemplateByName(CreateProperties.VMName, false);
				if (CreateProperties.ConvertToTemplateAfterCreate) {
					// When the machine is converted to a template, the conversion result is
					// returned and power-on is skipped.
					return ConvertVMInTemplateSynchron(created);
				}
				if (CreateProperties.PowerOnAfterCreate) {
					// Power-on is started asynchronously and its result does not change the return
					// value.
					StartVM(created, true);
				}
				return true;
			} catch (Exception ex) {
				// Any exception, from the server or from a missing input, becomes false with its
				// message kept.
				LastErrorDescription = ex.Message;
				return false;
			}
		}

		/// <summary>Starts cloning the source VM or template into a new VM; the task identifier is handed back.</summary>
		public override CloneCreateResults CloneVM(PropertiesToCommit Sources, ref string CloneTaskIdentifier) {
			// Sources?.VMName keeps a null Sources from throwing here, so Clone reports it as
			// SourceVMMissing.
			return Clone(Sources, Sources?.VMName, false, ref CloneTaskIdentifier);
		}

		/// <summary>Clones the source VM into a new template and waits for it.</summary>
		public override CloneCreateResults CloneToTemplate(PropertiesToCommit Sources, string NameOfTemplate) {
			string taskIdentifier = null;
			var result = Clone(Sources, NameOfTemplate, true, ref taskIdentifier);
			// Any result other than WorkStarted is returned unchanged, and no wait happens.
			if (result != CloneCreateResults.WorkStarted) {
				return result;
			}
			return WaitForTask(new Vim25Api.ManagedObjectReference("Task", taskIdentifier)) ? CloneCreateResults.Complete : CloneCreateResults.CloneTaskFailed;
		}

		private CloneCreateResults Clone(PropertiesToCommit Sources, string name, bool template, ref string taskIdentifier) {
			// The source and the name are checked before the connection, so these two results come
			// back even when offline.
			if (Sources == null || Sources.VirtualMachineItem == null || string.IsNullOrEmpty(Sources.VirtualMachineItem.Identifier)) {
				return CloneCreateResults.SourceVMMissing;
			}
			if (string.IsNullOrEmpty(name)) {
				return CloneCreateResults.NameNotValid;
			}
			if (!EnsureConnected()) {
				return CloneCreateResults.NoConnection;
			}
			// The source is read from the server to confirm it exists and to learn its parent
			// folder.
			var source = GetVirtualMachineOrTemplate(Sources.VirtualMachineItem.Identifier, false);
			if (source == null) {
				return CloneCreateResults.SourceVMMissing;
			}
			var spec = new Vim25Api.VirtualMachineCloneSpec {
				template = template,
				powerOn = Sources.PowerOn && !template,
				location = new Vim25Api.VirtualMachineRelocateSpec {
					pool = IsGiven(Sources.ResourcePool) ? ReferenceOf(Sources.ResourcePool.Identifier) : null,
					host = IsGiven(Sources.Host) ? ReferenceOf(Sources.Host.Identifier) : null,
					datastore = IsGiven(Sources.Datastore) ? ReferenceOf(Sources.Datastore.Identifier) : null
				}
			};
			// Without a target folder, the clone is placed in the source's own parent folder.
			var folder = IsGiven(Sources.VMFolder) ? ReferenceOf(Sources.VMFolder.Identifier) : new Vim25Api.ManagedObjectReference("Folder", source.ParentFolderIdentifier);
			try {
				// Only SOAP faults are caught here; the identifier is set only when the task was
				// started.
				taskIdentifier = m_service.CloneVM_Task(new Vim25Api.ManagedObjectReference("VirtualMachine", source.Identifier), folder, name, spec).Value;
			} catch (System.Web.Services.Protocols.SoapException ex) {
				LastErrorDescription = ex.Message;
				return CloneCreateResults.ErrorOccurred;
			}
			if (s_bSendEvents) {
				EventCloneVMTaskIdentifier(taskIdentifier);
			}
			return CloneCreateResults.WorkStarted;
		}

		private static bool IsGiven(VEStructureItem item) {
			return item != null && !string.IsNullOrEmpty(item.Identifier);
		}

		public override CopyResult CopyVMTemplate(string NewName, string NewDescription, string SourceIdentifier, bool Asynchron) {
			var result = new CopyResult();
			var sources = new PropertiesToCommit(VirtualEnvironmentType.ESX);
			// Clone needs only the source identifier, so the item is built with an empty name.
			sources.VirtualMachineItem = new VEStructureItem(string.Empty, SourceIdentifier, VEStructureTypes.VMorTemplate);
			string taskIdentifier = null;
			result.SourceMachine = string.IsNullOrEmpty(SourceIdentifier) ? null : GetVirtualMachineOrTemplate(SourceIdentifier, false);
			// The copy is always made as a template.
			result.Result = Clone(sources, NewName, true, ref taskIdentifier);
			result.TaskIdentifier = taskIdentifier;
			// In the asynchronous case the result stays WorkStarted and the caller gets the task
			// identifier to follow it.
			if (result.Result == CloneCreateResults.WorkStarted && !Asynchron) {
				result.Result = WaitForTask(new Vim25Api.ManagedObjectReference("Task", taskIdentifier)) ? CloneCreateResults.Complete : CloneCreateResults.CloneTaskFailed;
				// The error text comes from WaitForTask, which stores the task's message on
				// failure.
				result.ErrorDescription = result.Result == CloneCreateResults.Complete ? string.Empty : LastErrorDescription;
				// The new template is looked up by name once the task has ended.
				result.TargetMachine = GetVirtualMachineOrTemplateByName(NewName, false);
			}
			return result;
		}

		public override bool ConvertVMInTemplate(VirtualMachine VMObject) {
			// Both conversion entry points do the same work, because MarkAsTemplate returns
			// directly without a task.
			return ConvertVMInTemplateSynchron(VMObject);
		}

		public override bool ConvertVMInTemplateSynchron(VirtualMachine VMObject) {
			if (VMObject == null || !EnsureConnected()) {
				return false;
			}
			try {
				m_service.MarkAsTemplate(new Vim25Api.ManagedObjectReference("VirtualMachine", VMObject.Identifier));
				return true;
			} catch (System.Web.Services.Protocols.SoapException ex) {
				LastErrorDescription = ex.Message;
				return false;
			}
		}

		/// <summary>Turns a template into a VM of the given resource pool (or the pool of the cluster given) and host.</summary>
		public override bool ConvertTemplateInVM(PropertiesToCommit ParentStructureItems, VirtualMachine VMObject) {
			if (VMObject == null || ParentStructureItems == null || !EnsureConnected()) {
				return false;
			}
			var host = IsGiven(ParentStructureItems.Host) ? ReferenceOf(ParentStructureItems.Host.Identifier) : null;
			try {
				// TargetPool may be null when neither a pool nor a cluster is given.
				m_service.MarkAsVirtualMachine(new Vim25Api.ManagedObjectReference("VirtualMachine", VMObject.Identifier), TargetPool(ParentStructureItems), host);
				return true;
			} catch (System.Web.Services.Protocols.SoapException ex) {
				LastErrorDescription = ex.Message;
				return false;
			}
		}

		/// <summary>Powers the VM off if it runs, then deletes it from the disk.</summary>
		public override bool DeleteVM(VirtualMachine VMObject) {
			if (VMObject == null || !EnsureConnected()) {
				return false;
			}
			var current = GetVirtualMachineOrTemplate(VMObject.Identifier, false);
			if (current == null) {
				return false;
			}
			var vm = new Vim25Api.ManagedObjectReference("VirtualMachine", current.Identifier);
			// Any state other than PowerOff, including suspended and unknown, first needs a
			// power-off task. If that task fails, nothing is deleted.
			if (current.PowerStatus != PowerState.PowerOff && !WaitForTask(m_service.PowerOffVM_Task(vm))) {
				return false;
			}
			// Destroy_Task removes the VM and its files from the datastore.
			if (!WaitForTask(m_service.Destroy_Task(vm))) {
				return false;
			}
			if (s_bSendEvents) {
				// The deletion event is raised only after both tasks succeeded.
				EventObjectChildDeleted(current.Identifier);
			}
			return true;
		}

		/// <summary>The resource pool of the target: the one given, or that of the cluster given.</summary>
		private Vim25Api.ManagedObjectReference TargetPool(PropertiesToCommit Target) {
			// A given pool wins over a cluster. A cluster yields its resourcePool property, and
			// with neither given the result is null.
			return IsGiven(Target.ResourcePool) ? ReferenceOf(Target.ResourcePool.Identifier)
				: IsGiven(Target.Cluster) ? (Vim25Api.ManagedObjectReference)Value(GetProperties(ReferenceOf(Target.Cluster.Identifier), "resourcePool"), "resourcePool") : null;
		}

		/// <summary>Moves the VM to the host (or the cluster) of the target and waits until it is there.</summary>
		public override bool MigrateVM(VirtualMachine VMObject, PropertiesToCommit Target) {
			if (VMObject == null || Target == null || !EnsureConnected()) {
				return false;
			}
			var host = IsGiven(Target.Host) ? ReferenceOf(Target.Host.Identifier) : null;
			try {
				// The call waits for the migration task, so the result says whether the move
				// finished successfully.
				return WaitForTask(m_service.MigrateVM_Task(new Vim25Api.ManagedObjectReference("VirtualMachine", VMObject.Identifier), TargetPool(Target), host,
					Vim25Api.VirtualMachineMovePriority.defaultPriority, Vim25Api.VirtualMachinePowerState.poweredOff, false));
			} catch (System.Web.Services.Protocols.SoapException ex) {
				LastErrorDescription = ex.Message;
				return false;
			}
		}

		#endregion
	}

	/// <summary>
	/// Caches the names of the managed objects (hosts, pools, folders, datastores) that many VMs
	/// share, so that reading a list of VMs asks the server once for each.
	/// </summary>
	public class EsxManagedObjectPropertyCache {
		/// <summary>
		/// Names are keyed by managed object id only.
		/// </summary>
		private readonly Dictionary<string, string> m_names = new Dictionary<string, string>();

		internal string GetName(Vim25Api.ManagedObjectReference mor, ESXEnvironment environment) {
			string name;
			// A null name is stored as well, so an object that could not be read is not asked for
			// again within the same cache.
			if (!m_names.TryGetValue(mor.Value, out name)) {
				name = environment.ReadName(mor);
				m_names[mor.Value] = name;
			}
			return name;
		}
	}
}
