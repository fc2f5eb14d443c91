' Connects the vVE module to the host through three interfaces: it supplies localized name and
' description strings, checks and upgrades the module's database schema, and starts data access.
' The constructor must run first, because it loads the string resources that the name and
' description properties read. CheckModuleVersion sorts an installed version string into not
' installed, upgradable, same version or not upgradable. InstallModule runs SQL script sets from
' the install assembly and then records the new module version. InitializeModule hands the
' configured connection string to the shared data access factory.
Imports System.IO
Imports System.Reflection
Imports prileno.vCCAPI.Modules
Imports prileno.vCCCommonLib
Imports prileno.vCCCommonLib.Database
Imports prileno.vCCCommonLib.DataAccess
Imports prileno.vCCCommonLib.ModuleAccess
Imports prileno.vVE.DataAccess

Public Class vVEModuleConstructor
  Implements IModule
  Implements IModuleInstall
  Implements IModuleInit

  ''' <summary>
  ''' Holds the module's string resources and is filled once in the constructor.
  ''' </summary>
  Private m_resBase As Resources.ResourceManager

  Private m_ChangeLogs As Resources.ResourceManager

  Public ReadOnly Property ModuleDescription() As String Implements  IModule.ModuleDescription
    Get
      Return m_resBase.GetString("VEModuleDescription")
    End Get
  End Property

  Public ReadOnly Property ModuleName() As String Implements  IModule.ModuleName
    Get
      Return m_resBase.GetString("VEModuleName")
    End Get
  End Property

  Public ReadOnly Property ModuleStructXmlName() As String() Implements  IModule.ModuleStructXmlName
    Get
      Return New String() {"prileno.vVEModuleStructure.xml"}
    End Get
  End Property

  Public ReadOnly Property ResourceManager() As System.Resources.ResourceManager Implements IModule.ResourceManager
    Get
      Return m_resBase
    End Get
  End Property

  Public Sub New()
    ' LoadFrom throws if vVEResources.dll is missing from the execution path, so the module then
    ' cannot be constructed at all.
    m_resBase = New Resources.ResourceManager("prileno.vVEResources.MainStringResources", Assembly.LoadFrom(Path.Combine(ModuleAccessor.CurrentExecutionPath, "vVEResources.dll")))
  End Sub



  Public Function CheckModuleVersion(ByVal installedVersion As String) As InstallValidation Implements IModuleInstall.CheckModuleVersion
    Dim moduleVersion As String = Assembly.LoadFrom("vVEInstall.dll").GetName().Version.ToString(4)
    ' An empty string means not installed, and only the listed releases can upgrade. Any other
    ' value that does not exactly match moduleVersion is rejected.
    Select Case installedVersion
      Case String.Empty
        Return InstallValidation.NotInstalled
      Case DatabaseVersions.Version_2008_R2_SP1,
           DatabaseVersions.Version_2011,
           DatabaseVersions.Version_2011_R2,
           DatabaseVersions.Version_2012,
           DatabaseVersions.Version_2013,
           DatabaseVersions.Version_8_0,
           DatabaseVersions.Version_8_0_1,
           DatabaseVersions.Version_8_1,
           DatabaseVersions.Version_8_1_1
        Return InstallValidation.CanUpgrade
      Case Else
        If installedVersion = moduleVersion Then
          Return InstallValidation.SameVersion
        Else
          Return InstallValidation.CanNotUpgrade 'Higher version => Downgrade!
        End If
    End Select
  End Function

  Public Function InstallModule(ByVal connectionString As String, ByVal accessUser As String, ByVal installedVersion As String, ByVal silent As Boolean) As Boolean Implements  IModuleInstall.InstallModule
    Dim moduleVersion = Assembly.LoadFrom("vVEInstall.dll").GetName().Version.ToString(4)

    Dim isDE As Boolean

    Select Case System.Convert.ToInt32(Globalization.CultureInfo.CurrentUICulture.LCID)
      Case LCID.de_de, LCID.de_at,
         LCID.de_ch, LCID.de_lu, LCID.de_li
        isDE = True
      Case Else
        isDE = False
    End Select

    ' The script names passed below are handed to this helper without the "prileno.vVEInstall."
    ' prefix.
    Dim installHelper = InstallDb.GetStandardInstallHelper("vVEInstall.dll", "prileno.vVEInstall.", silent, accessUser, connectionString)

    If installedVersion = DatabaseVersions.None Then
      installHelper.ExecuteDbScripts(New String() {"Schema_DB2008R2SP1.sql", "StoredProc_DB2008R2SP1.sql", "Content_DB2008R2SP1.sql"}, True)
    Else
      If installedVersion <= DatabaseVersions.Version_2008_R2_SP1 Then
        installHelper.ExecuteDbScripts(New String() {"Schema_DB2008R2SP1.sql", "StoredProc_DB2008R2SP1.sql", "Content_DB2008R2SP1.sql"}, True)
      End If
    End If

    ' These are separate If blocks, not ElseIf, so a version that meets several thresholds gets
    ' every matching script set, oldest first.
    If installedVersion <= DatabaseVersions.Version_2011 Then
      installHelper.ExecuteDbScripts(New String() {"StoredProc_DB2011.sql", "Content_DB2011.sql"}, True)
    End If

    If installedVersion <= DatabaseVersions.Version_2012 Then
      installHelper.ExecuteDbScripts(New String() {"SchemaUpdate_DB2013.sql", "StoredProc_DB2013.sql"}, True)
    End If

    If installedVersion <= DatabaseVersions.Version_8_0_1 Then
      installHelper.ExecuteDbScripts(New String() {"StoredProc_DB_8.1.sql"}, True)
    End If

    ' This is reached only if no script call threw, so the version is recorded only after all
    ' scripts have run.
    ModulesDb.RegisterModuleVersion(ModuleTypes.VE, moduleVersion, connectionString)

    Return True
  End Function

  Public Function InitializeModule() As Boolean Implements  IModuleInit.InitializeModule
    ' The factory is a shared instance, so this connection string applies to every later use of
    ' it.
    Dim DataAccess As VEDataAccessFactorySQL = VEDataAccessFactorySQL.GetInstance
    DataAccess.Initialize(Configuration.GetDbProvider.GetConnectionString)

    Return True
  End Function

 
End Class
