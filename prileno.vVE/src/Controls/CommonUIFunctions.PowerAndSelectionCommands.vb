' Runs the power and selection commands for the virtual machine grid FlexVMs: reset, start, stop
' and repair of the checked machines, plus refresh, removing assignments, select all, select none,
' and clearing the grid when the loader is disposed. The four power commands follow the same path.
' They take the checked VirtualMachine rows, ask for confirmation, and pass the list to
' VMEnvironment, which returns the machines grouped by VEFunctionsResult. Completed machines get a
' change-log entry. Each failed machine is logged, added to one combined message, and has its grid
' row rewritten from its VEItems entry, looked up by Identifier. The handlers share the grid
' cursor, the checkbox state and the toolbar, and each ends in a Finally that refreshes the
' toolbar and restores the cursor.
Imports C1.Win.C1FlexGrid
Imports prileno.vCCAPI
Imports prileno.vCCAPI.Resources
Imports prileno.vCCAPI.Modules
Imports prileno.vCCAPI.Helper
Imports prileno.vCCCommonLib
Imports prileno.vCCCommonLib.ExceptionHandler
Imports prileno.vVE.BusinessLogic
Imports System.Windows.Forms
Imports System.Text

Namespace Controls
    Partial Friend Class CommonUIFunctions
        Implements IDisposable


        ''' <summary>
        ''' Resets a virtual machine (Cold reset)
        ''' </summary>
        Friend Sub Reset_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Holds the checked machines. dictResults later maps each outcome to the machines that
            ' ended with it, and str collects the text for the error dialog.
            Dim lstItems As Generic.List(Of VirtualMachine)
            Dim dictResults As Generic.Dictionary(Of VEFunctionsResult, Generic.List(Of VirtualMachine))
            Dim str As Text.StringBuilder

            ' Every early Exit Try below still passes through Finally. An empty selection, a
            ' declined prompt or an exception therefore all leave the toolbar refreshed and the
            ' cursor restored.
            Try
                'lock control
                FlexVMs.Cursor = Cursors.WaitCursor

                ' Only checked rows of the VirtualMachine type are collected. With none checked,
                ' the command ends without asking or calling VMEnvironment.
                lstItems = Me.GetSelectedItems(ObjectTypes.VirtualMachine, False)
                If lstItems.Count = 0 Then Exit Try

                ' The confirmation names the action by the caption of the tsmReset menu item. If
                ' the user declines, each selected row is rewritten from its VEItems entry and the
                ' method leaves. The checkboxes stay as they were, because SetSelectStatus is
                ' skipped on this path.
                If VEHelperClass.ReallyExecuteFunction(m_objContextMenu.Items("tsmReset").Text) = False Then
                    For Each objVM As VirtualMachine In lstItems
                        ' The row is found by matching the machine's Identifier in the ID column,
                        ' searching from the first row after the fixed header rows. The cached
                        ' VEItems entry for that same Identifier supplies the values written into
                        ' it.
                        Me.SetPropertiesInRow(FlexVMs.FindRow(objVM.Identifier, FlexVMs.Rows.Fixed, FlexVMs.Cols(GridCols.ID.ToString).Index, False), VEItems(objVM.Identifier))
                    Next

                    Exit Try
                End If

                ' The result holds only the outcome keys that occurred. Each block below first
                ' tests ContainsKey, and any outcome other than the four tested here produces no
                ' log, message or row update.
                dictResults = VMEnvironment.ResetVMs(lstItems)

                ' Successful resets are only written to the change log. Unlike Stop and Repair,
                ' their grid rows are not rewritten here.
                If dictResults.ContainsKey(VEFunctionsResult.Complete) Then
                    For Each vm As VirtualMachine In dictResults(VEFunctionsResult.Complete)
                        'Insert Change Log
                        vCCAPI.Helper.ChangeLogAccessor.ChangeLog.InsertChangeLog(CurrentTreeNodeItem.Id, m_intTopic, GetModuleType, vCCAPI.Helper.ChangeLogActions.Reset, "VMRecessed", vm.Name)
                    Next
                End If

                ' One section is added per failed outcome: a heading line from the resources, then
                ' one "- name" line per machine. For example, two unfinished machines A and B and
                ' a permission failure on C give four lines in total: the reset-error heading, "-
                ' A", "- B", the permission heading and "- C" (five lines with both headings).
                str = New Text.StringBuilder

                If dictResults.ContainsKey(VEFunctionsResult.DidNotFinish) Then
                    str.Append(Me.MainResources.GetString("ErrorResetVM") & Environment.NewLine)
                    For Each vm As VirtualMachine In dictResults(VEFunctionsResult.DidNotFinish)
                        str.Append("- " & vm.Name & Environment.NewLine)

                        ' Each failed machine is logged separately as a warning. The user instead
                        ' sees all failures in the single dialog built from str.
                        vCCCommonLib.ExceptionHandler.vCCException.LogError(vCCExceptionType.Warning, Me.GetExceptionSource(), Me.MainResources.GetString("ErrorResetVM"), Me.MainResources.GetString("ErrorRebootGuest") & " - " & vm.Name, False)
                        'set toolbar and grid
                        Me.SetPropertiesInRow(FlexVMs.FindRow(vm.Identifier, FlexVMs.Rows.Fixed, FlexVMs.Cols(GridCols.ID.ToString).Index, False), VEItems(vm.Identifier))
                    Next
                End If

                ' Same pattern as the unfinished case. Only the heading and the logged detail
                ' change, here to the permission-failure text.
                If dictResults.ContainsKey(VEFunctionsResult.Permission_Error) Then
                    str.Append(Me.MainResources.GetString("ErrorPermissionFailed") & Environment.NewLine)
                    For Each vm As VirtualMachine In dictResults(VEFunctionsResult.Permission_Error)
                        str.Append("- " & vm.Name & Environment.NewLine)

                        vCCCommonLib.ExceptionHandler.vCCException.LogError(vCCExceptionType.Warning, Me.GetExceptionSource(), Me.MainResources.GetString("ErrorResetVM"), Me.MainResources.GetString("ErrorPermissionFailed") & " - " & vm.Name, False)
                        'set toolbar and grid
                        Me.SetPropertiesInRow(FlexVMs.FindRow(vm.Identifier, FlexVMs.Rows.Fixed, FlexVMs.Cols(GridCols.ID.ToString).Index, False), VEItems(vm.Identifier))
                    Next
                End If

                ' Machines reported with IsDeployed_Error are listed under the power-state failure
                ' heading.
                If dictResults.ContainsKey(VEFunctionsResult.IsDeployed_Error) Then
                    str.Append(Me.MainResources.GetString("ErrorPowerStateFailed") & Environment.NewLine)
                    For Each vm As VirtualMachine In dictResults(VEFunctionsResult.IsDeployed_Error)
                        str.Append("- " & vm.Name & Environment.NewLine)

                        vCCCommonLib.ExceptionHandler.vCCException.LogError(vCCExceptionType.Warning, Me.GetExceptionSource(), Me.MainResources.GetString("ErrorResetVM"), Me.MainResources.GetString("ErrorPowerStateFailed") & " - " & vm.Name, False)
                        'set toolbar and grid
                        Me.SetPropertiesInRow(FlexVMs.FindRow(vm.Identifier, FlexVMs.Rows.Fixed, FlexVMs.Cols(GridCols.ID.ToString).Index, False), VEItems(vm.Identifier))
                    Next
                End If

                ' The dialog appears only when at least one failure section was written. A run
                ' where every machine completes shows no message.
                If str.Length > 0 Then
                    MessageBox.Show(str.ToString, ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Error), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If

                dictResults.Clear()
                lstItems.Clear()

                ' All checkboxes are cleared only after a completed run, so the next command
                ' starts from an empty selection.
                SetSelectStatus(CheckEnum.Unchecked)

            Catch ex As Exception
                ' An exception anywhere in the Try is logged with the reset error text. Rows
                ' already rewritten and change-log entries already inserted are kept.
                vCCCommonLib.ExceptionHandler.vCCException.LogError(vCCExceptionType.Warning, ex, Me.GetExceptionSource(), Me.MainResources.GetString("ErrorResetVM"), True)
            Finally
                ' The toolbar is recomputed from the current checkbox state on every exit path,
                ' including cancellation and exceptions.
                SetToolbar()

                'unlock control
                FlexVMs.Cursor = Cursors.Default
            End Try
        End Sub

        ''' <summary>
        ''' starts a vm
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Friend Sub Start_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Same flow as Reset_Click, but it calls StartVMs, uses the tsmStart caption and the
            ' start error texts, and logs successes with the Start change-log action.
            Dim lstItems As Generic.List(Of VirtualMachine)
            Dim dictResults As Generic.Dictionary(Of VEFunctionsResult, Generic.List(Of VirtualMachine))
            Dim str As Text.StringBuilder

            Try
                'lock control
                FlexVMs.Cursor = Cursors.WaitCursor

                lstItems = Me.GetSelectedItems(ObjectTypes.VirtualMachine, False)
                If lstItems.Count = 0 Then Exit Try

                ' If the user declines, every selected row is restored from VEItems and the
                ' checkboxes are left checked.
                If VEHelperClass.ReallyExecuteFunction(m_objContextMenu.Items("tsmStart").Text) = False Then
                    For Each objVM As VirtualMachine In lstItems
                        Me.SetPropertiesInRow(FlexVMs.FindRow(objVM.Identifier, FlexVMs.Rows.Fixed, FlexVMs.Cols(GridCols.ID.ToString).Index, False), VEItems.Item(objVM.Identifier))
                    Next

                    Exit Try
                End If

                ' The returned dictionary groups the machines by outcome. Only the Complete key
                ' and the three failure keys below are read.
                dictResults = VMEnvironment.StartVMs(lstItems)

                ' Started machines get a change-log entry, but their rows are not rewritten here.
                If dictResults.ContainsKey(VEFunctionsResult.Complete) Then
                    For Each vm As VirtualMachine In dictResults(VEFunctionsResult.Complete)
                        'Insert Change Log
                        vCCAPI.Helper.ChangeLogAccessor.ChangeLog.InsertChangeLog(CurrentTreeNodeItem.Id, m_intTopic, GetModuleType, vCCAPI.Helper.ChangeLogActions.Start, "VMStarted", vm.Name)
                    Next
                End If

                str = New System.Text.StringBuilder

                ' Machines that did not finish are listed under the start-error heading and logged
                ' one by one.
                If dictResults.ContainsKey(VEFunctionsResult.DidNotFinish) Then
                    str.Append(Me.MainResources.GetString("ErrorStartVM") & Environment.NewLine)
                    For Each vm As VirtualMachine In dictResults(VEFunctionsResult.DidNotFinish)
                        str.Append("- " & vm.Name & Environment.NewLine)

                        'write log
                        vCCCommonLib.ExceptionHandler.vCCException.LogError(vCCExceptionType.Warning, Me.GetExceptionSource(), Me.MainResources.GetString("ErrorStartVM"), Me.MainResources.GetString("ErrorRebootGuest") & " - " & vm.Name, False)
                        'set toolbar and grid
                        Me.SetPropertiesInRow(FlexVMs.FindRow(vm.Identifier, FlexVMs.Rows.Fixed, FlexVMs.Cols(GridCols.ID.ToString).Index, False), VEItems.Item(vm.Identifier))
                    Next
                End If

                ' Permission failures get their own heading, a log entry per machine, and a row
                ' refresh from VEItems.
                If dictResults.ContainsKey(VEFunctionsResult.Permission_Error) Then
                    str.Append(Me.MainResources.GetString("ErrorPermissionFailed") & Environment.NewLine)
                    For Each vm As VirtualMachine In dictResults(VEFunctionsResult.Permission_Error)
                        str.Append("- " & vm.Name & Environment.NewLine)

                        'write log
                        vCCCommonLib.ExceptionHandler.vCCException.LogError(vCCExceptionType.Warning, Me.GetExceptionSource(), Me.MainResources.GetString("ErrorStartVM"), Me.MainResources.GetString("ErrorPermissionFailed") & " - " & vm.Name, False)
                        'set toolbar and grid
                        Me.SetPropertiesInRow(FlexVMs.FindRow(vm.Identifier, FlexVMs.Rows.Fixed, FlexVMs.Cols(GridCols.ID.ToString).Index, False), VEItems.Item(vm.Identifier))
                    Next
                End If

                ' Power-state failures are handled in the same way, under their own heading.
                If dictResults.ContainsKey(VEFunctionsResult.IsDeployed_Error) Then
                    str.Append(Me.MainResources.GetString("ErrorPowerStateFailed") & Environment.NewLine)
                    For Each vm As VirtualMachine In dictResults(VEFunctionsResult.IsDeployed_Error)
                        str.Append("- " & vm.Name & Environment.NewLine)

                        'write log
                        vCCCommonLib.ExceptionHandler.vCCException.LogError(vCCExceptionType.Warning, Me.GetExceptionSource(), Me.MainResources.GetString("ErrorStartVM"), Me.MainResources.GetString("ErrorPowerStateFailed") & " - " & vm.Name, False)
                        'set toolbar and grid
                        Me.SetPropertiesInRow(FlexVMs.FindRow(vm.Identifier, FlexVMs.Rows.Fixed, FlexVMs.Cols(GridCols.ID.ToString).Index, False), VEItems.Item(vm.Identifier))
                    Next
                End If

                ' Shown once, and only if a failure section was added.
                If str.Length > 0 Then
                    MessageBox.Show(str.ToString, ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Error), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If

                dictResults.Clear()
                lstItems.Clear()

                ' Clearing the checkboxes happens only on a run that reached this point, not after
                ' cancellation or an exception.
                SetSelectStatus(CheckEnum.Unchecked)

            Catch ex As Exception
                ' Logged with the start error text. Work already done for earlier machines in the
                ' result is not undone.
                vCCCommonLib.ExceptionHandler.vCCException.LogError(vCCExceptionType.Warning, ex, Me.GetExceptionSource(), Me.MainResources.GetString("ErrorStartVM"), True)
            Finally
                ' Runs on every exit path, so the toolbar always reflects the checkbox state left
                ' behind.
                SetToolbar()

                'unlock control
                FlexVMs.Cursor = Cursors.Default
            End Try
        End Sub

        ''' <summary>
        ''' stops a vm
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Friend Sub Stop_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Same flow as Reset_Click, using StopVMs, the tsmStop caption and the stop error
            ' texts.
            Dim lstItems As Generic.List(Of VirtualMachine)
            Dim dictResults As Generic.Dictionary(Of VEFunctionsResult, Generic.List(Of VirtualMachine))
            Dim str As Text.StringBuilder

            Try
                'lock control
                FlexVMs.Cursor = Cursors.WaitCursor

                lstItems = Me.GetSelectedItems(ObjectTypes.VirtualMachine, False)
                If lstItems.Count = 0 Then Exit Try

                ' Declining restores each selected row from VEItems and leaves the selection
                ' checked.
                If VEHelperClass.ReallyExecuteFunction(m_objContextMenu.Items("tsmStop").Text) = False Then
                    For Each objVM As VirtualMachine In lstItems
                        Me.SetPropertiesInRow(FlexVMs.FindRow(objVM.Identifier, FlexVMs.Rows.Fixed, FlexVMs.Cols(GridCols.ID.ToString).Index, False), VEItems.Item(objVM.Identifier))
                    Next

                    Exit Try
                End If

                ' Machines come back grouped by outcome. Each failure key present adds one section
                ' to the dialog.
                dictResults = VMEnvironment.StopVMs(lstItems)

                ' Unlike Reset and Start, stopped machines also have their grid rows rewritten
                ' from VEItems right after the change-log entry.
                If dictResults.ContainsKey(VEFunctionsResult.Complete) Then
                    For Each vm As VirtualMachine In dictResults(VEFunctionsResult.Complete)
                        'Insert Change Log
                        vCCAPI.Helper.ChangeLogAccessor.ChangeLog.InsertChangeLog(CurrentTreeNodeItem.Id, m_intTopic, GetModuleType, vCCAPI.Helper.ChangeLogActions.Stop, "VMStopped", vm.Name)
                        'set toolbar and grid
                        Me.SetPropertiesInRow(FlexVMs.FindRow(vm.Identifier, FlexVMs.Rows.Fixed, FlexVMs.Cols(GridCols.ID.ToString).Index, False), VEItems(vm.Identifier))
                    Next
                End If

                str = New Text.StringBuilder

                ' Machines that did not finish go under the stop-error heading, are logged, and
                ' have their rows refreshed.
                If dictResults.ContainsKey(VEFunctionsResult.DidNotFinish) Then
                    str.Append(Me.MainResources.GetString("ErrorStopVM") & Environment.NewLine)
                    For Each vm As VirtualMachine In dictResults(VEFunctionsResult.DidNotFinish)
                        str.Append("- " & vm.Name & Environment.NewLine)

                        vCCCommonLib.ExceptionHandler.vCCException.LogError(vCCExceptionType.Warning, Me.GetExceptionSource(), Me.MainResources.GetString("ErrorStopVM"), Me.MainResources.GetString("ErrorRebootGuest") & " - " & vm.Name, False)
                        'set toolbar and grid
                        Me.SetPropertiesInRow(FlexVMs.FindRow(vm.Identifier, FlexVMs.Rows.Fixed, FlexVMs.Cols(GridCols.ID.ToString).Index, False), VEItems(vm.Identifier))
                    Next
                End If

                ' Permission failures are listed, logged and refreshed in the same way.
                If dictResults.ContainsKey(VEFunctionsResult.Permission_Error) Then
                    str.Append(Me.MainResources.GetString("ErrorPermissionFailed") & Environment.NewLine)
                    For Each vm As VirtualMachine In dictResults(VEFunctionsResult.Permission_Error)
                        str.Append("- " & vm.Name & Environment.NewLine)

                        vCCCommonLib.ExceptionHandler.vCCException.LogError(vCCExceptionType.Warning, Me.GetExceptionSource(), Me.MainResources.GetString("ErrorStopVM"), Me.MainResources.GetString("ErrorPermissionFailed") & " - " & vm.Name, False)
                        'set toolbar and grid
                        Me.SetPropertiesInRow(FlexVMs.FindRow(vm.Identifier, FlexVMs.Rows.Fixed, FlexVMs.Cols(GridCols.ID.ToString).Index, False), VEItems(vm.Identifier))
                    Next
                End If

                ' Power-state failures are handled like the other two failure outcomes.
                If dictResults.ContainsKey(VEFunctionsResult.IsDeployed_Error) Then
                    str.Append(Me.MainResources.GetString("ErrorPowerStateFailed") & Environment.NewLine)
                    For Each vm As VirtualMachine In dictResults(VEFunctionsResult.IsDeployed_Error)
                        str.Append("- " & vm.Name & Environment.NewLine)

                        'generate log
                        vCCCommonLib.ExceptionHandler.vCCException.LogError(vCCExceptionType.Warning, Me.GetExceptionSource(), Me.MainResources.GetString("ErrorStopVM"), Me.MainResources.GetString("ErrorPowerStateFailed") & " - " & vm.Name, False)
                        'set toolbar and grid
                        Me.SetPropertiesInRow(FlexVMs.FindRow(vm.Identifier, FlexVMs.Rows.Fixed, FlexVMs.Cols(GridCols.ID.ToString).Index, False), VEItems(vm.Identifier))
                    Next
                End If

                ' The combined failure text is shown in one dialog, only when non-empty.
                If str.Length > 0 Then
                    MessageBox.Show(str.ToString, ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Error), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If

                dictResults.Clear()
                lstItems.Clear()

                ' Reached only after a completed run, so a cancelled stop keeps its selection.
                SetSelectStatus(CheckEnum.Unchecked)

            Catch ex As Exception
                ' Logged with the stop error text. The Finally below still restores the UI.
                vCCCommonLib.ExceptionHandler.vCCException.LogError(vCCExceptionType.Warning, ex, Me.GetExceptionSource(), Me.MainResources.GetString("ErrorStopVM"), True)
            Finally
                SetToolbar()

                'unlock control
                FlexVMs.Cursor = Cursors.Default
            End Try
        End Sub

        ''' <summary>
        ''' repairs a vm
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Friend Sub Repair_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Same flow as the other power commands, using RepairVMs and the repair error texts.
            Dim lstItems As Generic.List(Of VirtualMachine)
            Dim dictResults As Generic.Dictionary(Of VEFunctionsResult, Generic.List(Of VirtualMachine))
            Dim str As Text.StringBuilder

            Try
                'lock control
                Me.FlexVMs.Cursor = Cursors.WaitCursor

                lstItems = Me.GetSelectedItems(ObjectTypes.VirtualMachine, False)
                If lstItems.Count = 0 Then Exit Try

                ' Unlike the other commands, the action name in the prompt comes from the RepairVM
                ' resource string rather than a context-menu caption.
                If VEHelperClass.ReallyExecuteFunction(MainResources.GetString("RepairVM")) = False Then
                    For Each objVM As VirtualMachine In lstItems
                        Me.SetPropertiesInRow(FlexVMs.FindRow(objVM.Identifier, FlexVMs.Rows.Fixed, FlexVMs.Cols(GridCols.ID.ToString).Index, False), VEItems.Item(objVM.Identifier))
                    Next

                    Exit Try
                End If

                ' The repaired machines are returned grouped by VEFunctionsResult, just as for the
                ' other power commands.
                dictResults = VMEnvironment.RepairVMs(lstItems)

                ' Successful repairs are logged with the Stop change-log action and the VMRepaired
                ' key, and their rows are rewritten from VEItems.
                If dictResults.ContainsKey(VEFunctionsResult.Complete) Then
                    For Each vm As VirtualMachine In dictResults(VEFunctionsResult.Complete)
                        'Insert Change Log
                        vCCAPI.Helper.ChangeLogAccessor.ChangeLog.InsertChangeLog(CurrentTreeNodeItem.Id, m_intTopic, GetModuleType, vCCAPI.Helper.ChangeLogActions.Stop, "VMRepaired", vm.Name)
                        'set toolbar and grid
                        Me.SetPropertiesInRow(FlexVMs.FindRow(vm.Identifier, FlexVMs.Rows.Fixed, FlexVMs.Cols(GridCols.ID.ToString).Index, False), VEItems.Item(vm.Identifier))
                    Next
                End If

                str = New Text.StringBuilder

                ' For unfinished repairs, the logged detail reuses the ErrorRepairVM text,
                ' followed by the machine name.
                If dictResults.ContainsKey(VEFunctionsResult.DidNotFinish) Then
                    str.Append(Me.MainResources.GetString("ErrorRepairVM") & Environment.NewLine)
                    For Each vm As VirtualMachine In dictResults(VEFunctionsResult.DidNotFinish)
                        str.Append("- " & vm.Name & Environment.NewLine)

                        'log
                        vCCCommonLib.ExceptionHandler.vCCException.LogError(vCCExceptionType.Warning, Me.GetExceptionSource(), Me.MainResources.GetString("ErrorRepairVM"), Me.MainResources.GetString("ErrorRepairVM") & " - " & vm.Name, False)
                        'set toolbar and grid
                        Me.SetPropertiesInRow(FlexVMs.FindRow(vm.Identifier, FlexVMs.Rows.Fixed, FlexVMs.Cols(GridCols.ID.ToString).Index, False), VEItems.Item(vm.Identifier))
                    Next
                End If

                ' Permission failures are listed under their heading, logged, and refreshed from
                ' VEItems.
                If dictResults.ContainsKey(VEFunctionsResult.Permission_Error) Then
                    str.Append(Me.MainResources.GetString("ErrorPermissionFailed") & Environment.NewLine)
                    For Each vm As VirtualMachine In dictResults(VEFunctionsResult.Permission_Error)
                        str.Append("- " & vm.Name & Environment.NewLine)

                        vCCCommonLib.ExceptionHandler.vCCException.LogError(vCCExceptionType.Warning, Me.GetExceptionSource(), Me.MainResources.GetString("ErrorRepairVM"), Me.MainResources.GetString("ErrorPermissionFailed") & " - " & vm.Name, False)
                        'set toolbar and grid
                        Me.SetPropertiesInRow(FlexVMs.FindRow(vm.Identifier, FlexVMs.Rows.Fixed, FlexVMs.Cols(GridCols.ID.ToString).Index, False), VEItems.Item(vm.Identifier))
                    Next
                End If

                ' Power-state failures follow the same pattern.
                If dictResults.ContainsKey(VEFunctionsResult.IsDeployed_Error) Then
                    str.Append(Me.MainResources.GetString("ErrorPowerStateFailed") & Environment.NewLine)
                    For Each vm As VirtualMachine In dictResults(VEFunctionsResult.IsDeployed_Error)
                        str.Append("- " & vm.Name & Environment.NewLine)

                        vCCCommonLib.ExceptionHandler.vCCException.LogError(vCCExceptionType.Warning, Me.GetExceptionSource(), Me.MainResources.GetString("ErrorRepairVM"), Me.MainResources.GetString("ErrorPowerStateFailed") & " - " & vm.Name, False)
                        'set toolbar and grid
                        Me.SetPropertiesInRow(FlexVMs.FindRow(vm.Identifier, FlexVMs.Rows.Fixed, FlexVMs.Cols(GridCols.ID.ToString).Index, False), VEItems.Item(vm.Identifier))
                    Next
                End If

                ' A single dialog lists every failure section collected above.
                If str.Length > 0 Then
                    MessageBox.Show(str.ToString, ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Error), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If

                dictResults.Clear()
                lstItems.Clear()

                ' Clears every checkbox once the repair run has been processed.
                SetSelectStatus(CheckEnum.Unchecked)

            Catch ex As Exception
                ' Any exception is logged with the repair error text before Finally restores the
                ' toolbar and cursor.
                vCCCommonLib.ExceptionHandler.vCCException.LogError(vCCExceptionType.Warning, ex, Me.GetExceptionSource(), Me.MainResources.GetString("ErrorRepairVM"), True)
            Finally
                SetToolbar()

                'unlock control
                FlexVMs.Cursor = Cursors.Default
            End Try
        End Sub

        ''' <summary>
        ''' Refreshes the item
        ''' </summary>
        Friend Sub Refresh_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' The handler does no grid work itself. Reloading is left to whatever handles the
            ' ReloadTabPage event.
            RaiseEvent ReloadTabPage()
        End Sub

        ''' <summary>
        ''' If User agreed, assignment gets removed
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Friend Sub RemoveAssignment_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Holds the checked assignment rows that will be handed back through the
            ' SetAssignments event.
            Dim lstCheckedItems As Generic.List(Of VirtualMachine)

            Try
                FlexVMs.Cursor = Cursors.WaitCursor

                ' The dialog title is the RemoveAssignment caption with "&" removed, so a menu
                ' mnemonic marker does not show in the title. Answering No clears the checkboxes
                ' and refreshes the toolbar, and Exit Sub still passes through Finally, which
                ' restores the cursor.
                If MessageBox.Show(MainResources.GetString("QuestionRemoveAssignmentList"), MainResources.GetString("RemoveAssignment").Replace("&", String.Empty), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                    SetSelectStatus(CheckEnum.Unchecked)

                    SetToolbar()
                    Exit Sub
                End If

                ' Collects checked rows of the Assignment type, but they are still handled as
                ' VirtualMachine objects. The second argument is True here, unlike the power
                ' commands.
                lstCheckedItems = GetSelectedItems(ObjectTypes.Assignment, True)

                ' Blanking the Identifier on each checked assignment is the only change made to
                ' them in this class.
                For Each objAssignment As VirtualMachine In lstCheckedItems
                    objAssignment.Identifier = String.Empty
                Next

                'return assignments to vCCEnterprise to remove them from dictionary
                RaiseEvent SetAssignments(lstCheckedItems)

            Catch ex As Exception
                ' Logged with the remove-assignment error text. On the Yes path, this method does
                ' not clear the checkboxes or refresh the toolbar itself.
                vCCCommonLib.ExceptionHandler.vCCException.LogError(vCCExceptionType.Warning, ex, GetExceptionSource(), MainResources.GetString("ErrorRemoveAssignment"), True)
            Finally
                FlexVMs.Cursor = Cursors.Default
            End Try
        End Sub

        ''' <summary>
        ''' sets flexvms checkboxes to "checked"
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Friend Sub SelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' The toolbar is recomputed right after checking every row, so commands that need a
            ' selection become available.
            SetSelectStatus(CheckEnum.Checked)
            SetToolbar()
        End Sub

        ''' <summary>
        ''' sets flexvms checkboxes to "unchecked"
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Friend Sub SelectNone_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' After unchecking every row, the toolbar is recomputed so commands that need a
            ' selection are updated.
            SetSelectStatus(CheckEnum.Unchecked)
            SetToolbar()
        End Sub

        ''' <summary>
        ''' Checks if grid is still available before cleaning it
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub m_bgwLoader_Disposed(ByVal sender As Object, ByVal e As System.EventArgs)
            ' The grid may already be gone by the time the loader is disposed, so it is cleared
            ' only if still set. Setting Rows.Count to Rows.Fixed drops all data rows but keeps
            ' the header rows. For example, one fixed row and 25 rows in total leaves just the
            ' single header row.
            If Not m_flxGrid Is Nothing Then
                'clean rows, but not fixed rows
                m_flxGrid.Rows.Count = m_flxGrid.Rows.Fixed
            End If
        End Sub

    End Class
End Namespace
