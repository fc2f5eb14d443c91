''' <summary>
''' Describes the possible functions which can be handled
''' </summary>
Public Enum VEFunctions As Byte
  ''' <summary>
  ''' None is zero, so an unset Byte value selects no function.
  ''' </summary>
  None = 0
  ''' <summary>
  ''' Functions are numbered 1 to 39 without gaps, all well inside the Byte range.
  ''' </summary>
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
  CopyTemplate = 16
  CreateTemplate = 17
  EditTemplate = 18
  EditCreateTemplate = 19
  EditCloneTemplate = 20
  EditCreateObject = 21
  EditCloneObject = 22
  EditVMParameter = 23
  EditGuestOSConfiguration = 24
  EditISO = 25
  InstallGuest = 26
  MultiInstallGuest = 27
  InstallRedHatGuest = 28
  InstallOpenSusieGuest = 29
  PowerOnOffGuestSystem = 30
  AttachDetachVHD = 31
  CreateVHD = 32
  DeleteVHD = 33
  DeleteTemplate = 34
  Export = 35
  ExportTemplate = 36
  GetVMsByDeviceMapping = 37
  LunMapping = 38
  VDS = 39

  'other spellings of the same functions
  CloneVm = Clone
  ''' <summary>
  ''' The names below share values with the functions above, so Enum.ToString on such a value may
  ''' return either name; compare by value, not by text.
  ''' </summary>
  ConvertInVM = ConvertTemplateInVM
  ConvertToVM = ConvertTemplateInVM
  Convert = ConvertVMInTemplate
  ConvertInTemplate = ConvertVMInTemplate
  ConvertToTemplate = ConvertVMInTemplate
  ''' <summary>
  ''' Create is CreateVM (5), not CreateDirectly (6) or CreateNewConfig (7).
  ''' </summary>
  Create = CreateVM
  CreateNewVMFromScratch = CreateVM
  CreateNewConfiguration = CreateNewConfig
  CreateWithConfiguration = CreateNewConfig
  CreateVMFromCfg = CreateNewConfig
  ''' <summary>
  ''' CloneWithConfiguration is CreateByClone (8), not Clone (3).
  ''' </summary>
  CloneWithConfiguration = CreateByClone
  GuestReboot = GuestSystemReboot
  ImportVMStructure = ImportStructure
  ''' <summary>
  ''' Tasks equals Protocol (11), so code branching on the value treats both alike.
  ''' </summary>
  Tasks = Protocol
  Console = OpenConsole
  Repair = RepairVM
  ListTemplate = ShowTemplates
End Enum
