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
End Enum
