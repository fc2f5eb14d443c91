// Stand-in for the cmdlets of a remote SCVMM session (the VirtualMachineManager module and the few core cmdlets
// the connector's command text uses), working on the in-memory inventory of ScvmmServer.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Management.Automation;

namespace ScvmmStandIn
{
    /// <summary>
    /// Maps cmdlet names, matched without regard to case, to handlers that take a CmdletCall and
    /// read or change the ScvmmServer inventory reached through its Engine, returning the objects
    /// to pass down the pipeline or null. Virtual machine and template changes check the target
    /// first, then hand the change to Server.StartJob as a callback. Hardware cmdlets park new
    /// parts under a -JobGroup key that a later Set-SCVirtualMachine or New-SCHardwareProfile with
    /// the same key picks up. Rejected items are reported through CmdletCall.Error and skipped.
    /// Serializer flattens results into property bags kept two object levels deep.
    /// </summary>
    internal static class Cmdlets
    {
        internal static readonly Dictionary<string, Func<CmdletCall, IEnumerable<object>>> Table =
            new Dictionary<string, Func<CmdletCall, IEnumerable<object>>>(StringComparer.OrdinalIgnoreCase)
            {
                ["Import-Module"] = ImportModule,
                ["Get-ExecutionPolicy"] = c => new object[] { c.Engine.Server.ExecutionPolicy },
                ["Set-ExecutionPolicy"] = c => { c.Engine.Server.ExecutionPolicy = CultureInfo.InvariantCulture.TextInfo.ToTitleCase(c.Text("ExecutionPolicy", 0).ToLowerInvariant()); return null; },
                ["Get-Date"] = c => new object[] { c.Arg("Date", 0) == null ? DateTime.Now : c.Arg("Date", 0) is DateTime d ? d : DateTime.Parse(c.Text("Date", 0), CultureInfo.CurrentCulture) },
                ["Set-Variable"] = c => { c.Engine.SetVariable(c.Text("Name", 0), c.Arg("Value", 1)); return null; },
                ["Start-Sleep"] = StartSleep,
                ["Out-Null"] = c => null,
                ["Select-Object"] = SelectObject,
                ["Sort-Object"] = SortObject,
                ["Where-Object"] = c => c.Input.Where(item => ScriptEngine.IsTrue(c.Engine.RunBlock((ScriptBlock)c.Arg("FilterScript", 0), item))),
                ["New-Object"] = NewObject,

                ["Get-SCVMMServer"] = GetVMMServer,
                ["Get-SCVirtualMachine"] = c => Filter(c, c.Engine.Server.VMs).Where(vm => !c.Has("VMHost") || vm.Get("VMHost") == c.Arg("VMHost")),
                ["Get-SCVMTemplate"] = c => Filter(c, c.Engine.Server.Templates),
                ["Get-SCVMHost"] = c => Filter(c, c.Engine.Server.Hosts).Where(h => !c.Has("ComputerName") || ScriptEngine.Equal(h.Get("ComputerName"), c.Arg("ComputerName"))),
                ["Get-SCLibraryServer"] = c => Filter(c, c.Engine.Server.LibraryServers),
                ["Get-SCLibraryShare"] = c => Filter(c, c.Engine.Server.LibraryShares),
                ["Get-SCLogicalNetwork"] = c => Filter(c, c.Engine.Server.LogicalNetworks).Where(n => !c.Has("VMHost") || OnHost(c, n)),
                ["Get-SCVMNetwork"] = c => Filter(c, c.Engine.Server.VMNetworks).Where(n => !c.Has("VMHost") || OnHost(c, (PSObject)n.Get("LogicalNetwork"))),
                ["Get-SCVMSubnet"] = c => Filter(c, c.Engine.Server.VMSubnets).Where(s => !c.Has("VMNetwork") || s.Get("VMNetwork") == c.Arg("VMNetwork")),
                ["Get-SCRunAsAccount"] = c => Filter(c, c.Engine.Server.RunAsAccounts),
                ["Get-SCOperatingSystem"] = c => Filter(c, c.Engine.Server.OperatingSystems),
                ["Get-SCHardwareProfile"] = c => Filter(c, c.Engine.Server.HardwareProfiles),
                ["Get-SCJob"] = GetJob,
                ["Stop-SCJob"] = StopJob,

                ["Start-SCVirtualMachine"] = c => ChangeState(c, "Start virtual machine", new[] { "PowerOff", "Saved" }, "Running"),
                ["Stop-SCVirtualMachine"] = StopVM,
                ["Suspend-SCVirtualMachine"] = c => ChangeState(c, "Pause virtual machine", new[] { "Running" }, "Paused"),
                ["Resume-SCVirtualMachine"] = c => ChangeState(c, "Resume virtual machine", new[] { "Paused" }, "Running"),
                ["Reset-SCVirtualMachine"] = c => ChangeState(c, "Reset virtual machine", new[] { "Running" }, "Running"),
                ["SaveState-SCVirtualMachine"] = c => ChangeState(c, "Save state of virtual machine", new[] { "Running" }, "Saved"),
                ["DiscardSavedState-SCVirtualMachine"] = c => ChangeState(c, "Discard saved state of virtual machine", new[] { "Saved" }, "PowerOff"),
                ["Repair-SCVirtualMachine"] = c => ChangeState(c, "Repair virtual machine", new[] { "CreationFailed", "MigrationFailed", "UpdateFailed", "DeletionFailed", "Missing" }, "PowerOff"),
                ["Move-SCVirtualMachine"] = MoveVM,
                ["Remove-SCVirtualMachine"] = RemoveVM,
                ["Remove-SCVMTemplate"] = RemoveTemplate,

                ["Get-SCCPUType"] = c => Filter(c, c.Engine.Server.CPUTypes),
                ["Get-SCCapabilityProfile"] = c => Filter(c, c.Engine.Server.CapabilityProfiles),
                ["Get-SCVirtualNetworkAdapter"] = c => ScriptEngine.Enumerate(ScriptEngine.Member(c.Arg("VMTemplate") ?? c.Arg("VM"), "VirtualNetworkAdapters")).ToList(),
                ["New-SCVirtualScsiAdapter"] = c => NewPart(c, "VirtualSCSIAdapter", "VirtualSCSIAdapters"),
                ["New-SCVirtualDVDDrive"] = c => NewPart(c, "VirtualDVDDrive", "VirtualDVDDrives"),
                ["New-SCVirtualNetworkAdapter"] = c => NewPart(c, "VirtualNetworkAdapter", "VirtualNetworkAdapters"),
                ["Set-SCVirtualCOMPort"] = c => NewPart(c, "VirtualCOMPort", "VirtualCOMPorts"),
                ["Set-SCVirtualFloppyDrive"] = c => NewPart(c, "VirtualFloppyDrive", "VirtualFloppyDrives"),
                ["New-SCHardwareProfile"] = NewHardwareProfile,
                ["Remove-SCHardwareProfile"] = c => { foreach (object profile in ScriptEngine.Enumerate(c.Arg("HardwareProfile", 0))) c.Engine.Server.HardwareProfiles.Remove((PSObject)profile); return null; },
                ["New-SCVMTemplate"] = NewTemplate,
                ["New-SCVMConfiguration"] = NewConfiguration,
                ["Set-SCVMConfiguration"] = c => SetProperties(c, "VMConfiguration"),
                ["Update-SCVMConfiguration"] = UpdateConfiguration,
                ["Get-SCVirtualHardDiskConfiguration"] = c => ScriptEngine.Enumerate(ScriptEngine.Member(c.Arg("VMConfiguration"), "VirtualHardDiskConfigurations")).ToList(),
                ["Set-SCVirtualHardDiskConfiguration"] = c => SetProperties(c, "VHDConfiguration"),
                ["Set-SCVirtualNetworkAdapter"] = c => SetProperties(c, "VirtualNetworkAdapter"),
                ["New-SCVirtualMachine"] = NewVM,
                ["Remove-SCVirtualNetworkAdapter"] = RemoveNetworkAdapter,
                ["Set-SCVirtualMachine"] = SetVM,
            };

