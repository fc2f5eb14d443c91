' Hosts an EnvironmentVMs control so the user can pick a source environment and a VM or template
' to clone from, and passes each choice on to the LocationPage and to outside subscribers.
' LoadEnvironments fills the inner control. Its selection events re-check the wizard's Next
' button, store the chosen environment, and start loading the full details of the chosen VM. The
' details are built into a PropertiesToCommit that goes to Prepare4Clone, followed by
' SelectedVirtualMachineChanged. When a handler runs on a foreground thread, the work moves to a
' BackgroundWorker while a modal progress form is shown, and the completed handler closes it; on a
' background thread the same work runs inline. VMLocationPage and LoadEnvironments must be set up
' before any selection event fires, because the handlers use m_LocationPage and m_Connector
' without null checks.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Resources
Imports System.Threading
Imports prileno.vCCAPI
Imports prileno.vCCAPI.Resources
Imports prileno.vCCAPI.Wizard
Imports prileno.vCCCommonLib
Imports prileno.vCCCommonLib.Dialogs
Imports prileno.vCCCommonLib.ExceptionHandler
Imports prileno.vVE.Controls.WizardControls

Namespace Controls.WizardControls
Public Class EnvironmentSourcePage
    Inherits UserControl
    Implements IWizardUserControl
    Implements IWizardUserControlActivated
    Implements IVECreateWizardPage
    Implements IVECreateViaCloneWizardPage


#Region "Private members"
    Private m_bVisible As Boolean
    Private m_bCustom As Boolean
    Private m_bCloneTempPage As Boolean
    Private m_intIndex As Integer
    Private m_strHeader As String
    Private m_strTitle As String
    Private m_strKey As String
    Private m_WizardForm As DialogWizardTemplate
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below bind to it; the same instance is
    ''' re-initialized and re-added by every LoadEnvironments call.
    ''' </summary>
    Private WithEvents m_conEnvVMs As EnvironmentVMs = New EnvironmentVMs

    Private m_Strings As ResourceManager
    Private m_Connector As VEConnector
    ''' <summary>
    ''' Kept so that SetCloneProperties and the load-error paths can refill the inner control with
    ''' the same environment list.
    ''' </summary>
    Private m_Environments As Dictionary(Of Integer, VirtualEnvironment)
    ''' <summary>
    ''' Must be assigned before an environment or VM selection fires, since both handlers call
    ''' Prepare4Clone on it unconditionally.
    ''' </summary>
    Private m_LocationPage As LocationPage
    ''' <summary>
    ''' Last environment reported by EnvironmentChanged; it becomes the environment for VM detail
    ''' loading and the reselection target after ErrorLoadVM.
    ''' </summary>
    Private m_Env As VirtualEnvironment

#End Region

#Region "Custom events"
    ''' <summary>
    ''' Passed ByRef so a subscriber's replacement or filling of the instance flows back through
    ''' m_conEnvVMs_FillSelectedEnvironmentClass to the inner control.
    ''' </summary>
    Public Event FillEnvironmentClass(ByRef VE2Fill As VirtualEnvironment)
    Public Event SelectedEnvironmentChanged(selectedEnvironment As VirtualEnvironment)
    Public Event SelectedVirtualMachineChanged(selectedVirtualMachine As VirtualMachine)

#End Region

