Imports System.IO
Imports System.Reflection
Imports System.Resources
Imports System.Threading
Imports prileno.CommonLib.License
Imports prileno.vCCAPI.Helper
Imports prileno.vCCAPI.Modules
Imports prileno.vCCAPI.Resources
Imports prileno.vCCCommonLib.Configuration
Imports prileno.vCCCommonLib.Factory
Imports prileno.vCCCommonLib.Helper
Imports prileno.vCCCommonLib.ModuleAccess
Imports prileno.vCCCommonLib.User
Imports prileno.vVE
Imports prileno.vVE.vMSH
Imports prileno.vVE.vVM
Imports ScvmmStandIn
Imports Vim25Api.StandIn

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The vVE module as the program has it once the licence is verified: the program set up in file
''' mode, the module loaded from vVE.dll by ModuleAccessor (its resources from the program's folder)
''' and initialized; and environments of the ESX stand-in (stubs/Vim25Api) and of the Hyper-V
''' stand-in (stubs/System.Management.Automation), each on a server of its own with a fresh inventory.
''' </summary>
Public NotInheritable Class VEFixture

    Public Const User As String = "CONTOSO\admin"
    Public Const Password As String = "Pa55word"

    ''' <summary>The program's folder: the build folder, where vVE.dll and vVEResources.dll are.</summary>
    Public Shared ReadOnly Bin As String = Path.GetDirectoryName(New Uri(GetType(VEConnector).Assembly.CodeBase).LocalPath)

    Private Shared s_Module As IModuleComplete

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
        GetXmlConfiguration.LoadConfiguration(String.Empty)
        GetXmlConfiguration.FileMode = True
        prileno.vCCAPI.Common.DesktopAccessor.DesktopInterface = New TestDesktop()
        Thread.CurrentPrincipal = New vCCPrincipal(New vCCIdentity(vCCAuthType.StandaloneUsernamePassword, True, "tester", String.Empty, String.Empty))
        ' the stand-ins finish a task after a second
        VSphereServer.TaskSeconds = 1
        ScvmmServer.JobSeconds = 1
    End Sub

    ''' <summary>
    ''' The vVE module loaded from vVE.dll the way LoadModules does after the licence check (licence
    ''' entries "Core" and "VE"), once per test run, and initialized.
    ''' </summary>
    Public Shared Function LoadModule() As IModuleComplete
        If s_Module Is Nothing Then
            Dim modules As New List(Of IModuleComplete)
            Dim allModules As New List(Of IModuleComplete)
            SetModuleAccessorField("m_Modules", modules)
            SetModuleAccessorField("m_AllModules", allModules)
            ModuleAccessor.ClearCache()
            Dim licensed As New ArrayList From {
                New LicenseModule(Path.Combine(Bin, "vCCResources.dll"), "Core", "7.0", String.Empty, Nothing, Integer.MaxValue, Integer.MaxValue, False, ProductType.Enterprise),
                New LicenseModule(Path.Combine(Bin, "vVE.dll"), "VE", "7.0", String.Empty, Nothing, Integer.MaxValue, Integer.MaxValue, False, ProductType.Enterprise)}
            Assert.True(CBool(GetType(ModuleAccessor).GetMethod("LoadModulesByList", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, New Object() {licensed, True, modules, allModules})))
            s_Module = ModuleAccessor.GetModule(ModuleTypes.VE)
            Assert.True(DirectCast(s_Module.ModuleData.ModuleOriginal, IModuleInit).InitializeModule())
        End If
        Return s_Module
    End Function

    Private Shared Sub SetModuleAccessorField(ByVal name As String, ByVal value As Object)
        GetType(ModuleAccessor).GetField(name, BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, value)
    End Sub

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

    ''' <summary>The connector of the platform named by Connectors, connected to a new server of it (environment).</summary>
    Public Shared Function Connect(ByVal platform As String, ByRef environment As VirtualEnvironment) As VEConnector
        Dim connector As VEConnector
        If platform = "ESX" Then
            environment = NewEsxEnvironment()
            connector = New ESXEnvironment(environment)
        Else
            environment = NewHyperVEnvironment()
            connector = New MSHEnvironment(environment)
        End If
        Assert.True(connector.ConnectEnvironment(environment))
        Return connector
    End Function

    ''' <summary>A virtual machine or template of the connected environment, read anew.</summary>
    Public Shared Function VMNamed(ByVal connector As VEConnector, ByVal name As String) As VirtualMachine
        Return connector.GetVirtualMachinesAndTemplates(True).Values.Single(Function(vm) vm.Name = name)
    End Function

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

    ''' <summary>Lets the UI thread handle its messages until the condition holds (at most 30 s).</summary>
    Public Shared Sub WaitFor(ByVal condition As Func(Of Boolean))
        Dim ends As DateTime = DateTime.Now.AddSeconds(30)
        While Not condition() AndAlso DateTime.Now < ends
            Application.DoEvents()
            Thread.Sleep(20)
        End While
        Assert.True(condition())
    End Sub

    ''' <summary>A private field of a control (a WithEvents field under its backing name).</summary>
    Public Shared Function Field(Of T)(ByVal owner As Object, ByVal name As String) As T
        Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
        Dim info As FieldInfo = If(owner.GetType().GetField(name, flags), owner.GetType().GetField("_" & name, flags))
        Return DirectCast(info.GetValue(owner), T)
    End Function

End Class

''' <summary>
''' The desktop window the module's tab pages sit in, in expert mode.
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
