' Loads the virtual machines and templates shown in a grid on a BackgroundWorker, and keeps the
' grid and the shared VEItems dictionary in step with later environment events. DoWork runs on the
' worker thread and either reloads the item list from the environment or refreshes each stored
' entry. It sends every grid change as a ProgressValues code, with a payload, through
' ReportProgress. ProgressChanged applies those codes to the grid, the progress bar and the error
' log, and RunWorkerCompleted detaches the handlers, restarts the load through LoadVMs when a
' restart flag asks for it, and finishes the layout. VEItems keys entries by environment
' Identifier, or by DBIndex as a decimal string for items that have no environment object. The
' handlers at the end update single entries and rows when clone, create or delete notifications
' arrive.
#Region "Imports"

Imports System.Windows.Forms
Imports System.Web.Services.Protocols
Imports System.Management.Automation
Imports System.Threading

Imports prileno.vCCCommonLib
Imports prileno.vCCCommonLib.Helper
Imports prileno.vCCCommonLib.ExceptionHandler
Imports prileno.vCCCommonLib.Forms
Imports prileno.vCCAPI
Imports prileno.vCCCommonLib.Framework
Imports prileno.vVEDataAccessSQLServer
Imports prileno.vVE.Controls
Imports prileno.vVE.Dialogs
Imports prileno.vSIT

#End Region

Namespace Controls

    Partial Friend Class CommonUIFunctions
        Implements IDisposable

#Region "Member Variables"

        'Member variables
        'Environment variables
        'StructureClass and data
        'ToolStrip of main form including progressbar
        'reference to selected TreeNode in main form
        'RegistryID of grid
        'is grids Loader-worker on first load
        'on first loading cancel button was pushed, so this is first load after push cancel
        'Is infrastructurepage


        'FormGrid for host properties

#End Region