#Region "IWizardUserControl Implementation"

    Public ReadOnly Property HeaderDescription() As String Implements IWizardUserControl.HeaderDescription
        Get
            Return m_strHeader
        End Get
    End Property

    Public ReadOnly Property HeaderTitle() As String Implements IWizardUserControl.HeaderTitle
        Get
            Return m_strTitle
        End Get
    End Property

    Public ReadOnly Property IsCustomPage() As Boolean Implements IVECreateWizardPage.IsCustomPage
        Get
            Return m_bCustom
        End Get
    End Property
    Public Property IsCloneTemplatePage() As Boolean Implements IVECreateViaCloneWizardPage.IsCloneTemplatePage
        Get
            Return m_bCloneTempPage
        End Get
        Set(ByVal value As Boolean)
            m_bCloneTempPage = value
        End Set
    End Property
    Public Property PageIndex() As Integer Implements IVECreateWizardPage.PageIndex
        Get
            Return m_intIndex
        End Get
        Set(ByVal Value As Integer)
            m_intIndex = Value
        End Set
    End Property

    Public Property PageIsVisible() As Boolean Implements IVECreateWizardPage.PageIsVisible
        Get
            Return m_bVisible
        End Get
        Set(ByVal Value As Boolean)
            m_bVisible = Value
        End Set
    End Property

    Public Property PageKey() As String Implements IVECreateWizardPage.PageKey
        Get
            Return m_strKey
        End Get
        Set(ByVal Value As String)
            m_strKey = Value
        End Set
    End Property
    Public ReadOnly Property SelectedEnvironment() As VirtualEnvironment
        Get
            Return m_Env
        End Get
    End Property
    Public Property VMLocationPage() As LocationPage
        Get
            Return m_LocationPage
        End Get
        Set(ByVal value As LocationPage)
            m_LocationPage = value
        End Set
    End Property

    Public ReadOnly Property WelcomePage() As Boolean Implements IWizardUserControl.WelcomePage
        Get
            Return False
        End Get
    End Property

#End Region

#Region " Constructor "

    ''' <summary>
    ''' The page key defaults to the index as text, e.g. index 3 gives key "3".
    ''' </summary>
    Public Sub New(ByVal Index As Integer, ByVal Strings As ResourceManager, ByVal IsCustom As Boolean)
        MyBase.New()
        InitializeComponent()
        Initialize(Index, Index.ToString, Strings, IsCustom)
    End Sub

    Public Sub New(ByVal Index As Integer, ByVal Key As String, ByVal Strings As ResourceManager, ByVal IsCustom As Boolean)
        MyBase.New()
        InitializeComponent()
        Initialize(Index, Key, Strings, IsCustom)
    End Sub

#End Region

    ''' <summary>
    ''' Strings must not be Nothing; header and title are read once here and not refreshed later.
    ''' </summary>
    Private Sub Initialize(ByVal Index As Integer, ByVal Key As String, ByVal Strings As ResourceManager, ByVal IsCustom As Boolean)
        m_bCustom = IsCustom
        m_Strings = Strings
        PageIndex = Index
        PageKey = Key
        PageIsVisible = True

        m_strHeader = Strings.GetString("HeaderSourcePage")
        m_strTitle = Strings.GetString("TitleSourcePage")
    End Sub
    ''' <summary>
    ''' Clearing Controls first stops repeated calls from stacking the inner control; it then loads
    ''' all environments with no preselected environment or VM.
    ''' </summary>
    Public Sub LoadEnvironments(ByVal Connector As VEConnector, ByVal Environments As Dictionary(Of Integer, VirtualEnvironment))
        Me.Controls.Clear()

        m_Connector = Connector
        m_Environments = Environments

        m_conEnvVMs.Initialize(m_Strings, Connector, String.Empty)
        Me.Controls.Add(m_conEnvVMs)
        m_conEnvVMs.Dock = DockStyle.Fill
        m_conEnvVMs.LoadData(Environments, String.Empty, Nothing, True)
        m_conEnvVMs.EnableControls(True)

    End Sub

    Public Function ValidateDetails() As Boolean Implements IWizardUserControl.ValidateDetails
        ValidateDetails = m_conEnvVMs.IsValid
    End Function