        static Cmdlets()
        {
            // The short names SCVMM keeps for its virtual machine cmdlets.
            foreach (string verb in new[] { "Start", "Stop", "Suspend", "Resume", "Reset", "Remove" }) Table[verb + "-VM"] = Table[verb + "-SCVirtualMachine"];
            Table["Remove-HardwareProfile"] = Table["Remove-SCHardwareProfile"];
        }

        #region Core cmdlets

        private static IEnumerable<object> ImportModule(CmdletCall c)
        {
            // Only this one name succeeds, and nothing is actually loaded, whereas Import-Module
            // loads any module it finds on the module path or at a given file path.
            if (!string.Equals(c.Text("Name", 0), "virtualmachinemanager", StringComparison.OrdinalIgnoreCase))
                c.Error($"The specified module '{c.Text("Name", 0)}' was not loaded because no valid module file was found in any module directory.", "Modules_ModuleNotFound,Microsoft.PowerShell.Commands.ImportModuleCommand");
            return null;
        }

        private static IEnumerable<object> StartSleep(CmdletCall c)
        {
            double ms = c.Has("Milliseconds") ? Convert.ToDouble(c.Arg("Milliseconds")) : Convert.ToDouble(c.Arg("Seconds", 0) ?? 0) * 1000;
            System.Threading.Thread.Sleep(TimeSpan.FromMilliseconds(ms));
            // Start-Sleep only waits; here each call also runs the server's AdvanceJobs, so the
            // sleep is also what moves queued jobs along between polls.
            c.Engine.Server.AdvanceJobs();
            return null;
        }

