Imports prileno.vCCAPI

''' <summary>
''' DataAccess Interface; the implementation is the face to the database
''' </summary>
Public Interface IDataAccess
  Inherits IDisposable

  'Virtual Environments

  ''' <summary>
  ''' Load All settings of a table (as dataset)
  ''' </summary>
  Function GetSettings(ByVal ObjectID As Integer, ByVal Type As VirtualEnvironmentType) As DataSet

  ''' <summary>
  ''' Takes the vCCAPI ObjectTypes, not the ObjectTypes enum of this namespace with the same name.
  ''' </summary>
  Function GetParentTemplateFolderID(ByVal ObjectType As prileno.vCCAPI.ObjectTypes) As Integer

  ''' <summary>
  ''' Keyed by VESettings, so each setting appears at most once per object and type.
  ''' </summary>
  Function GetSettingsDictionary(ByVal ObjectID As Integer, ByVal Type As VirtualEnvironmentType) As Dictionary(Of VESettings, String)

  Function GetVirtualEnvironment(ByVal EnvironmentIndex As Integer, ByVal VEType As VirtualEnvironmentType) As VirtualEnvironment

  Function GetVirtualObjectsWithSettings(ByVal ObjectType As prileno.vCCAPI.ObjectTypes) As DataSet

  Function GetVirtualEnvironmentListWithSettings(ByVal ObjectType As prileno.vCCAPI.ObjectTypes) As Dictionary(Of Integer, VirtualEnvironment)

  ''' <summary>
  ''' Save Settings
  ''' </summary>
  ''' <remarks>return true if completely saved</remarks>
  Function SetSettings(ByVal ObjectID As Integer, ByVal Type As VirtualEnvironmentType, ByVal Settings As DataSet) As Boolean
  ''' <summary>
  ''' SettingID is passed ByRef, so the implementation may change the caller's variable.
  ''' </summary>
  Function SetSetting(ByVal ObjectID As Integer, ByVal Type As VirtualEnvironmentType, ByRef SettingID As VESettings, ByVal SettingValue As String, ByVal Modifier As String) As Boolean
  ''' <summary>
  ''' Copy Settings to another Object
  ''' </summary>
  Function CopySettings(ByVal SourceID As Integer, ByVal NewItemID As Integer, ByVal Modifier As String) As Boolean

  Function DeleteSettings(ByVal ObjectID As Integer, ByVal Type As VirtualEnvironmentType) As Boolean

  Function CheckModuleInUse(ByVal VEType As VirtualEnvironmentType) As Boolean

  ''' <summary>
  ''' Returns, keyed by environment DBIndex, the identifiers of the machines assigned to vCC objects.
  ''' </summary>
  Function GetAssignedVirtualMachines(ByVal EnvironmentID As Integer) As SortedList(Of Integer, Dictionary(Of String, String))

  Function SetEnvironmentSessionAccount(ByVal EnvironmentID As Integer, ByVal Identity As String, ByVal Username As String, ByVal Password As String) As Boolean
  ''' <summary>
  ''' Takes the same EnvironmentID and Identity pair as SetEnvironmentSessionAccount and returns the
  ''' account inside a VirtualEnvironment.
  ''' </summary>
  Function GetEnvironmentSessionAccount(ByVal EnvironmentID As Integer, ByVal Identity As String) As VirtualEnvironment

End Interface