#Region "Private Methods"

        'BackgroundWorker of grids
        Private Sub m_bgwLoader_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
            ' Holds the DisplayName of the environment most recently connected in this run, so
            ' consecutive items from the same environment reuse one connection. Both the details
            ' loop and the main loop share it, and a failed connection leaves it unchanged so the
            ' next item tries again.
            Dim strConnectedID As String = String.Empty

            'local variables
            Dim m_bgwLoader As System.ComponentModel.BackgroundWorker = Nothing

            ' Every Return inside this Try still passes through the Finally, which reports
            ' BackgroundworkerFinished unless cancellation is pending. Normal exits, empty results
            ' and reported errors therefore all end with the grid being finalized, while cancelled
            ' runs do not.
            Try
                'get worker of sender object
                m_bgwLoader = DirectCast(sender, System.ComponentModel.BackgroundWorker)

                Dim strKey As String
                Dim objVM As VirtualMachine
                Dim objRefVM As VirtualMachine
                ' Captures the tree item that is selected when the run starts. The main loop
                ' compares it with m_clsTrItem after each item to notice that the user chose
                ' another node, and stops adding stale rows.
                Dim Parent As ITreeNodeItem = m_clsTrItem
                'select current UI culture for worker thread
                Thread.CurrentThread.CurrentUICulture = DirectCast(e.Argument, Globalization.CultureInfo)

                ' Both restart flags are cleared at the start of each run. Only the
                ' InvalidOperationException handler below sets m_bRestartWorker again, and
                ' RunWorkerCompleted reads it to start a fresh load.
                m_bRestartWorker = False
                m_bRestartCanceledWorker = False
                ' A cancellation requested before any work has started ends the run before
                ' BackgroundworkerStarted is sent, so the grid is never prepared for this run.
                If m_bgwLoader.CancellationPending Then
                    'user cancelled working thread 
                    m_bgwLoader.ReportProgress(ProgressValues.BackgroundworkerCancelled)
                    e.Cancel = True
                    'return 
                    Return
                End If
                m_bgwLoader.ReportProgress(ProgressValues.BackgroundworkerStarted)

                ' A non-empty m_lstDetails selects a details-only path. Only the listed machines
                ' are looked up again and reported one at a time, and the dictionary-wide reload
                ' and refresh below are skipped entirely.
                If (Not m_lstDetails Is Nothing) AndAlso (m_lstDetails.Count > 0) Then
                    For Each objRefVM In m_lstDetails
                        ' The clone keeps the stored vName, DBIndex, TaskIdentifier and
                        ' RoleAssigned, because objRefVM is replaced a few lines down by the
                        ' object fetched from the environment.
                        objVM = DirectCast(objRefVM.Clone, VirtualMachine)
                        ' Items without a ServerAddress are not looked up; they are reported
                        ' unchanged.
                        If Not String.IsNullOrEmpty(objRefVM.VMVirtualEnvironment.ServerAddress) Then
                            If strConnectedID <> objRefVM.VMVirtualEnvironment.DisplayName Then
                                ' An empty Username means the environment has no login yet.
                                ' GetEnvironmentClass lets a handler fill it in before
                                ' ConnectEnvironment is tried.
                                If objRefVM.VMVirtualEnvironment.Username.Length = 0 Then
                                    RaiseEvent GetEnvironmentClass(objRefVM.VMVirtualEnvironment)
                                End If
                                ' When the connection fails, the item is skipped without a
                                ' progress report, so it does not show up in the grid for this
                                ' run.
                                If Not VMEnvironment.ConnectEnvironment(objRefVM.VMVirtualEnvironment) Then
                                    Continue For
                                End If
                                strConnectedID = objRefVM.VMVirtualEnvironment.DisplayName
                            End If
                            ' Items that have no environment Identifier are looked up by name; all
                            ' others are looked up by Identifier.
                            If String.IsNullOrEmpty(objRefVM.Identifier) Then
                                objRefVM = VMEnvironment.GetVirtualMachineOrTemplateByName(objRefVM.Name, True)
                            Else
                                objRefVM = VMEnvironment.GetVirtualMachineOrTemplate(objRefVM.Identifier, True)
                            End If
                            If objRefVM Is Nothing Then
                                Continue For
                            End If
                            ' The fetched object carries none of these locally kept fields, so
                            ' they are copied back from the clone before the entry is stored.
                            objRefVM.vName = objVM.vName
                            objRefVM.DBIndex = objVM.DBIndex
                            objRefVM.TaskIdentifier = objVM.TaskIdentifier
                            objRefVM.RoleAssigned = objVM.RoleAssigned
                            'set member _VEItems
                            VEItems(CStr(objRefVM.Identifier)) = DirectCast(objRefVM.Clone, VirtualMachine)
                        End If

                        ' Cancellation is checked after every item. CancelledByButton is reported
                        ' instead of Cancelled when m_bCanceledByButton is set, and e.Cancel makes
                        ' RunWorkerCompleted see e.Cancelled.
                        If m_bgwLoader.CancellationPending Then
                            'user cancelled working thread 
                            If m_bCanceledByButton Then
                                m_bgwLoader.ReportProgress(ProgressValues.BackgroundworkerCancelledByButton)
                            Else
                                m_bgwLoader.ReportProgress(ProgressValues.BackgroundworkerCancelled)
                            End If
                            e.Cancel = True
                            'return 
                            Return
                        End If
                        m_bgwLoader.ReportProgress(52, CObj(objRefVM))
                    Next
                    ' The details path ends here, and the Finally still reports
                    ' BackgroundworkerFinished.
                    Return
                End If

                With VMEnvironment
                    ' The item list is reloaded from the environment only when
                    ' m_bOnLoadRefreshChildList is set. Otherwise the existing VEItems entries are
                    ' refreshed one at a time in the loop further down.
                    If m_bOnLoadRefreshChildList Then
                        Try
                            ' The current dictionary is handed to the environment as ChildList
                            ' before VEItems is replaced with the result of the Get call that
                            ' m_ShowTypes selects. Any show type other than the two named ones
                            ' loads both machines and templates.
                            .ChildList = VEItems

                            Select Case m_ShowTypes
                                Case ObjectTypes.VirtualMachines
                                    'get all available VM's from VEEnvironment
                                    VEItems = .GetVirtualMachines(StructureItem)
                                Case ObjectTypes.Templates
                                    'get all available Template's from VEEnvironment
                                    VEItems = .GetTemplates(StructureItem)
                                Case Else
                                    VEItems = .GetVirtualMachinesAndTemplates(StructureItem)
                            End Select

                            If m_bgwLoader.CancellationPending Then
                                'user cancelled working thread 
                                If m_bCanceledByButton Then
                                    m_bgwLoader.ReportProgress(ProgressValues.BackgroundworkerCancelledByButton)
                                Else
                                    m_bgwLoader.ReportProgress(ProgressValues.BackgroundworkerCancelled)
                                End If
                                e.Cancel = True
                                'return 
                                Return
                            End If
                        Catch Ex As SoapException
                            ' A SoapException clears the restart flags and is rethrown. The outer
                            ' general handler then reports it as LoadVeStructureException without
                            ' a title, because it matches no earlier outer Catch.
                            m_bRestartWorker = False
                            m_bRestartCanceledWorker = False
                            Throw
                        Catch ex As RemoteException
                            m_bRestartWorker = False
                            m_bRestartCanceledWorker = False
                            ' A RemoteException is reported with the ErrorConnectEnvironment
                            ' resource title, formatted with the environment type name and
                            ' ConnectedAddress. The run then ends through the Finally without a
                            ' restart.
                            Dim objException As New VEErrorDescription()
                            objException.Exception = ex
                            objException.TitleFormat = "ErrorConnectEnvironment"
                            objException.TitleFormatParams = New String() {CType(m_clsVMEnv.MyType, VirtualEnvironmentType).ToString, m_clsVMEnv.ConnectedAddress}
                            'send exception as percentage param 
                            m_bgwLoader.ReportProgress(ProgressValues.LoadVeStructureException, objException)
                            Return
                        Catch Ex As VEException
                            m_bRestartWorker = False
                            m_bRestartCanceledWorker = False
                            ' Reported the same way as a RemoteException, but with the
                            ' ErrorOnEnvironment title.
                            Dim objException As New VEErrorDescription()
                            objException.Exception = Ex
                            objException.TitleFormat = "ErrorOnEnvironment"
                            objException.TitleFormatParams = New String() {CType(m_clsVMEnv.MyType, VirtualEnvironmentType).ToString, m_clsVMEnv.ConnectedAddress}
                            'send exception as percentage param 
                            m_bgwLoader.ReportProgress(ProgressValues.LoadVeStructureException, objException)
                            Return
                        Catch ex As InvalidOperationException
                            ' Passed on to the outer handler, which restarts the worker.
                            Throw
                        Catch ex As Exception
                            If m_bgwLoader Is Nothing Then
                                e.Cancel = True
                            Else
                                ' Any other failure is reported and the run ends without a restart.
                                m_bRestartWorker = False
                                m_bRestartCanceledWorker = False
                                Dim objException As New VEErrorDescription()
                                objException.Exception = ex
                                objException.TitleFormat = "ErrorOnEnvironment"
                                objException.TitleFormatParams = New String() {CType(m_clsVMEnv.MyType, VirtualEnvironmentType).ToString, m_clsVMEnv.ConnectedAddress}
                                'send exception as percentage param 
                                m_bgwLoader.ReportProgress(ProgressValues.LoadVeStructureException, objException)
                            End If
                            Return
                        End Try
                    End If
                End With

                ' An empty or missing result ends the run here. The Finally still reports
                ' BackgroundworkerFinished, so the grid is finalized with the rows it already has.
                If VEItems Is Nothing OrElse VEItems.Count = 0 Then
                    Return
                End If

                ' Only the per-item refresh path reports the entry count for the progress bar; the
                ' reload path sends no count.
                If Not m_bOnLoadRefreshChildList Then
                    If m_bgwLoader.CancellationPending Then
                        'user cancelled working thread 
                        If m_bCanceledByButton Then
                            m_bgwLoader.ReportProgress(ProgressValues.BackgroundworkerCancelledByButton)
                        Else
                            m_bgwLoader.ReportProgress(ProgressValues.BackgroundworkerCancelled)
                        End If
                        e.Cancel = True
                        'return 
                        Return
                    End If
                    'return progressbar max 
                    m_bgwLoader.ReportProgress(10, CObj(VEItems.Count))

                End If

                ' The keys are copied into an array first because the loop may remove and re-add
                ' dictionary entries, and enumerating VEItems.Keys directly while doing that would
                ' make the enumerator throw. With 3 keys, Dim ids(2) gives the three slots 0 to 2.
                Dim ids(VEItems.Keys.Count - 1) As String
                Dim task As TaskItem
                VEItems.Keys.CopyTo(ids, 0)

                For Each strKey In ids
                    objRefVM = VEItems(strKey)

                    ' In reload mode each entry is only reported for display. In refresh mode each
                    ' entry is fetched again from its environment and merged back into the
                    ' dictionary.
                    If Not m_bOnLoadRefreshChildList Then
                        'get a clone from current selected entry in the dictionary
                        objVM = CType(objRefVM.Copy, VirtualMachine)
                        'vm as host
                        If (Not String.IsNullOrEmpty(objRefVM.VMVirtualEnvironment.ServerAddress)) Then
                            If strConnectedID <> objRefVM.VMVirtualEnvironment.DisplayName Then
                                If objRefVM.VMVirtualEnvironment.Username.Length = 0 Then
                                    'raise event to let frmMain fill the environment to Login
                                    RaiseEvent GetEnvironmentClass(objRefVM.VMVirtualEnvironment)
                                End If
                                If Not VMEnvironment.ConnectEnvironment(objRefVM.VMVirtualEnvironment) Then
                                    'if the environment can not be connect just continue with the next one
                                    Continue For
                                End If
                                strConnectedID = objRefVM.VMVirtualEnvironment.DisplayName
                            End If
                            ' An empty Identifier means the machine has no object in the
                            ' environment yet. A TaskIdentifier then points to a task whose state
                            ' decides what happens. An item with neither an Identifier nor a
                            ' TaskIdentifier keeps its stored entry.
                            If String.IsNullOrEmpty(objRefVM.Identifier) Then
                                If (Not String.IsNullOrEmpty(objRefVM.TaskIdentifier)) Then
                                    task = VMEnvironment.GetTaskStatus(objRefVM.TaskIdentifier, String.Empty, VEStructureTypes.None)
                                    Select Case task.State
                                        ' The failure is reported with the ErrorCreateVMWithName
                                        ' title and the task's message, and the task is cleared on
                                        ' the copy. The machine is still looked up: by name when
                                        ' the task has no entity identifier and the item has a
                                        ' name, otherwise by the entity identifier.
                                        ' CloneTaskFinish is then raised with whatever the lookup
                                        ' returned.
                                        Case TaskStatus.Error, TaskStatus.Cancelled
                                            Dim objException As New VEErrorDescription()
                                            objException.TitleFormat = "ErrorCreateVMWithName"
                                            objException.TitleFormatParams = New String() {objRefVM.Name}
                                            objException.ErrorMessage = task.ErrorMessage
                                            'send exception as percentage param 
                                            m_bgwLoader.ReportProgress(ProgressValues.LoadVeStructureException, objException)
                                            objVM.TaskIdentifier = String.Empty
                                            If task.EntityIdentifier.Length = 0 AndAlso Not String.IsNullOrEmpty(objRefVM.Name) Then
                                                objRefVM = VMEnvironment.GetVirtualMachineOrTemplateByName(objRefVM.Name, True)
                                            Else
                                                objRefVM = VMEnvironment.GetVirtualMachineOrTemplate(task.EntityIdentifier, True)
                                            End If
                                            RaiseEvent CloneTaskFinish(objRefVM, objVM.DBIndex, False)
                                        ' Uses the same lookup as the failure case, but
                                        ' CloneTaskFinish is raised only when a machine is found.
                                        Case TaskStatus.Success
                                            If task.EntityIdentifier.Length = 0 Then
                                                objRefVM = VMEnvironment.GetVirtualMachineOrTemplateByName(objRefVM.Name, True)
                                            Else
                                                objRefVM = VMEnvironment.GetVirtualMachineOrTemplate(task.EntityIdentifier, True)
                                            End If
                                            If Not objRefVM Is Nothing Then
                                                RaiseEvent CloneTaskFinish(objRefVM, objVM.DBIndex, False)
                                            End If
                                        ' ErrorHandled, like any state not listed, yields Nothing,
                                        ' which turns the entry into a placeholder below.
                                        ' ErrorHandled also clears the task on the copy, so the
                                        ' placeholder carries no task.
                                        Case TaskStatus.ErrorHandled
                                            objVM.TaskIdentifier = String.Empty
                                            objRefVM = Nothing
                                        ' While the task is waiting or running, objRefVM stays the
                                        ' stored dictionary entry itself, so the merge below
                                        ' leaves it as it is.
                                        Case TaskStatus.Waiting, TaskStatus.Running
                                            'do nothing 
                                        Case Else
                                            'NONE
                                            objRefVM = Nothing
                                    End Select
                                End If
                            Else
                                ' Existing machines are fetched again by their key. The stored
                                ' AllProperties value is passed as the second argument, where the
                                ' other lookups pass True.
                                objRefVM = VMEnvironment.GetVirtualMachineOrTemplate(strKey, objRefVM.AllProperties)
                            End If

                            If m_bgwLoader.CancellationPending Then
                                'user cancelled working thread 
                                If m_bCanceledByButton Then
                                    m_bgwLoader.ReportProgress(ProgressValues.BackgroundworkerCancelledByButton)
                                Else
                                    m_bgwLoader.ReportProgress(ProgressValues.BackgroundworkerCancelled)
                                End If
                                e.Cancel = True
                                'return 
                                Return
                            End If
                            ' Nothing means the machine is gone or its task left nothing usable. A
                            ' placeholder is built from the stored copy with no Identifier and an
                            ' empty VirtualEnvironment, and moved to a key made from DBIndex in
                            ' decimal; for example, DBIndex 17 becomes key "17". Because the loop
                            ' runs over the ids array, this re-keying does not disturb it.
                            If objRefVM Is Nothing Then
                                objRefVM = CType(objVM.Clone, VirtualMachine)
                                objRefVM.Identifier = String.Empty
                                objRefVM.VMVirtualEnvironment = New VirtualEnvironment
                                If VEItems.ContainsKey(strKey) Then
                                    VEItems.Remove(strKey)
                                    'set member _VEItems
                                    VEItems.Add(objVM.DBIndex.ToString("d"), DirectCast(objRefVM.Clone, VirtualMachine))
                                End If
                            Else
                                'copy general APM settings from the old VM because they are not covered by VirtualizationEnvironment refresh
                                objRefVM.vName = objVM.vName
                                objRefVM.DBIndex = objVM.DBIndex
                                objRefVM.TaskIdentifier = objVM.TaskIdentifier
                                objRefVM.RoleAssigned = objVM.RoleAssigned
                                'Preserve HostIP in the system Information when IPAddresses are changed
                                If VEHelperClass.HasValidIPAdressesAndSubnets(objRefVM) AndAlso VEHelperClass.HasChangedIpAddressOrSubnetsOrGateways(objRefVM.NetworkAdapter, objVM.NetworkAdapter) Then
                                    ' raise event to validate ipaddress 
                                    RaiseEvent VmNetworkAdaptersRefreshed(objRefVM)
                                Else
                                    'set IP Addresses, SubnetMasks and DefaultGateways from list's item to current Virtualmachine for preserve assigned ip settings (while the refresh is activated)
                                    objRefVM.NetworkAdapter = objVM.NetworkAdapter
                                End If
                                ' The fetched values are merged into the existing dictionary entry
                                ' through TakeProperties instead of replacing it, so the entry
                                ' keeps its key.
                                VEItems(strKey).TakeProperties(objRefVM)
                            End If
                        End If
                    End If

                    If m_bgwLoader.CancellationPending Then
                        'user cancelled working thread 
                        If m_bCanceledByButton Then
                            m_bgwLoader.ReportProgress(ProgressValues.BackgroundworkerCancelledByButton)
                        Else
                            m_bgwLoader.ReportProgress(ProgressValues.BackgroundworkerCancelled)
                        End If
                        e.Cancel = True
                        'return 
                        Return
                    End If
                    'ChangeSelection of List by change node in tree
                    m_bgwLoader.ReportProgress(ProgressValues.IncreaseProgress, CObj(objRefVM))
                    ' After each report the current tree item is compared with the one captured at
                    ' the start. When the selection has changed, CancelledByTree makes
                    ' ProgressChanged clear the data rows. The run ends without setting e.Cancel,
                    ' so the Finally still reports Finished and no restart follows.
                    If m_clsTrItem.Id <> Parent.Id Then
                        m_bgwLoader.ReportProgress(ProgressValues.BackgroundworkerCancelledByTree)
                        Return
                    End If
                Next
            Catch ex As InvalidOperationException
                'user changes tree node while the Methods where runns,the worker must restart.
                m_bRestartWorker = True
            Catch ex As Exception
                ' Any other failure is reported without a title, so ProgressChanged logs the
                ' exception itself.
                If Not m_bgwLoader Is Nothing Then
                    Dim objException As New VEErrorDescription()
                    objException.Exception = ex
                    'send exception as percentage param 
                    m_bgwLoader.ReportProgress(ProgressValues.LoadVeStructureException, objException)
                End If
            Finally
                ' Finished is skipped on cancelled runs, so ProgressChanged does not regroup a
                ' grid that was only partly loaded.
                If Not m_bgwLoader.CancellationPending Then
                    Try
                        m_bgwLoader.ReportProgress(ProgressValues.BackgroundworkerFinished)
                    Catch ex As Exception
                        'do not handle error for restart 
                    End Try
                End If
            End Try

        End Sub

        'progresschange of list
        Private Sub m_bgwLoader_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)
            Dim IntCancelByTree As Integer

            ' The whole handler runs inside one Try whose Catch ignores every exception, so a
            ' failing grid update loses only that one report.
            Try
                ' ProgressPercentage carries a ProgressValues code rather than a percentage, and
                ' the payload travels in UserState. BackgroundWorker raises this event through the
                ' synchronization context captured when the run started, so grid changes here run
                ' on the thread that started the worker.
                Dim progressValue As ProgressValues = CType(e.ProgressPercentage, ProgressValues)
                Select Case progressValue
                    Case ProgressValues.BackgroundworkerStarted
                        'NEW WORKER BACKGROUNDTHREAD IS STARTED
                        'Set cursor
                        FlexVMs.Cursor = Cursors.AppStarting
                        'do not allow to update list
                        FlexVMs.Redraw = False
                        'set columnproperties while data load

                        'set columnProperties 
                        If m_lstDetails Is Nothing Then
                            ' The grid layout is rebuilt only for full loads, and a details-only
                            ' run keeps the existing columns and rows. The arguments are whether
                            ' ShowDetails is not hidden and whether a GroupTree column already
                            ' exists.
                            InitializeGrid(m_flxGrid, Not m_lstHiddenCols.Contains(GridCols.ShowDetails), m_flxGrid.Cols.Contains(GridCols.GroupTree.ToString))
                        End If
                        ' m_intParentCols is reset at each start. The Finished case uses it as the
                        ' number of Parent columns to sort and group by.
                        m_intParentCols = 0

                        m_objBottomToolbar.Visible = True
                        LockButtons()

                    Case ProgressValues.IncreaseProgressMax
                        m_objProgress.Value = 0
                        ' Value is reset first so the bar starts empty against the new Maximum
                        ' taken from UserState.
                        m_objProgress.Maximum = CInt(e.UserState)

                    ' Setting Rows.Count to Rows.Fixed drops every data row and keeps only the
                    ' header rows.
                    Case ProgressValues.BackgroundworkerCancelledByTree
                        'set the count of the grid to 0,
                        FlexVMs.Rows.Count = FlexVMs.Rows.Fixed

                    ' PerformStep advances the bar by its Step. If it throws, this report is
                    ' dropped without adding a row.
                    Case ProgressValues.IncreaseProgress, ProgressValues.IncreaseProgressAndAddItem
                        'increment progressbar value 
                        Try
                            'Set progressbar
                            m_objProgress.PerformStep()
                        Catch Ex As Exception
                            'progress not set, continue
                            Return
                        End Try

                        ' A report without a payload only moves the progress bar.
                        If e.UserState Is Nothing Then
                            Return
                        End If

                        Dim objItem As VirtualMachine = DirectCast(e.UserState, VirtualMachine)

                        ' Items without an Identifier are hidden when only templates or only
                        ' virtual machines are shown. Items with an Identifier must match the
                        ' shown type through IsTemplate.
                        If String.IsNullOrEmpty(objItem.Identifier) Then
                            If m_ShowTypes = ObjectTypes.Templates OrElse m_ShowTypes = ObjectTypes.VirtualMachines Then
                                Return
                            End If
                        Else
                            If m_ShowTypes = ObjectTypes.Templates AndAlso Not objItem.IsTemplate Then
                                Return
                            End If
                            If m_ShowTypes = ObjectTypes.VirtualMachines AndAlso objItem.IsTemplate Then
                                Return
                            End If
                        End If

                        ' On the infrastructure page only role-assigned items appear. OfflineVMs
                        ' then keeps only items without an Identifier, and OnlineVMs only items
                        ' with one; for example, a role-assigned item with Identifier "vm-7" shows
                        ' under OnlineVMs but not under OfflineVMs.
                        If IsInfrastructurePage Then
                            If Not objItem.RoleAssigned Then
                                Return
                            End If

                            If m_ShowTypes = ObjectTypes.OfflineVMs AndAlso Not String.IsNullOrEmpty(objItem.Identifier) Then
                                Return
                            End If

                            If m_ShowTypes = ObjectTypes.OnlineVMs AndAlso String.IsNullOrEmpty(objItem.Identifier) Then
                                Return
                            End If
                        End If

                        ' IncreaseProgressAndAddItem updates the row whose ID column equals the
                        ' item's Identifier, searching from the first data row. IncreaseProgress
                        ' always appends a new row.
                        If e.ProgressPercentage = ProgressValues.IncreaseProgressAndAddItem Then
                            'create new list entry
                            SetPropertiesInRow(FlexVMs.FindRow(DirectCast(e.UserState, VirtualMachine).Identifier, FlexVMs.Rows.Fixed, FlexVMs.Cols(GridCols.ID.ToString).Index, False), DirectCast(e.UserState, VirtualMachine))
                        Else
                            'create new list entry
                            Dim strItem As C1.Win.C1FlexGrid.Row = FlexVMs.Rows.Add
                            'set properties in list item

                            SetPropertiesInRow(strItem.Index, DirectCast(e.UserState, VirtualMachine))
                        End If

                        objItem = Nothing

                    Case ProgressValues.BackgroundworkerFinished
                        Try
                            'initialize variables
                            Dim strKey As String
                            Dim objID As String
                            With FlexVMs
                                'build and delete unneeded items
                                'List should contain all Items that exists in Environment
                                For i As Integer = .Rows.Fixed To .Rows.Count - 1
                                    ' Rows with a checkbox in the select column whose ID is no
                                    ' longer a VEItems key are matched to an entry by ObjectName,
                                    ' using a case-sensitive String.Compare. The first entry with
                                    ' that name is cloned under the row's ID and its old key is
                                    ' removed; for example, entry "vm-42" becomes "17" for row ID
                                    ' "17". The search exits before the dictionary changes, so the
                                    ' key enumeration is not disturbed.
                                    If .GetCellCheck(i, .Cols(GridCols.SelectCol.ToString).Index) <> C1.Win.C1FlexGrid.CheckEnum.None AndAlso Not VEItems.ContainsKey(.Item(i, GridCols.ID.ToString).ToString) Then
                                        objID = String.Empty
                                        For Each strKey In VEItems.Keys
                                            If String.Compare(VEItems(strKey).Name, .Item(i, GridCols.ObjectName.ToString).ToString) = 0 Then
                                                objID = strKey
                                                Exit For
                                            End If
                                        Next
                                        If Not String.IsNullOrEmpty(objID) Then
                                            VEItems.Add(.Item(i, GridCols.ID.ToString).ToString, DirectCast(VEItems(objID).Clone, VirtualMachine))
                                            VEItems.Remove(objID)
                                        End If
                                    End If
                                Next
                                'Set treecolumn to ObjectName
                                If .Cols.Contains(GridCols.GroupTree.ToString) Then
                                    ' Grouping is applied only to full loads on grids that have a
                                    ' GroupTree column.
                                    If m_lstDetails Is Nothing Then
                                        .Tree.Column = .Cols(GridCols.GroupTree.ToString).Index
                                        If m_intParentCols > 0 Then
                                            ' Sorting from the deepest Parent column back to the
                                            ' first, each time over the range Parent i to Parent
                                            ' n, orders rows by Parent1, then Parent2, and so on.
                                            ' With n = 2 it sorts Parent2 to Parent2, then Parent1
                                            ' to Parent2. Subtotal then inserts a node row at
                                            ' level i-1 for each change in Parent i, captioned
                                            ' with the group value through "{0}".
                                            For i As Integer = m_intParentCols To 1 Step -1
                                                .Sort(C1.Win.C1FlexGrid.SortFlags.Ascending, .Cols(GridCols.Parent.ToString & i.ToString()).Index, .Cols(GridCols.Parent.ToString & m_intParentCols.ToString()).Index)
                                            Next
                                            For i As Integer = 1 To m_intParentCols
                                                .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.None, i - 1, .Cols(GridCols.Parent.ToString & i.ToString()).Index, 0, "{0}")
                                            Next
                                        End If

                                        'remove all rows which are level children and not level parent and have not childs
                                        For i As Integer = .Rows.Count - 1 To .Rows.Fixed Step -1
                                            ' Walking backwards keeps the remaining indices valid
                                            ' while rows are removed. Rows with neither an
                                            ' ObjectName nor any GroupTree text are dropped.
                                            If .Item(i, GridCols.ObjectName.ToString) Is Nothing Then
                                                If .Item(i, GridCols.GroupTree.ToString) Is Nothing OrElse .Item(i, GridCols.GroupTree.ToString).ToString.Length = 0 Then
                                                    .Rows.Remove(i)
                                                End If
                                            End If
                                        Next
                                        .AutoSizeCol(.Cols(GridCols.GroupTree.ToString).Index)
                                    End If
                                End If
                            End With
                        Finally
                            ' This Finally restores the grid even if grouping throws: the toolbar
                            ' is hidden, the bar is emptied, and painting and the default cursor
                            ' come back.
                            m_objBottomToolbar.Visible = False
                            m_objProgress.Value = 0
                            FlexVMs.Redraw = True
                            FlexVMs.Cursor = Cursors.Default
                        End Try

                    Case ProgressValues.BackgroundworkerCancelled, ProgressValues.BackgroundworkerCancelledByButton
                        IntCancelByTree = e.ProgressPercentage

                    Case ProgressValues.LoadVeStructureException
                        ' on error show the user an error Dialog might be simplified by using an public exception Handler in frmMDI
                        If TypeOf (e.UserState) Is VEErrorDescription Then
                            'The user state contains an friiendly error description add information to logfile
                            Dim objException As VEErrorDescription = DirectCast(e.UserState, VEErrorDescription)
                            ' Only VEErrorDescription payloads are handled. TitleFormat is a
                            ' MainResources key, formatted with TitleFormatParams when they are
                            ' present. The entry is logged with ErrorMessage when one is set,
                            ' otherwise with the Exception, and nothing is logged when both are
                            ' empty.
                            Dim strError As String = String.Empty
                            If Not String.IsNullOrEmpty(objException.TitleFormat) Then
                                If Not objException.TitleFormatParams Is Nothing Then
                                    strError = String.Format(MainResources.GetString(objException.TitleFormat), objException.TitleFormatParams)
                                Else
                                    strError = MainResources.GetString(objException.TitleFormat)
                                End If
                            End If
                            If Not String.IsNullOrEmpty(objException.ErrorMessage) Then
                                vCCException.LogError(vCCExceptionType.GeneralException, GetExceptionSource, strError, objException.ErrorMessage, True)
                            ElseIf Not objException.Exception Is Nothing Then
                                vCCException.LogError(vCCExceptionType.GeneralException, objException.Exception, GetExceptionSource, strError, True)
                            End If
                        End If

                End Select

            Catch Ex As Exception

            End Try

        End Sub

        'worker of list ends
        Private Sub m_bgwLoader_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
            Dim m_bgwLoader As System.ComponentModel.BackgroundWorker = Nothing
            Try
                m_bgwLoader = DirectCast(sender, System.ComponentModel.BackgroundWorker)
                With m_bgwLoader
                    'remove eventhandler from WokerCLass
                    RemoveHandler .Disposed, AddressOf m_bgwLoader_Disposed
                    RemoveHandler .DoWork, AddressOf m_bgwLoader_DoWork
                    RemoveHandler .ProgressChanged, AddressOf m_bgwLoader_ProgressChanged
                    RemoveHandler .RunWorkerCompleted, AddressOf m_bgwLoader_RunWorkerCompleted
                End With

                ' RemoveEnvironmentHandler is raised on every completion, before any restart.
                RaiseEvent RemoveEnvironmentHandler()

                ' A cancelled run restarts only when m_bRestartCanceledWorker is set. A run that
                ' completed restarts only when DoWork set m_bRestartWorker after an
                ' InvalidOperationException. Both flags are cleared before LoadVMs is called.
                If e.Cancelled Then
                    'is this cancel by m_ShowType_setProperty?
                    If m_bRestartCanceledWorker Then
                        'then Start the worker with new filter
                        m_bRestartWorker = False
                        m_bRestartCanceledWorker = False
                        LoadVMs()
                    End If
                Else
                    If m_bRestartWorker Then
                        m_bRestartWorker = False
                        m_bRestartCanceledWorker = False
                        'Start the worker as before
                        LoadVMs()
                    End If
                End If

                ' Host lists, and host folders on vSphere5 environments, are sorted by ObjectName
                ' in ascending order after each run.
                If Not m_clsStruc Is Nothing Then
                    'hosts will be sorted by default
                    If m_clsStruc.MyType = VEStructureTypes.Host OrElse (m_clsVMEnv.MyType = VirtualEnvironmentType.vSphere5 AndAlso m_clsStruc.MyType = VEStructureTypes.HostFolder) Then
                        m_flxGrid.Sort(C1.Win.C1FlexGrid.SortFlags.Ascending, m_flxGrid.Cols(GridCols.ObjectName.ToString).Index)
                    End If
                End If

                LockUI()

                ' On the first completed run only, the saved grid properties for m_intPageID are
                ' applied. When they cannot be applied, the columns are auto-sized instead.
                If m_First Then
                    If Not FlexGridHelper.CustomizeFlexGridWithProperties(FlexVMs, m_intPageID) Then
                        m_flxGrid.AutoSizeCols()
                    End If
                    m_First = False
                End If

            Catch Ex As Exception
            Finally
                Try
                    ' The Finally clears m_lstDetails so the next run is a full load again. It
                    ' also resets both restart flags and the progress UI, and its empty Catch
                    ' blocks ignore any error.
                    m_lstDetails = Nothing
                    m_bRestartWorker = False
                    m_bRestartCanceledWorker = False
                    m_objBottomToolbar.Visible = False
                    m_objProgress.Value = 0
                    FlexVMs.Redraw = True
                    FlexVMs.Cursor = Cursors.Default
                Catch ex As Exception
                End Try
            End Try
        End Sub

        'One Environment task is completed, refresh it item (performance!)
        Private Sub m_clsVMEnv_CreateCloneVMTaskComplete(ByVal CreatedVM As VirtualMachine)
            Dim strKey As String
            Dim intRow As Integer
            Dim objVM As VirtualMachine

            'refresh only, if grid not disabled by previous request
            If Not (FlexVMs Is Nothing) Then
                If CreatedVM Is Nothing Then Return

                ' The stored entry is found from the created machine's name, and its grid row is
                ' found by that key in the ID column.
                strKey = GetListItemKeyByName(CreatedVM.Name)
                Try
                    'Search for existing Grid-Row by firendlyName
                    intRow = FlexVMs.FindRow(strKey,
                                             FlexVMs.Rows.Fixed,
                                             FlexVMs.Cols(GridCols.ID.ToString).Index,
                                             False)

                    'Only refrsh, if exist - else throw if adding new
                    If Not String.IsNullOrEmpty(strKey) Then
                        'Copy from item in VEItems
                        objVM = VEItems.Item(strKey)

                        ' The locally kept DBIndex, vName and RoleAssigned are carried from the
                        ' stored entry onto the created machine before CloneTaskFinish is raised.
                        CreatedVM.DBIndex = objVM.DBIndex
                        CreatedVM.vName = objVM.vName
                        CreatedVM.RoleAssigned = objVM.RoleAssigned

                        RaiseEvent CloneTaskFinish(CreatedVM, objVM.DBIndex, False)

                        objVM = Nothing
                        ' When the machine has an Identifier, the entry is re-keyed from the
                        ' name-based key to that Identifier and the row is redrawn. Otherwise the
                        ' stored entry has its Identifier and TaskIdentifier cleared and its row
                        ' is redrawn. Any exception here, for example from a missing key, is
                        ' ignored.
                        If Not String.IsNullOrEmpty(CreatedVM.Identifier) Then
                            VEItems.Remove(strKey)
                            'set member _VEItems
                            VEItems.Add(CreatedVM.Identifier, CreatedVM)
                            'set new item tag value
                            SetPropertiesInRow(intRow, CreatedVM)
                        Else
                            'if template when clone active progress is canceled
                            'get informations about state of vm
                            VEItems.Item(strKey).Identifier = String.Empty
                            VEItems.Item(strKey).TaskIdentifier = String.Empty
                            SetPropertiesInRow(intRow, VEItems.Item(strKey))
                        End If
                    End If

                Catch ex As Exception
                    'Just ignore (List inconsistency due to caching)
                End Try
            End If

        End Sub

        'vm create job is done
        Private Sub m_clsVMEnv_CreateVMTaskIdentifier(ByVal VirtualMachineName As String,
                                                      ByVal TaskIdentifier As String)
            Dim strKey As String
            Dim objVM As VirtualMachine

            If FlexVMs Is Nothing Then Return
            strKey = GetListItemKeyByName(VirtualMachineName)
            If Not String.IsNullOrEmpty(strKey) Then
                'Copy from item in _VEItems
                objVM = VEItems.Item(strKey)
                objVM.TaskIdentifier = TaskIdentifier
                RaiseEvent VMCreated(objVM.VMVirtualEnvironment, TaskIdentifier, objVM.DBIndex)
                objVM = Nothing
                CreateWizard.ExecuteJobs(VEItems.Item(strKey))
                'set new item tag value
                SetPropertiesInRow(FlexVMs.FindRow(strKey,
                                                   FlexVMs.Rows.Fixed,
                                                   FlexVMs.Cols(GridCols.ID.ToString).Index,
                                                   False), VEItems.Item(strKey))

            End If
        End Sub

        'Remove a Child from list
        Private Sub m_clsVMEnv_HostChildDeleted(ByVal Identifier As String)
            'refresh only, if grid not disabled by previous request
            If String.IsNullOrEmpty(Identifier) Then Return
            If FlexVMs Is Nothing Then Return
            Try
                ' On the infrastructure page the row is kept. Elsewhere the row is removed when
                ' FindRow returns a row at or after the fixed rows.
                If Not IsInfrastructurePage Then
                    'Search for existing Grid-Row by firendlyName
                    Dim intRow As Integer = FlexVMs.FindRow(Identifier,
                                                            FlexVMs.Rows.Fixed,
                                                            FlexVMs.Cols(GridCols.ID.ToString).Index,
                                                            False)
                    If intRow >= FlexVMs.Rows.Fixed Then
                        'Remove from List
                        FlexVMs.Rows.Remove(intRow)
                        'force update
                        FlexVMs.Refresh()
                    End If
                End If

                'Delete from _VEITEMS
                If VEItems.ContainsKey(Identifier) Then
                    ' The stub keeps only DBIndex, vName and RoleAssigned. On the infrastructure
                    ' page it replaces the deleted machine under its DBIndex key (DBIndex 5
                    ' becomes "5") and redraws the row still found by the old Identifier, so the
                    ' item stays listed without environment data.
                    Dim objVm As New VirtualMachine
                    objVm.DBIndex = VEItems.Item(Identifier).DBIndex
                    objVm.vName = VEItems.Item(Identifier).vName
                    objVm.RoleAssigned = VEItems.Item(Identifier).RoleAssigned
                    ' remove Item from _VEItems
                    VEItems.Remove(Identifier)
                    If IsInfrastructurePage Then
                        VEItems.Add(objVm.DBIndex.ToString("d"), objVm)
                        SetPropertiesInRow(FlexVMs.FindRow(Identifier,
                                                   FlexVMs.Rows.Fixed,
                                                   FlexVMs.Cols(GridCols.ID.ToString).Index,
                                                   False), objVm)
                    End If
                End If
            Catch ex As Exception
                'Just ignore (List inconsistency due to caching)
            End Try

        End Sub

#End Region

    End Class

End Namespace