        private static IEnumerable<object> SelectObject(CmdletCall c)
        {
            IEnumerable<object> items = c.Input;
            if (c.Has("First")) items = items.Take(Convert.ToInt32(c.Arg("First")));
            if (c.Has("ExpandProperty")) return items.SelectMany(item => ScriptEngine.Enumerate(ScriptEngine.Member(item, c.Text("ExpandProperty")))).ToList();
            object[] properties = ScriptEngine.Enumerate(c.Arg("Property", 0)).ToArray();
            if (properties.Length == 0) return items.ToList();
            return items.Select(item =>
            {
                var selected = new PSObject { TypeName = "Selected." + (item as PSObject)?.TypeName };
                foreach (object property in properties)
                {
                    if (property is Hashtable calculated)
                    {
                        object expression = calculated["Expression"] ?? calculated["e"];
                        object value = expression is ScriptBlock block ? c.Engine.RunBlock(block, item) : ScriptEngine.Member(item, Convert.ToString(expression));
                        selected.Set(Convert.ToString(calculated["Name"] ?? calculated["n"] ?? calculated["Label"]), value);
                    }
                    else if (Convert.ToString(property) == "*" && item is PSObject all) { foreach (PSPropertyInfo p in all.Properties) selected.Set(p.Name, p.Value); }
                    else selected.Set(Convert.ToString(property), ScriptEngine.Member(item, Convert.ToString(property)));
                }
                return (object)selected;
            }).ToList();
        }

        private static IEnumerable<object> SortObject(CmdletCall c)
        {
            // With no -Property there are no keys, so every comparison returns 0 and the input is
            // not ordered by value, unlike Sort-Object, which then sorts the objects themselves.
            string[] keys = ScriptEngine.Enumerate(c.Arg("Property", 0)).Select(Convert.ToString).ToArray();
            var sorted = c.Input.ToList();
            sorted.Sort((a, b) =>
            {
                foreach (string key in keys)
                {
                    int result = ScriptEngine.Compare(ScriptEngine.Member(a, key), ScriptEngine.Member(b, key));
                    if (result != 0) return result;
                }
                return 0;
            });
            if (c.Switch("Descending")) sorted.Reverse();
            return sorted;
        }

        private static IEnumerable<object> NewObject(CmdletCall c)
        {
            string type = c.Text("TypeName", 0)?.Replace(" ", "");
            // Only this one generic dictionary type can be made; New-Object can create any loaded
            // .NET type, and COM objects as well.
            if (string.Equals(type, "System.Collections.Generic.Dictionary[String,String]", StringComparison.OrdinalIgnoreCase))
                return new object[] { new Dictionary<string, string>() };
            c.Error($"Cannot find type [{type}]: verify that the assembly containing this type is loaded.", "TypeNotFound,Microsoft.PowerShell.Commands.NewObjectCommand");
            return null;
        }

        #endregion

        #region Inventory reads

