/*
 * Queries a virtualization server's inventory through the Vim25 property collector and turns the
 * results into VEStructureItem trees. GetVmAndTemplatesView walks downward from a start object
 * through folders, datacenters, resource pools and virtual apps. It indexes every returned object
 * by its reference value and hands that index to AddNestedObjects, which rebuilds the hierarchy
 * recursively. GetDatacenterOfVM and GetDatacenterOfHost walk upward from one VM or host along
 * parent links and return the datacenter they reach. Each query method first connects through
 * ConnectEnvironment when m_service is null, returns null if that fails, and reads m_sic for the
 * root folder and the property collector.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Text;
namespace prileno.vVE.vVM {
	/// <summary>
	/// Defines a connection to an ESX server (4.0 up to now).
	/// </summary>
	public partial class ESXEnvironment : VEConnector {

		/// <summary>
		/// Gets the VM list view content.
		/// </summary>
		/// <param name="StartObject">The object to start with (null, for the overall environment).</param>
		private VEStructureItem GetVmAndTemplatesView(VEStructureItem StartObject, string[] PathSet) {
			// The connection is made lazily because m_sic and the service are needed by everything
			// below; a failed connect ends the method with null before any of them is touched.
			if (m_service == null) {
				if (!ConnectEnvironment()) {
					return null;
				}
			}

			var loResult = default(VEStructureItem);
			// The default start point is the inventory root. Only a StartObject of a concrete type
			// (neither Root nor None) replaces it with its own managed object reference, so a null
			// StartObject and a Root item both yield the whole environment.
			var datacenterClass = m_sic.rootFolder;

			if (!(StartObject == null)) {
				if ((StartObject.MyType != VEStructureTypes.Root) & (StartObject.MyType != VEStructureTypes.None)) {
					datacenterClass = GetManagedObject(StartObject);
				}
			}
			//breadth first search
			Vim25Api.TraversalSpec bfsVmf = new Vim25Api.TraversalSpec();
			bfsVmf.name = "dcToVmf";
			bfsVmf.type = "Datacenter";
			bfsVmf.path = "vmFolder";
			bfsVmf.skip = false;
			// skipSpecified must be true for the XML serializer to send skip at all. With skip
			// false, objects reached over this path are reported themselves whenever a property
			// spec matches their type.
			bfsVmf.skipSpecified = true;
			bfsVmf.selectSet = new Vim25Api.SelectionSpec[1] { new Vim25Api.SelectionSpec() };
			bfsVmf.selectSet[0].name = "visitFolders";

			Vim25Api.TraversalSpec bfsVapp2Vm = new Vim25Api.TraversalSpec();
			bfsVapp2Vm.name = "vaToVm";
			bfsVapp2Vm.type = "VirtualApp";
			bfsVapp2Vm.path = "vm";
			bfsVapp2Vm.skip = false;
			bfsVapp2Vm.skipSpecified = true;

			Vim25Api.TraversalSpec bfsVapp = new Vim25Api.TraversalSpec();
			bfsVapp.name = "vaToVA";
			bfsVapp.type = "VirtualApp";
			bfsVapp.path = "resourcePool";
			bfsVapp.skip = false;
			bfsVapp.skipSpecified = true;
			bfsVapp.selectSet = new Vim25Api.SelectionSpec[4] { new Vim25Api.SelectionSpec(), new Vim25Api.SelectionSpec(), new Vim25Api.SelectionSpec(), new Vim25Api.SelectionSpec() };
			bfsVapp.selectSet[0].name = "vaToVA";
			bfsVapp.selectSet[1].name = "vaToVm";
			bfsVapp.selectSet[2].name = "rpToRp";
			bfsVapp.selectSet[3].name = "rpToVm";

			Vim25Api.TraversalSpec bfsRp2Vm = new Vim25Api.TraversalSpec();
			bfsRp2Vm.name = "rpToVm";
			bfsRp2Vm.type = "ResourcePool";
			bfsRp2Vm.path = "vm";
			bfsRp2Vm.skip = false;
			bfsRp2Vm.skipSpecified = true;

			Vim25Api.TraversalSpec bfsRp = new Vim25Api.TraversalSpec();
			bfsRp.name = "rpToRp";
			bfsRp.type = "ResourcePool";
			bfsRp.path = "resourcePool";
			bfsRp.skip = false;
			bfsRp.skipSpecified = true;
			bfsRp.selectSet = new Vim25Api.SelectionSpec[4] { new Vim25Api.SelectionSpec(), new Vim25Api.SelectionSpec(), new Vim25Api.SelectionSpec(), new Vim25Api.SelectionSpec() };
			bfsRp.selectSet[0].name = "rpToRp";
			bfsRp.selectSet[1].name = "rpToVm";
			bfsRp.selectSet[2].name = "vaToVA";
			bfsRp.selectSet[3].name = "vaToVm";

			Vim25Api.TraversalSpec bfsVmfRoot = new Vim25Api.TraversalSpec();
			bfsVmfRoot.name = "visitFolders";
			bfsVmfRoot.type = "Folder";
			bfsVmfRoot.path = "childEntity";
			bfsVmfRoot.skip = false;
			bfsVmfRoot.skipSpecified = true;
			bfsVmfRoot.selectSet = new Vim25Api.SelectionSpec[6] { new Vim25Api.SelectionSpec(), new Vim25Api.SelectionSpec(), new Vim25Api.SelectionSpec(), new Vim25Api.SelectionSpec(), new Vim25Api.SelectionSpec(),
				new Vim25Api.SelectionSpec() };
			bfsVmfRoot.selectSet[0].name = "visitFolders";
			bfsVmfRoot.selectSet[1].name = "dcToVmf";
			bfsVmfRoot.selectSet[2].name = "vaToVA";
			bfsVmfRoot.selectSet[3].name = "vaToVm";
			bfsVmfRoot.selectSet[4].name = "rpToRp";
			bfsVmfRoot.selectSet[5].name = "rpToVm";

			// All six specs go into the start object's selectSet. The collector applies those
			// whose type matches the start object and looks up the rest by name during recursion.
			var selectorSpec = new Vim25Api.SelectionSpec[] { bfsVmfRoot, bfsVmf, bfsVapp, bfsVapp2Vm, bfsRp, bfsRp2Vm };

			var vmProps = new Vim25Api.PropertySpec();
			vmProps.type = "VirtualMachine";
			vmProps.all = false;
			// The VM properties come from the caller, so what SetVMProperties later receives for
			// each VM depends on the PathSet passed in here.
			vmProps.pathSet = PathSet;

			var pr = new Vim25Api.PropertySpec();
			pr.type = "VirtualApp";
			pr.all = false;
			// resourcePool and vm are the arrays AddNestedObjects descends through for pools and
			// vApps.
			pr.pathSet = new [] { "name", "resourcePool", "vm" };

			var pra = new Vim25Api.PropertySpec();
			pra.type = "ResourcePool";
			pra.all = false;
			pra.pathSet = new [] { "name", "resourcePool", "vm" };

			var pf = new Vim25Api.PropertySpec();
			pf.type = "Folder";
			pf.all = false;
			// childType lets GetVEStructureType classify a folder, while childEntity drives the
			// descent.
			pf.pathSet = new [] { "name", "childEntity", "childType" };

			var dc = new Vim25Api.PropertySpec();
			dc.type = "Datacenter";
			dc.all = false;
			// vmFolder is read so that AddNestedObjects can hang the VM folder's children directly
			// under the datacenter.
			dc.pathSet = new [] { "name", "vmFolder" };

			var ps = new Vim25Api.PropertyFilterSpec();
			ps.propSet = new[] { vmProps, pr, pra, pf, dc };

			ps.objectSet = new Vim25Api.ObjectSpec[1] { new Vim25Api.ObjectSpec() };
			ps.objectSet[0].obj = datacenterClass;
			// With skip false the start object itself is included in the results, which the lookup
			// below needs in order to root the tree.
			ps.objectSet[0].skip = false;
			ps.objectSet[0].selectSet = selectorSpec;

			Vim25Api.ObjectContent[] oca = default(Vim25Api.ObjectContent[]);

			oca = RetrieveProperties(m_sic.propertyCollector, new[] { ps });

			// A null result from RetrieveProperties leaves loResult at null.
			if (!((oca == null))) {
				// This one cache instance is passed through every recursive AddNestedObjects call
				// and into each SetVMProperties call of this build.
				var propertyCahce = new EsxManagedObjectPropertyCache();
				var values = new SortedList<string, VEStructureItem>();
				var folderDics = new Dictionary<string, Vim25Api.ObjectContent>();
				Vim25Api.ObjectContent folderObject = null;

				foreach (var oc in oca) {
					// Every returned object is keyed by its reference value alone, so
					// Dictionary.Add throws if two results share a value, even when their types
					// differ.
					folderDics.Add(oc.obj.Value, oc);

					// The start object's content is matched by both type and value. If the
					// collector returned none for it, folderObject stays null and the method
					// returns null.
					if (oc.obj.type.CompareTo(datacenterClass.type) == 0 && oc.obj.Value.CompareTo(datacenterClass.Value) == 0) {
						folderObject = oc;
					}
				}
				if (!((folderObject == null))) {
					var item = new VEStructureItem();
					// Identifier must be set before AddNestedObjects runs, because it is the key
					// that method uses to find this object's content; Name and MyType are filled
					// in there.
					item.Identifier = datacenterClass.Value;
					item.VEType = VirtualEnvironmentType.ESX;

					AddNestedObjects(item, folderDics, propertyCahce);
					loResult = item;
				}
			}

			return loResult;
		}

		/// <summary>
		/// For a given VM identifier returns the object of the datacenter.
		/// </summary>
		/// <param name="vmItem">VM for the identifier of which the datacenter should be returned.</param>
		private VEStructureItem GetDatacenterOfVM(VEStructureItem vmItem) {
			if (m_service == null) {
				if (!ConnectEnvironment()) {
					return null;
				}
			}

			VEStructureItem loResult = null;

			Vim25Api.ManagedObjectReference vmClass = null;

			if (!((vmItem == null))) {
				// Only a VM or template item is resolved. Any other type, or a null item, leaves
				// vmClass null, and the method returns null without querying.
				if (vmItem.MyType == VEStructureTypes.VMorTemplate) {
					vmClass = GetManagedObject(vmItem);
				}
			}

			if ((vmClass == null)) {
				return null;
			}

			// From the VM, parent leads to its folder and parentVApp to a containing vApp. vApps
			// chain on through parentVApp and parentFolder, and folders keep following parent
			// through vmfToVmf. vmfToVmf applies only to Folder objects, so the climb ends at the
			// first parent that is not a folder.
			Vim25Api.TraversalSpec bfsVM2VmfParent = new Vim25Api.TraversalSpec();
			bfsVM2VmfParent.name = "vmToVmf";
			bfsVM2VmfParent.type = "VirtualMachine";
			bfsVM2VmfParent.path = "parent";
			bfsVM2VmfParent.skip = false;
			bfsVM2VmfParent.skipSpecified = true;
			bfsVM2VmfParent.selectSet = new Vim25Api.SelectionSpec[1] { new Vim25Api.SelectionSpec() };
			bfsVM2VmfParent.selectSet[0].name = "vmfToVmf";

			Vim25Api.TraversalSpec bfsVM2VApp = new Vim25Api.TraversalSpec();
			bfsVM2VApp.name = "vmToVApp";
			bfsVM2VApp.type = "VirtualMachine";
			bfsVM2VApp.path = "parentVApp";
			bfsVM2VApp.skip = false;
			bfsVM2VApp.skipSpecified = true;
			bfsVM2VApp.selectSet = new Vim25Api.SelectionSpec[2] { new Vim25Api.SelectionSpec(), new Vim25Api.SelectionSpec() };
			bfsVM2VApp.selectSet[0].name = "vAppToVApp";
			bfsVM2VApp.selectSet[1].name = "vAppToVmf";

			Vim25Api.TraversalSpec bfsVApp2VApp = new Vim25Api.TraversalSpec();
			bfsVApp2VApp.name = "vAppToVApp";
			bfsVApp2VApp.type = "VirtualApp";
			bfsVApp2VApp.path = "parentVApp";
			bfsVApp2VApp.skip = false;
			bfsVApp2VApp.skipSpecified = true;
			bfsVApp2VApp.selectSet = new Vim25Api.SelectionSpec[2] { new Vim25Api.SelectionSpec(), new Vim25Api.SelectionSpec() };
			bfsVApp2VApp.selectSet[0].name = "vAppToVApp";
			bfsVApp2VApp.selectSet[1].name = "vAppToVmf";

			Vim25Api.TraversalSpec bfsVApp2VmfParent = new Vim25Api.TraversalSpec();
			bfsVApp2VmfParent.name = "vAppToVmf";
			bfsVApp2VmfParent.type = "VirtualApp";
			bfsVApp2VmfParent.path = "parentFolder";
			bfsVApp2VmfParent.skip = false;
			bfsVApp2VmfParent.skipSpecified = true;
			bfsVApp2VmfParent.selectSet = new Vim25Api.SelectionSpec[1] { new Vim25Api.SelectionSpec() };
			bfsVApp2VmfParent.selectSet[0].name = "vmfToVmf";

			Vim25Api.TraversalSpec bfsVmf2VmfParent = new Vim25Api.TraversalSpec();
			bfsVmf2VmfParent.name = "vmfToVmf";
			bfsVmf2VmfParent.type = "Folder";
			bfsVmf2VmfParent.path = "parent";
			bfsVmf2VmfParent.skip = false;
			bfsVmf2VmfParent.skipSpecified = true;
			bfsVmf2VmfParent.selectSet = new Vim25Api.SelectionSpec[1] { new Vim25Api.SelectionSpec() };
			bfsVmf2VmfParent.selectSet[0].name = "vmfToVmf";

			var selectorSpec = new Vim25Api.SelectionSpec[] { bfsVM2VmfParent, bfsVM2VApp, bfsVApp2VApp, bfsVApp2VmfParent, bfsVmf2VmfParent };

			var vmProps = new Vim25Api.PropertySpec();
			vmProps.type = "VirtualMachine";
			vmProps.all = false;
			vmProps.pathSet = new [] { "name", "parent", "parentVApp" };

			var vAppProps = new Vim25Api.PropertySpec();
			vAppProps.type = "VirtualApp";
			vAppProps.all = false;
			vAppProps.pathSet = new [] { "name", "parentVApp", "parentFolder" };

			var folderProps = new Vim25Api.PropertySpec();
			folderProps.type = "Folder";
			folderProps.all = false;
			folderProps.pathSet = new [] { "name", "parent", "childType" };

			var dcProps = new Vim25Api.PropertySpec();
			dcProps.type = "Datacenter";
			dcProps.all = false;
			dcProps.pathSet = new [] { "name" };

			var ps = new Vim25Api.PropertyFilterSpec();
			// Only Datacenter is in the property set, so the collector reports content for
			// datacenters alone; folders and vApps passed on the way are traversed but not
			// returned.
			ps.propSet = new[] { dcProps };

			ps.objectSet = new Vim25Api.ObjectSpec[1] { new Vim25Api.ObjectSpec() };
			ps.objectSet[0].obj = vmClass;
			ps.objectSet[0].skip = false;
			ps.objectSet[0].selectSet = selectorSpec;

			Vim25Api.ObjectContent[] oca;
			oca = RetrieveProperties(m_sic.propertyCollector, new[] { ps });

			if (!((oca == null))) {
				// If several datacenters come back, each one overwrites loResult, so the last one
				// in the returned array wins.
				for (int i = 0; i <= oca.Length - 1; i++) {
					Vim25Api.ObjectContent oc = oca[i];
					VEStructureTypes type = GetVEStructureType(oc.obj);
					if (type == VEStructureTypes.DataCenter) {
						string identifier = oc.obj.Value;
						string name = null;
						if (oc.propSet != null) {
							foreach (Vim25Api.DynamicProperty dp in oc.propSet) {
								// Property names are compared case-insensitively. A missing or
								// empty name falls back to the localized UndeterminedPropertyValue
								// text, so the returned item always has a name.
								if (dp.name.ToLower().CompareTo("name") == 0) {
									name = dp.val.ToString();
								}
							}
						}

						if (string.IsNullOrEmpty(name)) {
							name = EnvironmentSpecificStrings.GetString("UndeterminedPropertyValue");
						}

						loResult = new VEStructureItem(name, identifier, VEStructureTypes.DataCenter);
					}
				}
			}

			return loResult;
		}

		/// <summary>
		/// For a given host identifier returns the object of the datacenter.
		/// </summary>
		/// <param name="hostItem">Host for the identifier of which the datacenter should be returned.</param>
		private VEStructureItem GetDatacenterOfHost(VEStructureItem hostItem) {
			if (m_service == null) {
				if (!ConnectEnvironment()) {
					return null;
				}
			}


			VEStructureItem loResult = null;

			Vim25Api.ManagedObjectReference hostClass = null;

			if (!((hostItem == null))) {
				// Only an ESXHost item is resolved; any other type, or null, returns null without
				// querying.
				if (hostItem.MyType == VEStructureTypes.ESXHost) {
					hostClass = GetManagedObject(hostItem);
				}
			}

			if ((hostClass == null)) {
				return null;
			}

			// A host's parent is its compute resource, and the compute resource's parent leads on
			// through hfToHf, which keeps climbing folder parents. crToHf is also listed under
			// hfToHf, so a compute resource met while climbing continues the climb.
			Vim25Api.TraversalSpec hToCR = new Vim25Api.TraversalSpec();
			hToCR.name = "hToCR";
			hToCR.type = "HostSystem";
			hToCR.path = "parent";
			hToCR.skip = false;
			hToCR.skipSpecified = true;
			hToCR.selectSet = new Vim25Api.SelectionSpec[1] { new Vim25Api.SelectionSpec() };
			hToCR.selectSet[0].name = "crToHf";

			Vim25Api.TraversalSpec crToHf = new Vim25Api.TraversalSpec();
			crToHf.name = "crToHf";
			crToHf.type = "ComputeResource";
			crToHf.path = "parent";
			crToHf.skip = false;
			crToHf.skipSpecified = true;
			crToHf.selectSet = new Vim25Api.SelectionSpec[1] { new Vim25Api.SelectionSpec() };
			crToHf.selectSet[0].name = "hfToHf";

			Vim25Api.TraversalSpec hfToHf = new Vim25Api.TraversalSpec();
			hfToHf.name = "hfToHf";
			hfToHf.type = "Folder";
			hfToHf.path = "parent";
			hfToHf.skip = false;
			hfToHf.skipSpecified = true;
			hfToHf.selectSet = new Vim25Api.SelectionSpec[2] { new Vim25Api.SelectionSpec(), new Vim25Api.SelectionSpec() };
			hfToHf.selectSet[0].name = "crToHf";
			hfToHf.selectSet[1].name = "hfToHf";

			var selSpec = new Vim25Api.SelectionSpec[] {hToCR, crToHf, hfToHf};

			var hp = new Vim25Api.PropertySpec();
			hp.type = "HostSystem";
			hp.all = false;
			hp.pathSet = new [] { "name", "parent" };
			
			var crp = new Vim25Api.PropertySpec();
			crp.type = "ComputeResource";
			crp.all = false;
			crp.pathSet = new [] { "name", "parent" };
			
			var pf = new Vim25Api.PropertySpec();
			pf.type = "Folder";
			pf.all = false;
			pf.pathSet = new [] { "name", "parent", "childType" };
			
			var dc = new Vim25Api.PropertySpec();
			dc.type = "Datacenter";
			dc.all = false;
			dc.pathSet = new [] { "name" };

			var ps = new Vim25Api.PropertyFilterSpec();
			// As in GetDatacenterOfVM, only datacenters carry a property spec, so only they appear
			// in the result.
			ps.propSet = new[] { dc };

			ps.objectSet = new Vim25Api.ObjectSpec[1] { new Vim25Api.ObjectSpec() };
			ps.objectSet[0].obj = hostClass;
			ps.objectSet[0].skip = false;
			ps.objectSet[0].selectSet = selSpec;


			Vim25Api.ObjectContent[] oca;
			oca = RetrieveProperties(m_sic.propertyCollector, new[] { ps });

			if (oca != null) {
				// The last datacenter returned wins, and the name falls back to the same localized
				// text when it is missing.
				foreach (Vim25Api.ObjectContent oc in oca) {
					VEStructureTypes type = GetVEStructureType(oc.obj);
					if (type == VEStructureTypes.DataCenter) {
						string identifier = oc.obj.Value;
						string name = null;
						if (oc.propSet != null) {
							foreach (Vim25Api.DynamicProperty dp in oc.propSet) {
								if (dp.name.ToLower().CompareTo("name") == 0) {
									name = dp.val.ToString();
								}
							}
						}

						if (string.IsNullOrEmpty(name)) {
							name = EnvironmentSpecificStrings.GetString("UndeterminedPropertyValue");
						}

						loResult = new VEStructureItem(name, identifier, VEStructureTypes.DataCenter);
					}
				}
			}

			return loResult;
		}

		/// <summary>
		/// Adds nested objects.
		/// </summary>
		private void AddNestedObjects(VEStructureItem item, Dictionary<string, Vim25Api.ObjectContent> objectContentDictionary, EsxManagedObjectPropertyCache managedObjectCache) {

			// The indexer throws KeyNotFoundException when item.Identifier has no retrieved
			// content. The root is checked before the call in GetVmAndTemplatesView, and children
			// are checked with ContainsKey before recursing.
			var folder = objectContentDictionary[item.Identifier];
			if ((folder != null)) {

				Vim25Api.ManagedObjectReference[] resourcePool = null;
				Vim25Api.ManagedObjectReference[] vm = null;
				Vim25Api.ManagedObjectReference[] childEntity = null;
				string[] childTypes = null;

				// Property names are lower-cased before matching, and any property not listed here
				// is ignored.
				foreach (Vim25Api.DynamicProperty dp in folder.propSet) {
					string name = dp.name.ToLower();
					if (name.CompareTo("name".ToLower())==0) {
						item.Name = dp.val.ToString();
					} else if (name.CompareTo("resourcePool".ToLower())==0) {
						resourcePool = (Vim25Api.ManagedObjectReference[])dp.val;
					} else if (name.CompareTo("vm".ToLower())==0) {
						vm = (Vim25Api.ManagedObjectReference[])dp.val;
					} else if (name.CompareTo("childEntity".ToLower())==0) {
						childEntity = (Vim25Api.ManagedObjectReference[])dp.val;
					} else if (name.CompareTo("childType".ToLower())==0) {
						childTypes = (string[])dp.val;
					} else if (name.CompareTo("vmFolder".ToLower())==0) {
						// A datacenter's vmFolder is flattened: the VM folder's own childEntity
						// becomes this item's childEntity. VMs and folders under it then hang
						// directly from the datacenter item, and the VM folder gets no item of its
						// own.
						var mo = (Vim25Api.ManagedObjectReference)dp.val;
						if (objectContentDictionary.ContainsKey(mo.Value)) {
							var oc = objectContentDictionary[mo.Value];
							foreach (Vim25Api.DynamicProperty p in oc.propSet) {
								if (p.name.ToLower().CompareTo("childEntity".ToLower())==0) {
									childEntity = (Vim25Api.ManagedObjectReference[])p.val;
									break;
								}
							}
						}
					}
				}


				// The type is derived from the object reference plus childTypes; childTypes stays
				// null for objects that have no childType property.
				item.MyType = GetVEStructureType(folder.obj, childTypes);
				switch (item.MyType) {
					case VEStructureTypes.Folder:
					case VEStructureTypes.Environment:
					case VEStructureTypes.DataCenter:
						// Children with no entry in the dictionary, meaning the collector reported
						// no content for them, are skipped without notice.
						if ((childEntity != null)) {
							foreach (Vim25Api.ManagedObjectReference mo in childEntity) {
								if (objectContentDictionary.ContainsKey(mo.Value)) {
									var oc = objectContentDictionary[mo.Value];
									if (mo.type.ToLower().CompareTo("VirtualMachine".ToLower())==0) {
										//vm
										var vInfo = SetVMProperties(mo.Value, oc.propSet, ObjectTypes.none, managedObjectCache, false);

										var item1 = new VEStructureItem();
										item1.VEType = VirtualEnvironmentType.ESX;
										item1.Identifier = vInfo.Identifier;
										item1.Name = vInfo.Name;
										item1.MyType = VEStructureTypes.VMorTemplate;
										item1.Networks = new SortedList<string, VEStructureItem>();
										item1.Properties = new Dictionary<string, object>();
										item1.Properties.Add("VirtualMachine", vInfo);

										if (item.VMsAndTemplates == null) {
											item.VMsAndTemplates = new SortedList<string, VEStructureItem>();
										}
										// VMsAndTemplates is keyed by identifier; SortedList.Add
										// throws ArgumentException on a duplicate key.
										item.VMsAndTemplates.Add(item1.Identifier, item1);
									}
									else if ((mo.type.ToLower().CompareTo("VirtualApp".ToLower()) == 0) ||
										(mo.type.ToLower().CompareTo("ResourcePool".ToLower()) == 0)) {
										//vApp or Resourcepool
										var item1 = new VEStructureItem();
										item1.Identifier = mo.Value;
										item1.VEType = VirtualEnvironmentType.ESX;
										// The recursive call must finish before the child is
										// added, because it fills in Name and MyType, which form
										// the sort key below.
										this.AddNestedObjects(item1, objectContentDictionary, managedObjectCache);

										if ((item.Childs == null)) {
											item.Childs = new SortedList<string, VEStructureItem>();
										}
										// The Childs key is the numeric type followed by the name,
										// so children sort by type and then by name. For a type
										// value of 3 and the name Prod, the key is 3Prod. Keys
										// compare as text, so a two-digit type such as 10 sorts
										// before 2, and two children of the same type and name
										// make Add throw.
										item.Childs.Add(((int)item1.MyType).ToString("d") + item1.Name, item1);
										if (item.VAppsAndResPools == null) {
											item.VAppsAndResPools = new SortedList<string, VEStructureItem>();
										}
										// Pools and vApps are also recorded in VAppsAndResPools by
										// identifier, so the same item sits in two lists.
										item.VAppsAndResPools.Add(item1.Identifier, item1);
									} else {
										//folder
										var item1 = new VEStructureItem();
										// Any other child type with retrieved content is treated
										// as a container: it is built recursively and recorded in
										// VMFolders as well as in Childs.
										item1.Identifier = mo.Value;
										item1.VEType = VirtualEnvironmentType.ESX;
										this.AddNestedObjects(item1, objectContentDictionary, managedObjectCache);

										if ((item.Childs == null)) {
											item.Childs = new SortedList<string, VEStructureItem>();
										}
										item.Childs.Add(((int)item1.MyType).ToString("d") + item1.Name, item1);
										if (item.VMFolders == null) {
											item.VMFolders = new SortedList<string, VEStructureItem>();
										}
										item.VMFolders.Add(item1.Identifier, item1);
									}
								}

							}
						}
						break;
					// Clusters and resource pools descend through resourcePool for nested pools
					// and vApps and through vm for their VMs; childEntity is not consulted in this
					// branch.
					case VEStructureTypes.ESXCluster:
					case VEStructureTypes.ESXResourcePool:
						if ((resourcePool != null)) {
							foreach (Vim25Api.ManagedObjectReference mo in resourcePool) {
								if (objectContentDictionary.ContainsKey(mo.Value)) {
									var item1 = new VEStructureItem();
									item1.Identifier = mo.Value;
									item1.VEType = VirtualEnvironmentType.ESX;
									this.AddNestedObjects(item1, objectContentDictionary, managedObjectCache);

									if ((item.Childs == null)) {
										item.Childs = new SortedList<string, VEStructureItem>();
									}
									item.Childs.Add(((int)item1.MyType).ToString("d") + item1.Name, item1);
									if (item.VAppsAndResPools == null) {
										item.VAppsAndResPools = new SortedList<string, VEStructureItem>();
									}
									item.VAppsAndResPools.Add(item1.Identifier, item1);
								}

							}
						}
						if ((vm != null)) {
							foreach (Vim25Api.ManagedObjectReference mo in vm) {
								if (objectContentDictionary.ContainsKey(mo.Value)) {
									// Each VM is handled the same way as in the folder branch: it
									// is converted by SetVMProperties and keyed by identifier in
									// VMsAndTemplates.
									var oc = (Vim25Api.ObjectContent)objectContentDictionary[mo.Value];
									//vm

									var vInfo = this.SetVMProperties(mo.Value, oc.propSet, ObjectTypes.none, managedObjectCache, false);

									var item1 = new VEStructureItem();
									item1.VEType = VirtualEnvironmentType.ESX;
									item1.Identifier = vInfo.Identifier;
									item1.Name = vInfo.Name;
									item1.MyType = VEStructureTypes.VMorTemplate;
									item1.Networks = new SortedList<string, VEStructureItem>();
									item1.Properties = new Dictionary<string, object>();
									item1.Properties.Add("VirtualMachine", vInfo);

									if (item.VMsAndTemplates == null) {
										item.VMsAndTemplates = new SortedList<string, VEStructureItem>();
									}
									item.VMsAndTemplates.Add(item1.Identifier, item1);
								}
							}
						}
						// Any other type adds no children, so that item is left as a leaf carrying
						// only its name and type.
						break;
				}
			}
		}
	}
}
