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
  None = UnKnown

  '0xx = standard VMware Datacenter type objects
  '1 = Datacenter
  DataCenter = 1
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
  RootFolder = 7
  VMStandaloneServer = 8
  SCVMMHyperV = 9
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

  'SCVMM network and storage objects
  LogicalNetwork = 109
  SubNet = 110
  Volume = 111
  DatastoreCluster = 112
  Document = 113

  'vSIT structures
  vSite = 202
  vSiteCluster = 203
  vServer = 204
  vServerVirtual = 205
  vManagementUnit = 206
  vGroup = 207

  'other spellings of the same types
  Root = VirtualEnvironment
  Environment = VirtualEnvironment
  Infrastructure = InfrastructureObject
  HostGroup = HostFolder
  ESXCluster = Cluster
  VMwareCluster = Cluster
  Clusterchild = Cluster
  Host = HostSystem
  VMHost = HostSystem
  ESXHost = HostSystem
  EsxServer = VirtualEnvironment
  HyperVServer = HostSystem
  SCVMMHost = HostSystem
  VMwareESXHost = HostSystem
  ESXResourcePool = ResourcePool
  vResourcePool = ResourcePool
  VMNetwork = Network
  VMSubnet = SubNet
  Folder = VMFolder
  VMTemplateFolder = VMFolder
  VM = VirtualMachine
  vVirtualMachine = VirtualMachine
  vstVirtualMachine = VirtualMachine
  VMorTemplate = VirtualMachine
  Templates = Template
  Templates_VirtualMachines = Template
  SystemLibraryServer = LibraryServer

End Enum
