// Stand-in for the data objects of the VMware vSphere web-service proxy (Vim25Api): the property collector's
// specifications and results, tasks, and the specifications of the virtual machine calls.
using System;

namespace Vim25Api
{
    public class ManagedObjectReference
    {
        public ManagedObjectReference() { }
        public ManagedObjectReference(string type, string value) { this.type = type; Value = value; }
        public string type { get; set; }
        public string Value { get; set; }
    }

    public class ServiceContent
    {
        public ManagedObjectReference rootFolder { get; set; }
        public ManagedObjectReference propertyCollector { get; set; }
        public ManagedObjectReference sessionManager { get; set; }
        public ManagedObjectReference searchIndex { get; set; }
        public ManagedObjectReference taskManager { get; set; }
    }

    public class UserSession
    {
        public string key { get; set; }
        public string userName { get; set; }
    }

    public class SelectionSpec
    {
        public string name { get; set; }
    }

    public class TraversalSpec : SelectionSpec
    {
        public string type { get; set; }
        public string path { get; set; }
        public bool skip { get; set; }
        public bool skipSpecified { get; set; }
        public SelectionSpec[] selectSet { get; set; }
    }

    public class PropertySpec
    {
        public string type { get; set; }
        public bool all { get; set; }
        public bool allSpecified { get; set; }
        public string[] pathSet { get; set; }
    }

    public class ObjectSpec
    {
        public ManagedObjectReference obj { get; set; }
        public bool skip { get; set; }
        public bool skipSpecified { get; set; }
        public SelectionSpec[] selectSet { get; set; }
    }

    public class PropertyFilterSpec
    {
        public PropertySpec[] propSet { get; set; }
        public ObjectSpec[] objectSet { get; set; }
    }

    public class DynamicProperty
    {
        public string name { get; set; }
        public object val { get; set; }
    }

    public class ObjectContent
    {
        public ManagedObjectReference obj { get; set; }
        public DynamicProperty[] propSet { get; set; }
    }

    public enum VirtualMachinePowerState { poweredOff, poweredOn, suspended }
    public enum VirtualMachineToolsStatus { toolsNotInstalled, toolsNotRunning, toolsOld, toolsOk }
    public enum TaskInfoState { queued, running, success, error }
    public enum VirtualMachineMovePriority { lowPriority, highPriority, defaultPriority }

    public class GuestNicInfo
    {
        public string macAddress { get; set; }
        public string[] ipAddress { get; set; }
    }

    /// <summary>
    /// The real LocalizedMethodFault also carries the fault object. Here only the message is kept,
    /// so a task error cannot be told apart by its fault type.
    /// </summary>
    public class LocalizedMethodFault
    {
        public string localizedMessage { get; set; }
    }

    public class TaskInfo
    {
        public string key { get; set; }
        public ManagedObjectReference task { get; set; }
        public string descriptionId { get; set; }
        public ManagedObjectReference entity { get; set; }
        public string entityName { get; set; }
        public TaskInfoState state { get; set; }
        public bool cancelable { get; set; }
        public bool cancelled { get; set; }
        public int progress { get; set; }
        public bool progressSpecified { get; set; }
        public object result { get; set; }
        public LocalizedMethodFault error { get; set; }
        public string reason { get; set; }
        public DateTime queueTime { get; set; }
        public DateTime startTime { get; set; }
        public DateTime completeTime { get; set; }
        public bool completeTimeSpecified { get; set; }
    }

    public class VirtualMachineRelocateSpec
    {
        public ManagedObjectReference datastore { get; set; }
        public ManagedObjectReference pool { get; set; }
        public ManagedObjectReference host { get; set; }
    }

    public class VirtualMachineCloneSpec
    {
        public VirtualMachineRelocateSpec location { get; set; }
        public bool template { get; set; }
        public bool powerOn { get; set; }
    }

    public class VirtualMachineFileInfo
    {
        public string vmPathName { get; set; }
    }

    public class VirtualMachineConfigSpec
    {
        public string name { get; set; }
        public string annotation { get; set; }
        public string guestId { get; set; }
        public int numCPUs { get; set; }
        public bool numCPUsSpecified { get; set; }
        public long memoryMB { get; set; }
        public bool memoryMBSpecified { get; set; }
        public VirtualMachineFileInfo files { get; set; }
    }
}
