Imports System.Data.SqlClient
Imports System.Diagnostics
Imports System.Reflection
Imports MySqlConnector
Imports prileno.vCCCommonLib.Configuration
Imports prileno.vCCCommonLib.Database
Imports prileno.vCCCommonLib.Factory
Imports prileno.vVE
Imports prileno.vVE.DataAccess
Imports prileno.vVE.vMSH
Imports prileno.vVE.vVM

''' <summary>
''' The vVE module's data in database mode: the program on a new database (the MariaDB of
''' PRILENO_TEST_DB, database vve_data_test) with the core tables and the module's own install. The
''' vVE data access (004, System.Data.SqlClient) reaches it on the same connection string through the
''' SQL Server stand-in (stubs/SqlServer), which .ci/run starts beside MariaDB. Each test runs on
''' the run's window thread, where the connectors report.
''' </summary>
Public Class DataAccessTests
    Implements IDisposable

    Private m_Module As vVEModuleConstructor
    Private m_ConnectionString As String

    Public Sub New()
        VEFixture.OnWindowThread(AddressOf NewDatabase)
    End Sub

    Private Sub NewDatabase()
        m_Module = DirectCast(VEFixture.LoadModule().ModuleData.ModuleOriginal, vVEModuleConstructor)
        m_ConnectionString = VEFixture.NewCoreDatabase("vve_data_test")
        Assert.True(m_Module.InstallModule(m_ConnectionString, String.Empty, DatabaseVersions.None, True))
        UseDatabase(m_ConnectionString)
    End Sub

    ''' <summary>The program in database mode on that connection string, the module initialized on it.</summary>
    Private Sub UseDatabase(ByVal connectionString As String)
        GetXmlConfiguration.LoadConfiguration(connectionString, "Database")
        GetXmlConfiguration.FileMode = False
        Assert.True(m_Module.InitializeModule())
    End Sub

    ''' <summary>Back to the run's database, where the other tests run.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        VEFixture.OnWindowThread(Sub() UseDatabase(VEFixture.ConnectionString))
    End Sub

    Private Shared Function NewItem(ByVal name As String, ByVal type As prileno.vCCAPI.ObjectTypes) As Integer
        Dim item As New TreeNodeItem With {.Text = name, .ObjectType = type}
        DataItemsDb.InsertDataItem(item)
        Return item.Id
    End Function

    Private Shared Sub SetSetting(ByVal objectId As Integer, ByVal type As VirtualEnvironmentType, ByVal setting As VESettings, ByVal value As String)
        Using data As IDataAccess = VEDataAccessFactorySQL.GetInstance().GetDataAccess()
            Assert.True(data.SetSetting(objectId, type, setting, value, "tester"))
        End Using
    End Sub

    Private Shared Function Settings(ByVal objectId As Integer, ByVal type As VirtualEnvironmentType) As Dictionary(Of VESettings, String)
        Using data As IDataAccess = VEDataAccessFactorySQL.GetInstance().GetDataAccess()
            Return data.GetSettingsDictionary(objectId, type)
        End Using
    End Function

    <Fact>
    Public Sub ASettingWrittenIsReadBackUnderItsEnvironmentType()
        VEFixture.OnWindowThread(Sub()
            Dim environment As Integer = NewItem("esx01", prileno.vCCAPI.ObjectTypes.vVE_ESXEnvironment)
            SetSetting(environment, VirtualEnvironmentType.ESX, VESettings.ServerAddress, "esx01")
            SetSetting(environment, VirtualEnvironmentType.ESX, VESettings.Port, "443")
            SetSetting(environment, VirtualEnvironmentType.ESX, VESettings.ServerAddress, "esx02.contoso.com")

            Assert.Equal(New Dictionary(Of VESettings, String) From {{VESettings.ServerAddress, "esx02.contoso.com"}, {VESettings.Port, "443"}}, Settings(environment, VirtualEnvironmentType.ESX))
            Assert.Empty(Settings(environment, VirtualEnvironmentType.MSH))
        End Sub)
    End Sub

    <Fact>
    Public Sub TheEsxModuleIsInUseOnceAnEsxEnvironmentIsKept()
        VEFixture.OnWindowThread(Sub()
            Dim esx As New vVEESXModuleConstructor
            Assert.False(esx.IsInUse())

            SetSetting(NewItem("vmm01", prileno.vCCAPI.ObjectTypes.vVE_MSHEnvironment), VirtualEnvironmentType.MSH, VESettings.ServerAddress, "vmm01")
            Assert.False(esx.IsInUse())
            SetSetting(NewItem("esx01", prileno.vCCAPI.ObjectTypes.vVE_ESXEnvironment), VirtualEnvironmentType.ESX, VESettings.ServerAddress, "esx01")
            Assert.True(esx.IsInUse())
        End Sub)
    End Sub

    <Fact>
    Public Sub TheSessionAccountIsKeptPerUser()
        VEFixture.OnWindowThread(Sub()
            Using data As IDataAccess = VEDataAccessFactorySQL.GetInstance().GetDataAccess()
                Assert.Null(data.GetEnvironmentSessionAccount(7, "CONTOSO\alice"))
                Assert.True(data.SetEnvironmentSessionAccount(7, "CONTOSO\alice", "alice", "first"))
                Assert.True(data.SetEnvironmentSessionAccount(7, "CONTOSO\alice", "alice.admin", "Pa55word"))

                Dim account As VirtualEnvironment = data.GetEnvironmentSessionAccount(7, "CONTOSO\alice")
                Assert.Equal({7, 7}, {account.DBIndex, account.Index})
                Assert.Equal({"alice.admin", "Pa55word"}, {account.Username, account.Password})
                Assert.Null(data.GetEnvironmentSessionAccount(7, "CONTOSO\bob"))
            End Using
        End Sub)
    End Sub

    ''' <summary>
    ''' The Assignments dialog matches the objects to the environment's machines of the same name,
    ''' leaving out the machines assigned already; an assignment made there and kept is read back.
    ''' </summary>
    <Fact>
    Public Sub AssignmentsOffersOnlyTheMachinesNotAssignedYet()
        VEFixture.OnWindowThread(Sub()
            Dim environment As VirtualEnvironment = VEFixture.NewEsxEnvironment()
            environment.DBIndex = NewItem(environment.DisplayName, prileno.vCCAPI.ObjectTypes.vVE_ESXEnvironment)
            environment.Index = environment.DBIndex
            Dim connector As New ESXEnvironment(environment)
            Assert.True(connector.ConnectEnvironment(environment))
            Dim objects As New Dictionary(Of Integer, String) From {{NewItem("web01", prileno.vCCAPI.ObjectTypes.vRD_Connection), "web01"}, {NewItem("db01", prileno.vCCAPI.ObjectTypes.vRD_Connection), "db01"}}
            Dim db01 As Integer = objects.Keys.Last()
            SetSetting(db01, VirtualEnvironmentType.ESX, VESettings.ClientServerEnvironmentID, environment.DBIndex.ToString())
            SetSetting(db01, VirtualEnvironmentType.ESX, VESettings.ClientServerVMIdentifier, VEFixture.VMNamed(connector, "db01").Identifier)

            Dim assigned As VirtualMachine = Assign(connector, environment, objects).Single()
            Assert.Equal({"web01", VEFixture.VMNamed(connector, "web01").Identifier}, {assigned.Name, assigned.Identifier})
            Assert.Equal(objects.Keys.First(), assigned.DBIndex)

            SetSetting(assigned.DBIndex, VirtualEnvironmentType.ESX, VESettings.ClientServerEnvironmentID, environment.DBIndex.ToString())
            SetSetting(assigned.DBIndex, VirtualEnvironmentType.ESX, VESettings.ClientServerVMIdentifier, assigned.Identifier)
            Assert.Empty(Assign(connector, environment, objects))
        End Sub)
    End Sub

    ''' <summary>
    ''' The module's Assignments dialog (a Friend form) for the objects (DBIndex, name) and the one
    ''' environment, which it selects and loads at once; the machines it assigns.
    ''' </summary>
    Private Shared Function Assign(ByVal connector As VEConnector, ByVal environment As VirtualEnvironment, ByVal objects As Dictionary(Of Integer, String)) As List(Of VirtualMachine)
        Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
        Dim dialogType As Type = GetType(VEConnector).Assembly.GetType("prileno.vVE.Dialogs.Assignments")
        Using dialog As Form = DirectCast(Activator.CreateInstance(dialogType, True), Form)
            dialogType.GetMethod("Initialize", flags).Invoke(dialog, {connector})
            Dim rows As List(Of VirtualMachine) = objects.Select(Function(o) New VirtualMachine With {.DBIndex = o.Key, .Name = o.Value}).ToList()
            dialogType.GetMethod("LoadData", flags, Nothing, {GetType(Dictionary(Of Integer, VirtualEnvironment)), GetType(List(Of VirtualMachine))}, Nothing).Invoke(dialog, {New Dictionary(Of Integer, VirtualEnvironment) From {{environment.Index, environment}}, rows})
            Return DirectCast(dialogType.GetMethod("GetAssignedItems", flags).Invoke(dialog, Nothing), List(Of VirtualMachine))
        End Using
    End Function

    ''' <summary>
    ''' A Hyper-V clone with a network card keeps the card's script as the follow-up of the clone;
    ''' once the clone job is done, the follow-up reads it and runs it on the new machine.
    ''' </summary>
    <Fact>
    Public Sub AHyperVCloneKeepsItsNetworkScriptAndTheFollowUpRunsIt()
        VEFixture.OnWindowThread(Sub()
            Dim connector As VEConnector = VEFixture.Connect(VEFixture.NewHyperVEnvironment())
            Dim hv01 As VEHost = VEFixture.VMNamed(connector, "web01").VMHost
            Dim sources As New PropertiesToCommit(VirtualEnvironmentType.MSH)
            sources.VirtualMachineItem = New VEStructureItem("db01", VEFixture.VMNamed(connector, "db01").Identifier, VEStructureTypes.VirtualMachine)
            sources.Host = New VEStructureItem(hv01.Name, hv01.HostIdentifier, VEStructureTypes.VMHost)
            sources.VMName = "db02"
            sources.SCVMMFilePath = "C:\VMs"
            sources.TreenodeItemID = NewItem("db02", prileno.vCCAPI.ObjectTypes.vRD_Connection)
            Dim production As VEStructureItem = connector.GetEnvironmentInfrastructure().Values.Single(Function(h) h.Name = "HV01").Networks.Values.Single(Function(n) n.Name = "Production")
            sources.Networks.Add(0, New NetworkAdapterOptions With {.Network = production, .UseMACAddress = True, .MACAddress = "00:1D:D8:B7:1C:05"})
            Dim taskIdentifier As String = Nothing

            Assert.Equal(CloneCreateResults.Complete, connector.CloneVM(sources, taskIdentifier))
            Assert.Contains("New-SCVirtualNetworkAdapter", Settings(sources.TreenodeItemID, VirtualEnvironmentType.MSH)(VESettings.ssCloneVMFollowUpActionCommands))

            ' the jobs' monitoring runs the follow-up once the clone job is done: the machine gets its card
            VEFixture.WaitFor(Function() If(VEFixture.VMNamed(connector, "db02")?.NetworkAdapter.Values.Any(Function(nic) nic.MACAddress = "00:1D:D8:B7:1C:05"), False), "the card of the follow-up")
        End Sub)
    End Sub

    <Fact>
    Public Sub AWrongPasswordEndsInTheLoginFailureWithoutWaiting()
        VEFixture.OnWindowThread(Sub()
            UseDatabase(New MySqlConnectionStringBuilder(m_ConnectionString) With {.Password = "wrong"}.ConnectionString)
            Dim watch As Stopwatch = Stopwatch.StartNew()

            Dim failure As SqlException = Assert.Throws(Of SqlException)(Function() New vVEESXModuleConstructor().IsInUse())
            Assert.Equal(18456, failure.Number)
            Assert.InRange(watch.Elapsed.TotalSeconds, 0, 10)
        End Sub)
    End Sub

End Class
