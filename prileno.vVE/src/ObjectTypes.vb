''' <summary>
''' Defines the possible environment object types
''' </summary>
Public Enum ObjectTypes
  '0 = All Objects (No Filter)
  All = 0
  '1 = Virtual Machines only
  VirtualMachines = 1
  '2 = Templates only
  Templates = 2

  '1001 = Virtual Objects only
  VEObjects = 1001
  '1002 = No Virtual Objects
  NoVEObjects = 1002
  OfflineVMs = 3
  OnlineVMs = 4

  'the environments' object types in the vCC tree
  EsxEnvironment = prileno.vCCAPI.ObjectTypes.vVE_ESXEnvironment
  CitrixEnvironment = prileno.vCCAPI.ObjectTypes.vVE_CXSEnvironment
  MicrosoftHyperVEnvironment = prileno.vCCAPI.ObjectTypes.vVE_MSHEnvironment

  'other spellings of the same types
  none = All
  Assignment = All
  VirtualMachine = VirtualMachines
  VM = VirtualMachines
  vVirtualMachine = VirtualMachines
  Template = Templates
  VMTemplate = Templates
  vTemplate = Templates
  OnlyVEObjects = VEObjects
  VirtualEnvironmentServer = VEObjects
  VirtualEnvironment = VEObjects
  NoAssignment = NoVEObjects
End Enum