#Region "IWizardUserControlActivated Implementation"

    ''' <summary>
    ''' The wizard form is found three parent levels up and cached after the first success. While
    ''' the page is not yet parented, the method returns without touching the Next button. If the
    ''' third ancestor is not a DialogWizardTemplate, the CType throws.
    ''' </summary>
    Public Sub UserControlActivated() Implements Wizard.IWizardUserControlActivated.UserControlActivated
        If MyBase.Parent IsNot Nothing Then
            If m_WizardForm Is Nothing Then
                m_WizardForm = CType(MyBase.Parent.Parent.Parent, DialogWizardTemplate)
            End If
        End If

        If m_WizardForm Is Nothing Then Return

        m_WizardForm.buttonNext.Enabled = ValidateDetails()
    End Sub

#End Region

#Region "IVECreateWizardPage Implementation"

    ''' <summary>
    ''' Both selections must be non-null, or the Copy calls throw a NullReferenceException.
    ''' </summary>
    Public Sub GetCloneProperties(ByRef PropertiesClass As PropertiesToCommit) Implements IVECreateViaCloneWizardPage.GetCloneProperties
        With PropertiesClass
            .Environment = m_conEnvVMs.SelectedEnvironment.Copy
            .VirtualMachineItem = m_conEnvVMs.SelectedVMTemplate.Copy
        End With
    End Sub
    ''' <summary>
    ''' Reloads the stored environment list. Without properties or an environment nothing is
    ''' preselected; otherwise the environment is preselected by its Identifier, together with the
    ''' given VM item.
    ''' </summary>
    Public Sub SetCloneProperties(ByVal PropertiesClass As PropertiesToCommit) Implements IVECreateViaCloneWizardPage.SetCloneProperties
        If PropertiesClass Is Nothing OrElse PropertiesClass.Environment Is Nothing Then
            m_conEnvVMs.LoadData(m_Environments, String.Empty, Nothing, True)
        Else
            m_conEnvVMs.LoadData(m_Environments, PropertiesClass.Environment.Identifier, PropertiesClass.VirtualMachineItem, True)
        End If
    End Sub

    Public Sub GetProperties(ByRef PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.GetProperties

    End Sub

    ''' <summary>
    ''' Adds nothing when the page is hidden. Otherwise it queues two "label|value" entries: the
    ''' environment label formatted with the connector type plus the environment name, then the
    ''' template label plus the template name. Both selections must be set.
    ''' </summary>
    Public Sub GetSummitInfos(ByRef Infos As Queue(Of String)) Implements IVECreateWizardPage.GetSummitInfos
        If PageIsVisible = False Then Exit Sub

        With Infos
            .Enqueue(String.Format(m_Strings.GetString("EnvironmentLabel"), m_Connector.MyType.ToString) + "|" + m_conEnvVMs.SelectedEnvironment.Name)
            .Enqueue(m_Strings.GetString("VMsTemplates") + "|" + m_conEnvVMs.SelectedVMTemplate.Name)
        End With
    End Sub

    Public Sub SetProperties(ByVal PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.SetProperties
    End Sub

#End Region

#Region "Private events from EnvironmentVMs"

    ''' <summary>
    ''' Any selection change in the inner control re-evaluates whether Next is enabled.
    ''' </summary>
    Private Sub m_conEnvVMs_SelectionChanged() Handles m_conEnvVMs.SelectionChanged
        Me.UserControlActivated()
    End Sub

    ''' <summary>
    ''' m_Env is updated first so later VM loads use the new environment. On a background thread the
    ''' event is raised directly. On a foreground thread it is raised from a worker while a modal
    ''' progress form is shown.
    ''' </summary>
    Private Sub m_conEnvVMs_EnvironmentChanged(ByVal SelectedVE As VirtualEnvironment) Handles m_conEnvVMs.EnvironmentChanged
        m_Env = SelectedVE
        If SelectedVE IsNot Nothing Then
            m_LocationPage.Prepare4Clone(m_Connector, SelectedVE, Nothing)
        End If
        If Thread.CurrentThread.IsBackground Then
            RaiseEvent SelectedEnvironmentChanged(SelectedVE)
        Else
            Me.StartRaisingSelectedEnvironmentChanged(SelectedVE, True)
        End If
    End Sub

#Region "VM selection changed"

#Region "loading VM details"

    ''' <summary>
    ''' The caller's UI culture is captured because a worker thread does not take it over, and
    ''' resource strings read during the load should match the UI language. The worker is started
    ''' before the modal progress form is shown, and vmDetailsLoader_RunWorkerCompleted stops that
    ''' form. The owner form, or the form itself, is activated first.
    ''' </summary>
    Private Sub StartLoadingVirtualMachineDetails(ByVal VMItem As VEStructureItem, ByVal ShowProgress As Boolean)
        Dim vmdetailsLoader As New BackgroundWorker
        AddHandler vmdetailsLoader.DoWork, AddressOf vmDetailsLoader_DoWork
        AddHandler vmdetailsLoader.RunWorkerCompleted, AddressOf vmDetailsLoader_RunWorkerCompleted
        vmdetailsLoader.WorkerReportsProgress = False
        vmdetailsLoader.WorkerSupportsCancellation = False

        Dim args As New VmLoaderArgument()
        args.UICulture = Thread.CurrentThread.CurrentUICulture

        args.Connector = m_Connector
        args.Environment = m_Env
        args.VMItem = VMItem

        vmdetailsLoader.RunWorkerAsync(args)

        If ShowProgress Then
            If ParentForm.Owner IsNot Nothing Then
                ParentForm.Owner.Activate()
            Else
                ParentForm.Activate()
            End If
            VEHelperClass.StartProgressFormModal(ParentForm)
        End If
    End Sub

    ''' <summary>
    ''' When the argument is not a VmLoaderArgument, e.Result stays Nothing; the completed handler
    ''' then skips the Select and calls Prepare4Clone with Nothing properties.
    ''' </summary>
    Private Sub vmDetailsLoader_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs)
        If TypeOf (e.Argument) Is VmLoaderArgument Then
            Dim args As VmLoaderArgument = CType(e.Argument, VmLoaderArgument)
            Thread.CurrentThread.CurrentUICulture = args.UICulture
            e.Result = LoadVirtualMachineDetails(args.VMItem, args.Environment, args.Connector)
        End If
    End Sub

    ''' <summary>
    ''' Order: connect the environment, fetch the VM or template by identifier, look up its
    ''' datacenter and cluster through a Host-typed item built from the VM's host, then fetch the
    ''' host itself. Any Nothing argument yields ErrorMissingParameter. A missing datacenter or
    ''' cluster leaves those VM fields untouched.
    ''' </summary>
    Private Function LoadVirtualMachineDetails(ByVal vmItem As VEStructureItem, ByVal environment As VirtualEnvironment, ByVal connector As VEConnector) As VmLoadResult
        If vmItem IsNot Nothing AndAlso environment IsNot Nothing AndAlso connector IsNot Nothing Then
            If Not connector.ConnectEnvironment(environment) Then
                Return New VmLoadResult(VmLoadResultStatus.ErrorConnectEnvironment, Nothing)
            End If

            Dim vm As VirtualMachine = connector.GetVirtualMachineOrTemplate(vmItem.Identifier, True)
            If vm Is Nothing Then
                Return New VmLoadResult(VmLoadResultStatus.ErrorLoadVM, Nothing)
            End If

            Dim datacenter As VEStructureItem = connector.GetObjectDatacenter(New VEStructureItem(vm.VMHost.Name, vm.VMHost.HostIdentifier, VEStructureTypes.Host))
            If datacenter IsNot Nothing Then
                vm.DatacenterName = datacenter.Name
                vm.DatacenterIdentifier = datacenter.Identifier
            End If

            Dim cluster As VEStructureItem = connector.GetObjectCluster(New VEStructureItem(vm.VMHost.Name, vm.VMHost.HostIdentifier, VEStructureTypes.Host))
            If cluster IsNot Nothing Then
                vm.ClusterName = cluster.Name
                vm.ClusterType = cluster.MyType
                vm.ClusterIdentifier = cluster.Identifier
            End If

            ' The host is optional in the result; when it is absent, callers rebuild a host item
            ' from vm.VMHost.
            Dim host As VEStructureItem = connector.GetHost(vm.VMHost.HostIdentifier, vm.VMHost.HostType)
            If host IsNot Nothing Then
                Return New VmLoadResult(VmLoadResultStatus.Success, vm, host)
            Else
                Return New VmLoadResult(VmLoadResultStatus.Success, vm)
            End If
        End If
        Return New VmLoadResult(VmLoadResultStatus.ErrorMissingParameter, Nothing)
    End Function

    ''' <summary>
    ''' Removing the handlers releases the worker's references to this page. Exceptions thrown in
    ''' DoWork arrive in e.Error and are logged. The Return statements inside the Try still run the
    ''' Finally, so the progress form is stopped on every path, but they skip Prepare4Clone and the
    ''' event.
    ''' </summary>
    Private Sub vmDetailsLoader_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
        Dim loadedVM As VirtualMachine = Nothing
        Dim newProperties As PropertiesToCommit = Nothing

        Try
            If TypeOf (sender) Is BackgroundWorker Then
                Dim vmDetailsLoader As BackgroundWorker = CType(sender, BackgroundWorker)
                RemoveHandler vmDetailsLoader.DoWork, AddressOf vmDetailsLoader_DoWork
                RemoveHandler vmDetailsLoader.RunWorkerCompleted, AddressOf vmDetailsLoader_RunWorkerCompleted
            End If

            If e.Error IsNot Nothing Then
                ' The final True argument differs from the background-thread path in
                ' m_conEnvVMs_VMChanged, which passes False.
                vCCException.LogError(vCCExceptionType.ErrorMessage, e.Error, VEHelperClass.GetExceptionSource(m_Connector), m_Strings.GetString("ErrorLoadTemplate"), True)
            ElseIf TypeOf (e.Result) Is VmLoadResult Then
                Dim loadResult As VmLoadResult = CType(e.Result, VmLoadResult)
                Select Case loadResult.ResultStatus
                    Case VmLoadResultStatus.ErrorConnectEnvironment
                        Dim caption As String = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.ErrorMessage)
                        Dim errorstring As String = String.Format(m_Strings.GetString("ErrorConnectAssignedEnvironment"), m_Connector.MyType.ToString)
                        MessageBox.Show(errorstring, caption, MessageBoxButtons.OK, MessageBoxIcon.Warning)

                        ' The environment could not be connected, so the list is reloaded with no
                        ' environment or VM preselected.
                        m_conEnvVMs.LoadData(m_Environments, String.Empty, Nothing, True)
                        Return
                    Case VmLoadResultStatus.ErrorLoadVM
                        Dim caption2 As String = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.ErrorMessage)
                        MessageBox.Show(m_Strings.GetString("ErrorAssignedSourceDoesNotExist"), caption2, MessageBoxButtons.OK, MessageBoxIcon.Warning)

                        ' The environment stays selected, by its DBIndex, but no VM is
                        ' preselected.
                        m_conEnvVMs.LoadData(m_Environments, m_Env.DBIndex.ToString, Nothing, True)
                        Return
                    Case VmLoadResultStatus.ErrorMissingParameter
                        Return
                    Case VmLoadResultStatus.Success
                        loadedVM = loadResult.LoadedVM
                        ' A pool literally named "Resources" is shown under the localized
                        ' DefaultResourcePoolName string instead.
                        If loadedVM.ResourcePoolName = "Resources" Then loadedVM.ResourcePoolName = m_Strings.GetString("DefaultResourcePoolName")

                        ' Built for the connector's type; the sub-items are filled in place rather
                        ' than replaced.
                        newProperties = New PropertiesToCommit(m_Connector.MyType)
                        With newProperties
                            .VirtualMachineItem.Identifier = loadedVM.Identifier
                            .VirtualMachineItem.Name = loadedVM.Name
                            If loadedVM.IsTemplate Then
                                .VirtualMachineItem.MyType = VEStructureTypes.Template
                            Else
                                .VirtualMachineItem.MyType = VEStructureTypes.VirtualMachine
                            End If

                            .Datacenter.Name = loadedVM.DatacenterName
                            .Datacenter.Identifier = loadedVM.DatacenterIdentifier

                            .Cluster.Name = loadedVM.ClusterName
                            .Cluster.Identifier = loadedVM.ClusterIdentifier
                            .Cluster.MyType = loadedVM.ClusterType

                            .VMFolder.Name = loadedVM.ParentFolderName
                            .VMFolder.Identifier = loadedVM.ParentFolderIdentifier

                            ' The host item from GetHost is preferred; otherwise one is assembled
                            ' from the VM's own host name, identifier and type.
                            If loadResult.LoadedVmHost IsNot Nothing Then
                                .Host = loadResult.LoadedVmHost
                            Else
                                .Host.Name = loadedVM.VMHost.Name
                                .Host.Identifier = loadedVM.VMHost.HostIdentifier
                                .Host.MyType = loadedVM.VMHost.HostType
                            End If
                            ' Only a host of type SCVMMHost switches SCVMMStoreInLibrary on.
                            If .Host.MyType = VEStructureTypes.SCVMMHost Then
                                .SCVMMStoreInLibrary = True
                            End If
                            .Datastore.Name = loadedVM.DatastoreName
                            .Datastore.Identifier = loadedVM.DatastoreIdentifier
                            .Datastore.MyType = loadedVM.DatastoreType

                            .ResourcePool.Name = loadedVM.ResourcePoolName
                            .ResourcePool.Identifier = loadedVM.ResourcePoolIdentifier
                            .ResourcePool.MyType = loadedVM.ResourcePoolType
                        End With
                End Select
            End If

            ' Also reached when e.Error is set or the result has an unexpected type; then
            ' newProperties and loadedVM are both Nothing.
            m_LocationPage.Prepare4Clone(m_Connector, m_Env, newProperties)

            RaiseEvent SelectedVirtualMachineChanged(loadedVM)
        Finally
            VEHelperClass.StopProgressForm()
        End Try

    End Sub
