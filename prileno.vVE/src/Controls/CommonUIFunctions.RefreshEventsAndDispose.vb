' Keeps the virtual machine grid and its cached items in step with environment events, and
' releases the class's threads on disposal. The refresh handlers copy the cached name, index, task
' and role fields from the VEItems entry onto the incoming machine object, store it back, find the
' row by its ID column and either redraw, re-image or remove that row. Task error events are
' checked against the connected environment, moved to the grid's UI thread, matched to a row by
' item or task identifier, and then logged. Any exception inside a handler is caught and
' discarded, so a failed refresh leaves the grid as it was.
Imports C1.Win.C1FlexGrid
Imports System.Drawing
Imports System.Windows.Forms
Imports prileno.vVE.BusinessLogic
Imports prileno.vCCCommonLib.ExceptionHandler
Imports prileno.vCCAPI
Imports prileno.vCCAPI.Resources

Namespace Controls
    Partial Friend Class CommonUIFunctions
        Implements IDisposable

        ''' <summary>
        ''' Merges the cached fields onto the new machine object before replacing the cache entry,
        ''' so values the event source does not carry (name, database index, pending task, role) are
        ''' not lost. On the infrastructure page the role is forced to assigned; elsewhere the row
        ''' is kept only if the current structure item lies on the host's inventory path.
        ''' </summary>
        Private Sub m_clsVMEnv_RefreshChildProperties(ByVal VM As VirtualMachine)
            Dim removeRow As Boolean
            If VM Is Nothing OrElse FlexVMs Is Nothing Then
                Return
            End If
            Dim row As Integer
            Try
                Dim vmReceived As VirtualMachine = VEItems(VM.Identifier)
                VM.vName = vmReceived.vName
                VM.DBIndex = vmReceived.DBIndex
                VM.TaskIdentifier = vmReceived.TaskIdentifier
                VM.RoleAssigned = vmReceived.RoleAssigned
                vmReceived = Nothing

                If IsInfrastructurePage Then
                    VM.RoleAssigned = True
                Else
                    ' Defaults to removal; it is cleared only when the current structure item's
                    ' identifier is found in the host's path. A null path therefore removes the
                    ' row.
                    removeRow = True
                    Dim veList As List(Of VEStructureItem) = m_clsVMEnv.GetInventoryPath(VM.VMHost)
                    If Not veList Is Nothing Then
                        For Each veItem As VEStructureItem In veList
                            If veItem.Identifier = StructureItem.Identifier Then
                                removeRow = False
                                Exit For
                            End If
                        Next
                    End If
                End If

                ' The merged object replaces the cached one, so later lookups and the error
                ' handler see the updated task identifier and power state.
                VEItems(VM.Identifier) = VM
                With FlexVMs
                    ' FindRow searches the ID column from the first non-fixed row. A result below
                    ' Rows.Fixed, such as -1, means the machine is not shown, and only the cache
                    ' is updated.
                    row = .FindRow(VM.Identifier, .Rows.Fixed, .Cols(GridCols.ID.ToString).Index, False)
                    If row >= .Rows.Fixed Then
                        If removeRow Then
                            .Rows.Remove(row)
                        Else
                            SetPropertiesInRow(row, VM)
                        End If
                    End If
                End With
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Uses the same merge and cache update as the child-property refresh, but only swaps the
        ''' power-status cell image. PoweredOn and Running share one image, and so do Suspended and
        ''' Paused; any other state clears the image.
        ''' </summary>
        Private Sub m_clsVMEnv_RefreshVMPowerStatus(ByVal VM As VirtualMachine)
            If VM Is Nothing OrElse FlexVMs Is Nothing Then
                Return
            End If
            Dim row As Integer
            Dim cr As CellRange
            Try
                Dim vmReceived As VirtualMachine = VEItems(VM.Identifier)
                VM.vName = vmReceived.vName
                VM.DBIndex = vmReceived.DBIndex
                VM.TaskIdentifier = vmReceived.TaskIdentifier
                VM.RoleAssigned = vmReceived.RoleAssigned
                vmReceived = Nothing
                If IsInfrastructurePage Then
                    VM.RoleAssigned = True
                End If

                VEItems(VM.Identifier) = VM
                With FlexVMs
                    row = .FindRow(VM.Identifier, .Rows.Fixed, .Cols(GridCols.ID.ToString).Index, False)
                    If row >= .Rows.Fixed Then
                        cr = .GetCellRange(row, .Cols(GridCols.PowerStatus.ToString).Index)
                        Select Case VM.PowerStatus
                            Case PowerState.PoweredOn, PowerState.Running
                                cr.Image = m_imgVMOn
                            Case PowerState.Suspended, PowerState.Paused
                                cr.Image = m_imgVMPause
                            Case PowerState.PoweredOff
                                cr.Image = m_imgVMOff
                            Case PowerState.Error_
                                cr.Image = m_imgVMError
                            Case Else
                                cr.Image = Nothing
                        End Select
                    End If
                End With
            Catch ex As Exception

            End Try
        End Sub


        ''' <summary>
        ''' Ignores errors from any environment other than the connected address. When raised off
        ''' the UI thread, the call is sent through Invoke to the grid's thread, because the handler
        ''' reads and writes grid cells.
        ''' </summary>
        Private Sub m_clsVMEnv_TaskErrorOccurred(ByVal ErrorTitle As String, ByVal ErrorMessage As String, ByVal Identifier As String, ByVal taskIdentifier As String, ByVal environmentIdentifier As String)
            Try
                If m_clsVMEnv.ConnectedAddress = environmentIdentifier Then
                    If FlexVMs Is Nothing Then
                        Return
                    End If

                    If FlexVMs.InvokeRequired Then
                        FlexVMs.Invoke(New TaskErrorOccurredDelegate(AddressOf TaskErrorOccurred), ErrorTitle, ErrorMessage, Identifier, taskIdentifier, environmentIdentifier)
                    Else
                        TaskErrorOccurred(ErrorTitle, ErrorMessage, Identifier, taskIdentifier, environmentIdentifier)
                    End If
                End If
            Catch ex As Exception
            End Try
        End Sub

        Private Delegate Sub TaskErrorOccurredDelegate(ByVal ErrorTitle As String, ByVal ErrorMessage As String, ByVal Identifier As String, ByVal taskIdentifier As String, ByVal environmentIdentifier As String)

        ''' <summary>
        ''' Finds the affected row by item identifier first. If no row is found and a task
        ''' identifier is given, it scans the cache for the first machine with that pending task and
        ''' looks that machine up by its database index.
        ''' </summary>
        Private Sub TaskErrorOccurred(ByVal ErrorTitle As String, ByVal ErrorMessage As String, ByVal Identifier As String, ByVal taskIdentifier As String, ByVal environmentIdentifier As String)
            Dim id As Integer
            Dim selectCol As Integer
            Dim row As Integer
            Dim vm As VirtualMachine
            Try
                If String.IsNullOrEmpty(ErrorTitle) Then
                    ErrorTitle = vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.General_Error)
                End If
                id = FlexVMs.Cols(GridCols.ID.ToString).Index
                selectCol = FlexVMs.Cols(GridCols.SelectCol.ToString).Index
                row = -1
                vm = Nothing
                If Not String.IsNullOrEmpty(Identifier) Then
                    row = FlexVMs.FindRow(Identifier, FlexVMs.Rows.Fixed, id, False)
                    If VEItems.ContainsKey(Identifier) Then
                        vm = VEItems(Identifier)
                    End If
                End If
                If row < FlexVMs.Rows.Fixed AndAlso Not String.IsNullOrEmpty(taskIdentifier) Then
                    For Each key As String In VEItems.Keys
                        If Not VEItems(key) Is Nothing AndAlso VEItems(key).TaskIdentifier = taskIdentifier Then
                            row = FlexVMs.FindRow(VEItems(key).DBIndex.ToString, FlexVMs.Rows.Fixed, id, False)
                            vm = VEItems(key)
                            Exit For
                        End If
                    Next
                End If

                ' Touches the row only when its select cell has no check state. For a title of
                ' "Error" and a machine named "Web01", the logged title becomes "Error 'Web01'".
                If row >= FlexVMs.Rows.Fixed AndAlso FlexVMs.GetCellCheck(row, selectCol) = CheckEnum.None Then
                    If Not vm Is Nothing Then
                        If Not String.IsNullOrEmpty(vm.Name) Then
                            ErrorTitle = String.Format("{0} '{1}'", ErrorTitle, vm.Name)
                        End If
                        ' CloneTaskFinish fires only when the error belongs to the machine's
                        ' pending task. The task identifier is then cleared and the row is redrawn
                        ' so it no longer shows the task.
                        If Not String.IsNullOrEmpty(taskIdentifier) AndAlso vm.TaskIdentifier = taskIdentifier Then
                            RaiseEvent CloneTaskFinish(Nothing, vm.DBIndex, False)
                        End If
                        vm.TaskIdentifier = ""
                        SetPropertiesInRow(row, vm)
                    Else
                        ' When no cached machine matches, only the select cell is reset to
                        ' unchecked.
                        FlexVMs.SetCellCheck(row, selectCol, CheckEnum.Unchecked)
                    End If
                End If
                ' The error is logged whether or not a row was found or changed.
                vCCException.LogError(vCCExceptionType.Error_, GetExceptionSource, ErrorTitle, ErrorMessage, True)
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Threads are stopped only on an explicit Dispose call, not from a finalizer path. The
        ''' flag is set either way, so later calls do nothing more.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    KillThreads()
                End If
            End If
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            ' Tells the garbage collector that finalization is not needed for this object after
            ' explicit disposal.
            GC.SuppressFinalize(Me)
        End Sub

        Friend Delegate Sub AddEnvironmentHandlerEventHandler()
        ''' <summary>
        ''' CreatedVM may be Nothing; the task-error path raises this event with Nothing and Reload
        ''' set to False.
        ''' </summary>
        Friend Delegate Sub CloneTaskFinishEventHandler(ByVal CreatedVM As VirtualMachine, ByVal ItemID As Integer, ByVal Reload As Boolean)
        Friend Delegate Sub GetEnvironmentClassEventHandler(ByRef VE2Fill As VirtualEnvironment)
        Friend Delegate Sub ReloadTabPageEventHandler()
        Friend Delegate Sub RemoveEnvironmentHandlerEventHandler()
        Friend Delegate Sub SetAssignmentsEventHandler(ByRef ListOfItems As List(Of VirtualMachine))
        Friend Delegate Sub VMCreatedEventHandler(ByVal VEEnvironment As VirtualEnvironment, ByVal TaskIdentifier As String, ByVal ItemID As Integer)
        Friend Delegate Sub VMDeletedEventHandler(ByVal DBIndex As Integer)
        Public Delegate Sub VmNetworkAdaptersRefreshedEventHandler(ByVal refreshedVM As VirtualMachine)
    End Class
End Namespace
