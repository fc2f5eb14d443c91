' Runs virtual machine operations that the user starts (clone, clone to template, convert between
' VM and template, guest reboot and shutdown, migrate, pause, reset, start, stop, repair, task log
' display) against a VEConnector, and turns each outcome into UI feedback and records. Most
' operations follow one path: a confirmation prompt or a properties dialog, then one connector
' call, then either an error MessageBox with a vCCException log entry, or a ChangeLogAccessor
' entry with a True result. The only shared state is the string ResourceManager set by the
' constructor and read through MainResources for prompts, dialog titles and error texts.
' GetExceptionSource and GetModuleType map the connector's environment type to the source and
' module tags written with those logs. Every operation except ShowProtocol catches exceptions,
' logs them and ends with a False result.
Imports prileno.vCCAPI
Imports prileno.vCCAPI.Helper
Imports prileno.vCCAPI.Resources
Imports prileno.vCCCommonLib
Imports prileno.vCCCommonLib.ExceptionHandler
Imports prileno.vVE.Dialogs
Imports prileno.vVE.Dialogs.CreateVMWizard

Namespace Helper
    ''' <summary>
    ''' Holds no state for any single operation; the only field is the resource manager. Every
    ''' public method receives the connector as an argument, and where needed also the environment,
    ''' VM and tree node.
    ''' </summary>
    Public Class ExecuteFunctions

#Region "Variables"
        ''' <summary>
        ''' Backing field for MainResources. It stays Nothing until the constructor stores a manager
        ''' or the getter loads the default one.
        ''' </summary>
        Private m_resMain As System.Resources.ResourceManager
#End Region

#Region "GetExceptionSource"

        ''' <summary>
        ''' Returns the right exceptionsource for the type
        ''' </summary>
        Private ReadOnly Property GetExceptionSource(EnvironmentConnector As VEConnector) As vCCExceptionSource
            Get
                ' Types without their own source fall back to the generic vVE source, so logging
                ' still gets a valid value.
                Select Case EnvironmentConnector.MyType
                    Case VirtualEnvironmentType.VirtualCenter
                        Return vCCExceptionSource.vVE_VirtualCenter
                    Case VirtualEnvironmentType.ESXServer
                        Return vCCExceptionSource.vVE_ESXServer
                    Case VirtualEnvironmentType.HyperV
                        Return vCCExceptionSource.vVE_HyperV
                    Case Else
                        Return vCCExceptionSource.vVE
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Maps the connector's environment type to the module tag written with each change-log
        ''' entry. For example, a HyperV connector yields ModuleTypes.HyperV. Any type other than
        ''' the three listed yields ModuleTypes.None, so entries for such environments are still
        ''' written but carry no specific module.
        ''' </summary>
        Private ReadOnly Property GetModuleType(EnvironmentConnector As VEConnector) As vCCAPI.Modules.ModuleTypes
            Get
                Select Case EnvironmentConnector.MyType
                    Case VirtualEnvironmentType.VirtualCenter
                        Return vCCAPI.Modules.ModuleTypes.VirtualCenter
                    Case VirtualEnvironmentType.ESXServer
                        Return vCCAPI.Modules.ModuleTypes.ESXServer
                    Case VirtualEnvironmentType.HyperV
                        Return vCCAPI.Modules.ModuleTypes.HyperV
                    Case Else
                        Return vCCAPI.Modules.ModuleTypes.None
                End Select
            End Get
        End Property
#End Region

#Region "MainResources"
        ''' <summary>
        ''' When no manager has been stored, the getter loads the MainStringResources set from the
        ''' vVEResources assembly on first read and keeps it. Assembly.Load throws if that assembly
        ''' cannot be found; inside the operations that exception lands in their catch blocks.
        ''' Assigning Nothing through the setter makes the next read load the default again.
        ''' </summary>
        Private Property MainResources() As System.Resources.ResourceManager
            Get
                If m_resMain Is Nothing Then
                    m_resMain = New System.Resources.ResourceManager("prileno.vVEResources.MainStringResources", _
                                                                System.Reflection.Assembly.Load("vVEResources"))
                End If
                Return m_resMain
            End Get
            Set(ByVal Value As System.Resources.ResourceManager)
                m_resMain = Value
            End Set
        End Property
#End Region

#Region "Constructor"

        ''' <summary>
        ''' Nothing is an accepted argument: the field then stays Nothing, and the first
        ''' MainResources read loads the default resource set.
        ''' </summary>
        Public Sub New(ByVal StringResources As System.Resources.ResourceManager)

            Me.MainResources = StringResources

        End Sub

#End Region

