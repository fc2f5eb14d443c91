Imports MySqlConnector
Imports prileno.CommonLib.Provider.Database
Imports prileno.vCCAPI
Imports prileno.vCCAPI.Modules
Imports prileno.vCCCommonLib.Database
Imports prileno.vCCCommonLib.Factory
Imports prileno.vCCCommonLib.ModuleAccess

''' <summary>
''' The vVE module as the program registers, installs and initializes it.
''' </summary>
Public Class ModuleTests

    <Fact>
    Public Sub TheModuleRegistersItsTopicAndInitializes()
        VEFixture.OnWindowThread(AddressOf RegistersItsTopicAndInitializes)
    End Sub

    Private Shared Sub RegistersItsTopicAndInitializes()
        Dim ve As IModuleComplete = VEFixture.LoadModule()

        Assert.IsType(Of vVEModuleConstructor)(ve.ModuleData.ModuleOriginal)
        Assert.False(String.IsNullOrEmpty(ve.ModuleName))
        Assert.False(String.IsNullOrEmpty(ve.ModuleDescription))
        Assert.Equal("prileno.vVE.vMSH.MSHDialogs", ModuleAccessor.GetNodeObjectTypeCollection(TopicTypes.Infrastructure).GetItem(prileno.vCCAPI.ObjectTypes.vVE_MSHEnvironment).CustomNewDialogClass)
    End Sub

    ''' <summary>
    ''' On a new database with the core tables (MariaDB of PRILENO_TEST_DB, database vve_test): the
    ''' install runs the module's scripts and registers its version, which then counts as installed.
    ''' </summary>
    <Fact>
    Public Sub TheModuleInstallsItsDatabaseAndThenCountsAsInstalled()
        VEFixture.OnWindowThread(AddressOf InstallsItsDatabaseAndThenCountsAsInstalled)
    End Sub

    Private Shared Sub InstallsItsDatabaseAndThenCountsAsInstalled()
        Dim ve As vVEModuleConstructor = DirectCast(VEFixture.LoadModule().ModuleData.ModuleOriginal, vVEModuleConstructor)
        Dim connectionString As String = VEFixture.NewCoreDatabase("vve_test")

        Assert.Equal(InstallValidation.NotInstalled, ve.CheckModuleVersion(DatabaseVersions.None))
        Assert.True(ve.InstallModule(connectionString, String.Empty, DatabaseVersions.None, True))

        Dim installed As String
        Using connection As New MySqlConnection(connectionString)
            connection.Open()
            installed = CStr(New MySqlCommand("SELECT Version FROM vConsoleModuleVersions WHERE ModuleId = " & CInt(ModuleTypes.VE), connection).ExecuteScalar())
        End Using
        Assert.Equal(InstallValidation.SameVersion, ve.CheckModuleVersion(installed))
        Dim provider As New DbProviderSql(connectionString)
        provider.SetCommand("vVEGetSettings")
        provider.AddParameter("@ObjectID", DbType.Int32, 4, 1)
        provider.AddParameter("@Type", DbType.Int32, 4, CInt(VirtualEnvironmentType.VMware))
        Assert.Empty(provider.ExecuteDataSet().Tables(0).Rows)
        provider.CloseConnection()
        ' a listed older version can be upgraded, any other one can't
        Assert.Equal(InstallValidation.CanUpgrade, ve.CheckModuleVersion(DatabaseVersions.Version_2011))
        Assert.Equal(InstallValidation.CanNotUpgrade, ve.CheckModuleVersion("9.0.0.0"))
    End Sub

End Class
