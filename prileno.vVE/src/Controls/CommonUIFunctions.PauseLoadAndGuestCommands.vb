' Context-menu handlers for a virtual-machine grid, `FlexVMs`. Pause, guest shutdown and guest
' reboot all follow one path. They read the checked VM rows and stop if there are none, then ask
' for confirmation using the menu item's text; if the user declines, the rows are redrawn.
' Otherwise a `VMEnvironment` batch call returns the VMs grouped by `VEFunctionsResult`. Successes
' go to the change log, and each failure group is logged, has its rows redrawn and is added to one
' warning message, after which the selection is unchecked. The Load handlers set the shared filter
' field `m_ShowTypes` (or `m_lstDetails`) and then call `LoadVMs`. Migrate instead gathers target
' settings from a dialog and gets one Boolean back for the whole batch.
Imports System.Text

Imports C1.Win.C1FlexGrid

Imports prileno.vCCAPI
Imports prileno.vCCAPI.Helper
Imports prileno.vCCAPI.Modules
Imports prileno.vCCAPI.Resources
Imports prileno.vCCCommonLib.ExceptionHandler
Imports prileno.vVE.Dialogs

Namespace Controls
    Partial Friend Class CommonUIFunctions
        Implements IDisposable

#Region "Members"

#End Region


#Region "Contextmenü Funktionen"

        ''' <summary>
        ''' Pausiert alle selektierten VMs
        ''' </summary>
        Friend Sub Pause_Click(ByVal sender As Object, ByVal e As EventArgs)
            ' `dicResult` maps each outcome code to the VMs that ended with it, and `objVM` is
            ' reused by every loop below.
            Dim lstSelectedVM As List(Of VirtualMachine)
            Dim dicResult As Dictionary(Of VEFunctionsResult, List(Of VirtualMachine))
            Dim objVM As VirtualMachine

            Try
                ' The wait cursor is set before any work. Because an `Exit Sub` inside `Try` still
                ' runs `Finally`, the early exits below also restore the cursor and refresh the
                ' toolbar.
                FlexVMs.Cursor = Cursors.WaitCursor

                ' Only `VirtualMachine` objects are requested here, with `False` as the second
                ' argument; `Migrate_Click` passes `True` instead.
                lstSelectedVM = Me.GetSelectedItems(ObjectTypes.VirtualMachine, False)

                'Wenn nichts selektiert ist, muss nichts weiteres unternommen werden
                If lstSelectedVM.Count = 0 Then Exit Sub

                'Sicherheitsabfrage ob Funktion auch wirklich ausgeführt werden soll
                If VEHelperClass.ReallyExecuteFunction(m_objContextMenu.Items("tsmPause").Text) = False Then
                    'Wenn nicht ausgeführt werden soll, dann müssen die Zeilen zurückgesetzt werden
                    For Each objVM In lstSelectedVM
                        ' Each row is found by the VM identifier in the ID column, searching below
                        ' the fixed header rows. It is then redrawn from the cached item in
                        ' `VEItems`, so it shows its stored state again.
                        SetPropertiesInRow(FlexVMs.FindRow(objVM.Identifier, FlexVMs.Rows.Fixed, _
                            FlexVMs.Cols(GridCols.ID.ToString()).Index, False), VEItems.Item(objVM.Identifier))
                    Next
                    ' Nothing is paused and no change-log entry is written when the confirmation
                    ' is declined.
                    Exit Sub
                End If

                'VMs pausieren
                dicResult = VMEnvironment.PauseVMs(lstSelectedVM)

                ' The result dictionary only holds keys for outcomes that actually happened.
                ' Reading `Item` for a missing key would throw, so every group is guarded with
                ' `ContainsKey`.
                If dicResult.ContainsKey(VEFunctionsResult.Successful) Then
                    For Each objVM In dicResult.Item(VEFunctionsResult.Successful)
                        ' One change-log entry is written per paused VM, with action `Edit`, text
                        ' key `"VMPaused"` and the VM name, under the current tree node and topic.
                        ChangeLogAccessor.ChangeLog.InsertChangeLog(CurrentTreeNodeItem.Id, m_intTopic, GetModuleType, _
                            ChangeLogActions.Edit, "VMPaused", objVM.Name)
                    Next
                End If

                ' The message is built as one heading line per failure group, followed by one "-
                ' name" line per VM. For example, two failed VMs and one permission failure give
                ' heading, two lines, heading, one line.
                Dim strbError As New StringBuilder

                If dicResult.ContainsKey(VEFunctionsResult.Failed) Then
                    strbError.Append(MainResources.GetString("ErrorPauseVM") & _
                        Environment.NewLine)
                    For Each objVM In dicResult.Item(VEFunctionsResult.Failed)
                        strbError.Append("- " & objVM.Name & Environment.NewLine)
                        ' Each failing VM is logged on its own, with the pause error as title and
                        ' the group text plus the VM name as detail. The last argument is `False`
                        ' here, while the `Catch` block passes `True`.
                        vCCException.LogError(vCCExceptionType.Default, Me.GetExceptionSource, _
                            MainResources.GetString("ErrorPauseVM"), _
                            MainResources.GetString("ErrorPauseVM") & " - " & objVM.Name, False)
                        ' The row of a VM that was not paused is redrawn from `VEItems`, so the
                        ' grid keeps showing its real state.
                        SetPropertiesInRow(FlexVMs.FindRow(objVM.Identifier, FlexVMs.Rows.Fixed, _
                            FlexVMs.Cols(GridCols.ID.ToString()).Index, False), VEItems.Item(objVM.Identifier))
                    Next
                End If

                ' `PermissionFailed` gets its own heading but is logged under the pause error
                ' title, like the other groups.
                If dicResult.ContainsKey(VEFunctionsResult.PermissionFailed) Then
                    strbError.Append(MainResources.GetString("ErrorPermissionFailed") & _
                        Environment.NewLine)
                    For Each objVM In dicResult.Item(VEFunctionsResult.PermissionFailed)
                        strbError.Append("- " & objVM.Name & Environment.NewLine)
                        vCCException.LogError(vCCExceptionType.Default, Me.GetExceptionSource, _
                            MainResources.GetString("ErrorPauseVM"), _
                            MainResources.GetString("ErrorPermissionFailed") & " - " & objVM.Name, False)
                        SetPropertiesInRow(FlexVMs.FindRow(objVM.Identifier, FlexVMs.Rows.Fixed, _
                            FlexVMs.Cols(GridCols.ID.ToString()).Index, False), VEItems.Item(objVM.Identifier))
                    Next
                End If

                ' `NoPowerState` VMs are reported the same way as the other failure groups.
                If dicResult.ContainsKey(VEFunctionsResult.NoPowerState) Then
                    strbError.Append(MainResources.GetString("ErrorPowerStateFailed") & _
                        Environment.NewLine)
                    For Each objVM In dicResult.Item(VEFunctionsResult.NoPowerState)
                        strbError.Append("- " & objVM.Name & Environment.NewLine)
                        vCCException.LogError(vCCExceptionType.Default, Me.GetExceptionSource, _
                            MainResources.GetString("ErrorPauseVM"), _
                            MainResources.GetString("ErrorPowerStateFailed") & " - " & objVM.Name, False)
                        SetPropertiesInRow(FlexVMs.FindRow(objVM.Identifier, FlexVMs.Rows.Fixed, _
                            FlexVMs.Cols(GridCols.ID.ToString()).Index, False), VEItems.Item(objVM.Identifier))
                    Next
                End If

                ' The box only appears if at least one group was non-empty. A fully successful run
                ' shows no message.
                If strbError.Length > 0 Then
                    MessageBox.Show(strbError.ToString(), ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Warning), _
                        MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If

                ' Both collections are emptied once all groups have been processed.
                dicResult.Clear()
                lstSelectedVM.Clear()

                ' Every row is unchecked only after a completed run; the declined-confirmation
                ' path returns before this point.
                SetSelectStatus(CheckEnum.Unchecked)

            Catch ex As Exception
                ' Any unexpected exception, including one from the batch call or the grid lookups,
                ' is logged under the generic pause error with `True` as last argument.
                vCCException.LogError(vCCExceptionType.Default, ex, Me.GetExceptionSource, MainResources.GetString("ErrorPauseVM"), True)
            Finally
                ' Runs on every exit path, so the toolbar always matches the selection state after
                ' the handler.
                SetToolbar()

                FlexVMs.Cursor = Cursors.Default
            End Try
        End Sub

        ''' <summary>
        ''' Ladet die negativen Assignments, die ein VM betreffen
        ''' </summary>
        Friend Sub LoadWithoutAssignments_Click(ByVal sender As Object, ByVal e As EventArgs)
            ' The filter field is assigned before `LoadVMs` runs, so the reload sees the new value
            ' `NoAssignment`.
            m_ShowTypes = ObjectTypes.NoAssignment
            LoadVMs()
        End Sub

        ''' <summary>
        ''' Migrates the checked items to a target picked in the clone/migrate dialog. The change
        ''' log is written only if the whole batch reports success.
        ''' </summary>
        Friend Sub Migrate_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim objProp As PropertiesToCommit
            Dim lstSelectedVMs As List(Of VirtualMachine)

            Try
                FlexVMs.Cursor = Cursors.WaitCursor

                ' `True` is passed here, unlike the pause and guest handlers.
                lstSelectedVMs = Me.GetSelectedItems(ObjectTypes.VirtualMachine, True)

                'Parameter für Clone abfragen
                Using objSelectProp As New SelectCloneProperties()
                    objSelectProp.Initialize(MainResources.GetString("MigrateVM"), _
                        Me.VMEnvironment)
                    ' The first selected VM's environment is used as the source. An empty
                    ' selection makes index 0 throw, which ends in the `Catch` block with the
                    ' migrate error.
                    objSelectProp.Init4Migrate(lstSelectedVMs(0).VMVirtualEnvironment, lstSelectedVMs)
                    If objSelectProp.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        ' `objProp` is only assigned on OK; the cancel branch leaves the method
                        ' before `objProp` is used.
                        objProp = objSelectProp.MigrateProperties
                    Else
                        'Wenn Cancel gedrückt wird muss die Line noch zurückgesetzt werden
                        For Each objVM As VirtualMachine In lstSelectedVMs
                            ' On cancel the rows are redrawn from the selected objects themselves,
                            ' not from `VEItems` as in the other handlers.
                            SetPropertiesInRow(FlexVMs.FindRow(objVM.Identifier, FlexVMs.Rows.Fixed, _
                                FlexVMs.Cols(GridCols.ID.ToString()).Index, False), objVM)
                        Next
                        ' Leaving here disposes the dialog through `Using` and still runs
                        ' `Finally`.
                        Exit Sub
                    End If
                End Using

                ' `MigrateVMs` returns a single Boolean for all VMs. When it is `False`, nothing
                ' is logged to the change log and no per-VM message is shown.
                If VMEnvironment.MigrateVMs(lstSelectedVMs, objProp) = True Then
                    For Each objVM As VirtualMachine In lstSelectedVMs
                        ' The detail text joins the VM name, `objVM.VMHost.Name` and the target
                        ' host name with pipes, e.g. "vm1|hostA|hostB".
                        ChangeLogAccessor.ChangeLog.InsertChangeLog(CurrentTreeNodeItem.Id, m_intTopic, GetModuleType, _
                            ChangeLogActions.Edit, "VMMigrated", _
                            objVM.Name & "|" & objVM.VMHost.Name & "|" & objProp.Host.Name)
                    Next
                End If

                ' Unlike pause and the guest actions, the checked state is not reset here.
                lstSelectedVMs.Clear()

            Catch ex As Exception
                vCCException.LogError(vCCExceptionType.Default, ex, Me.GetExceptionSource, MainResources.GetString("ErrorMigrateVM"), True)
            Finally
                SetToolbar()

                FlexVMs.Cursor = Cursors.Default
            End Try
        End Sub

        Friend Sub LoadTemplates_Click(ByVal sender As Object, ByVal e As EventArgs)
            ' The `Template` filter is stored before `LoadVMs` reloads the grid.
            m_ShowTypes = ObjectTypes.Template
            LoadVMs()
        End Sub

        Friend Sub LoadOnlyVEObjects_Click(ByVal sender As Object, ByVal e As EventArgs)
            ' The `OnlyVEObjects` filter is stored before `LoadVMs` reloads the grid.
            m_ShowTypes = ObjectTypes.OnlyVEObjects
            LoadVMs()
        End Sub

        Friend Sub LoadVMs_Click(ByVal sender As Object, ByVal e As EventArgs)
            ' Switches the shared filter back to plain virtual machines before reloading.
            m_ShowTypes = ObjectTypes.VirtualMachine
            LoadVMs()
        End Sub

        Friend Sub LoadAllChilds_Click(ByVal sender As Object, ByVal e As EventArgs)
            ' `ObjectTypes.None` is stored as the filter before `LoadVMs` reloads the grid.
            m_ShowTypes = ObjectTypes.None
            LoadVMs()
        End Sub

        Friend Sub LoadDetails_Click(ByVal sender As Object, ByVal e As EventArgs)
            Try
                FlexVMs.Cursor = Cursors.WaitCursor

                ' The checked items of any type, since `ObjectTypes.None` is passed, are kept in
                ' `m_lstDetails` for the detail view.
                m_lstDetails = Me.GetSelectedItems(ObjectTypes.None, False)
                ' The detail columns are shown before the rows are unchecked and the grid is
                ' reloaded.
                ShowDetailCols()
                SetSelectStatus(CheckEnum.Unchecked)
                ' `SetToolbar` runs here for the unchecked state and again in `Finally` after the
                ' reload.
                SetToolbar()

                LoadVMs()
            Catch ex As Exception
                vCCException.LogError(vCCExceptionType.Default, ex, Me.GetExceptionSource, MainResources.GetString("ErrorLoadVM"), True)
            Finally
                SetToolbar()

                FlexVMs.Cursor = Cursors.Default
            End Try
        End Sub

