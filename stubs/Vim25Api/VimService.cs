// Stand-in for the VMware vSphere web service (VimService of the Vim25Api proxy): each call runs against a
// registered in-memory vSphere server (VSphereServers) instead of a SOAP endpoint.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web.Services.Protocols;
using Vim25Api.StandIn;

namespace Vim25Api
{
    public class VimService : IDisposable
    {
        private bool m_loggedIn;

        /// <summary>The endpoint: its host names the server, which answers only at https://server/sdk (port 443).</summary>
        public string Url { get; set; }
        /// <summary>
        /// Stored but never read: the login lives in this object's m_loggedIn flag, so services
        /// sharing one cookie container do not share a session as they would with the real proxy.
        /// </summary>
        public System.Net.CookieContainer CookieContainer { get; set; }

        private VSphereServer Server(bool needsLogin = true)
        {
            VSphereServer server = Uri.TryCreate(Url, UriKind.Absolute, out Uri uri) && uri.Port == 443 ? VSphereServers.Find(uri.Host) : null;
            if (server == null) throw new System.Net.WebException($"Unable to connect to the remote server {Url}", System.Net.WebExceptionStatus.ConnectFailure);
            if (needsLogin && !m_loggedIn) throw Fault("The session is not authenticated.", "NotAuthenticated");
            return server;
        }

        internal static SoapException Fault(string message, string fault) =>
            new SoapException(message, new System.Xml.XmlQualifiedName(fault, "urn:vim25"));

        public ServiceContent RetrieveServiceContent(ManagedObjectReference serviceInstance) => Server(false).Content;

        public UserSession Login(ManagedObjectReference sessionManager, string userName, string password, string locale)
        {
            if (!Server(false).Authenticate(userName, password))
                throw Fault("Cannot complete login due to an incorrect user name or password.", "InvalidLogin");
            m_loggedIn = true;
            return new UserSession { key = Guid.NewGuid().ToString(), userName = userName };
        }

        public void Logout(ManagedObjectReference sessionManager) { m_loggedIn = false; }

        public ObjectContent[] RetrieveProperties(ManagedObjectReference propertyCollector, PropertyFilterSpec[] specSet) => Server().Collect(specSet);

        /// <summary>
        /// The host argument is ignored.
        /// </summary>
        public ManagedObjectReference PowerOnVM_Task(ManagedObjectReference vm, ManagedObjectReference host) =>
            Server().RunTask("VirtualMachine.powerOn", vm, o => o.SetPower(VirtualMachinePowerState.poweredOn, VirtualMachinePowerState.poweredOff, VirtualMachinePowerState.suspended));
        public ManagedObjectReference PowerOffVM_Task(ManagedObjectReference vm) =>
            Server().RunTask("VirtualMachine.powerOff", vm, o => o.SetPower(VirtualMachinePowerState.poweredOff, VirtualMachinePowerState.poweredOn, VirtualMachinePowerState.suspended));
        public ManagedObjectReference SuspendVM_Task(ManagedObjectReference vm) =>
            Server().RunTask("VirtualMachine.suspend", vm, o => o.SetPower(VirtualMachinePowerState.suspended, VirtualMachinePowerState.poweredOn));
        public ManagedObjectReference ResetVM_Task(ManagedObjectReference vm) =>
            Server().RunTask("VirtualMachine.reset", vm, o => o.SetPower(VirtualMachinePowerState.poweredOn, VirtualMachinePowerState.poweredOn));

        public void RebootGuest(ManagedObjectReference vm) => Server().Object(vm).GuestOperation(false);
        public void ShutdownGuest(ManagedObjectReference vm) => Server().Object(vm).GuestOperation(true);

        public ManagedObjectReference Destroy_Task(ManagedObjectReference obj)
        {
            VSphereServer server = Server();
            return server.RunTask("VirtualMachine.destroy", obj, o => server.Destroy(o));
        }

        public void MarkAsTemplate(ManagedObjectReference vm) => Server().Object(vm).MarkAsTemplate(true);
        public void MarkAsVirtualMachine(ManagedObjectReference vm, ManagedObjectReference pool, ManagedObjectReference host) => Server().Object(vm).MarkAsTemplate(false, pool, host);

        public ManagedObjectReference CloneVM_Task(ManagedObjectReference vm, ManagedObjectReference folder, string name, VirtualMachineCloneSpec spec)
        {
            VSphereServer server = Server();
            return server.RunTask("VirtualMachine.clone", vm, o => server.Clone(o, folder, name, spec));
        }

        /// <summary>
        /// priority, state and stateSpecified are ignored, whereas in vSphere a given state makes
        /// the migration go ahead only if the machine is in that power state.
        /// </summary>
        public ManagedObjectReference MigrateVM_Task(ManagedObjectReference vm, ManagedObjectReference pool, ManagedObjectReference host, VirtualMachineMovePriority priority, VirtualMachinePowerState state, bool stateSpecified)
        {
            VSphereServer server = Server();
            return server.RunTask("VirtualMachine.migrate", vm, o => server.Migrate(o, pool, host));
        }

        public ManagedObjectReference CreateVM_Task(ManagedObjectReference folder, VirtualMachineConfigSpec config, ManagedObjectReference pool, ManagedObjectReference host)
        {
            VSphereServer server = Server();
            return server.RunTask("Folder.createVm", folder, o => server.Create(o, config, pool, host));
        }

        public void CancelTask(ManagedObjectReference task) => Server().Cancel(task);

        public void Dispose() { }
    }
}
