''' <summary>
''' Describes the possible functions which can be handled
''' </summary>
Public Enum VEFunctions As Byte
  ''' <summary>
  ''' None is zero, so an unset Byte value selects no function.
  ''' </summary>
  None = 0
  ConvertTemplateInVM = 1
  ConvertVMInTemplate = 2
  Clone = 3
  CloneToTemplate = 4
  CreateVM = 5
  CreateDirectly = 6
  CreateNewConfig = 7
  CreateByClone = 8
  GuestSystemReboot = 9
  ImportStructure = 10
  Protocol = 11
  Migrate = 12
  OpenConsole = 13
  RepairVM = 14
  ShowTemplates = 15
End Enum