        /// <summary>The objects of one kind, narrowed by -ID and -Name.</summary>
        private static IEnumerable<PSObject> Filter(CmdletCall c, List<PSObject> objects)
        {
            IEnumerable<PSObject> result = objects.ToList();
            if (c.Has("ID")) result = result.Where(o => ScriptEngine.Equal(o.Get("ID"), c.Arg("ID")));
            string name = c.Text("Name", 0);
            if (name != null) result = result.Where(o => ScriptEngine.Like(o.Get("Name"), name));
            return result;
        }

        private static bool OnHost(CmdletCall c, PSObject logicalNetwork) =>
            ScriptEngine.Enumerate(ScriptEngine.Member(c.Arg("VMHost"), "LogicalNetworks")).Contains(logicalNetwork);

        private static IEnumerable<object> GetVMMServer(CmdletCall c)
        {
            string name = c.Text("ComputerName", 0);
            ScvmmServer server = c.Engine.Server;
            if (string.Equals(name, server.Name, StringComparison.OrdinalIgnoreCase) || string.Equals(name, Convert.ToString(server.Connection.Get("FQDN")), StringComparison.OrdinalIgnoreCase))
                return new object[] { server.Connection };
            c.Error($"You cannot contact the VMM management server {name}. The credentials provided have insufficient privileges on {name}. (Error ID: 1604)", "1604,Microsoft.SystemCenter.VirtualMachineManager.Cmdlets.ConnectServerCmdlet");
            return null;
        }

        private static IEnumerable<object> GetJob(CmdletCall c)
        {
            IEnumerable<PSObject> jobs = Filter(c, c.Engine.Server.Jobs).Reverse();
            if (c.Has("Newest")) jobs = jobs.Take(Convert.ToInt32(c.Arg("Newest")));
            return jobs.ToList();
        }

        private static IEnumerable<object> StopJob(CmdletCall c)
        {
            foreach (PSObject job in c.Input.Concat(ScriptEngine.Enumerate(c.Arg("Job", 0))).OfType<PSObject>())
            {
                if (!c.Engine.Server.Cancel(job)) c.Error($"The job {job.Get("ID")} cannot be canceled because it has already finished. (Error ID: 1736)", "1736,Microsoft.SystemCenter.VirtualMachineManager.Cmdlets.StopJobCmdlet");
                else yield return job;
            }
        }

        #endregion

        #region Virtual machine changes

        private static IEnumerable<PSObject> Targets(CmdletCall c) =>
            c.Input.Concat(ScriptEngine.Enumerate(c.Arg("VM"))).OfType<PSObject>().Distinct().ToList();

        private static IEnumerable<object> ChangeState(CmdletCall c, string jobName, string[] fromStates, string toState)
        {
            foreach (PSObject vm in Targets(c))
            {
                string status = Convert.ToString(vm.Get("Status"));
                if (!fromStates.Contains(status, StringComparer.OrdinalIgnoreCase))
                {
                    c.Error($"VMM cannot complete the requested operation on virtual machine {vm} because the virtual machine is in the {status} state. (Error ID: 1700)", "1700,Microsoft.SystemCenter.VirtualMachineManager.Cmdlets." + c.Name);
                    continue;
                }
                c.Engine.Server.StartJob(c.Name, jobName, vm, c.Switch("RunAsynchronously"), () => SetStatus(vm, fromStates, toState));
                yield return vm;
            }
        }

        /// <summary>Applies a state change when the job completes, if the VM is still in a state it applies to.</summary>
        private static void SetStatus(PSObject vm, string[] fromStates, string toState)
        {
            if (!fromStates.Contains(Convert.ToString(vm.Get("Status")), StringComparer.OrdinalIgnoreCase))
                throw new InvalidOperationException($"The virtual machine {vm} is in the {vm.Get("Status")} state.");
            vm.Set("Status", toState).Set("StatusString", toState).Set("PerfMemory", toState == "Running" ? vm.Get("Memory") : 0);
        }