#Region "VMTools-Functions"

        ''' <summary>
        ''' Führt ein GuestShutdown einer selektierten VM aus.
        ''' </summary>
        Friend Sub GuestShutdown_Click(ByVal sender As Object, ByVal e As EventArgs)
            ' Same flow as pause, but with the guest shutdown call and an extra `VMToolsNeeded`
            ' group.
            Dim lstVM As List(Of VirtualMachine)
            Dim dicResult As Dictionary(Of VEFunctionsResult, List(Of VirtualMachine))
            Dim objVM As VirtualMachine

            Try
                FlexVMs.Cursor = Cursors.WaitCursor

                ' An empty selection leaves at once, so no confirmation is asked.
                lstVM = Me.GetSelectedItems(ObjectTypes.VirtualMachine, False)

                'Wenn nichts ausgewählt wurde ist keine weitere Aktion nötig
                If lstVM.Count = 0 Then Exit Sub

                'Sicherheitsabfrage ob Funktion auch wirklich ausgeführt werden soll
                If VEHelperClass.ReallyExecuteFunction(CType(m_objContextMenu.Items("tsmAktionen"), ToolStripMenuItem).DropDownItems("tsmGuestShutdown").Text) = False Then
                    'Wenn nicht ausgeführt werden soll, dann müssen die Zeilen zurückgesetzt werden
                    For Each objVM In lstVM
                        ' Reached when the confirmation is declined. Its title comes from the
                        ' `tsmGuestShutdown` item nested under the `tsmAktionen` drop-down, which
                        ' is why the cast to `ToolStripMenuItem` is needed.
                        SetPropertiesInRow(FlexVMs.FindRow(objVM.Identifier, FlexVMs.Rows.Fixed, _
                            FlexVMs.Cols(GridCols.ID.ToString()).Index, False), VEItems.Item(objVM.Identifier))
                    Next
                    Exit Sub
                End If

                'Herunterfahren
                dicResult = VMEnvironment.GuestSystemShutdowns(lstVM)

                ' Successful shutdowns are logged with action `Execute` and key
                ' `"GuestShutdownComplete"`, not `Edit` as for pause.
                If dicResult.ContainsKey(VEFunctionsResult.Successful) Then
                    For Each objVM In dicResult.Item(VEFunctionsResult.Successful)
                        ChangeLogAccessor.ChangeLog.InsertChangeLog(CurrentTreeNodeItem.Id, m_intTopic, GetModuleType, _
                            ChangeLogActions.Execute, "GuestShutdownComplete", objVM.Name)
                    Next
                End If

                Dim strbError As New StringBuilder

                ' Each heading is appended once per group, before that group's VM names.
                If dicResult.ContainsKey(VEFunctionsResult.Failed) Then
                    strbError.Append(MainResources.GetString("ErrorShutdownGuest") & _
                        Environment.NewLine)
                    For Each objVM In dicResult.Item(VEFunctionsResult.Failed)
                        strbError.Append("- " & objVM.Name & Environment.NewLine)
                        ' Every guest-shutdown failure is logged under the `ErrorShutdownGuest`
                        ' title, whatever its group.
                        vCCException.LogError(vCCExceptionType.Default, Me.GetExceptionSource, _
                            MainResources.GetString("ErrorShutdownGuest"), _
                            MainResources.GetString("ErrorShutdownGuest") & " - " & objVM.Name, False)
                        SetPropertiesInRow(FlexVMs.FindRow(objVM.Identifier, FlexVMs.Rows.Fixed, _
                            FlexVMs.Cols(GridCols.ID.ToString()).Index, False), VEItems.Item(objVM.Identifier))
                    Next
                End If

                ' `PermissionFailed` VMs are listed under their own heading in the same message.
                If dicResult.ContainsKey(VEFunctionsResult.PermissionFailed) Then
                    strbError.Append(MainResources.GetString("ErrorPermissionFailed") & _
                        Environment.NewLine)
                    For Each objVM In dicResult.Item(VEFunctionsResult.PermissionFailed)
                        strbError.Append("- " & objVM.Name & Environment.NewLine)
                        vCCException.LogError(vCCExceptionType.Default, Me.GetExceptionSource, _
                            MainResources.GetString("ErrorShutdownGuest"), _
                            MainResources.GetString("ErrorPermissionFailed") & " - " & objVM.Name, False)
                        SetPropertiesInRow(FlexVMs.FindRow(objVM.Identifier, FlexVMs.Rows.Fixed, _
                            FlexVMs.Cols(GridCols.ID.ToString()).Index, False), VEItems.Item(objVM.Identifier))
                    Next
                End If

                ' `NoPowerState` VMs are reported like the other failure groups.
                If dicResult.ContainsKey(VEFunctionsResult.NoPowerState) Then
                    strbError.Append(MainResources.GetString("ErrorPowerStateFailed") & _
                        Environment.NewLine)
                    For Each objVM In dicResult.Item(VEFunctionsResult.NoPowerState)
                        strbError.Append("- " & objVM.Name & Environment.NewLine)
                        vCCException.LogError(vCCExceptionType.Default, Me.GetExceptionSource, _
                            MainResources.GetString("ErrorShutdownGuest"), _
                            MainResources.GetString("ErrorPowerStateFailed") & " - " & objVM.Name, False)
                        SetPropertiesInRow(FlexVMs.FindRow(objVM.Identifier, FlexVMs.Rows.Fixed, _
                            FlexVMs.Cols(GridCols.ID.ToString()).Index, False), VEItems.Item(objVM.Identifier))
                    Next
                End If

                ' `VMToolsNeeded` is only evaluated by the guest actions. These VMs are listed
                ' under `ErrorVMToolsFailed` and their rows are redrawn like the other failures.
                If dicResult.ContainsKey(VEFunctionsResult.VMToolsNeeded) Then
                    strbError.Append(MainResources.GetString("ErrorVMToolsFailed") & _
                        Environment.NewLine)
                    For Each objVM In dicResult.Item(VEFunctionsResult.VMToolsNeeded)
                        strbError.Append("- " & objVM.Name & Environment.NewLine)
                        vCCException.LogError(vCCExceptionType.Default, Me.GetExceptionSource, _
                            MainResources.GetString("ErrorShutdownGuest"), _
                            MainResources.GetString("ErrorVMToolsFailed") & " - " & objVM.Name, False)
                        SetPropertiesInRow(FlexVMs.FindRow(objVM.Identifier, FlexVMs.Rows.Fixed, _
                            FlexVMs.Cols(GridCols.ID.ToString()).Index, False), VEItems.Item(objVM.Identifier))
                    Next
                End If

                ' One combined warning covers all failure groups of this run.
                If strbError.Length > 0 Then
                    MessageBox.Show(strbError.ToString(), ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Warning), _
                        MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If

                ' The collections are cleared only after the message is built.
                dicResult.Clear()
                lstVM.Clear()

                ' The selection is reset only when the shutdown request completed without an
                ' exception.
                SetSelectStatus(CheckEnum.Unchecked)

            Catch ex As Exception
                ' An exception skips the remaining groups and the unchecking; only this log entry
                ' and `Finally` follow.
                vCCException.LogError(vCCExceptionType.Default, ex, Me.GetExceptionSource, MainResources.GetString("ErrorShutdownGuest"), True)
            Finally
                ' The toolbar is refreshed on every exit, including the early `Exit Sub` paths.
                SetToolbar()

                FlexVMs.Cursor = Cursors.Default
            End Try
        End Sub

        ''' <summary>
        ''' Führt ein GuestReboot einer selektierten VM aus.
        ''' </summary>
        Friend Sub GuestReboot_Click(ByVal sender As Object, ByVal e As EventArgs)
            ' Mirrors `GuestShutdown_Click` with the guest reboot call, `ErrorRebootGuest` texts
            ' and the `tsmGuestReboot` item.
            Dim lstVM As List(Of VirtualMachine)
            Dim dicResult As Dictionary(Of VEFunctionsResult, List(Of VirtualMachine))
            Dim objVM As VirtualMachine

            Try
                FlexVMs.Cursor = Cursors.WaitCursor

                ' Only checked virtual machines are requested, as in the shutdown handler.
                lstVM = Me.GetSelectedItems(ObjectTypes.VirtualMachine, False)

                'Wenn nichts ausgewählt wurde ist keine weitere Aktion nötig
                If lstVM.Count = 0 Then Exit Sub

                'Sicherheitsabfrage ob Funktion auch wirklich ausgeführt werden soll
                If VEHelperClass.ReallyExecuteFunction(CType(m_objContextMenu.Items("tsmAktionen"), ToolStripMenuItem).DropDownItems("tsmGuestReboot").Text) = False Then
                    'Wenn nicht ausgeführt werden soll, dann müssen die Zeilen zurückgesetzt werden
                    For Each objVM In lstVM
                        ' On a declined confirmation the rows are redrawn from `VEItems` and no
                        ' reboot is requested.
                        SetPropertiesInRow(FlexVMs.FindRow(objVM.Identifier, FlexVMs.Rows.Fixed, _
                            FlexVMs.Cols(GridCols.ID.ToString()).Index, False), VEItems.Item(objVM.Identifier))
                    Next
                    Exit Sub
                End If

                'Neustarten
                dicResult = VMEnvironment.GuestSystemReboots(lstVM)

                ' Successful reboots are logged with action `Execute` and key
                ' `"GuestRebootComplete"`.
                If dicResult.ContainsKey(VEFunctionsResult.Successful) Then
                    For Each objVM In dicResult.Item(VEFunctionsResult.Successful)
                        ChangeLogAccessor.ChangeLog.InsertChangeLog(CurrentTreeNodeItem.Id, m_intTopic, GetModuleType, _
                            ChangeLogActions.Execute, "GuestRebootComplete", objVM.Name)
                    Next
                End If

                Dim strbError As New StringBuilder

                ' Each failure group writes its heading, then one "- name" line per VM, logs that
                ' VM and redraws its row.
                If dicResult.ContainsKey(VEFunctionsResult.Failed) Then
                    strbError.Append(MainResources.GetString("ErrorRebootGuest") & _
                        Environment.NewLine)
                    For Each objVM In dicResult.Item(VEFunctionsResult.Failed)
                        strbError.Append("- " & objVM.Name & Environment.NewLine)
                        vCCException.LogError(vCCExceptionType.Default, Me.GetExceptionSource, _
                            MainResources.GetString("ErrorRebootGuest"), _
                            MainResources.GetString("ErrorRebootGuest") & " - " & objVM.Name, False)
                        SetPropertiesInRow(FlexVMs.FindRow(objVM.Identifier, FlexVMs.Rows.Fixed, _
                            FlexVMs.Cols(GridCols.ID.ToString()).Index, False), VEItems.Item(objVM.Identifier))
                    Next
                End If

                If dicResult.ContainsKey(VEFunctionsResult.PermissionFailed) Then
                    strbError.Append(MainResources.GetString("ErrorPermissionFailed") & _
                        Environment.NewLine)
                    For Each objVM In dicResult.Item(VEFunctionsResult.PermissionFailed)
                        strbError.Append("- " & objVM.Name & Environment.NewLine)
                        vCCException.LogError(vCCExceptionType.Default, Me.GetExceptionSource, _
                            MainResources.GetString("ErrorRebootGuest"), _
                            MainResources.GetString("ErrorPermissionFailed") & " - " & objVM.Name, False)
                        SetPropertiesInRow(FlexVMs.FindRow(objVM.Identifier, FlexVMs.Rows.Fixed, _
                            FlexVMs.Cols(GridCols.ID.ToString()).Index, False), VEItems.Item(objVM.Identifier))
                    Next
                End If

                If dicResult.ContainsKey(VEFunctionsResult.NoPowerState) Then
                    strbError.Append(MainResources.GetString("ErrorPowerStateFailed") & _
                        Environment.NewLine)
                    For Each objVM In dicResult.Item(VEFunctionsResult.NoPowerState)
                        strbError.Append("- " & objVM.Name & Environment.NewLine)
                        vCCException.LogError(vCCExceptionType.Default, Me.GetExceptionSource, _
                            MainResources.GetString("ErrorRebootGuest"), _
                            MainResources.GetString("ErrorPowerStateFailed") & " - " & objVM.Name, False)
                        SetPropertiesInRow(FlexVMs.FindRow(objVM.Identifier, FlexVMs.Rows.Fixed, _
                            FlexVMs.Cols(GridCols.ID.ToString()).Index, False), VEItems.Item(objVM.Identifier))
                    Next
                End If

                ' `VMToolsNeeded` VMs are reported under `ErrorVMToolsFailed`, as in the shutdown
                ' handler.
                If dicResult.ContainsKey(VEFunctionsResult.VMToolsNeeded) Then
                    strbError.Append(MainResources.GetString("ErrorVMToolsFailed") & _
                        Environment.NewLine)
                    For Each objVM In dicResult.Item(VEFunctionsResult.VMToolsNeeded)
                        strbError.Append("- " & objVM.Name & Environment.NewLine)
                        vCCException.LogError(vCCExceptionType.Default, Me.GetExceptionSource, _
                            MainResources.GetString("ErrorRebootGuest"), _
                            MainResources.GetString("ErrorVMToolsFailed") & " - " & objVM.Name, False)
                        SetPropertiesInRow(FlexVMs.FindRow(objVM.Identifier, FlexVMs.Rows.Fixed, _
                            FlexVMs.Cols(GridCols.ID.ToString()).Index, False), VEItems.Item(objVM.Identifier))
                    Next
                End If

                ' The warning is shown only if the builder holds text, which means at least one VM
                ' failed.
                If strbError.Length > 0 Then
                    MessageBox.Show(strbError.ToString(), ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Warning), _
                        MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If

                dicResult.Clear()
                lstVM.Clear()

                ' The checked state is reset after a completed reboot request.
                SetSelectStatus(CheckEnum.Unchecked)

            Catch ex As Exception
                ' Unexpected exceptions are logged under the reboot error with `True` as last
                ' argument.
                vCCException.LogError(vCCExceptionType.Default, ex, Me.GetExceptionSource, MainResources.GetString("ErrorRebootGuest"), True)
            Finally
                SetToolbar()

                ' The default cursor is restored on every path, including errors and early exits.
                FlexVMs.Cursor = Cursors.Default
            End Try
        End Sub

#End Region

#End Region

    End Class

End Namespace
