using System;
using System.Linq;
using System.Threading;
using Vim25Api.StandIn;
using Xunit;

namespace prileno.vVE.vVM.Tests
{
    /// <summary>The ESX connector against the vSphere stand-in: each test has a server of its own.</summary>
    public class ESXEnvironmentTests
    {
        private const string User = "root";
        private const string Password = "Pa55word";

        static ESXEnvironmentTests()
        {
            // One-second tasks keep asynchronous operations short, so the 1500 ms sleep in the
            // clone test outlasts the clone task.
            VSphereServer.TaskSeconds = 1;
        }

        private static VirtualEnvironment NewEnvironment()
        {
            // The "N" format gives 32 hex digits without hyphens, and the first 8 of them give
            // names such as "esx" plus 8 hex characters, so registrations from different tests do
            // not collide.
            string serverName = "esx" + Guid.NewGuid().ToString("N").Substring(0, 8);
            VSphereServers.Register(serverName, User, Password);
            return new VirtualEnvironment { ServerAddress = serverName, Username = User, Password = Password, Port = 443 };
        }

        private static ESXEnvironment Connect()
        {
            var environment = NewEnvironment();
            var connector = new ESXEnvironment(environment);
            // A failed connection stops the test here rather than surfacing later as an empty
            // inventory.
            Assert.True(connector.ConnectEnvironment4Job(environment));
            return connector;
        }

        private static VirtualMachine Named(ESXEnvironment connector, string name)
        {
            // The VM is fetched anew each time rather than cached, and a deleted VM comes back as
            // null, as the last test asserts.
            return connector.GetVirtualMachineOrTemplateByName(name, false);
        }

        [Fact]
        public void CheckingTheSettingsAcceptsTheRightPasswordAndRefusesAWrongOne()
        {
            var environment = NewEnvironment();
            using (var connector = new ESXEnvironment())
            {
                // Settings are checked without connecting first. A wrong password is expected to
                // throw, and the test matches the message text rather than a false return.
                Assert.True(connector.CheckEnvironmentSettings(environment.ServerAddress, User, Password, 443));
                var ex = Record.Exception(() => connector.CheckEnvironmentSettings(environment.ServerAddress, User, "wrong", 443));
                Assert.Contains("incorrect user name or password", ex.Message);
            }
        }

        [Fact]
        public void ListsVirtualMachinesTemplatesAndTheInventoryTree()
        {
            var connector = Connect();

            var vms = connector.GetVirtualMachines().Values;
            // Sorting by name makes the comparison independent of the order in which the inventory
            // returns VMs.
            Assert.Equal(new[] { "db01", "web01" }, vms.Select(vm => vm.Name).OrderBy(n => n));
            Assert.Equal(PowerState.PowerOn, vms.Single(vm => vm.Name == "web01").PowerStatus);
            Assert.Equal("esx01.contoso.local", vms.Single(vm => vm.Name == "web01").VMHost.Name);
            Assert.Equal("W2019-Template", connector.GetTemplates().Values.Single().Name);

            // A null root requests the whole tree. VMs hang directly under the single datacenter,
            // while the template sits in its "Templates" folder.
            var tree = connector.GetVmAndTemplatesView(null, false);
            var datacenter = tree.Childs.Values.Single();
            Assert.Equal(VEStructureTypes.DataCenter, datacenter.MyType);
            Assert.Equal(new[] { "db01", "web01" }, datacenter.VMsAndTemplates.Values.Select(vm => vm.Name).OrderBy(n => n));
            Assert.Equal("W2019-Template", datacenter.VMFolders.Values.Single(f => f.Name == "Templates").VMsAndTemplates.Values.Single().Name);
        }

        [Fact]
        public void ReadsHostsDatastoresNetworksAndTheDatacenterOfAVM()
        {
            var connector = Connect();

            var host = connector.GetEnvironmentInfrastructure().Values.Single();
            Assert.Equal("esx01.contoso.local", host.Name);
            Assert.Equal(2048m, host.Datastores.Values.Single().CapacityTotal);
            Assert.Equal("VM Network", host.Networks.Values.Single().Name);
            var web01 = Named(connector, "web01");
            // Both the datacenter and the cluster lookup take a VEStructureItem built from the
            // VM's name and identifier rather than the VM object.
            Assert.Equal("DC1", connector.GetObjectDatacenter(new VEStructureItem(web01.Name, web01.Identifier, VEStructureTypes.VMorTemplate)).Name);
            Assert.Equal("Cluster1", connector.GetObjectCluster(new VEStructureItem(web01.Name, web01.Identifier, VEStructureTypes.VMorTemplate)).Name);
        }

