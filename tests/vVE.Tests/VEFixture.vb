Imports System.IO
Imports System.Reflection
Imports System.Resources
Imports System.Threading
Imports MySqlConnector
Imports prileno.CommonLib.License
Imports prileno.vCCAPI
Imports prileno.vCCAPI.Helper
Imports prileno.vCCAPI.Modules
Imports prileno.vCCAPI.Resources
Imports prileno.vCCCommonLib.Configuration
Imports prileno.vCCCommonLib.Database
Imports prileno.vCCCommonLib.Dialogs
Imports prileno.vCCCommonLib.Factory
Imports prileno.vCCCommonLib.Helper
Imports prileno.vCCCommonLib.ModuleAccess
Imports prileno.vCCCommonLib.Security
Imports prileno.vCCCommonLib.User
Imports prileno.vCCDesktopFrontend.Controls
Imports prileno.vVE
Imports prileno.vVE.Controls
Imports prileno.vVE.vMSH
Imports prileno.vVE.vVM
Imports ScvmmStandIn
Imports Vim25Api.StandIn

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The program as it goes on behind the licence check, in database mode: a new database with the
''' core's and the vVE module's tables (the MariaDB of PRILENO_TEST_DB, which 004 reaches through the
''' SQL Server stand-in), the Core, vVE and ESX modules loaded the way LoadModules does, the tester an
''' administrator of the program; and the virtual environments topic as the desktop shows it, its tree
''' with the detail panel. The environments are on servers of the ESX stand-in (stubs/Vim25Api) and
''' of the Hyper-V stand-in (stubs/System.Management.Automation), each with a fresh inventory.
''' </summary>
Public NotInheritable Class VEFixture

    Public Const User As String = "CONTOSO\admin"
    Public Const Password As String = "Pa55word"

    ''' <summary>The program's folder: the build folder, where the modules and their resources are.</summary>
    Public Shared ReadOnly Bin As String = Path.GetDirectoryName(New Uri(GetType(VEConnector).Assembly.CodeBase).LocalPath)

    Private Shared s_Module As IModuleComplete
    Private Shared s_Tester As vCCPrincipal
    Private Shared s_Window As Form
    Private Shared s_WindowThread As Control

    ''' <summary>The detail panel of the tree opened last.</summary>
    Public Shared Details As Panel

    ''' <summary>The connection string of the run's database.</summary>
    Public Shared ConnectionString As String

    Shared Sub New()
        Directory.SetCurrentDirectory(Bin)
        LicenseHandler.WebAppFolder = Bin
        Dim home As String = Path.Combine(Path.GetTempPath(), "vVE.Tests")
        Directory.CreateDirectory(home)
        Environment.SetEnvironmentVariable("HOME", home)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(home, ".config"))
        TraceLogAccessor.TraceLog = New TraceLogHelper(String.Empty)
        ResourcesAccessor.StandardImages = New StandardImages()
        ResourcesAccessor.StandardStrings = New StandardResources()
        ChangeLogAccessor.ChangeLog = New ChangeLogHelper()
        Dim vCCResources As Assembly = Assembly.Load("vCCResources")
        GetResources.LoadResourceManager(New ResourceManager("prileno.vCCResources.vCCStrings", vCCResources), New ResourceManager("prileno.vCCResources.vCCErrors", vCCResources))
        ' the stand-ins finish a task after a second
        VSphereServer.TaskSeconds = 1
        ScvmmServer.JobSeconds = 1
    End Sub

    ''' <summary>
    ''' The program set up once per run: the database vve_desktop installed anew, the modules of the
    ''' licence entries Core, VE and vVEVMware loaded and the vVE module initialized, the tester logged
    ''' on as a member of the administrators group. Gives the vVE module; called on the window thread, which holds the desktop window.
    ''' </summary>
    Public Shared Function LoadModule() As IModuleComplete
        If s_Module Is Nothing Then
            prileno.vCCAPI.Common.DesktopAccessor.DesktopInterface = New TestDesktop()
            ConnectionString = NewCoreDatabase("vve_desktop")
            GetXmlConfiguration.LoadConfiguration(ConnectionString, "Database")

            Dim modules As New List(Of IModuleComplete)
            SetModuleAccessorField("m_Modules", modules)
            SetModuleAccessorField("m_AllModules", New List(Of IModuleComplete))
            SetModuleAccessorField("m_License", LicenseHandler.readLicense("<License><ProductType>Enterprise</ProductType><Modules></Modules></License>"))
            ModuleAccessor.ClearCache()
            Dim licensed As New ArrayList
            For Each entry As String In {"vCCResources.dll|Core", "vVE.dll|VE", "vVEvVM.dll|vVEVMware"}
                licensed.Add(New LicenseModule(Path.Combine(Bin, entry.Split("|"c)(0)), entry.Split("|"c)(1), "7.0", String.Empty, Nothing, Integer.MaxValue, Integer.MaxValue, False, ProductType.Enterprise))
            Next
            Assert.True(CBool(GetType(ModuleAccessor).GetMethod("LoadModulesByList", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, New Object() {licensed, True, modules, New List(Of IModuleComplete)})))
            Dim ve As IModuleComplete = ModuleAccessor.GetModule(ModuleTypes.VE)
            Assert.True(DirectCast(ve.ModuleData.ModuleOriginal, IModuleInstall).InstallModule(ConnectionString, String.Empty, DatabaseVersions.None, True))

            SecurityDb.AddSecurityGroupUser(New SecurityGroupUser With {.GroupId = -1, .Username = "tester", .UserType = SecurityGroupUserTypes.InternalUsername})
            s_Tester = New vCCPrincipal(New vCCIdentity(vCCAuthType.StandaloneUsernamePassword, True, "tester", String.Empty, String.Empty))
            Thread.CurrentPrincipal = s_Tester
            s_Tester.InitSecurityRoles()
            Assert.True(DirectCast(ve.ModuleData.ModuleOriginal, IModuleInit).InitializeModule())
            s_Module = ve
        End If
        ' each test runs on a thread of its own
        Thread.CurrentPrincipal = s_Tester
        Return s_Module
    End Function

    ''' <summary>A new database of that name on the run's server with the core's tables and procedures; gives its connection string.</summary>
    Public Shared Function NewCoreDatabase(ByVal name As String) As String
        Dim server As New MySqlConnectionStringBuilder(Environment.GetEnvironmentVariable("PRILENO_TEST_DB")) With {.Database = String.Empty}
        Using connection As New MySqlConnection(server.ConnectionString)
            connection.Open()
            Call New MySqlCommand("DROP DATABASE IF EXISTS " & name, connection).ExecuteNonQuery()
        End Using
        server.Database = name
        InstallDb.GetStandardInstallHelper("vCCCommonLib.dll", "prileno.vCCCommonLib.sql.", True, String.Empty, server.ConnectionString).ExecuteDbScripts({"Schema.sql", "StoredProc.sql"}, True)
        Return server.ConnectionString
    End Function

    ''' <summary>
    ''' Runs the steps of a test on the one window thread of the run, as the program runs on its own
    ''' (the connectors report to the thread that started their work); what fails there fails the test.
    ''' </summary>
    Public Shared Sub OnWindowThread(ByVal steps As Action)
        If s_WindowThread Is Nothing Then
            Dim ready As New ManualResetEvent(False)
            Dim thread As New Thread(Sub()
                                         s_WindowThread = New Control()
                                         s_WindowThread.CreateControl()
                                         ready.Set()
                                         Application.Run()
                                     End Sub)
            thread.SetApartmentState(ApartmentState.STA)
            ' a window thread of the program's kind: the Hyper-V connector monitors its jobs only from such
            thread.IsBackground = False
            thread.Start()
            ready.WaitOne()
            ' the run ends with the thread's windows closed
            AddHandler AppDomain.CurrentDomain.DomainUnload, Sub()
                                                                 s_WindowThread.Invoke(New MethodInvoker(Sub()
                                                                                                             For Each form As Form In Application.OpenForms.Cast(Of Form).ToList()
                                                                                                                 form.Dispose()
                                                                                                             Next
                                                                                                             Application.ExitThread()
                                                                                                         End Sub))
                                                                 thread.Join()
                                                             End Sub
        End If
        Dim failure As Exception = Nothing
        s_WindowThread.Invoke(New MethodInvoker(Sub()
                                                    Try
                                                        LoadModule()
                                                        steps()
                                                    Catch ex As Exception
                                                        failure = ex
                                                    End Try
                                                End Sub))
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    Private Shared Sub SetModuleAccessorField(ByVal name As String, ByVal value As Object)
        GetType(ModuleAccessor).GetField(name, BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, value)
    End Sub

#Region "The tree and its detail panel"

    ''' <summary>The topic's tree with its detail panel on a new window (the window of the last test closes).</summary>
    Public Shared Function OpenTree() As TopicTreeViewControl
        LoadModule()
        If s_Window IsNot Nothing Then s_Window.Dispose()
        Dim topic As Topic = ModuleAccessor.GetTopics(New TopicCollection()).Cast(Of Topic).First(Function(t) t.TopicType = TopicTypes.Infrastructure)
        s_Window = New Form With {.Width = 1100, .Height = 700}
        Details = New Panel With {.Dock = DockStyle.Fill}
        Dim tree As New TopicTreeViewControl(topic, Details, New ToolbarCaller(Sub(item, enable, tag)
                                                                                End Sub)) With {.Dock = DockStyle.Left}
        s_Window.Controls.Add(Details)
        s_Window.Controls.Add(tree)
        s_Window.Show()
        Return tree
    End Function

    ''' <summary>The node of the tree with that text, or the one at that path of texts (from a node of a unique text down).</summary>
    Public Shared Function Node(ByVal tree As TopicTreeViewControl, ByVal ParamArray path As String()) As TreeNode
        tree.TreeViewDataItems.ExpandAll()
        Dim found As New List(Of TreeNode)
        Dim walk As Action(Of TreeNodeCollection) = Sub(nodes)
                                                       For Each child As TreeNode In nodes
                                                           found.Add(child)
                                                           walk(child.Nodes)
                                                       Next
                                                   End Sub
        walk(tree.TreeViewDataItems.Nodes)
        Dim current As TreeNode = found.FirstOrDefault(Function(n) n.Text = path(0))
        For Each text As String In path.Skip(1)
            If current Is Nothing Then Exit For
            current = current.Nodes.Cast(Of TreeNode).FirstOrDefault(Function(n) n.Text = text)
        Next
        Return current
    End Function

    ''' <summary>
    ''' Selects the node at the path as the user does and brings the tab page forward whose screen is
    ''' of type T; gives the screen, once it is loaded (the condition holds).
    ''' </summary>
    Public Shared Function Open(Of T As Control)(ByVal tree As TopicTreeViewControl, ByVal path As String(), Optional ByVal loaded As Func(Of T, Boolean) = Nothing) As T
        tree.SelectTreeNodeItem(DirectCast(Node(tree, path).Tag, ITreeNodeItem).Id)
        Application.DoEvents()
        Dim tabs As TabControl = WizardUser.All(Of TabControl)(Details).First()
        tabs.SelectedTab = tabs.TabPages.Cast(Of System.Windows.Forms.TabPage).First(Function(p) WizardUser.All(Of T)(p).Any())
        Dim screen As T = Nothing
        WaitFor(Function()
                    screen = WizardUser.All(Of T)(tabs.SelectedTab).FirstOrDefault()
                    Return screen IsNot Nothing AndAlso (loaded Is Nothing OrElse loaded(screen))
                End Function)
        Return screen
    End Function

    ''' <summary>The values of a column of the grid of a screen.</summary>
    Public Shared Function Column(ByVal screen As Control, ByVal name As String) As List(Of Object)
        Dim flex As C1.Win.C1FlexGrid.C1FlexGrid = WizardUser.All(Of C1.Win.C1FlexGrid.C1FlexGrid)(screen).First()
        Return Enumerable.Range(flex.Rows.Fixed, flex.Rows.Count - flex.Rows.Fixed).Select(Function(row) flex(row, name)).ToList()
    End Function

    ''' <summary>
    ''' Adds an environment of the platform, on a new server of its stand-in, through the new-item
    ''' dialog of the platform's category in the tree, with the environment's account for every user.
    ''' </summary>
    Public Shared Function AddEnvironment(ByVal tree As TopicTreeViewControl, ByVal platform As String, Optional ByVal importStructure As Boolean = False, Optional ByVal environment As VirtualEnvironment = Nothing) As VirtualEnvironment
        If environment Is Nothing Then environment = If(platform = "ESX", NewEsxEnvironment(), NewHyperVEnvironment())
        Using user As New WizardUser
            user.Then(Of DialogWizardTemplate)(Sub(w)
                                                   WizardUser.Find(Of TextBox)(w, "tbxDisplayName").Text = environment.DisplayName
                                                   WizardUser.Find(Of TextBox)(w, "tbxServerAddress").Text = environment.ServerAddress
                                                   WizardUser.Find(Of CheckBox)(w, "chkCreateStructure").Checked = importStructure
                                                   WizardUser.Click(w.buttonNext)
                                               End Sub)
            user.Then(Of DialogWizardTemplate)(Sub(w)
                                                   WizardUser.Find(Of TextBox)(w, "tbxUserNameShare").Text = VEFixture.User
                                                   WizardUser.Find(Of TextBox)(w, "tbxPasswordShare").Text = VEFixture.Password
                                                   WizardUser.Click(w.buttonNext)
                                               End Sub)
            NewItem(tree, If(platform = "ESX", "VMware ESX", "Microsoft Hyper-V"), If(platform = "ESX", "VMware ESX environment", "Hyper-V environment"))
            user.Verify()
        End Using
        WaitFor(Function() Node(tree, environment.DisplayName) IsNot Nothing)
        Return environment
    End Function

    ''' <summary>
    ''' The environment's infrastructure view, once it lists web01, imports the structure into the
    ''' tree; gives the name of web01's host once its node is below the environment's.
    ''' </summary>
    Public Shared Function ImportHosts(ByVal tree As TopicTreeViewControl, ByVal environment As VirtualEnvironment) As String
        Dim view As StructureObjectUI = Open(Of StructureObjectUI)(tree, {environment.DisplayName}, Function(v) Column(v, "ObjectName").Contains("web01"))
        Assert.Single(Answering(DialogResult.Yes, Sub() Field(Of ToolStripItem)(view, "tsbImportStructure").PerformClick()))
        Dim host As String = VMNamed(environment, "web01").VMHost.Name
        WaitFor(Function() Node(tree, environment.DisplayName, host) IsNot Nothing)
        Return host
    End Function

    ''' <summary>Selects the node and runs the tree's command for a new item of that kind.</summary>
    Public Shared Sub NewItem(ByVal tree As TopicTreeViewControl, ByVal parent As String, ByVal kind As String)
        tree.TreeViewDataItems.SelectedNode = Node(tree, parent)
        Application.DoEvents()
        tree.NewTreeNode(kind)
    End Sub

    ''' <summary>
    ''' A template of that name below the environment, made with the platform's wizard from the tree:
    ''' on its first host and datastore (on Hyper-V the first folder of the host's volume), with the
    ''' memory given (or the wizard's). Gives the path of its node.
    ''' </summary>
    Public Shared Function AddTemplate(ByVal tree As TopicTreeViewControl, ByVal environment As VirtualEnvironment, ByVal name As String, Optional ByVal memory As Integer = 0) As String()
        Dim hyperV As Boolean = environment.ServerAddress.StartsWith("vmm")
        Using user As New WizardUser
            user.Then(Of DialogWizardTemplate)(Sub(w)
                                                   WizardUser.Find(Of TextBox)(w, "txtName").Text = name
                                                   WizardUser.Click(w.buttonNext)
                                               End Sub)
            user.Then(Of DialogWizardTemplate)(Sub(w) WizardUser.BrowseTarget(w, VEStructureTypes.HostSystem))
            user.Then("SelectProperty", Sub(d) WizardUser.Click(WizardUser.Find(Of Button)(d, "btnOK")))
            user.Then(Of DialogWizardTemplate)(Sub(w) WizardUser.BrowseTarget(w, VEStructureTypes.Datastore))
            user.Then("SelectStorageAndDatastore", Sub(d) WizardUser.Click(WizardUser.Find(Of Button)(d, "m_OkButton")))
            If hyperV Then
                user.PickVolumeFolder()
            End If
            user.Then(Of DialogWizardTemplate)(Sub(w) WizardUser.Click(w.buttonNext))
            user.Then(Of DialogWizardTemplate)(Sub(w)
                                                   If memory > 0 Then WizardUser.Find(Of NumericUpDown)(w, "nudMemorySize").Value = memory
                                                   WizardUser.Click(w.buttonNext)
                                               End Sub)
            user.Then(Of DialogWizardTemplate)(Sub(w) WizardUser.Click(w.buttonNext))
            NewItem(tree, environment.DisplayName, If(hyperV, "Hyper-V template", "VMware ESX template"))
            user.Verify()
        End Using
        Dim path As String() = {environment.DisplayName, name}
        WaitFor(Function() Node(tree, path) IsNot Nothing)
        Return path
    End Function

    ''' <summary>
    ''' A template of that name below the environment (AddTemplate), and the environment's machine of
    ''' the same name assigned to it on its machine tab; gives the tab once it shows the machine.
    ''' </summary>
    Public Shared Function AddMachine(ByVal tree As TopicTreeViewControl, ByVal environment As VirtualEnvironment, ByVal name As String) As ServerClientUI
        Dim path As String() = AddTemplate(tree, environment, name)
        Dim tab As ServerClientUI = Open(Of ServerClientUI)(tree, path)
        Using user As New WizardUser
            ' the machine of the node's name is matched
            user.Then("Assignments", Sub(d)
                                         WaitFor(Function() WizardUser.Find(Of Button)(d, "btnOK").Enabled)
                                         ' a machine, not a template: its row shows no template icon
                                         Dim items As C1.Win.C1FlexGrid.C1FlexGrid = WizardUser.Find(Of C1.Win.C1FlexGrid.C1FlexGrid)(d, "flxItems")
                                         Assert.Null(items.GetCellRange(items.Rows.Fixed, items.Cols("IconCol").Index).Image)
                                         WizardUser.Click(WizardUser.Find(Of Button)(d, "btnOK"))
                                     End Sub)
            Field(Of ToolStripItem)(tab, "tsbAssign").PerformClick()
            user.Verify()
        End Using
        Return Open(Of ServerClientUI)(tree, path, Function(machine) Field(Of VirtualMachine)(machine, "m_clsVM") IsNot Nothing)
    End Function

#End Region

#Region "Servers"

    ''' <summary>An environment on a new ESX stand-in server.</summary>
    Public Shared Function NewEsxEnvironment() As VirtualEnvironment
        Dim environment As VirtualEnvironment = NewEnvironment("esx", 443)
        VSphereServers.Register(environment.ServerAddress, User, Password)
        Return environment
    End Function

    ''' <summary>An environment on a new SCVMM (Hyper-V) stand-in server.</summary>
    Public Shared Function NewHyperVEnvironment() As VirtualEnvironment
        Dim environment As VirtualEnvironment = NewEnvironment("vmm", 5985)
        ScvmmServers.Register(environment.ServerAddress, User, Password)
        Return environment
    End Function

    Private Shared Function NewEnvironment(ByVal prefix As String, ByVal port As Integer) As VirtualEnvironment
        Dim environment As New VirtualEnvironment
        environment.ServerAddress = prefix & Guid.NewGuid().ToString("N").Substring(0, 8)
        environment.DisplayName = environment.ServerAddress
        environment.Username = User
        environment.Password = Password
        environment.Port = port
        Return environment
    End Function

    ''' <summary>The platforms a test runs on: ESX and Hyper-V, each on its stand-in.</summary>
    Public Shared Function Connectors() As IEnumerable(Of Object())
        Return {New Object() {"ESX"}, New Object() {"Hyper-V"}}
    End Function

    ''' <summary>What the environment's server holds: the connector of its platform, connected.</summary>
    Public Shared Function Connect(ByVal environment As VirtualEnvironment) As VEConnector
        Dim connector As VEConnector
        If environment.ServerAddress.StartsWith("esx") Then
            connector = New ESXEnvironment(environment)
        Else
            connector = New MSHEnvironment(environment)
        End If
        Assert.True(connector.ConnectEnvironment(environment))
        Return connector
    End Function

    ''' <summary>A virtual machine or template of the environment's server, read anew.</summary>
    Public Shared Function VMNamed(ByVal environment As VirtualEnvironment, ByVal name As String) As VirtualMachine
        Return VMNamed(Connect(environment), name)
    End Function

    ''' <summary>A virtual machine or template of the connector's server, read anew.</summary>
    Public Shared Function VMNamed(ByVal connector As VEConnector, ByVal name As String) As VirtualMachine
        Return connector.GetVirtualMachinesAndTemplates(True).Values.SingleOrDefault(Function(vm) vm.Name = name)
    End Function

#End Region

#Region "The user's part"

    ''' <summary>
    ''' Runs an action of the UI on this thread while a timer answers every message box it shows
    ''' with the given button; returns the texts of the message boxes answered.
    ''' </summary>
    Public Shared Function Answering(ByVal answer As DialogResult, ByVal action As Action) As List(Of String)
        Dim seen As New List(Of String)
        Using timer As New System.Windows.Forms.Timer
            timer.Interval = 100
            AddHandler timer.Tick, Sub()
                                       For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                           If form.GetType().Name = "MessageBoxForm" AndAlso form.Visible Then
                                               Dim text As FieldInfo = form.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
                                               seen.Add(form.Text & If(text Is Nothing, "", ": " & CStr(text.GetValue(form))))
                                               form.DialogResult = answer
                                           End If
                                       Next
                                   End Sub
            timer.Start()
            action()
        End Using
        Return seen
    End Function

    ''' <summary>Lets the UI thread handle its messages until the condition holds (at most a minute).</summary>
    Public Shared Sub WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal what As String = Nothing)
        Dim ends As DateTime = DateTime.Now.AddSeconds(60)
        While Not condition() AndAlso DateTime.Now < ends
            Application.DoEvents()
            Thread.Sleep(20)
        End While
        Assert.True(condition(), what)
    End Sub

    ''' <summary>A private field of a control (a WithEvents field under its backing name).</summary>
    Public Shared Function Field(Of T)(ByVal owner As Object, ByVal name As String) As T
        Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
        Dim info As FieldInfo = If(owner.GetType().GetField(name, flags), owner.GetType().GetField("_" & name, flags))
        Return DirectCast(info.GetValue(owner), T)
    End Function

#End Region

End Class

''' <summary>
''' The desktop window the module's dialogs open over, in expert mode.
''' </summary>
Public Class TestDesktop
    Implements prileno.vCCAPI.Common.IDesktop

    Private ReadOnly m_Form As New Form

    Public ReadOnly Property DesktopWindow As Form Implements prileno.vCCAPI.Common.IDesktop.DesktopWindow
        Get
            Return m_Form
        End Get
    End Property
    Public ReadOnly Property DockContainerControl As ContainerControl Implements prileno.vCCAPI.Common.IDesktop.DockContainerControl
        Get
            Return m_Form
        End Get
    End Property
    Public ReadOnly Property SandDockManager As System.ComponentModel.Component Implements prileno.vCCAPI.Common.IDesktop.SandDockManager
    Public ReadOnly Property DotNetBarManager As System.ComponentModel.Component Implements prileno.vCCAPI.Common.IDesktop.DotNetBarManager
    Public ReadOnly Property ExpertMode As Boolean = True Implements prileno.vCCAPI.Common.IDesktop.ExpertMode
    Public Sub SetTitle(title As String) Implements prileno.vCCAPI.Common.IDesktop.SetTitle
    End Sub
    Public Sub ShowTreeviewControl(show As Boolean) Implements prileno.vCCAPI.Common.IDesktop.ShowTreeviewControl
    End Sub
    Public Sub ChangeTopic(topicType As prileno.vCCAPI.TopicTypes) Implements prileno.vCCAPI.Common.IDesktop.ChangeTopic
    End Sub
    Public Sub RefreshTreeView(topicType As prileno.vCCAPI.TopicTypes) Implements prileno.vCCAPI.Common.IDesktop.RefreshTreeView
    End Sub
    Public Sub RefreshTreeView(topicType As prileno.vCCAPI.TopicTypes, withoutUIRefresh As Boolean) Implements prileno.vCCAPI.Common.IDesktop.RefreshTreeView
    End Sub
    Public Sub RefreshTreeView(topicType As prileno.vCCAPI.TopicTypes, startNode As TreeNode) Implements prileno.vCCAPI.Common.IDesktop.RefreshTreeView
    End Sub
    Public Sub ExitApplication() Implements prileno.vCCAPI.Common.IDesktop.ExitApplication
    End Sub
    Public Sub SetProgressBarVisible(visible As Boolean) Implements prileno.vCCAPI.Common.IDesktop.SetProgressBarVisible
    End Sub
    Public Sub SetProgressBarText(text As String) Implements prileno.vCCAPI.Common.IDesktop.SetProgressBarText
    End Sub
    Public Sub SetProgressBarPercentage(percentage As Integer) Implements prileno.vCCAPI.Common.IDesktop.SetProgressBarPercentage
    End Sub
    Public Sub SaveProgressBarText() Implements prileno.vCCAPI.Common.IDesktop.SaveProgressBarText
    End Sub
    Public Sub RestoreProgressBarText() Implements prileno.vCCAPI.Common.IDesktop.RestoreProgressBarText
    End Sub
End Class