#End Region

    ''' <summary>
    ''' On a background thread the details load inline, and failures are logged with LogError
    ''' instead of a MessageBox. This path builds PropertiesToCommit with the parameterless
    ''' constructor and new VEStructureItems. It does not set VirtualMachineItem or
    ''' SCVMMStoreInLibrary, and the fallback host is always typed Host.
    ''' </summary>
    Private Sub m_conEnvVMs_VMChanged(ByVal SelectedVM As VEStructureItem) Handles m_conEnvVMs.VMChanged
        If Thread.CurrentThread.IsBackground Then
            Try
                Dim loadResult As VmLoadResult = LoadVirtualMachineDetails(SelectedVM, m_Env, m_Connector)
                Dim newProperties As PropertiesToCommit = Nothing
                Dim loadedVM As VirtualMachine = Nothing

                Select Case loadResult.ResultStatus
                    Case VmLoadResultStatus.ErrorConnectEnvironment
                        Dim caption As String = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.ErrorMessage)
                        Dim errorstring As String = String.Format(m_Strings.GetString("ErrorConnectAssignedEnvironment"), m_Connector.MyType.ToString)
                        vCCException.LogError(vCCExceptionType.ErrorMessage, VEHelperClass.GetExceptionSource(m_Connector), caption, errorstring, False)

                        m_conEnvVMs.LoadData(m_Environments, String.Empty, Nothing, True)
                        Return

                    Case VmLoadResultStatus.ErrorLoadVM
                        Dim caption As String = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.ErrorMessage)
                        Dim errorstring As String = m_Strings.GetString("ErrorAssignedSourceDoesNotExist")
                        vCCException.LogError(vCCExceptionType.ErrorMessage, VEHelperClass.GetExceptionSource(m_Connector), caption, errorstring, False)
                        m_conEnvVMs.LoadData(m_Environments, m_Env.DBIndex.ToString, Nothing, True)
                        Return

                    ' No action here, so the code falls through to Prepare4Clone and the event
                    ' with Nothing properties and a Nothing VM.
                    Case VmLoadResultStatus.ErrorMissingParameter

                    Case VmLoadResultStatus.Success

                        loadedVM = loadResult.LoadedVM
                        If loadedVM.ResourcePoolName = "Resources" Then loadedVM.ResourcePoolName = m_Strings.GetString("DefaultResourcePoolName")
                        newProperties = New PropertiesToCommit
                        newProperties.Datacenter = New VEStructureItem(loadedVM.DatacenterName, loadedVM.DatacenterIdentifier, VEStructureTypes.Datacenter)
                        newProperties.Cluster = New VEStructureItem(loadedVM.ClusterName, loadedVM.ClusterIdentifier, loadedVM.ClusterType)
                        newProperties.VMFolder = New VEStructureItem(loadedVM.ParentFolderName, loadedVM.ParentFolderIdentifier, VEStructureTypes.VMFolder)

                        If loadResult.LoadedVmHost IsNot Nothing Then
                            newProperties.Host = loadResult.LoadedVmHost
                        Else
                            newProperties.Host = New VEStructureItem(loadedVM.VMHost.Name, loadedVM.VMHost.HostIdentifier, VEStructureTypes.Host)
                        End If
                        newProperties.Datastore = New VEStructureItem(loadedVM.DatastoreName, loadedVM.DatastoreIdentifier, loadedVM.DatastoreType)
                        newProperties.ResourcePool = New VEStructureItem(loadedVM.ResourcePoolName, loadedVM.ResourcePoolIdentifier, VEStructureTypes.ResourcePool)
                End Select

                m_LocationPage.Prepare4Clone(m_Connector, m_Env, newProperties)

                RaiseEvent SelectedVirtualMachineChanged(loadedVM)

            Catch ex As Exception
                ' Any exception during the inline load or the event subscribers is logged without
                ' rethrowing.
                vCCException.LogError(vCCExceptionType.ErrorMessage, ex, VEHelperClass.GetExceptionSource(m_Connector), m_Strings.GetString("ErrorLoadTemplate"), False)
            End Try
        Else
            ' A foreground call offloads the load to a worker and shows the progress form.
            Me.StartLoadingVirtualMachineDetails(SelectedVM, True)
        End If
    End Sub