        [Fact]
        public void PowerOperationsChangeTheStateInTheInventory()
        {
            var connector = Connect();

            // Sequence: stopping web01 leaves it off, so pausing fails with PowerStateFailed.
            // Starting and then pausing gives Suspended, and starting again resumes it. Reset and
            // guest reboot run while it is on, guest shutdown turns it off, and a second guest
            // reboot then fails.
            Assert.Equal(VEFunctionsResult.Complete, connector.StopVM(Named(connector, "web01")));
            Assert.Equal(PowerState.PowerOff, Named(connector, "web01").PowerStatus);
            Assert.Equal(VEFunctionsResult.PowerStateFailed, connector.PauseVM(Named(connector, "web01")));
            Assert.Equal(VEFunctionsResult.Complete, connector.StartVM(Named(connector, "web01"), false));
            Assert.Equal(VEFunctionsResult.Complete, connector.PauseVM(Named(connector, "web01")));
            Assert.Equal(PowerState.Suspended, Named(connector, "web01").PowerStatus);
            Assert.Equal(VEFunctionsResult.Complete, connector.StartVM(Named(connector, "web01"), false));
            Assert.Equal(VEFunctionsResult.Complete, connector.ResetVM(Named(connector, "web01")));
            Assert.Equal(VEFunctionsResult.Complete, connector.GuestSystemReboot(Named(connector, "web01")));
            Assert.Equal(VEFunctionsResult.Complete, connector.GuestSystemShutdown(Named(connector, "web01")));
            Assert.Equal(PowerState.PowerOff, Named(connector, "web01").PowerStatus);
            Assert.Equal(VEFunctionsResult.PowerStateFailed, connector.GuestSystemReboot(Named(connector, "web01")));
        }

        [Fact]
        public void ATaskIsMonitoredAndCanBeCanceled()
        {
            var connector = Connect();
            var db01 = Named(connector, "db01");
            // A 60-second task stays Running long enough to be read and cancelled. The finally
            // block restores 1 so later tests are not slowed.
            VSphereServer.TaskSeconds = 60;
            try
            {
                // StartVM reports Complete while the task is still running, and the test expects
                // the task identifier to be recorded on the db01 object that was passed in.
                Assert.Equal(VEFunctionsResult.Complete, connector.StartVM(db01, true));
                var task = connector.GetTasks(null).Values.Single();
                Assert.Equal(db01.TaskIdentifier, task.TaskIdentifier);
                Assert.Equal(TaskStatus.Running, task.State);

                // Cancelling returns Executed, not Complete, and the cancelled start leaves db01
                // powered off.
                Assert.Equal(VEFunctionsResult.Executed, connector.CancelTask(task.TaskIdentifier, null));
                Assert.Equal(TaskStatus.Cancelled, connector.GetTaskStatus(task.TaskIdentifier, null, VEStructureTypes.Task).State);
                Assert.Equal(PowerState.PowerOff, Named(connector, "db01").PowerStatus);
            }
            finally
            {
                VSphereServer.TaskSeconds = 1;
            }
        }

        [Fact]
        public void CreatesClonesConvertsAndDeletesVMs()
        {
            var connector = Connect();
            var template = connector.GetTemplates().Values.Single();
            var sources = new PropertiesToCommit(VirtualEnvironmentType.ESX);
            sources.VirtualMachineItem = new VEStructureItem(template.Name, template.Identifier, VEStructureTypes.VMorTemplate);
            sources.VMName = "app01";
            // The clone uses the resource pool identifier read from db01, so it lands in the same
            // pool.
            sources.ResourcePool = new VEStructureItem("Resources", Named(connector, "db01").ResourcePoolIdentifier, VEStructureTypes.ESXResourcePool);
            string taskIdentifier = null;

            // CloneVM fills taskIdentifier through ref and returns WorkStarted before the task
            // ends. The 1500 ms sleep exceeds the one-second TaskSeconds.
            Assert.Equal(CloneCreateResults.WorkStarted, connector.CloneVM(sources, ref taskIdentifier));
            Thread.Sleep(1500);
            Assert.Equal(TaskStatus.Success, connector.GetTaskStatus(taskIdentifier, null, VEStructureTypes.Task).State);
            var app01 = Named(connector, "app01");
            Assert.False(app01.IsTemplate);

            // Each conversion is checked by looking the VM up again, not by reading the earlier
            // app01 object.
            Assert.True(connector.ConvertVMInTemplate(app01));
            Assert.True(Named(connector, "app01").IsTemplate);
            Assert.True(connector.ConvertTemplateInVM(sources, app01));
            Assert.False(Named(connector, "app01").IsTemplate);

            var create = new CreatePropertiesToCommit(VirtualEnvironmentType.ESX);
            create.VMName = "new01";
            create.VirtualProcessors = 4;
            create.MemoryinMB = 8192;
            // The new VM goes into the folder that holds the clone.
            create.VMFolder = new VEStructureItem("vm", app01.ParentFolderIdentifier, VEStructureTypes.Folder);
            create.ResourcePool = sources.ResourcePool;
            Assert.True(connector.CreateVM(create));
            Assert.Equal(4, Named(connector, "new01").vCPU);

            Assert.True(connector.DeleteVM(Named(connector, "web01")));
            Assert.Null(Named(connector, "web01"));
        }
    }
}