        private static IEnumerable<object> StopVM(CmdletCall c)
        {
            bool shutdown = c.Switch("Shutdown");
            if (shutdown)
            {
                foreach (PSObject vm in Targets(c).Where(vm => !ScriptEngine.IsTrue(vm.Get("HasVMAdditions"))).ToList())
                {
                    c.Error($"VMM cannot shut down virtual machine {vm} because the Virtual Guest Services are not installed. (Error ID: 1710)", "1710,Microsoft.SystemCenter.VirtualMachineManager.Cmdlets.StopVMCmdlet");
                    c.Input.Remove(vm);
                }
            }
            string[] from = c.Switch("SaveState") ? new[] { "Running" } : shutdown ? new[] { "Running" } : new[] { "Running", "Paused", "Saved" };
            return ChangeState(c, shutdown ? "Shut down virtual machine" : "Stop virtual machine", from, c.Switch("SaveState") ? "Saved" : "PowerOff").ToList();
        }

        /// <summary>Moves virtual machines to the host given, their files to -Path when given.</summary>
        private static IEnumerable<object> MoveVM(CmdletCall c)
        {
            ScvmmServer server = c.Engine.Server;
            var host = c.Arg("VMHost") as PSObject;
            foreach (PSObject vm in Targets(c))
            {
                if (host == null || vm.Get("VMHost") == host)
                {
                    c.Error($"VMM cannot move virtual machine {vm} because no other destination host is given. (Error ID: 23763)", "23763,Microsoft.SystemCenter.VirtualMachineManager.Cmdlets.MoveVMCmdlet");
                    continue;
                }
                server.StartJob(c.Name, "Move virtual machine", vm, c.Switch("RunAsynchronously"), () => server.MoveVM(vm, host, c.Text("Path")));
                yield return vm;
            }
        }

        private static IEnumerable<object> RemoveVM(CmdletCall c)
        {
            ScvmmServer server = c.Engine.Server;
            foreach (PSObject vm in Targets(c))
            {
                if (string.Equals(Convert.ToString(vm.Get("Status")), "Running", StringComparison.OrdinalIgnoreCase))
                {
                    c.Error($"VMM cannot remove virtual machine {vm} because it is running. Stop the virtual machine and then try the operation again. (Error ID: 1708)", "1708,Microsoft.SystemCenter.VirtualMachineManager.Cmdlets.RemoveVMCmdlet");
                    continue;
                }
                server.StartJob(c.Name, "Remove virtual machine", vm, c.Switch("RunAsynchronously"), () =>
                {
                    server.VMs.Remove(vm);
                    ((List<object>)ScriptEngine.Member(vm.Get("VMHost"), "VMs"))?.Remove(vm);
                });
                yield return vm;
            }
        }

        private static IEnumerable<object> RemoveTemplate(CmdletCall c)
        {
            ScvmmServer server = c.Engine.Server;
            foreach (PSObject template in c.Input.Concat(ScriptEngine.Enumerate(c.Arg("VMTemplate"))).OfType<PSObject>().ToList())
            {
                server.StartJob(c.Name, "Remove template", template, c.Switch("RunAsynchronously"), () => server.Templates.Remove(template));
                yield return template;
            }
        }

        #endregion

        #region Creating objects

        /// <summary>The parameters that only steer a cmdlet and are not stored on the object it makes.</summary>
        private static readonly HashSet<string> s_commonParameters = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
            { "VMMServer", "JobGroup", "JobVariable", "RunAsynchronously", "ReturnImmediately", "ErrorAction", "VM", "VMTemplate", "HardwareProfile", "VMConfiguration" };

        private static void CopyParameters(CmdletCall c, PSObject target)
        {
            foreach (var parameter in c.Named.Where(p => !s_commonParameters.Contains(p.Key))) target.Set(parameter.Key, parameter.Value);
        }

        /// <summary>A hardware part, held for the profile or virtual machine of its job group.</summary>
        private static IEnumerable<object> NewPart(CmdletCall c, string type, string listName)
        {
            ScvmmServer server = c.Engine.Server;
            PSObject part = server.Entity(type, type);
            CopyParameters(c, part);
            if (c.Has("Synthetic")) part.Set("VirtualNetworkAdapterType", "Synthetic");
            string group = c.Text("JobGroup") ?? string.Empty;
            if (!server.JobGroups.TryGetValue(group, out List<PSObject> parts)) server.JobGroups[group] = parts = new List<PSObject>();
            parts.Add(part.Set("ListName", listName));
            return new object[] { part };
        }

