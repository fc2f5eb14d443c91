''' <summary>
''' Defines the supported virtual environment types
''' </summary>
Public Enum VirtualEnvironmentType As Byte
  ''' <summary>
  ''' None is zero, the default of an unset Byte field.
  ''' </summary>
  None = 0
  VMware = 1
  Citrix = 2
  Microsoft = 3
  VirtualBox = 4
  ''' <summary>
  ''' vCloud Director: its connector lists the machines itself (the Assignments dialog keeps no pool for it).
  ''' </summary>
  vCloud = 5

  'other spellings of the same types
  Auto = None
  UNKNOWN = None
  Undefined = None
  vVE = None
  vVEnvironment = None
  vService = None
  ESX = VMware
  ESXServer = VMware
  Essx = VMware
  VMWareVC = VMware
  VMWareVI = VMware
  VMwareVI3 = VMware
  VMwareVirtualCenter = VMware
  VirtualCenter = VMware
  vCenter = VMware
  vCenterServer = VMware
  vSphere = VMware
  vSphere5 = VMware
  vim15 = VMware
  vVM = VMware
  vVMHost = VMware
  VirtualMachineVMware = VMware
  vCloudDirector = vCloud
  Citrix_Xen = Citrix
  Xen = Citrix
  XenServer = Citrix
  Cxs = Citrix
  vCXS = Citrix
  VirtualMachineXen = Citrix
  HyperV = Microsoft
  Hyper_V = Microsoft
  MicrosoftHyperV = Microsoft
  Microsoft_Hyper_V = Microsoft
  MSH = Microsoft
  vMSH = Microsoft
  MSHVirtualization = Microsoft
  SCVMM = Microsoft
  vvap = Microsoft
  VirtualMachineMicrosoft = Microsoft
  Microsoft_Virtual_Server = Microsoft
  Microsoft_VirtPC = Microsoft
End Enum
