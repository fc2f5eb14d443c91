' Handles four grid actions on selected virtual machines and templates: cloning, cloning to
' templates, converting templates into VMs and converting VMs into templates. Each handler reads
' the checked rows through GetSelectedItems, gathers settings through a wizard, dialog or
' confirmation, calls the matching VMEnvironment operation and, on success, writes one change-log
' entry per selected machine. Clone_Click and ConvertInVM_Click raise GetEnvironmentClass when the
' first selection's environment has an empty Username, and call ConnectEnvironment before any
' work. All four share FlexVMs, VEItems, VMEnvironment and the wait cursor. Each handler logs
' exceptions through vCCException.LogError, and its Finally block resets the toolbar and cursor.
Option Strict Off
Option Explicit On

Imports prileno.vVE.Srvc
Imports prileno.vVE.Dialogs
Imports C1.Win.C1FlexGrid
Imports System.Collections.Generic
Imports prileno.vCCAPI
Imports prileno.vCCAPI.Helper
Imports prileno.vCCAPI.Resources
Imports prileno.vCCAPI.Modules
Imports prileno.vCCAPI.Infra.API
Imports prileno.vCCCommonLib
Imports prileno.vCCCommonLib.ExceptionHandler
Imports prileno.VESIT.Runtime
Imports System.Management.Automation
Imports System.Text
Imports prileno.vVE.Srvc.PVES
Imports prileno.vVE.Srvc.Migration

Imports IVDFAccess = prileno.vVE.DataAccessSQLServer.VEDataAccessSQLServer


Namespace Controls
    Partial Friend Class CommonUIFunctions
        Implements IDisposable