        private static IEnumerable<object> RemoveNetworkAdapter(CmdletCall c)
        {
            foreach (PSObject adapter in c.Input.Concat(ScriptEngine.Enumerate(c.Arg("VirtualNetworkAdapter", 0))).OfType<PSObject>())
                foreach (PSObject vm in c.Engine.Server.VMs) ((List<object>)vm.Get("VirtualNetworkAdapters")).Remove(adapter);
            return null;
        }

        /// <summary>Changes a virtual machine: the named values, and the parts made in its job group.</summary>
        private static IEnumerable<object> SetVM(CmdletCall c)
        {
            ScvmmServer server = c.Engine.Server;
            foreach (PSObject vm in Targets(c))
            {
                server.JobGroups.TryGetValue(c.Text("JobGroup") ?? string.Empty, out List<PSObject> parts);
                server.StartJob(c.Name, "Change properties of virtual machine", vm, c.Switch("RunAsynchronously"), () =>
                {
                    CopyParameters(c, vm);
                    foreach (PSObject part in parts ?? new List<PSObject>()) ((List<object>)vm.Get((string)part.Get("ListName")))?.Add(part);
                });
                yield return vm;
            }
        }

        private static IEnumerable<object> NewHardwareProfile(CmdletCall c)
        {
            ScvmmServer server = c.Engine.Server;
            PSObject profile = server.Entity("HardwareProfile", c.Text("Name"));
            CopyParameters(c, profile);
            if (c.Has("MemoryMB")) profile.Set("Memory", c.Arg("MemoryMB"));
            if (server.JobGroups.TryGetValue(c.Text("JobGroup") ?? string.Empty, out List<PSObject> parts))
                foreach (var list in parts.GroupBy(p => (string)p.Get("ListName"))) profile.Set(list.Key, list.Cast<object>().ToList());
            server.HardwareProfiles.Add(profile);
            return new object[] { profile };
        }

        /// <summary>A template made from -VMTemplate (or -VM), with the hardware of -HardwareProfile.</summary>
        private static IEnumerable<object> NewTemplate(CmdletCall c)
        {
            ScvmmServer server = c.Engine.Server;
            var source = (PSObject)(c.Arg("VMTemplate") ?? c.Arg("VM"));
            if (source == null) { c.Error("Specify a parameter for the source of the template: -VMTemplate or -VM. (Error ID: 13206)", "13206"); return null; }
            PSObject template = server.Entity("VMTemplate", c.Text("Name")).Set("ObjectType", "Template");
            foreach (PSPropertyInfo property in source.Properties.Where(p => !new[] { "Name", "ID", "ObjectType" }.Contains(p.Name))) template.Set(property.Name, property.Value);
            template.Set("Status", "Normal").Set("IsCustomizable", c.Has("ComputerName") || ScriptEngine.IsTrue(source.Get("IsCustomizable")));
            CopyParameters(c, template);
            if (c.Arg("HardwareProfile") is PSObject profile)
            {
                foreach (string name in new[] { "CPUCount", "Memory", "Generation", "VirtualNetworkAdapters", "VirtualSCSIAdapters", "VirtualDVDDrives" })
                    if (profile.Get(name) != null) template.Set(name, profile.Get(name));
                template.Set("HardwareProfile", profile);
            }
            server.StartJob(c.Name, "Create template", template, c.Switch("RunAsynchronously"), () => server.Templates.Add(template));
            return new object[] { template };
        }

        private static IEnumerable<object> NewConfiguration(CmdletCall c)
        {
            ScvmmServer server = c.Engine.Server;
            var template = (PSObject)c.Arg("VMTemplate");
            PSObject configuration = server.Entity("VMConfiguration", c.Text("Name")).Set("VMTemplate", template).Set("VMHost", null)
                .Set("VirtualHardDiskConfigurations", ScriptEngine.Enumerate(template?.Get("VirtualHardDisks"))
                    .Select(disk => (object)server.Entity("VirtualHardDiskConfiguration", disk.ToString()).Set("SourceDisk", disk)).ToList());
            return new object[] { configuration };
        }

        /// <summary>Stores the named parameters on the object passed in the given parameter.</summary>
        private static IEnumerable<object> SetProperties(CmdletCall c, string objectParameter)
        {
            foreach (PSObject target in ScriptEngine.Enumerate(c.Arg(objectParameter)).OfType<PSObject>())
            {
                foreach (var parameter in c.Named.Where(p => !s_commonParameters.Contains(p.Key) && !p.Key.Equals(objectParameter, StringComparison.OrdinalIgnoreCase)))
                    target.Set(parameter.Key, parameter.Value);
                yield return target;
            }
        }