#Region "Clone VM/Template"
        ''' <summary>
        ''' Do the clone
        ''' </summary>
        Public Function Clone(EnvironmentConnector As VEConnector, _
                                    CurrentEnvironment As VirtualEnvironment, _
                                    Wizard As CreateVMWizard, _
                                    TreenodeItem As ITreeNodeItem, _
                                    SourceVMIdentifier As String, _
                                    SourceVMName As String) As Boolean

            ' Feeds the wizard in a fixed order: Start with the connector, then the environment,
            ' the resolved source machine and the parent node. Only after that come
            ' GetProperties4Clone, AddAndValidateNetworkSettings and CloneVM. The result is True
            ' only when CloneVM reports Sucess; every early exit, unfinished step, error message
            ' or caught exception yields False.
            Try

                Dim ResultMessage As String = String.Empty

                Wizard.Start(EnvironmentConnector)

                Wizard.CurrentEnvironment = CurrentEnvironment

                ' With no source identifier, the whole source lookup is skipped and the wizard
                ' goes on without a SourceMachine. With an identifier, a failed lookup or a
                ' missing datacenter or cluster aborts before GetProperties4Clone is reached.
                If Not String.IsNullOrEmpty(SourceVMIdentifier) Then

                    ' A Nothing result leads to the ErrorCouldNotLoadVmProperties message, which
                    ' shows both the given name and the identifier, and the method returns False.
                    Dim CurrentVirtualMachine As VirtualMachine = _
                        EnvironmentConnector.GetVirtualMachineOrTemplate(SourceVMIdentifier, True)

                    If CurrentVirtualMachine IsNot Nothing Then

                        Wizard.SourceMachine = CurrentVirtualMachine

                        ' Two lookup keys are built: one for the VM itself and one for its host.
                        ' The host key also drives the cluster lookup, so the cluster always comes
                        ' from the VM's host and never from the VM key.
                        Dim Item As New VEStructureItem(CurrentVirtualMachine.Name, _
                                                        CurrentVirtualMachine.Identifier, _
                                                        VEStructureTypes.VM)

                        Dim ItemHost As New VEStructureItem(CurrentVirtualMachine.VMHost.Name, _
                                                            CurrentVirtualMachine.VMHost.HostIdentifier, _
                                                            VEStructureTypes.Host)

                        ' The datacenter is resolved from the VM key first. For example, if that
                        ' returns Nothing but the host has a non-empty identifier such as host-12,
                        ' a second lookup by the host key is tried. The error appears only if both
                        ' lookups fail, or if the first fails and the host identifier is empty.
                        Dim Datacenter As VEStructureItem = _
                            EnvironmentConnector.GetObjectDatacenter(Item)

                        'If unable to retrieve datacenter from the active cloned VM, 
                        'try retrieving from the source VM host
                        If Datacenter Is Nothing AndAlso _
                            CurrentVirtualMachine.VMHost IsNot Nothing AndAlso _
                            Not String.IsNullOrEmpty(CurrentVirtualMachine.VMHost.HostIdentifier) Then

                            Datacenter = EnvironmentConnector.GetObjectDatacenter(ItemHost)

                        End If

                        ' A datacenter is mandatory here. Its name and identifier are written onto
                        ' the source VM object; without one, the error message names the source VM
                        ' and the method returns False.
                        If Datacenter IsNot Nothing Then
                            CurrentVirtualMachine.DatacenterName = Datacenter.Name
                            CurrentVirtualMachine.DatacenterIdentifier = Datacenter.Identifier
                        Else
                            Dim message As String = String.Format(MainResources.GetString("ErrorCouldNotDetermineDatacenter"),
                                                                  SourceVMName)

                            MessageBox.Show(message, _
                                            ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Error), _
                                            MessageBoxButtons.OK, _
                                            MessageBoxIcon.Error)

                            Return False
                        End If

                        ' The cluster is looked up only through the host key, with no fallback. A
                        ' missing cluster is also fatal, and its message names the host rather
                        ' than the VM.
                        Dim Cluster As VEStructureItem = _
                            EnvironmentConnector.GetObjectCluster(ItemHost)

                        If Cluster IsNot Nothing Then
                            CurrentVirtualMachine.ClusterName = Cluster.Name
                            CurrentVirtualMachine.ClusterIdentifier = Cluster.Identifier
                        Else
                            Dim message As String = String.Format(MainResources.GetString("ErrorCouldNotDetermineCluster"), _
                                                                  ItemHost.Name)

                            MessageBox.Show(message, _
                                            ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Error), _
                                            MessageBoxButtons.OK, _
                                            MessageBoxIcon.Error)

                            Return False
                        End If

                        'If resource pool name is 'Resources' then this is the default resource pool which uses a different name 
                        'between different hosts if the host is 'unmanaged'
                        If CurrentVirtualMachine.ResourcePoolName = "Resources" Then
                            ' Only an exact match on the pool name Resources is replaced with the
                            ' localized DefaultResourcePoolName text; any other pool name is left
                            ' as it is.
                            CurrentVirtualMachine.ResourcePoolName = MainResources.GetString("DefaultResourcePoolName")
                        End If
                    Else
                        Dim message As String = String.Format(MainResources.GetString("ErrorCouldNotLoadVmProperties"), _
                                                              SourceVMName, _
                                                              SourceVMIdentifier)

                        MessageBox.Show(message, _
                                        ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Error), _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Error)

                        Return False
                    End If

                End If

                ' Assigned whether or not a source identifier was given. After a successful clone,
                ' this node, if not Nothing, supplies the change-log id and text.
                Wizard.ParentTreenodeItem = TreenodeItem

                ' A False result skips the network check and the clone, and the method returns
                ' False without any message of its own.
                If Wizard.GetProperties4Clone(False) Then

                    ' Starts as NotCloned, so a failed network validation leaves it there. The
                    ' NotCloned case below does nothing, so that path ends in the final Return
                    ' False without a message from this method.
                    Dim CloneResult As CloneCreateResults = CloneCreateResults.NotCloned

                    If Wizard.AddAndValidateNetworkSettings(Wizard.Properties4Clone, False) Then
                        ' ResultMessage is handed to the connector, but the branching below uses
                        ' only the returned enum value.
                        CloneResult = EnvironmentConnector.CloneVM(Wizard.Properties4Clone, ResultMessage)
                    End If

                    ' NotCloned is silent. Pending, ProblemWithNetwork and Inside4HMachines show
                    ' the resource string whose key is the enum member's name; for example,
                    ' CloneCreateResults.Pending looks up key Pending. Sucess logs and returns
                    ' True. Any other value falls through to Return False without a message.
                    Select Case CloneResult
                        Case CloneCreateResults.NotCloned
                        Case CloneCreateResults.Pending, CloneCreateResults.ProblemWithNetwork, _
                                CloneCreateResults.Inside4HMachines
                            MessageBox.Show(MainResources.GetString(CloneResult.ToString), _
                                            ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Error), _
                                            MessageBoxButtons.OK, _
                                            MessageBoxIcon.Error)

                        Case CloneCreateResults.Sucess
                            ' The change-log detail joins the node text, the environment's server
                            ' address and the target host name with pipes. For example, node
                            ' web01, server vc01 and host esx02 give web01|vc01|esx02. A Nothing
                            ' node skips logging, but the method still returns True.
                            If TreenodeItem IsNot Nothing Then
                                ChangeLogAccessor.ChangeLog.InsertChangeLog(TreenodeItem.Id, _
                                            TopicTypes.vSERVER, GetModuleType(EnvironmentConnector), ChangeLogActions.Change, _
                                            "VMCloned", TreenodeItem.Text & "|" & _
                                            CurrentEnvironment.ServerAddress & "|" & _
                                            Wizard.Properties4Clone.Host.Name)
                            End If
                            Return True
                    End Select
                End If

                Return False

            Catch ex As Exception
                ' Exceptions from the lookups, the wizard or the connector are logged under the
                ' environment-specific source. The function then ends without a Return, so VB
                ' yields the Boolean default, False.
                vCCException.LogError(vCCExceptionType.ExceptionThrown, ex, GetExceptionSource(EnvironmentConnector), _
                                      MainResources.GetString("ErrorCloneVMOrTemplate"), True)
            End Try
        End Function

        ''' <summary>
        ''' Do the CloneToTemplate of the given VM
        ''' </summary>
        ''' <param name="VM">Virtualmachine, that should be cloned</param>
        ''' <returns>True, if action succeeded, false otherwise.</returns>
        Public Function CloneToTemplate(EnvironmentConnector As VEConnector, _
                                  CurrentEnvironment As VirtualEnvironment, _
                                  VM As VirtualMachine, _
                                  TreenodeItem As ITreeNodeItem) As Boolean
            ' Shows SelectCloneProperties in clone-to-template mode. On OK, it asks the connector
            ' to clone the VM into a template named by the dialog's NewName. The Using block
            ' disposes the dialog on every exit, including the Return True inside it.
            Try
                Using Dialog As New SelectCloneProperties

                    With Dialog
                        .Initialize(MainResources.GetString("CloneVMToTemplate"), EnvironmentConnector)
                        .Init4CloneToTemplate(CurrentEnvironment, False)
                        ' Any result other than OK skips the clone and leaves the method with
                        ' False.
                        If .ShowDialog = Windows.Forms.DialogResult.OK Then
                            'add source VM to properties
                            .CloneProperties.VirtualMachineItem = New VEStructureItem
                            .CloneProperties.VirtualMachineItem.Identifier = VM.Identifier
                            .CloneProperties.VirtualMachineItem.MyType = VEStructureTypes.VM

                            ' CloneProperties and NewName are both read from the dialog before End
                            ' Using disposes it.
                            Dim CloneResult As CloneCreateResults = EnvironmentConnector.CloneToTemplate(.CloneProperties, .NewName)
                            If CloneResult = CloneCreateResults.Sucess Then

                                ' This path needs a non-Nothing TreenodeItem. The entry is logged
                                ' as an Add, with the node text and the new template name joined
                                ' by a pipe, for example web01|web01-tpl.
                                ChangeLogAccessor.ChangeLog.InsertChangeLog(TreenodeItem.Id, vCCAPI.TopicTypes.vSERVER, GetModuleType(EnvironmentConnector), ChangeLogActions.Add, _
                                "CloneVMToTemplate", TreenodeItem.Text & "|" & .NewName)

                                Return True
                            Else
                                ' Any result other than Sucess is shown through the resource
                                ' string keyed by the enum member's name, as in Clone, and
                                ' execution then reaches Return False.
                                MessageBox.Show(MainResources.GetString(CloneResult.ToString), _
                                            ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Error), _
                                            MessageBoxButtons.OK, _
                                            MessageBoxIcon.Error)
                            End If
                        End If
                    End With
                End Using
                Return False

            Catch ex As Exception
                vCCException.LogError(vCCExceptionType.ExceptionThrown, ex, GetExceptionSource(EnvironmentConnector), _
                                      MainResources.GetString("ErrorCloneVMToTemplate"), True)
            End Try

        End Function