#End Region
#End Region

#Region "Event raising"

    ''' <summary>
    ''' Follows the same worker pattern as StartLoadingVirtualMachineDetails: capture the culture,
    ''' start the worker, then show modal progress until the completed handler stops it.
    ''' </summary>
    Private Sub StartRaisingSelectedEnvironmentChanged(ByVal SelectedVE As VirtualEnvironment, ByVal ShowProgress As Boolean)
        Dim eventRaiser As New BackgroundWorker
        AddHandler eventRaiser.DoWork, AddressOf raiseSelectedEnvironmentChanged_DoWork
        AddHandler eventRaiser.RunWorkerCompleted, AddressOf raiseSelectedEnvironmentChanged_RunWorkerCompleted
        eventRaiser.WorkerReportsProgress = False
        eventRaiser.WorkerSupportsCancellation = False

        Dim args As New EventRaiserArgument()
        args.UICulture = Thread.CurrentThread.CurrentUICulture
        args.Environment = SelectedVE
        eventRaiser.RunWorkerAsync(args)

        If ShowProgress Then
            If ParentForm.Owner IsNot Nothing Then
                ParentForm.Owner.Activate()
            Else
                ParentForm.Activate()
            End If
            VEHelperClass.StartProgressFormModal(ParentForm)
        End If
    End Sub

    Private Sub raiseSelectedEnvironmentChanged_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs)
        If TypeOf (e.Argument) Is EventRaiserArgument Then
            Dim args As EventRaiserArgument = CType(e.Argument, EventRaiserArgument)
            Thread.CurrentThread.CurrentUICulture = args.UICulture
            ' The event is raised on the worker thread, so subscribers that touch controls must
            ' marshal to the UI thread.
            RaiseEvent SelectedEnvironmentChanged(args.Environment)
        End If
    End Sub

    ''' <summary>
    ''' Unhooks the worker and logs any subscriber exception; the Finally closes the progress form
    ''' even if logging throws.
    ''' </summary>
    Private Sub raiseSelectedEnvironmentChanged_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
        Try
            If TypeOf (sender) Is BackgroundWorker Then
                Dim eventRaiser As BackgroundWorker = CType(sender, BackgroundWorker)
                RemoveHandler eventRaiser.DoWork, AddressOf raiseSelectedEnvironmentChanged_DoWork
                RemoveHandler eventRaiser.RunWorkerCompleted, AddressOf raiseSelectedEnvironmentChanged_RunWorkerCompleted
            End If

            If e.Error IsNot Nothing Then
                vCCException.LogError(vCCExceptionType.ErrorMessage, e.Error, VEHelperClass.GetExceptionSource(m_Connector), m_Strings.GetString("ErrorLoadTemplate"), True)
            End If
        Finally
            VEHelperClass.StopProgressForm()
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Relays the ByRef instance so any changes a subscriber makes reach the inner control.
    ''' </summary>
    Private Sub m_conEnvVMs_FillSelectedEnvironmentClass(ByRef VE2Fill As VirtualEnvironment) Handles m_conEnvVMs.FillSelectedEnvironmentClass
        RaiseEvent FillEnvironmentClass(VE2Fill)
    End Sub

#Region "Asynchronous operation arguments and result classes"
    ''' <summary>
    ''' Zero means success; every non-zero value is a distinct failure that the handlers branch on.
    ''' </summary>
    Private Enum VmLoadResultStatus
        Success = 0
        ErrorMissingParameter = 1
        ErrorConnectEnvironment = 2
        ErrorLoadVM = 3
    End Enum

    ''' <summary>
    ''' Carries everything DoWork needs, so the worker reads this snapshot instead of the page's
    ''' fields.
    ''' </summary>
    Private Class VmLoaderArgument
        Public UICulture As CultureInfo
        Public Environment As VirtualEnvironment
        Public VMItem As VEStructureItem
        Public Connector As VEConnector
    End Class
    ''' <summary>
    ''' LoadedVM is Nothing for every error status; LoadedVmHost is also Nothing when GetHost found
    ''' no host.
    ''' </summary>
    Private Class VmLoadResult
        Public LoadedVM As VirtualMachine
        Public LoadedVmHost As VEStructureItem
        Public ResultStatus As VmLoadResultStatus

        Public Sub New(ByVal status As VmLoadResultStatus, ByVal vm As VirtualMachine, ByVal vmHost As VEStructureItem)
            ResultStatus = status
            LoadedVM = vm
            LoadedVmHost = vmHost
        End Sub

        Public Sub New(ByVal status As VmLoadResultStatus, ByVal vm As VirtualMachine)
            Me.New(status, vm, Nothing)
        End Sub
    End Class
    ''' <summary>
    ''' Carries the UI culture and environment to raiseSelectedEnvironmentChanged_DoWork.
    ''' </summary>
    Private Class EventRaiserArgument
        Public UICulture As CultureInfo
        Public Environment As VirtualEnvironment
    End Class
#End Region
End Class
End Namespace