#Region " Class Variables "
        ''' <summary>
        ''' Raised with a VirtualEnvironment whose Username is empty, right before
        ''' ConnectEnvironment is called on that same object, so a subscriber can fill in the
        ''' environment first.
        ''' </summary>
        Public Event GetEnvironmentClass As GetEnvironmentClassEventHandler
#End Region


#Region " Clone Functionality "
        ''' <summary>
        ''' Handles clone button
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Friend Sub Clone_Click(ByVal sender As Object, ByVal e As EventArgs)
            ' Declared outside Try so the Finally block can refresh the selected rows even when a
            ' later step exits or throws.
            Dim selVMs As List(Of VirtualMachine) = Nothing
            Try
                Me.FlexVMs.Cursor = Cursors.WaitCursor
                Dim vmsEnv As VirtualEnvironment
                Dim cloneProps As PropertiesToCommit = Nothing
                selVMs = GetSelectedItems(ObjectTypes.VirtualMachine, False)
                ' More than one selection switches to batch mode: the wizard gets no single source
                ' machine, and each clone is named after its own source.
                Dim bCloneVMs As Boolean = selVMs.Count > 1
                With Me.CreateWizard
                    If (Not Me.UIControl Is Nothing AndAlso Not Me.UIControl.ParentForm Is Nothing) Then
                        .Owner = Me.UIControl.ParentForm
                    End If
                    ' The wizard is started with the current environment before its parent node
                    ' and source machine are set.
                    .Start(Me.VMEnvironment)
                    If (Me.IsInfrastructurePage = True) Then
                        If (bCloneVMs = True) Then
                            .ParentTreenodeItem = Nothing
                        Else
                            ' In single mode the parent tree node is looked up by the VM's
                            ' DBIndex. In batch mode it is set per VM inside the clone loop
                            ' instead.
                            .ParentTreenodeItem = Me.TreenodeItems.Item(selVMs(0).DBIndex)
                        End If
                    End If
                    If (bCloneVMs = True) Then
                        .SourceMachine = Nothing
                    Else
                        vmsEnv = selVMs(0).VMVirtualEnvironment
                        If (vmsEnv.Username.Length = 0) Then RaiseEvent GetEnvironmentClass(vmsEnv)
                        ' A failed connect leaves the handler here, and Finally still refreshes
                        ' the rows and restores the cursor.
                        If (Not Me.VMEnvironment.ConnectEnvironment(vmsEnv)) Then Exit Sub

                        ' SourceMachine is replaced by the object read from the environment, not
                        ' the grid's VirtualMachine.
                        .SourceMachine = Me.VMEnvironment.GetVirtualMachineOrTemplate(selVMs(0).Identifier, True)

                        Dim vmHostParent As VEStructureItem
                        ' The datacenter and cluster are both resolved from the source VM's host
                        ' and copied onto SourceMachine. vmHostParent is reset and reused between
                        ' the two lookups.
                        vmHostParent = Me.VMEnvironment.GetObjectDatacenter(New VEStructureItem(.SourceMachine.VMHost.Name, .SourceMachine.VMHost.HostIdentifier, VEStructureTypes.HostSystem))
                        CreateWizard.SourceMachine.DatacenterName = vmHostParent.Name
                        CreateWizard.SourceMachine.DatacenterIdentifier = vmHostParent.Identifier
                        vmHostParent = Nothing

                        vmHostParent = Me.VMEnvironment.GetObjectCluster(New VEStructureItem(.SourceMachine.VMHost.Name, .SourceMachine.VMHost.HostIdentifier, VEStructureTypes.HostSystem))
                        CreateWizard.SourceMachine.ClusterName = vmHostParent.Name
                        CreateWizard.SourceMachine.ClusterType = vmHostParent.MyType
                        CreateWizard.SourceMachine.ClusterIdentifier = vmHostParent.Identifier
                        vmHostParent = Nothing
                        ' A resource pool reported under the literal name "Resources" is shown
                        ' under the localized DefaultResourcePoolName string instead.
                        If (.SourceMachine.ResourcePoolName = "Resources") Then
                            .SourceMachine.ResourcePoolName = Me.MainResources.GetString("DefaultResourcePoolName")
                        End If
                    End If
                    ' The first selection's environment serves for every VM in the loop, also in
                    ' batch mode.
                    .CurrentEnvironment = selVMs(0).VMVirtualEnvironment
                    ' Cloning runs only when GetProperties4Clone returns True. Otherwise control
                    ' goes straight to Finally.
                    If (.GetProperties4Clone(bCloneVMs) = True) Then
                        vmsEnv = selVMs(0).VMVirtualEnvironment
                        If (vmsEnv.Username.Length = 0) Then RaiseEvent GetEnvironmentClass(vmsEnv)
                        ' The wait cursor is set again and the environment reconnected before the
                        ' clone calls, since the wizard ran in between.
                        Me.FlexVMs.Cursor = Cursors.WaitCursor
                        If (Not Me.VMEnvironment.ConnectEnvironment(vmsEnv)) Then Exit Sub
                        .CurrentEnvironment = vmsEnv
                        Dim targetVMName As String
                        Dim eRes As CloneCreateResults
                        Dim prop2Commit As PropertiesToCommit
                        For Each tmpVM As VirtualMachine In selVMs
                            targetVMName = String.Empty
                            ' Each iteration starts from Properties4Clone.Copy and then overwrites
                            ' VirtualMachineItem and, in batch mode, VMName and the parent node
                            ' for that VM.
                            prop2Commit = .Properties4Clone.Copy
                            prop2Commit.VirtualMachineItem = New VEStructureItem(tmpVM.Name, tmpVM.Identifier, VEStructureTypes.VirtualMachine)
                            ' A Nothing or empty Name falls back to vName, which then feeds the
                            ' batch clone name and the change-log detail.
                            If (tmpVM.Name Is Nothing OrElse tmpVM.Name.Length = 0) Then tmpVM.Name = tmpVM.vName
                            If (bCloneVMs = True) Then
                                prop2Commit.VMName = tmpVM.Name
                                ' Batch example: a source named web01 is cloned as web01-Clone.
                                prop2Commit.VMName &= "-Clone"
                                .ParentTreenodeItem = Me.TreenodeItems.Item(tmpVM.DBIndex)
                            End If
                            ' eRes stays None when AddAndValidateNetworkSettings returns False,
                            ' and the None case below shows nothing for that VM.
                            eRes = CloneCreateResults.None
                            If (.AddAndValidateNetworkSettings(prop2Commit, bCloneVMs) = True) Then
                                eRes = Me.VMEnvironment.CloneVM(prop2Commit, targetVMName)
                            End If
                            Select Case eRes
                                Case CloneCreateResults.None
                                Case CloneCreateResults.InvalidParameters, _
                                    CloneCreateResults.NameNotAvailable, _
                                    CloneCreateResults.NameNotValid
                                    ' The message text is looked up in resources under the enum
                                    ' member's name, for example the key NameNotAvailable.
                                    MessageBox.Show(Me.MainResources.GetString(eRes.ToString), _
                                                    ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.ErrorCaption), _
                                                    MessageBoxButtons.OK, _
                                                    MessageBoxIcon.Error)
                                Case CloneCreateResults.Successfully
                                    ' The entry is filed under the source VM's DBIndex. The detail
                                    ' joins the source name, the environment's ServerAddress and
                                    ' the target host name with "|".
                                    vCCAPI.Helper.ChangeLogAccessor.ChangeLog.InsertChangeLog(tmpVM.DBIndex, _
                                                                                       TopicTypes.VirtualMachines, _
                                                                                       Me.GetModuleType, _
                                                                                       vCCAPI.Helper.ChangeLogActions.AddItem, _
                                                                                       "VMCloned", _
                                                                                       tmpVM.Name & "|" & vmsEnv.ServerAddress & "|" & prop2Commit.Host.Name)
                            End Select
                        Next
                    End If
                End With
            Catch ex As Exception
                ' An exception stops the loop, so VMs after the failing one are not cloned. The
                ' error is logged with the clone error text.
                vCCException.LogError(vCCExceptionType.GUIError, _
                                      ex, _
                                      Me.GetExceptionSource, _
                                      Me.MainResources.GetString("ErrorCloneVMOrTemplate"), _
                                      True)
            Finally
                If (Not selVMs Is Nothing) Then
                    For Each tmpFinallyVM As VirtualMachine In selVMs
                        ' Rows are found by Identifier, or by DBIndex text when Identifier is
                        ' empty. The same key selects the VEItems entry passed to
                        ' SetPropertiesInRow.
                        If (String.IsNullOrEmpty(tmpFinallyVM.Identifier)) Then
                            Me.SetPropertiesInRow(Me.FlexVMs.FindRow(tmpFinallyVM.DBIndex.ToString, Me.FlexVMs.Rows.Fixed, Me.FlexVMs.Cols.Item(GridCols.ID.ToString).Index, False), Me.VEItems.Item(tmpFinallyVM.DBIndex.ToString))
                        Else
                            Me.SetPropertiesInRow(Me.FlexVMs.FindRow(tmpFinallyVM.Identifier, Me.FlexVMs.Rows.Fixed, Me.FlexVMs.Cols.Item(GridCols.ID.ToString).Index, False), Me.VEItems.Item(tmpFinallyVM.Identifier))
                        End If
                    Next
                    ' The list is cleared only after every row has been refreshed.
                    selVMs.Clear()
                End If
                Me.SetToolbar()
                Me.FlexVMs.Cursor = Cursors.Default
            End Try
        End Sub
#End Region

#Region " Clone To Template Functionality "
        ''' <summary>
        ''' Clones virtual machines to templates
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Friend Sub CloneToTemplate_Click(ByVal sender As Object, ByVal e As EventArgs)
            ' Kept outside Try for the same reason as in Clone_Click: Finally refreshes these
            ' rows.
            Dim selVMs As List(Of VirtualMachine) = Nothing
            Try
                Me.FlexVMs.Cursor = Cursors.WaitCursor
                Dim bCloneVMSuccess As Boolean
                Dim newTemplateName As String = String.Empty
                Dim cloneProps As PropertiesToCommit = Nothing
                selVMs = GetSelectedItems(ObjectTypes.VMTemplate, False)
                Using cloneDialog As New SelectCloneProperties
                    ' Every period is removed from the resource text before it is used, so a
                    ' caption ending in "..." loses its dots.
                    cloneDialog.Initialize(Me.MainResources.GetString("CloneVMToTemplate").Replace(".", String.Empty), Me.VMEnvironment)
                    cloneDialog.Init4CloneToTemplate(selVMs(0).VMVirtualEnvironment, selVMs.Count > 1)
                    ' In batch mode the name field shows only the suffix that is appended to each
                    ' source name.
                    If (selVMs.Count > 1) Then cloneDialog.NewName = "-Template"
                    Dim dr As DialogResult = DialogResult.None
                    If (Not Me.UIControl Is Nothing AndAlso Not Me.UIControl.ParentForm Is Nothing) Then
                        dr = cloneDialog.ShowDialog(Me.UIControl.ParentForm)
                    Else
                        dr = cloneDialog.ShowDialog()
                    End If
                    ' Any result other than OK refreshes the rows and exits. Leaving here disposes
                    ' the dialog, and Finally refreshes the rows once more.
                    Select Case dr
                        Case DialogResult.OK
                            cloneProps = cloneDialog.CloneProperties
                        Case Else
                            For Each tmpFinallyVM As VirtualMachine In selVMs
                                Me.SetPropertiesInRow(Me.FlexVMs.FindRow(tmpFinallyVM.Identifier, Me.FlexVMs.Rows.Fixed, Me.FlexVMs.Cols.Item(GridCols.ID.ToString).Index, False), Me.VEItems.Item(tmpFinallyVM.Identifier))
                            Next
                            Exit Sub
                    End Select
                    ' A single VM is cloned under the name typed in the dialog. A batch goes
                    ' through CloneVMsToTemplate with the fixed "-Template" suffix and returns one
                    ' success flag for the whole batch.
                    If (selVMs.Count = 1) Then
                        cloneProps.VirtualMachineItem = New VEStructureItem(selVMs(0).Name, selVMs(0).Identifier, VEStructureTypes.VirtualMachine)
                        bCloneVMSuccess = (Me.VMEnvironment.CloneToTemplate(cloneProps, cloneDialog.NewName) = CloneCreateResults.Successfully)
                        newTemplateName = cloneDialog.NewName
                    Else
                        bCloneVMSuccess = Me.VMEnvironment.CloneVMsToTemplate(selVMs, cloneProps, "-Template")
                    End If
                End Using
                ' On success the row checkboxes are cleared, and every selected VM gets a log
                ' entry, even though the batch reports a single result.
                If (bCloneVMSuccess = True) Then
                    Me.SetSelectStatus(CheckEnum.Unchecked)
                    'ChangeLog
                    For Each tmpVM As VirtualMachine In selVMs
                        ' Entries are filed under the current tree node and topic, not per
                        ' machine. The detail is "source|template name".
                        vCCAPI.Helper.ChangeLogAccessor.ChangeLog.InsertChangeLog(Me.CurrentTreeNodeItem.Id, _
                                                                           Me.m_intTopic, _
                                                                           Me.GetModuleType, _
                                                                           vCCAPI.Helper.ChangeLogActions.CancelCloneVM, _
                                                                           "CloneVMToTemplate", _
                                                                           tmpVM.Name & "|" & If(selVMs.Count = 1, newTemplateName, tmpVM.Name & "-Template"))
                    Next
                End If
            Catch ex As Exception
                ' Any failure here is logged with the clone-to-template error text. Nothing is
                ' written to the change log.
                vCCException.LogError(vCCExceptionType.GUIError, _
                                      ex, _
                                      Me.GetExceptionSource, _
                                      Me.MainResources.GetString("ErrorCloneVMToTemplate"), _
                                      True)
            Finally
                If (Not selVMs Is Nothing) Then
                    For Each tmpFinallyVM As VirtualMachine In selVMs
                        If (String.IsNullOrEmpty(tmpFinallyVM.Identifier)) Then
                            Me.SetPropertiesInRow(Me.FlexVMs.FindRow(tmpFinallyVM.DBIndex.ToString, Me.FlexVMs.Rows.Fixed, Me.FlexVMs.Cols.Item(GridCols.ID.ToString).Index, False), Me.VEItems.Item(tmpFinallyVM.DBIndex.ToString))
                        Else
                            Me.SetPropertiesInRow(Me.FlexVMs.FindRow(tmpFinallyVM.Identifier, Me.FlexVMs.Rows.Fixed, Me.FlexVMs.Cols.Item(GridCols.ID.ToString).Index, False), Me.VEItems.Item(tmpFinallyVM.Identifier))
                        End If
                    Next
                    selVMs.Clear()
                End If
                Me.SetToolbar()
                Me.FlexVMs.Cursor = Cursors.Default
            End Try
        End Sub
#End Region

#Region " Convert To VM/Template Functions "

        ''' <summary>
        ''' Turns the selected templates into virtual machines, using the properties chosen in
        ''' SelectProperties. Success is logged per template.
        ''' </summary>
        Friend Sub ConvertInVM_Click(ByVal sender As Object, ByVal e As EventArgs)
            Try
                Dim tmp2VMProps As PropertiesToCommit = Nothing
                Me.FlexVMs.Cursor = Cursors.WaitCursor
                ' selVMs is local to Try here, so Finally cannot refresh rows. Rows are refreshed
                ' only on the failed-connect and cancel paths below.
                Dim selVMs As List(Of VirtualMachine) = GetSelectedItems(ObjectTypes.Template, True)
                ' Returns before any work when nothing is selected. Finally still resets the
                ' toolbar and cursor.
                If (selVMs Is Nothing OrElse selVMs.Count = 0) Then Exit Sub
                ' Only the first selection's environment is completed and connected, and it serves
                ' for all selected templates.
                If (selVMs(0).VMVirtualEnvironment.Username.Length = 0) Then RaiseEvent GetEnvironmentClass(selVMs(0).VMVirtualEnvironment)
                If (Not Me.VMEnvironment.ConnectEnvironment(selVMs(0).VMVirtualEnvironment) = True) Then
                    For Each tmpFinallyVM As VirtualMachine In selVMs
                        Me.SetPropertiesInRow(Me.FlexVMs.FindRow(tmpFinallyVM.Identifier, Me.FlexVMs.Rows.Fixed, Me.FlexVMs.Cols.Item(GridCols.ID.ToString).Index, False), Me.VEItems.Item(tmpFinallyVM.Identifier))
                    Next
                    Exit Sub
                End If
                Using VMProps As New SelectProperties
                    With VMProps
                        .Initialze(Me.MainResources.GetString("ConvertTemplateInVM").Replace(".", String.Empty), Me.VMEnvironment)
                        .ConvertInVM(selVMs(0).VMVirtualEnvironment)
                        ' Both an OK result and a non-Nothing ConvertInVMResult are required.
                        ' Otherwise the rows are refreshed and tmp2VMProps stays Nothing.
                        If (.ShowDialog() = DialogResult.OK AndAlso Not .ConvertInVMResult Is Nothing) Then
                            tmp2VMProps = .ConvertInVMResult
                        Else
                            For Each tmpFinallyVM As VirtualMachine In selVMs
                                Me.SetPropertiesInRow(Me.FlexVMs.FindRow(tmpFinallyVM.Identifier, Me.FlexVMs.Rows.Fixed, Me.FlexVMs.Cols.Item(GridCols.ID.ToString).Index, False), Me.VEItems.Item(tmpFinallyVM.Identifier))
                            Next
                        End If
                    End With
                End Using
                ' Ends here after a cancelled dialog, since no properties were chosen.
                If (tmp2VMProps Is Nothing) Then Exit Sub
                ' One call converts every selected template. Its single True result produces one
                ' log entry per template, with the template name as the only detail.
                If (Me.VMEnvironment.ConvertTemplatesInVMs(tmp2VMProps, selVMs) = True) Then
                    For Each tmpVM As VirtualMachine In selVMs
                        vCCAPI.Helper.ChangeLogAccessor.ChangeLog.InsertChangeLog(Me.CurrentTreeNodeItem.Id, _
                                                                           Me.m_intTopic, _
                                                                           Me.GetModuleType, _
                                                                           vCCAPI.Helper.ChangeLogActions.CancelCloneVM, _
                                                                           "TemplateConvertInVM", _
                                                                           tmpVM.Name)
                    Next
                End If
                ' The list is cleared only on the paths that reach this line. Earlier exits leave
                ' it as it is.
                selVMs.Clear()
            Catch ex As Exception
                ' Any failure is logged with the convert-to-VM error text. No rows are refreshed
                ' on this path.
                vCCException.LogError(vCCExceptionType.GUIError, ex, Me.GetExceptionSource, Me.MainResources.GetString("ErrorConvertInVM"), True)
            Finally
                Me.SetToolbar()
                Me.FlexVMs.Cursor = Cursors.Default
            End Try
        End Sub

        ''' <summary>
        ''' Turns the selected VMs into templates after a yes/no confirmation. No properties dialog
        ''' is shown and no environment connect is made.
        ''' </summary>
        Friend Sub ConvertInTemplate_Click(ByVal sender As Object, ByVal e As EventArgs)
            Try
                Me.FlexVMs.Cursor = Cursors.WaitCursor
                Dim selVMs As List(Of VirtualMachine) = GetSelectedItems(ObjectTypes.VMTemplate, True)
                If (selVMs.Count = 0) Then Exit Sub
                ' The caption text has its periods stripped as in the other handlers. A declined
                ' confirmation refreshes the rows by Identifier and exits.
                If (Not VEHelperClass.ReallyExecuteFunction(Me.MainResources.GetString("ConvertVMInTemplate").Replace(".", String.Empty))) Then
                    For Each tmpFinallyVM As VirtualMachine In selVMs
                        Me.SetPropertiesInRow(Me.FlexVMs.FindRow(tmpFinallyVM.Identifier, Me.FlexVMs.Rows.Fixed, Me.FlexVMs.Cols.Item(GridCols.ID.ToString).Index, False), Me.VEItems.Item(tmpFinallyVM.Identifier))
                    Next
                    Exit Sub
                End If
                ' A single call converts all selected VMs. When it returns True, each selected VM
                ' gets a VMConvertInTemplate entry under the current tree node and topic.
                If (Me.VMEnvironment.ConvertVMsInTemplates(selVMs) = True) Then
                    For Each tmpVM As VirtualMachine In selVMs
                        vCCAPI.Helper.ChangeLogAccessor.ChangeLog.InsertChangeLog(Me.CurrentTreeNodeItem.Id, _
                                                                           Me.m_intTopic, _
                                                                           Me.GetModuleType, _
                                                                           vCCAPI.Helper.ChangeLogActions.CancelCloneVM, _
                                                                           "VMConvertInTemplate", _
                                                                           tmpVM.Name)
                    Next
                End If
                ' Reached after the conversion, whether or not ConvertVMsInTemplates succeeded.
                selVMs.Clear()
            Catch ex As Exception
                ' Any failure is logged with the convert-to-template error text. Rows are not
                ' refreshed on this path.
                vCCException.LogError(vCCExceptionType.GUIError, ex, Me.GetExceptionSource, Me.MainResources.GetString("ErrorConvertInTemplate"), True)
            Finally
                ' In both convert handlers, Finally only resets the toolbar and cursor, because
                ' selVMs is out of scope here.
                Me.SetToolbar()
                Me.FlexVMs.Cursor = Cursors.Default
            End Try
        End Sub
#End Region

    End Class 'End class CommonUIFunctions
End Namespace