#End Region

#Region "Change Property"

        ''' <summary>
        ''' Convert the given VM to a Template
        ''' </summary>
        ''' <param name="VM">Virtualmachine, that should be converted.</param>
        ''' <returns>True, if action succeeded, false otherwise.</returns>
        Public Function ConvertToTemplate(EnvironmentConnector As VEConnector, _
                                          VM As VirtualMachine, _
                                          TreenodeItem As ITreeNodeItem) As Boolean
            ' Asks for confirmation with the ConvertVMInTemplate text. Declining returns False
            ' before the connector is called.
            Try
                If Not VEHelperClass.ReallyExecuteFunction(MainResources.GetString("ConvertVMInTemplate")) Then
                    Return False
                End If

                ' The connector reports only a Boolean, so a False here gives a False result with
                ' no message from this method.
                If EnvironmentConnector.ConvertVMInTemplate(VM) Then

                    ' Needs a non-Nothing TreenodeItem. The entry is an Add whose detail is just
                    ' the node text.
                    ChangeLogAccessor.ChangeLog.InsertChangeLog(TreenodeItem.Id, vCCAPI.TopicTypes.vSERVER, GetModuleType(EnvironmentConnector), _
                     ChangeLogActions.Add, "VMConvertInTemplate", TreenodeItem.Text)

                    Return True
                End If

                Return False


            Catch ex As Exception
                vCCException.LogError(vCCExceptionType.ExceptionThrown, ex, GetExceptionSource(EnvironmentConnector), _
                                      MainResources.GetString("ErrorConvertInTemplate"), True)
            End Try
        End Function

        ''' <summary>
        ''' Convert the given Template to a VM
        ''' </summary>
        ''' <param name="VM">Virtualmachine, that should be converted.</param>
        ''' <returns>True, if action succeeded, false otherwise.</returns>
        Public Function ConvertToVM(EnvironmentConnector As VEConnector, _
                              CurrentEnvironment As VirtualEnvironment, _
                              VM As VirtualMachine, _
                              TreenodeItem As ITreeNodeItem) As Boolean
            ' Collects the target properties through the SelectProperties dialog first and only
            ' then calls the connector, so a cancelled dialog means no conversion is attempted.
            Try

                ' Declared outside the Using block so that the dialog's result is still available
                ' after End Using disposes the dialog.
                Dim Properties As PropertiesToCommit = Nothing
                Using ConvertInVM As New SelectProperties
                    With ConvertInVM
                        .Initialze(MainResources.GetString("ConvertTemplateInVM"), EnvironmentConnector)
                        .ConvertInVM(CurrentEnvironment)
                        If .ShowDialog = Windows.Forms.DialogResult.OK Then
                            Properties = .ConvertInVMResult
                        Else
                            ' Returning from inside the Using block still disposes the dialog.
                            Return False
                        End If
                    End With
                End Using

                ' The chosen properties and the template are passed together. A False from the
                ' connector ends with False and no message.
                If EnvironmentConnector.ConvertTemplateInVM(Properties, VM) Then

                    ' Needs a non-Nothing TreenodeItem. The entry is an Add with the
                    ' TemplateConvertInVM key and the node text.
                    ChangeLogAccessor.ChangeLog.InsertChangeLog(TreenodeItem.Id, vCCAPI.TopicTypes.vSERVER, GetModuleType(EnvironmentConnector), _
                         ChangeLogActions.Add, "TemplateConvertInVM", TreenodeItem.Text)

                    Return True
                End If

                Return False

            Catch ex As Exception
                vCCException.LogError(vCCExceptionType.ExceptionThrown, ex, GetExceptionSource(EnvironmentConnector), _
                                      MainResources.GetString("ErrorConvertInVM"), True)
            End Try

        End Function