        private static IEnumerable<object> UpdateConfiguration(CmdletCall c)
        {
            var configuration = (PSObject)c.Arg("VMConfiguration");
            if (configuration?.Get("VMHost") == null)
            {
                c.Error("The virtual machine configuration has no host placed. Set a host with Set-SCVMConfiguration and try again. (Error ID: 23799)", "23799");
                return null;
            }
            return new object[] { configuration.Set("IsValid", true) };
        }

        /// <summary>A new virtual machine: from a configuration (template on a host) or a copy of a stopped VM.</summary>
        private static IEnumerable<object> NewVM(CmdletCall c)
        {
            ScvmmServer server = c.Engine.Server;
            string name = c.Text("Name");
            PSObject source, host;
            if (c.Arg("VMConfiguration") is PSObject configuration)
            {
                source = (PSObject)configuration.Get("VMTemplate");
                host = configuration.Get("VMHost") as PSObject;
            }
            else
            {
                source = c.Arg("VM") as PSObject;
                host = c.Arg("VMHost") as PSObject;
                if (source != null && !string.Equals(Convert.ToString(source.Get("Status")), "PowerOff", StringComparison.OrdinalIgnoreCase))
                {
                    c.Error($"VMM cannot clone virtual machine {source} because it is not stopped. (Error ID: 3600)", "3600,Microsoft.SystemCenter.VirtualMachineManager.Cmdlets.NewVMCmdlet");
                    return null;
                }
            }
            if (source == null || host == null || string.IsNullOrEmpty(name))
            {
                c.Error("Specify the source, the name and the host of the new virtual machine. (Error ID: 13206)", "13206,Microsoft.SystemCenter.VirtualMachineManager.Cmdlets.NewVMCmdlet");
                return null;
            }
            var vmNetwork = ScriptEngine.Enumerate(ScriptEngine.Member(source.Get("VirtualNetworkAdapters"), "VMNetwork")).OfType<PSObject>().FirstOrDefault();
            PSObject vm = server.Entity("VM", name);
            PSObject job = server.StartJob(c.Name, "Create virtual machine", vm, c.Switch("RunAsynchronously"), () =>
            {
                PSObject created = server.AddVM(name, host, c.Switch("StartVM") ? "Running" : "PowerOff", vmNetwork);
                created.Set("ID", vm.Get("ID")).Set("CPUCount", source.Get("CPUCount")).Set("Memory", source.Get("Memory"))
                       .Set("OperatingSystem", source.Get("OperatingSystem")).Set("Description", c.Text("Description") ?? string.Empty);
            });
            return new object[] { vm };
        }

        #endregion
    }

    /// <summary>Turns results into the property bags a remote session hands back (two levels of objects kept).</summary>
    internal static class Serializer
    {
        internal static PSObject Remote(object value) => Value(value, 2) as PSObject ?? new PSObject(Value(value, 2));

        private static object Value(object value, int depth)
        {
            switch (value)
            {
                case null: return null;
                case string _: case Guid _: case DateTime _: case bool _: return value;
                case ScriptBlock block: return block.Text;
                case Hashtable table:
                    var copy = new Hashtable();
                    foreach (DictionaryEntry entry in table) copy[entry.Key] = Value(entry.Value, depth - 1);
                    return new PSObject(copy);
                case IDictionary<string, string> dictionary: return new PSObject(new Hashtable(dictionary.ToDictionary(e => e.Key, e => (object)e.Value)));
                case PSObject ps when !ReferenceEquals(ps.BaseObject, ps): return Value(ps.BaseObject, depth);
                case PSObject ps:
                    if (depth <= 0) return ps.ToString();
                    var flat = new PSObject { TypeName = "Deserialized." + ps.TypeName };
                    foreach (PSPropertyInfo property in ps.Properties) flat.Set(property.Name, Value(property.Value, depth - 1));
                    return flat;
                case IEnumerable items: return new PSObject(new ArrayList(items.Cast<object>().Select(item => Value(item, depth)).ToList()));
            }
            return value.GetType().IsPrimitive || value is decimal ? value : value.ToString();
        }
    }
}
