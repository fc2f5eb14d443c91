''' <summary>
''' Defines the possible structure types (mapped to VMware StructureTypes)
''' </summary>
''' <remarks>For details see information in vVE online help</remarks>
Public Enum VEStructureTypes As Integer
  ''' <summary>
  ''' UnKnown is zero, the Integer default. NoDisplayChilds takes 100, so the VM types start at 101
  ''' with ResourcePool; the 2xx range starts with InfrastructureObject at 201.
  ''' </summary>
  [UnKnown] = 0

  '0xx = standard VMware Datacenter type objects
  '1 = Datacenter
  Datacenter = 1
  '2 = HostFolder is a folder of datacenter
  HostFolder = 2
  '3 = Root cluster / subcluster
  Cluster = 3
  '4 = Hosts overview pool object
  HostSystem = 4
  '5 = Overviewpool object
  ComputeResource = 5

  '6 = Virtual Environment / HostSystem (Standalone Host) / Undefined Pools, which should be shown to the user
  VirtualEnvironment = 6
  'Multiple
  NoDisplayChilds = 100

  '100+ = VMware VM Types
  '101 = Resource Pool
  ResourcePool = 101
  '102 = Network
  Network = 102
  '103 = VM Folder
  VMFolder = 103
  '104 = Datastores
  Datastore = 104
  '105 = Virtual Machine
  VirtualMachine = 105
  '106 = Template (is a virtual machine)
  Template = 106
  '107 = Task
  Task = 107
  '108 = Library Server
  LibraryServer = 108

  '200+ vQA Structures (!! more are in vSIT)


  '201 = Special Structure type used for Infrastructure Objects (Client Server Mode)
  InfrastructureObject = 201

End Enum