#End Region

#Region "Generic Functions"

        ''' <summary>
        ''' Guest reboot command.
        ''' </summary>
        ''' <param name="VM">Virtualmachine, that should reboot.</param>
        ''' <returns>True, if action succeeded, false otherwise.</returns>
        Public Function GuestReboot(EnvironmentConnector As VEConnector, _
                                    VM As VirtualMachine, _
                                    TreenodeItem As ITreeNodeItem) As Boolean
            ' Asks for confirmation, then calls GuestSystemReboot. Each known failure (missing
            ' permission, wrong power state, missing VM tools) shows a message and writes a log
            ' entry whose detail is that message text, a dash and the VM name, for example the
            ' permission text followed by " - web01".
            Try
                ' Declining the prompt, or getting a result that none of the branches below test,
                ' reaches End Function without a Return, so the function returns the Boolean
                ' default, False.
                If VEHelperClass.ReallyExecuteFunction(MainResources.GetString("GuestReboot")) Then

                    Dim Returnvalue As VEFunctionsResult = EnvironmentConnector.GuestSystemReboot(VM)

                    If Returnvalue = VEFunctionsResult.PermissionFailed Then
                        MessageBox.Show(MainResources.GetString("ErrorPermissionFailed"), _
                                        ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Error), _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Error)

                        ' Unlike the catch block, this LogError call passes no exception object,
                        ' and False instead of True as its last argument.
                        vCCException.LogError(vCCExceptionType.ExceptionThrown, GetExceptionSource(EnvironmentConnector), _
                                      MainResources.GetString("ErrorRebootGuest"), MainResources.GetString("ErrorPermissionFailed") & " - " & VM.Name, False)
                        Return False

                    ElseIf Returnvalue = VEFunctionsResult.WrongPowerstate Then
                        MessageBox.Show(MainResources.GetString("ErrorPowerStateFailed"), _
                                        ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Error), _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Error)

                        vCCException.LogError(vCCExceptionType.ExceptionThrown, GetExceptionSource(EnvironmentConnector), _
                                      MainResources.GetString("ErrorRebootGuest"), MainResources.GetString("ErrorPowerStateFailed") & " - " & VM.Name, False)
                        Return False

                    ElseIf Returnvalue = VEFunctionsResult.VMToolsMissing Then
                        ' Reboot and shutdown are the only operations in this class that test
                        ' VMToolsMissing. In the power operations further down, that value is not
                        ' distinguished and ends in a plain False.
                        MessageBox.Show(MainResources.GetString("ErrorVMToolsFailed"), _
                                        ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Error), _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Error)

                        vCCException.LogError(vCCExceptionType.ExceptionThrown, GetExceptionSource(EnvironmentConnector), _
                                      MainResources.GetString("ErrorRebootGuest"), MainResources.GetString("ErrorVMToolsFailed") & " - " & VM.Name, False)
                        Return False

                    ElseIf Returnvalue = VEFunctionsResult.FunctionCompleted Then
                        ' A Nothing node skips change logging, but success is still reported as
                        ' True.
                        If TreenodeItem IsNot Nothing Then
                            ChangeLogAccessor.ChangeLog.InsertChangeLog(TreenodeItem.Id, vCCAPI.TopicTypes.vSERVER, GetModuleType(EnvironmentConnector), _
                            ChangeLogActions.Add, "GuestRebootComplete", TreenodeItem.Text)
                        End If
                        Return True
                    End If
                End If

            Catch ex As Exception
                ' Logged under the same ErrorRebootGuest title as the reported failures; the
                ' result is then the implicit False.
                vCCException.LogError(vCCExceptionType.ExceptionThrown, ex, GetExceptionSource(EnvironmentConnector), _
                                      MainResources.GetString("ErrorRebootGuest"), True)
            End Try
        End Function

        ''' <summary>
        ''' Guest shutdown command
        ''' </summary>
        ''' <param name="VM">Virtualmachine, that should shutdown.</param>
        ''' <returns>True, if action succeeded, false otherwise.</returns>
        Public Function GuestShutdown(EnvironmentConnector As VEConnector, _
                                      VM As VirtualMachine, _
                                      TreenodeItem As ITreeNodeItem) As Boolean
            ' Same flow as GuestReboot, but with GuestSystemShutdown, the ErrorShutdownGuest log
            ' title and the change-log key GuestShutdownComplete.
            Try
                ' As in GuestReboot, the prompt text is used unchanged, while PauseVM, ResetVM,
                ' StartVM, StopVM and RepairVM remove "&" from theirs.
                If VEHelperClass.ReallyExecuteFunction(MainResources.GetString("GuestShutdown")) Then

                    Dim Returnvalue As VEFunctionsResult = EnvironmentConnector.GuestSystemShutdown(VM)

                    If Returnvalue = VEFunctionsResult.PermissionFailed Then
                        MessageBox.Show(MainResources.GetString("ErrorPermissionFailed"), _
                                        ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Error), _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Error)

                        ' The log detail is the permission message, a dash and the VM name,
                        ' matching the text the user has just been shown.
                        vCCException.LogError(vCCExceptionType.ExceptionThrown, GetExceptionSource(EnvironmentConnector), _
                                      MainResources.GetString("ErrorShutdownGuest"), MainResources.GetString("ErrorPermissionFailed") & " - " & VM.Name, False)
                        Return False

                    ElseIf Returnvalue = VEFunctionsResult.WrongPowerstate Then
                        MessageBox.Show(MainResources.GetString("ErrorPowerStateFailed"), _
                                        ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Error), _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Error)

                        vCCException.LogError(vCCExceptionType.ExceptionThrown, GetExceptionSource(EnvironmentConnector), _
                                      MainResources.GetString("ErrorShutdownGuest"), MainResources.GetString("ErrorPowerStateFailed") & " - " & VM.Name, False)
                        Return False

                    ElseIf Returnvalue = VEFunctionsResult.VMToolsMissing Then
                        MessageBox.Show(MainResources.GetString("ErrorVMToolsFailed"), _
                                        ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Error), _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Error)

                        vCCException.LogError(vCCExceptionType.ExceptionThrown, GetExceptionSource(EnvironmentConnector), _
                                      MainResources.GetString("ErrorShutdownGuest"), MainResources.GetString("ErrorVMToolsFailed") & " - " & VM.Name, False)
                        Return False

                    ElseIf Returnvalue = VEFunctionsResult.FunctionCompleted Then

                        ' A completed shutdown is recorded as an Add only when a node was passed;
                        ' True is returned either way.
                        If TreenodeItem IsNot Nothing Then
                            ChangeLogAccessor.ChangeLog.InsertChangeLog(TreenodeItem.Id, vCCAPI.TopicTypes.vSERVER, GetModuleType(EnvironmentConnector), _
                            ChangeLogActions.Add, "GuestShutdownComplete", TreenodeItem.Text)
                        End If

                        Return True
                    End If
                End If

            Catch ex As Exception
                ' Ends with the implicit False after logging, the same as a declined prompt or an
                ' unhandled result.
                vCCException.LogError(vCCExceptionType.ExceptionThrown, ex, GetExceptionSource(EnvironmentConnector), _
                                      MainResources.GetString("ErrorShutdownGuest"), True)
            End Try
        End Function

        ''' <summary>
        ''' Migrate the given VM.
        ''' </summary>
        ''' <param name="VM">Virtualmachine, that should be migrated.</param>
        ''' <returns>True, if action succeeded, false otherwise.</returns>
        Public Function MigrateVM(EnvironmentConnector As VEConnector, _
                            CurrentEnvironment As VirtualEnvironment, _
                            VM As VirtualMachine, _
                            TreenodeItem As ITreeNodeItem) As Boolean
            ' Opens SelectCloneProperties in migrate mode for this single VM, then hands the
            ' chosen MigrateProperties to the connector. A cancelled dialog or a False from the
            ' connector returns False without a message.
            Try

                Dim Item As New VEStructureItem(VM.Name, VM.Identifier, VEStructureTypes.VM)

                Using MigrationProperties As New SelectCloneProperties

                    With MigrationProperties
                        .Initialize(MainResources.GetString("MigrateVM"), EnvironmentConnector)

                        ' Init4Migrate takes a list. Here it holds a single entry built by
                        ' VM.Clone, while the connector call below receives the VM argument
                        ' itself.
                        Dim VMs As List(Of VirtualMachine) = New List(Of VirtualMachine)
                        VMs.Add(VM.Clone)

                        .Init4Migrate(CurrentEnvironment, VMs)

                        If .ShowDialog = Windows.Forms.DialogResult.OK Then

                            ' MigrateProperties is read while the dialog is still alive inside the
                            ' Using block, both for the call and for the log detail.
                            If EnvironmentConnector.MigrateVM(VM, .MigrateProperties) Then
                                ' Needs a non-Nothing TreenodeItem. The detail joins the node
                                ' text, the VM's VMHost name and the chosen target host with
                                ' pipes, for example web01|esx01|esx02.
                                ChangeLogAccessor.ChangeLog.InsertChangeLog(TreenodeItem.Id, vCCAPI.TopicTypes.vSERVER, GetModuleType(EnvironmentConnector), _
                                ChangeLogActions.Add, "VMMigrated", TreenodeItem.Text & "|" & VM.VMHost.Name & "|" & .MigrateProperties.Host.Name)

                                Return True
                            End If

                        End If

                    End With
                End Using
                Return False

            Catch ex As Exception
                ' Exceptions from the dialog or the migration are logged under ErrorMigrateVM and
                ' end with the implicit False.
                vCCException.LogError(vCCExceptionType.ExceptionThrown, ex, GetExceptionSource(EnvironmentConnector), _
                                      MainResources.GetString("ErrorMigrateVM"), True)
            End Try
        End Function

        ''' <summary>
        ''' Pause the given VM.
        ''' </summary>
        ''' <param name="VM">Virtualmachine, that should be paused.</param>
        ''' <returns>True, if action succeeded, false otherwise.</returns>
        Public Function PauseVM(EnvironmentConnector As VEConnector, _
                                  VM As VirtualMachine, _
                                  TreenodeItem As ITreeNodeItem) As Boolean
            ' PauseVM, ResetVM, StartVM, StopVM and RepairVM share this pattern: confirm, call the
            ' connector, handle PermissionFailed and WrongPowerstate with a message and a log
            ' entry, and write the change log on FunctionCompleted. The two failure branches do
            ' not return; they fall through to the final Return False. Any other result value ends
            ' there as well, without a message.
            Try

                ' The prompt uses the standard PauseVM string with every "&" removed. "&" is the
                ' WinForms mnemonic marker, so a menu text such as "&Pause" would appear as
                ' "Pause".
                If VEHelperClass.ReallyExecuteFunction(ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.PauseVM).Replace("&", String.Empty)) Then

                    Dim Returnvalue As VEFunctionsResult = EnvironmentConnector.PauseVM(VM)

                    If Returnvalue = VEFunctionsResult.PermissionFailed Then
                        MessageBox.Show(MainResources.GetString("ErrorPermissionFailed"), _
                                        ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Error), _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Error)

                        ' Logged under the ErrorPauseVM title, with the shown message and the VM
                        ' name as detail.
                        vCCException.LogError(vCCExceptionType.ExceptionThrown, GetExceptionSource(EnvironmentConnector), _
                                      MainResources.GetString("ErrorPauseVM"), MainResources.GetString("ErrorPermissionFailed") & " - " & VM.Name, False)

                    ElseIf Returnvalue = VEFunctionsResult.WrongPowerstate Then
                        MessageBox.Show(MainResources.GetString("ErrorPowerStateFailed"), _
                                        ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Error), _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Error)

                        vCCException.LogError(vCCExceptionType.ExceptionThrown, GetExceptionSource(EnvironmentConnector), _
                                      MainResources.GetString("ErrorPauseVM"), MainResources.GetString("ErrorPowerStateFailed") & " - " & VM.Name, False)

                    ElseIf Returnvalue = VEFunctionsResult.FunctionCompleted Then
                        If TreenodeItem IsNot Nothing Then
                            ' Recorded as an Add under the VMPaused key, with only the node text
                            ' as detail.
                            ChangeLogAccessor.ChangeLog.InsertChangeLog(TreenodeItem.Id, vCCAPI.TopicTypes.vSERVER, GetModuleType(EnvironmentConnector), _
                            ChangeLogActions.Add, "VMPaused", TreenodeItem.Text)
                        End If

                        Return True
                    End If
                End If

                ' Reached after a declined prompt, after either reported failure, or for a result
                ' that none of the branches match.
                Return False

            Catch ex As Exception
                vCCException.LogError(vCCExceptionType.ExceptionThrown, ex, GetExceptionSource(EnvironmentConnector), _
                                      MainResources.GetString("ErrorPauseVM"), True)
            End Try
        End Function

        ''' <summary>
        ''' Reset the given VM.
        ''' </summary>
        ''' <param name="VM">Virtualmachine, that should be reset.</param>
        ''' <returns>True, if action succeeded, false otherwise.</returns>
        Public Function ResetVM(EnvironmentConnector As VEConnector, _
                                    VM As VirtualMachine, _
                                    TreenodeItem As ITreeNodeItem) As Boolean

            ' Same flow as PauseVM. The prompt here comes from the ResetVM string in MainResources
            ' rather than from the standard strings, and failures are logged under ErrorResetVM.
            Try

                If VEHelperClass.ReallyExecuteFunction(MainResources.GetString("ResetVM").Replace("&", String.Empty)) Then

                    Dim Returnvalue As VEFunctionsResult = EnvironmentConnector.ResetVM(VM)

                    If Returnvalue = VEFunctionsResult.PermissionFailed Then
                        MessageBox.Show(MainResources.GetString("ErrorPermissionFailed"), _
                                        ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Error), _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Error)

                        ' The permission failure is reported both to the user and to the log, then
                        ' falls through to Return False.
                        vCCException.LogError(vCCExceptionType.ExceptionThrown, GetExceptionSource(EnvironmentConnector), _
                                      MainResources.GetString("ErrorResetVM"), MainResources.GetString("ErrorPermissionFailed") & " - " & VM.Name, False)

                    ElseIf Returnvalue = VEFunctionsResult.WrongPowerstate Then
                        MessageBox.Show(MainResources.GetString("ErrorPowerStateFailed"), _
                                        ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Error), _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Error)

                        vCCException.LogError(vCCExceptionType.ExceptionThrown, GetExceptionSource(EnvironmentConnector), _
                                      MainResources.GetString("ErrorResetVM"), MainResources.GetString("ErrorPowerStateFailed") & " - " & VM.Name, False)

                    ElseIf Returnvalue = VEFunctionsResult.FunctionCompleted Then
                        If TreenodeItem IsNot Nothing Then
                            ' A completed reset is recorded as an Add under the change-log key
                            ' VMRecessed.
                            ChangeLogAccessor.ChangeLog.InsertChangeLog(TreenodeItem.Id, vCCAPI.TopicTypes.vSERVER, GetModuleType(EnvironmentConnector), _
                            ChangeLogActions.Add, "VMRecessed", TreenodeItem.Text)
                        End If

                        Return True
                    End If
                End If

                Return False

            Catch ex As Exception
                ' Exceptions are logged under ErrorResetVM and end with the implicit False.
                vCCException.LogError(vCCExceptionType.ExceptionThrown, ex, GetExceptionSource(EnvironmentConnector), _
                                      MainResources.GetString("ErrorResetVM"), True)
            End Try
        End Function

        Public Function ShowProtocol(EnvironmentConnector As VEConnector, _
                                    CurrentEnvironment As VirtualEnvironment, _
                                    VM As VirtualMachine, _
                                    UILocked As Boolean) As Boolean

            ' Wraps the VM as a VM-type structure item and passes it, together with UILocked, to
            ' the task and event dialog. There is no Try here, so exceptions reach the caller;
            ' when none is thrown, the result is always True.
            VEHelperClass.ShowTaskEventDialog(EnvironmentConnector, CurrentEnvironment, New VEStructureItem(VM.Name, VM.Identifier, VEStructureTypes.VM), UILocked)
            Return True
        End Function

        ''' <summary>
        ''' Start the given VM.
        ''' </summary>
        ''' <param name="VM">Virtualmachine, that should be started.</param>
        ''' <returns>True, if action succeeded, false otherwise.</returns>
        Public Function StartVM(EnvironmentConnector As VEConnector, _
                                    VM As VirtualMachine, _
                                    TreenodeItem As ITreeNodeItem) As Boolean

            ' Same flow as PauseVM, using the standard StartVM string for the prompt and the
            ' connector's StartVM for the action.
            Try

                If VEHelperClass.ReallyExecuteFunction(ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.StartVM).Replace("&", String.Empty)) Then

                    Dim ReturnValue As VEFunctionsResult = EnvironmentConnector.StartVM(VM)

                    If ReturnValue = VEFunctionsResult.PermissionFailed Then
                        MessageBox.Show(MainResources.GetString("ErrorPermissionFailed"), _
                                        ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Error), _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Error)

                        ' Logged under ErrorStartVM; execution then continues to the final Return
                        ' False.
                        vCCException.LogError(vCCExceptionType.ExceptionThrown, GetExceptionSource(EnvironmentConnector), _
                                      MainResources.GetString("ErrorStartVM"), MainResources.GetString("ErrorPermissionFailed") & " - " & VM.Name, False)

                    ElseIf ReturnValue = VEFunctionsResult.WrongPowerstate Then
                        MessageBox.Show(MainResources.GetString("ErrorPowerStateFailed"), _
                                        ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Error), _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Error)

                        vCCException.LogError(vCCExceptionType.ExceptionThrown, GetExceptionSource(EnvironmentConnector), _
                                      MainResources.GetString("ErrorStartVM"), MainResources.GetString("ErrorPowerStateFailed") & " - " & VM.Name, False)

                    ElseIf ReturnValue = VEFunctionsResult.FunctionCompleted Then

                        If TreenodeItem IsNot Nothing Then
                            ' A completed start is recorded with ChangeLogActions.Logon, not Add,
                            ' under the VMStarted key.
                            ChangeLogAccessor.ChangeLog.InsertChangeLog(TreenodeItem.Id, vCCAPI.TopicTypes.vSERVER, GetModuleType(EnvironmentConnector), _
                            ChangeLogActions.Logon, "VMStarted", TreenodeItem.Text)
                        End If

                        Return True
                    End If
                End If

                Return False

            Catch ex As Exception
                ' Exceptions are logged under ErrorStartVM and end with the implicit False.
                vCCException.LogError(vCCExceptionType.ExceptionThrown, ex, GetExceptionSource(EnvironmentConnector), _
                                      MainResources.GetString("ErrorStartVM"), True)
            End Try
        End Function

        ''' <summary>
        ''' Stop the give VM
        ''' </summary>
        ''' <param name="VM">Virtualmachine, that should be stopped.</param>
        ''' <returns>True, if action succeeded, false otherwise.</returns>
        Public Function StopVM(EnvironmentConnector As VEConnector, _
                               VM As VirtualMachine, _
                               TreenodeItem As ITreeNodeItem) As Boolean

            ' Same flow as PauseVM, using the standard StopVM string for the prompt and the
            ' connector's StopVM for the action.
            Try

                If VEHelperClass.ReallyExecuteFunction(ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.StopVM).Replace("&", String.Empty)) Then

                    Dim ReturnValue As VEFunctionsResult = EnvironmentConnector.StopVM(VM)

                    If ReturnValue = VEFunctionsResult.PermissionFailed Then
                        MessageBox.Show(MainResources.GetString("ErrorPermissionFailed"), _
                                        ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Error), _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Error)

                        vCCException.LogError(vCCExceptionType.ExceptionThrown, GetExceptionSource(EnvironmentConnector), _
                                      MainResources.GetString("ErrorStopVM"), MainResources.GetString("ErrorPermissionFailed") & " - " & VM.Name, False)

                    ElseIf ReturnValue = VEFunctionsResult.WrongPowerstate Then
                        MessageBox.Show(MainResources.GetString("ErrorPowerStateFailed"), _
                                       ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Error), _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Error)

                        ' The power-state failure is logged under ErrorStopVM and then falls
                        ' through to Return False.
                        vCCException.LogError(vCCExceptionType.ExceptionThrown, GetExceptionSource(EnvironmentConnector), _
                                      MainResources.GetString("ErrorStopVM"), MainResources.GetString("ErrorPowerStateFailed") & " - " & VM.Name, False)

                    ElseIf ReturnValue = VEFunctionsResult.FunctionCompleted Then
                        If TreenodeItem IsNot Nothing Then
                            ' A completed stop is recorded with ChangeLogActions.Logoff under the
                            ' VMStopped key.
                            ChangeLogAccessor.ChangeLog.InsertChangeLog(TreenodeItem.Id, vCCAPI.TopicTypes.vSERVER, GetModuleType(EnvironmentConnector), _
                            ChangeLogActions.Logoff, "VMStopped", TreenodeItem.Text)
                        End If

                        Return True
                    End If
                End If

                Return False

            Catch ex As Exception
                ' Exceptions are logged under ErrorStopVM and end with the implicit False.
                vCCException.LogError(vCCExceptionType.ExceptionThrown, ex, GetExceptionSource(EnvironmentConnector), _
                                      MainResources.GetString("ErrorStopVM"), True)
            End Try
        End Function

        ''' <summary>
        ''' Same flow as PauseVM. The prompt comes from the RepairVM string in MainResources with
        ''' "&amp;" removed, and the action is the connector's RepairVM.
        ''' </summary>
        Public Function RepairVM(EnvironmentConnector As VEConnector, _
                                    VM As VirtualMachine, _
                                    TreenodeItem As ITreeNodeItem) As Boolean

            Try
                If VEHelperClass.ReallyExecuteFunction(MainResources.GetString("RepairVM").Replace("&", String.Empty)) Then

                    Dim ReturnValue As VEFunctionsResult = EnvironmentConnector.RepairVM(VM)

                    If ReturnValue = VEFunctionsResult.PermissionFailed Then
                        MessageBox.Show(MainResources.GetString("ErrorPermissionFailed"), _
                                        ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Error), _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Error)

                        ' Logged under ErrorRepairVM with the permission message and the VM name;
                        ' execution continues to Return False.
                        vCCException.LogError(vCCExceptionType.ExceptionThrown, GetExceptionSource(EnvironmentConnector), _
                                      MainResources.GetString("ErrorRepairVM"), MainResources.GetString("ErrorPermissionFailed") & " - " & VM.Name, False)

                    ElseIf ReturnValue = VEFunctionsResult.WrongPowerstate Then
                        MessageBox.Show(MainResources.GetString("ErrorPowerStateFailed"), _
                                       ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Error), _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Error)

                        vCCException.LogError(vCCExceptionType.ExceptionThrown, GetExceptionSource(EnvironmentConnector), _
                                      MainResources.GetString("ErrorRepairVM"), MainResources.GetString("ErrorPowerStateFailed") & " - " & VM.Name, False)

                    ElseIf ReturnValue = VEFunctionsResult.FunctionCompleted Then
                        If TreenodeItem IsNot Nothing Then
                            ' A completed repair is recorded with ChangeLogActions.Logoff, the
                            ' same action StopVM uses, under the VMRepaired key.
                            ChangeLogAccessor.ChangeLog.InsertChangeLog(TreenodeItem.Id, vCCAPI.TopicTypes.vSERVER, GetModuleType(EnvironmentConnector), _
                            ChangeLogActions.Logoff, "VMRepaired", TreenodeItem.Text)
                        End If

                        Return True
                    End If
                End If

                Return False

            Catch ex As Exception
                ' Exceptions are logged under ErrorRepairVM and end with the implicit False.
                vCCException.LogError(vCCExceptionType.ExceptionThrown, ex, GetExceptionSource(EnvironmentConnector), _
                                 MainResources.GetString("ErrorRepairVM"), True)
            End Try
        End Function
#End Region

    End Class

End Namespace
