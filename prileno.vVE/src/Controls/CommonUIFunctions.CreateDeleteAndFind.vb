' Runs the main-menu actions that create, clone, delete and find the virtual machines listed in
' the FlexVMs grid. Each create path follows the same steps. It takes the selected grid items and
' resolves a VirtualEnvironment for them. It then connects through
' VMEnvironment.ConnectEnvironment, first raising GetEnvironmentClass when the environment has no
' user name. Finally it passes per-VM properties through the shared CreateWizard to
' VMEnvironment.CloneVM or CreateVM. Those properties come from CreatePropertiesList or
' ClonePropertiesList, keyed by DBIndex, or from the wizard's Properties4Clone and
' Properties4Create. The handlers redraw affected rows with SetPropertiesInRow, and the create and
' delete handlers reset the toolbar and cursor in Finally blocks.
#Region " Imports "

Imports System.IO
Imports System.Text
Imports C1.Win.C1FlexGrid
Imports prileno.vCCCommonLib.CommonLib
Imports prileno.vCCAPI
Imports prileno.vCCAPI.Common
Imports prileno.vCCAPI.Helper
Imports prileno.vCCAPI.Modules
Imports prileno.vCCAPI.Resources
Imports prileno.vDeployCommonLib.Common
Imports prileno.vCCCommonLib.ExceptionHandler
Imports prileno.vWinCommonLib.CommonControls
Imports prileno.WinCommonLib.Networking
Imports prileno.vSIT
Imports prileno.vVE.Dialogs

#End Region

Namespace Controls

    Partial Friend Class CommonUIFunctions
        Implements IDisposable

#Region " Member variables "


#End Region

#Region " Methods - Main Menu "

        ''' <summary>
        ''' Create one or more virtual machines with a given configuration 
        ''' </summary>
        ''' <param name="sender">The source of the event</param>
        ''' <param name="e">Describes this event</param>
        ''' <remarks></remarks>
        Friend Sub CreateDirectly_Click(ByVal sender As Object, ByVal e As EventArgs)

            ' The outer Try logs any exception that escapes the per-VM handling as ErrorCreateVM.
            ' Its Finally block also runs on the early Return statements below, so the toolbar and
            ' cursor are always restored.
            Try

                Me.FlexVMs.Cursor = Cursors.WaitCursor

                ' Only selected virtual machines are collected here, not templates. Each one is
                ' processed once in the loop below.
                Dim lstSelectedVMs As List(Of VirtualMachine) = GetSelectedItems(ObjectTypes.VirtualMachine, True)

                ' With nothing selected there is nothing to create or redraw, and the Finally
                ' block still resets the cursor.
                If lstSelectedVMs.Count = 0 Then Return

                ' When the confirmation returns False, nothing is created. Each selected row is
                ' only redrawn from VEItems so the grid shows its stored state again.
                Dim blnIsShowMessage As Boolean = VEHelperClass.ReallyExecuteFunction(MainResources.GetString("CreateDirectly"))

                If Not blnIsShowMessage Then

                    For Each VM As VirtualMachine In lstSelectedVMs
                        ' FindRow searches the ID column, starting below the fixed header rows,
                        ' for the DBIndex text. VEItems is keyed by the same decimal text, so a VM
                        ' with DBIndex 42 matches the row and the entry both keyed "42".
                        SetPropertiesInRow(FlexVMs.FindRow(VM.DBIndex.ToString, FlexVMs.Rows.Fixed, FlexVMs.Cols(GridCols.ID.ToString).Index, False), VEItems(VM.DBIndex.ToString("d")))
                    Next

                    Return

                End If

                ' VE holds the environment that is currently connected and is carried across loop
                ' iterations. Consecutive VMs on the same server reuse one connection, so three
                ' VMs on one server connect only once.
                Dim VE As VirtualEnvironment = Nothing

                ' define strings for storing error result

                Dim sbVMsWithoutHost As New System.Text.StringBuilder()
                ' Each builder collects the names of VMs that ended in one CloneCreateResults
                ' value. After the loop, each failure kind is shown in a single message box
                ' listing all affected VMs, instead of one box per VM.
                Dim sbCreateAndDeleteFailed As New System.Text.StringBuilder()
                Dim sbCloneFailedForAll As New System.Text.StringBuilder()
                Dim sbSourceFailed As New System.Text.StringBuilder()
                Dim sbNewVMCreated As New System.Text.StringBuilder()

                ' define other variables

                Dim sbErrorSelectTemplate As New System.Text.StringBuilder()
                ' blnStop marks the current VM as skipped. It is reset at the start of every
                ' iteration, so one skipped VM never blocks the next one.
                Dim blnStop As Boolean

                For Each VM As VirtualMachine In lstSelectedVMs

                    blnStop = False

                    Dim blnClone As Boolean = False

                    Dim ctp As CreatePropertiesToCommit = Nothing
                    Dim ptc As PropertiesToCommit = Nothing

                    ' Create-from-template properties are checked first. A VM with entries in both
                    ' lists is therefore created, not cloned.
                    If CreatePropertiesList.ContainsKey(VM.DBIndex) Then

                        ' Props to create from template
                        ctp = CreatePropertiesList.Item(VM.DBIndex)

                        ' Notice: As long as each dropdown list creates its own temporary environment-object
                        ' each environment has a unique id. 
                        ' For this reason we have to find the correct environment through servername.

                        If VM.VMVirtualEnvironment Is Nothing OrElse String.IsNullOrEmpty(VM.VMVirtualEnvironment.ServerAddress) Then
                            ' If the stored EnvironmentID is not in EnvironmentList, the VM keeps
                            ' no environment and is reported as having no host in the connection
                            ' check below.
                            If EnvironmentList.ContainsKey(ctp.EnvironmentID) Then
                                VM.VMVirtualEnvironment = EnvironmentList.Item(ctp.EnvironmentID)
                            End If
                        End If


                        ' vName is the fallback whenever no explicit name was set, so later log
                        ' entries and messages always have a name.
                        If String.IsNullOrEmpty(VM.Name) Then VM.Name = VM.vName

                    ElseIf Me.ClonePropertiesList.ContainsKey(VM.DBIndex) AndAlso Not String.IsNullOrEmpty(Me.ClonePropertiesList.Item(VM.DBIndex).Environment.Identifier) Then

                        ' props to clone

                        ptc = Me.ClonePropertiesList.Item(VM.DBIndex)
                        ' blnClone is set only together with ptc, which the clone branch below
                        ' relies on.
                        blnClone = True

                        If VM.VMVirtualEnvironment Is Nothing OrElse String.IsNullOrEmpty(VM.VMVirtualEnvironment.ServerAddress) Then
                            ' The clone properties hold the environment identifier as text, and
                            ' Convert.ToInt32 turns it into the integer key of EnvironmentList. A
                            ' non-numeric identifier throws here, outside the per-VM Try, so it
                            ' ends the whole loop through the outer Catch.
                            If EnvironmentList.ContainsKey(Convert.ToInt32(ptc.Environment.Identifier)) Then
                                VM.VMVirtualEnvironment = EnvironmentList.Item(Convert.ToInt32(ptc.Environment.Identifier))
                            End If
                        End If

                        If String.IsNullOrEmpty(VM.Name) Then VM.Name = VM.vName

                    Else
                        ' missing properties
                        sbVMsWithoutHost.AppendLine(VM.vName)
                        ' A VM with neither create nor clone properties is listed with the VMs
                        ' lacking a host and is skipped.
                        blnStop = True
                    End If


                    ' connect environment
                    If Not blnStop Then

                        ' check if a hostsystem is selected and try to connect to vCenter
                        If VM.VMVirtualEnvironment Is Nothing OrElse VM.VMVirtualEnvironment.ServerAddress.Length = 0 Then
                            ' An environment that exists but has an empty server address is
                            ' treated the same as a missing environment.
                            sbVMsWithoutHost.AppendLine(VM.vName)
                            blnStop = True

                        Else
                            ' String.Compare is case-sensitive, so two addresses that differ only
                            ' in letter case also cause a reconnect.
                            If (VE Is Nothing OrElse String.Compare(VE.ServerAddress, VM.VMVirtualEnvironment.ServerAddress) <> 0) Then

                                ' The connection and any credentials are applied to the result of
                                ' Copy, not to the VM's own environment object.
                                VE = VM.VMVirtualEnvironment.Copy

                                If VE.Username.Length = 0 Then
                                    ' Raising GetEnvironmentClass lets a handler fill in the
                                    ' credentials before connecting when none are stored.
                                    RaiseEvent GetEnvironmentClass(VE)
                                End If

                                ' When the connection fails, VE is reset to Nothing. The next VM
                                ' then tries to connect again even if it uses the same server.
                                If Not VMEnvironment.ConnectEnvironment(VE) Then
                                    sbVMsWithoutHost.AppendLine(VM.vName)
                                    blnStop = True
                                    VE = Nothing
                                End If
                            End If

                        End If

                    End If


                    If Not blnStop Then

                        ' This inner Try isolates each VM, so an exception is logged with that
                        ' VM's name and the loop goes on with the next machine.
                        Try

                            Dim strIdentifier As String
                            Dim lvParameters As CloneCreateResults

                            If blnClone AndAlso ptc IsNot Nothing Then

                                ' clone virtual machine

                                ' setting the virtual machine's name
                                If String.IsNullOrEmpty(ptc.VMName) Then ptc.VMName = VM.vName

                                ' The parent tree node and Start must be set before
                                ' AddAndValidateNetworkSettings, which works on the wizard's
                                ' current state.
                                Me.CreateWizard.ParentTreenodeItem = TreenodeItems(VM.DBIndex)
                                CreateWizard.Start(VMEnvironment)
                                ' The result starts as UnknownError. If network validation fails,
                                ' CloneVM is never called and the result falls into Case Else with
                                ' no message.
                                lvParameters = CloneCreateResults.UnknownError

                                ' initializing the CreateWizard
                                If Me.CreateWizard.AddAndValidateNetworkSettings(ptc, True) Then lvParameters = VMEnvironment.CloneVM(ptc, strIdentifier)
                                ' Each failure result adds the VM name to its own builder. Only
                                ' Successful triggers the follow-up bookkeeping.
                                Select Case lvParameters

                                    Case CloneCreateResults.SourceFailed : sbSourceFailed.AppendLine(VM.vName)
                                    Case CloneCreateResults.NewVMCreated : sbNewVMCreated.AppendLine(VM.vName)
                                    Case CloneCreateResults.CreateAndDeleteFailed : sbCreateAndDeleteFailed.AppendLine(VM.vName)
                                    Case CloneCreateResults.CloneFailedForAll : sbCloneFailedForAll.AppendLine(VM.vName)
                                    Case CloneCreateResults.VirtualDiskExists : sbErrorSelectTemplate.AppendLine(VM.vName)
                                    Case CloneCreateResults.Successful


                                        ' The change log detail is pipe-separated as VM name,
                                        ' server address and host name, for example
                                        ' "web01|<server>|<host>".
                                        ChangeLogAccessor.ChangeLog.InsertChangeLog(VM.DBIndex, TopicTypes.VirtualMachine, GetModuleType, ChangeLogActions.Create, "VMCreated", VM.Name & "|" & VE.ServerAddress & "|" & ptc.Host.Name)

                                        ' VMCreated passes on the task identifier returned by
                                        ' CloneVM, so listeners can follow the clone task.
                                        RaiseEvent VMCreated(VE, strIdentifier, VM.DBIndex)

                                        ' The grid item receives its own clone of the connected
                                        ' environment and the task identifier, so the row drawn at
                                        ' the end of the iteration shows the new state.
                                        VEItems.Item(VM.DBIndex.ToString).VMVirtualEnvironment = DirectCast(VE.Clone(), VirtualEnvironment)
                                        VEItems.Item(VM.DBIndex.ToString).TaskIdentifier = strIdentifier


                                        ' The reporting history and command entries are keyed by
                                        ' the VM name and by the name of the source machine item
                                        ' in the clone properties.
                                        vCCCommonLib.Reporting.ReportingAccessor.Report.UpdateHistoryValue(VM.Name)
                                        vCCCommonLib.Reporting.ReportingAccessor.Report.InsertPreviewCommand(VM.DBIndex, ptc.VirtualMachineItem.Name, 16000, ptc.VirtualMachineItem.Name, Now.ToUniversalTime)
                                        vCCCommonLib.Reporting.ReportingAccessor.Report.UpdateCommand(VM.Name, ptc.VirtualMachineItem.Name, 1, 16000, 0, "", Now.ToUniversalTime, 1, 5)

                                        'delete alarms and preview entry for VM
                                        vCCCommonLib.Reporting.ReportingAccessor.Report.DeleteAlert(VM.DBIndex)
                                        ' The alert for this DBIndex is deleted first and then
                                        ' inserted again, so only one fresh alert entry remains.
                                        vCCCommonLib.Reporting.ReportingAccessor.Report.InsertAlert(VM.DBIndex)

                                        ' preview command aktualisieren
                                        vDeployCommonLib.Common.CommonLib.FillReportingTabpage(VM.Name, VM.DBIndex)

                                        'virtuelle Maschine neu laden für Anforderungen in schreibend
                                        Dim scope() As String = {CStr(1)}
                                        ' The extension call receives a single-element scope array
                                        ' holding the text "1".
                                        ExtensionAccessor.Extensions.SetDataItemExtensions(VM.DBIndex, 1006, scope)

                                    ' UnknownError and any other result are left without a message
                                    ' or bookkeeping.
                                    Case Else

                                End Select

                            ElseIf ctp IsNot Nothing Then

                                ' CREATION - using template


                                Dim ctlWizard As CreateVMWizard = Me.CreateWizard

                                ' Making the parent form the owner keeps the wizard's windows
                                ' attached to the main window.
                                If Me.UIControl IsNot Nothing AndAlso Me.UIControl.ParentForm IsNot Nothing Then
                                    ctlWizard.Owner = Me.UIControl.ParentForm
                                End If

                                ' After Start, CurrentEnvironment is set to the already connected
                                ' VE so the wizard does not connect or ask for credentials again.
                                ctlWizard.Start(VMEnvironment)

                                ' instead asking for permissions again
                                ctlWizard.CurrentEnvironment = VE


                                If String.IsNullOrEmpty(ctp.VMName) Then ctp.VMName = VM.vName

                                ' Each adapter option that wants a MAC address but has none takes
                                ' the MAC of the saved adapter at the same position in key order.
                                ' For example, the third option (index 2) takes the MAC of the
                                ' third saved adapter, and if only two adapters are saved it stays
                                ' empty.
                                If ctp.Networks IsNot Nothing Then
                                    Dim intNetAdapt As Integer = 0
                                    ctlWizard.ParentTreenodeItem = TreenodeItems(VM.DBIndex)
                                    Dim sltNetworks As SortedList(Of Integer, NetworkAdapter) = ctlWizard.GetSavedNetworkAdapter
                                    For Each netAdapt As NetworkAdapterOptions In ctp.Networks.Values
                                        If netAdapt.UseMACAddress Then
                                            If String.IsNullOrEmpty(netAdapt.MACAddress) Then
                                                If sltNetworks.Count > intNetAdapt Then
                                                    netAdapt.MACAddress = sltNetworks.Item(sltNetworks.Keys.Item(intNetAdapt)).MACAddress
                                                End If
                                            End If
                                        End If
                                        ' The counter advances for every adapter option, not only
                                        ' for the filled ones, so positions stay matched with the
                                        ' saved adapter list.
                                        intNetAdapt += 1
                                    Next netAdapt
                                End If


                                ' Jobs are registered under the VM name before CreateVM starts the
                                ' creation with the same properties object.
                                ctlWizard.InsertJobs(ctp.VMName, ctp)
                                ctlWizard = Nothing

                                VMEnvironment.CreateVM(ctp)


                            End If

                        Catch ex As Exception

                            vCCException.LogError(vCCExceptionType.ValidationRoutine, ex, Me.GetExceptionSource, String.Format(Me.MainResources.GetString("ErrorCreateVMWithName"), VM.Name), True)

                        End Try

                    End If

                    ' The row is redrawn for every VM, whether it was skipped, failed or
                    ' succeeded.
                    SetPropertiesInRow(FlexVMs.FindRow(VM.DBIndex.ToString, FlexVMs.Rows.Fixed, FlexVMs.Cols(GridCols.ID.ToString).Index, False), VEItems(VM.DBIndex.ToString("d")))

                Next

                ' All VMs that were skipped for missing properties, missing host or failed
                ' connection appear together in one message.
                If sbVMsWithoutHost.Length > 0 Then
                    MessageBox.Show(MainResources.GetString("ErrorWrongCreateConfiguration") & Environment.NewLine & sbVMsWithoutHost.ToString, Me.MainResources.GetString("CreateDirectly"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If

                'handle error message result from enum
                If sbSourceFailed.Length > 0 Then MessageBox.Show(String.Format(Me.MainResources.GetString("ErrorCreateCloneVM"), MainResources.GetString(CloneCreateResults.SourceFailed.ToString)) & Environment.NewLine & sbSourceFailed.ToString, Me.MainResources.GetString("CreateDirectly"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' Each remaining message uses the ErrorCreateCloneVM format, filled with the
                ' resource string named after the matching enum value, followed by the list of VM
                ' names.
                If sbNewVMCreated.Length > 0 Then MessageBox.Show(String.Format(Me.MainResources.GetString("ErrorCreateCloneVM"), MainResources.GetString(CloneCreateResults.NewVMCreated.ToString)) & Environment.NewLine & sbNewVMCreated.ToString, Me.MainResources.GetString("CreateDirectly"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                If sbCreateAndDeleteFailed.Length > 0 Then MessageBox.Show(String.Format(Me.MainResources.GetString("ErrorCreateCloneVM"), MainResources.GetString(CloneCreateResults.CreateAndDeleteFailed.ToString)) & Environment.NewLine & sbCreateAndDeleteFailed.ToString, Me.MainResources.GetString("CreateDirectly"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                If sbCloneFailedForAll.Length > 0 Then MessageBox.Show(String.Format(Me.MainResources.GetString("ErrorCreateCloneVM"), MainResources.GetString(CloneCreateResults.CloneFailedForAll.ToString)) & Environment.NewLine & sbCloneFailedForAll.ToString, Me.MainResources.GetString("CreateDirectly"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                If sbErrorSelectTemplate.Length > 0 Then MessageBox.Show(String.Format(Me.MainResources.GetString("ErrorCreateCloneVM"), MainResources.GetString(CloneCreateResults.VirtualDiskExists.ToString)) & Environment.NewLine & sbErrorSelectTemplate.ToString, Me.MainResources.GetString("CreateDirectly"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            Catch ex As Exception
                vCCException.LogError(vCCExceptionType.ValidationRoutine, ex, Me.GetExceptionSource, Me.MainResources.GetString("ErrorCreateVM"), True)

            Finally

                ' The Finally block runs after success, after the early returns and after a logged
                ' exception alike.
                SetToolbar()

                Me.FlexVMs.Cursor = Cursors.Default

            End Try

        End Sub

        ''' <summary>
        ''' Clone one or more virtual machines into a directly configured VM
        ''' </summary>
        ''' <param name="sender">The source of the event</param>
        ''' <param name="e">Describes this event</param>
        ''' <remarks>Please observe that clone and create cannot be done simultaneously. While clone may be executed directly
        ''' the MAC address which is derived from the IP settings and needed for ESX host's network settings is identical for
        ''' cloned systems. Therefore the parameters are edited beforehand.</remarks>
        Friend Sub CreateDirectlyByClone_Click(ByVal sender As Object, ByVal e As System.EventArgs)

            ' The list is declared outside the Try so the Finally block can redraw the rows even
            ' when an exception occurs.
            Dim lstSelectedVMs As List(Of VirtualMachine) = Nothing

            Try

                lstSelectedVMs = GetSelectedItems(ObjectTypes.VirtualMachine, True)

                If lstSelectedVMs.Count = 0 Then Return

                ' With more than one VM selected, the wizard works in grid mode and each clone
                ' takes its own VM's name instead of the name entered in the wizard.
                Dim blnFromFlexgrid As Boolean = lstSelectedVMs.Count > 1

                ' setting wizard up for cloning machines

                Dim ctlWizard As CreateVMWizard = Me.CreateWizard

                If Me.UIControl IsNot Nothing AndAlso Me.UIControl.ParentForm IsNot Nothing Then
                    ctlWizard.Owner = Me.UIControl.ParentForm
                End If

                Me.FlexVMs.Cursor = Cursors.WaitCursor

                ' CurrentEnvironment is cleared before Start, so after GetProperties4CreateByClone
                ' a Nothing value means that no environment was chosen in this run.
                ctlWizard.CurrentEnvironment = Nothing
                ctlWizard.Start(VMEnvironment)

                ' In grid mode no single parent node applies, so the node is set for each VM
                ' inside the loop instead.
                If blnFromFlexgrid Then
                    ctlWizard.ParentTreenodeItem = Nothing
                Else
                    ctlWizard.ParentTreenodeItem = TreenodeItems(lstSelectedVMs(0).DBIndex)
                End If

                ' If the wizard returns False, no clone is made and only the Finally cleanup runs.
                If ctlWizard.GetProperties4CreateByClone(blnFromFlexgrid) Then

                    ' set environment property for virtual machine

                    Dim VE As VirtualEnvironment = Nothing

                    If ctlWizard.CurrentEnvironment IsNot Nothing Then
                        VE = ctlWizard.CurrentEnvironment
                    Else
                        ' Without an environment the method shows an error and returns; the
                        ' Finally block still redraws the rows.
                        MessageBox.Show(MainResources.GetString("ErrorVirtualEnvironmenNotSpecified"), ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Error), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return
                    End If

                    If VE.Username.Length = 0 Then
                        RaiseEvent GetEnvironmentClass(VE)
                    End If


                    Me.FlexVMs.Cursor = Cursors.WaitCursor

                    ' A failed connection returns without a message; the rows are still redrawn in
                    ' Finally.
                    If Not VMEnvironment.ConnectEnvironment(VE) Then

                        Return

                    Else

                        For Each VM As VirtualMachine In lstSelectedVMs
                            Dim strIdentifier As String = String.Empty

                            ' Clone() must be done here because
                            ' GetProperties4CloneByClone() may be executed several times
                            ' in loop. When done inside Clone() this would
                            ' add the same network card twice or more to the
                            ' clone.

                            Dim clnprop2Cln As PropertiesToCommit = ctlWizard.Properties4Clone.Copy

                            If String.IsNullOrEmpty(VM.Name) Then VM.Name = VM.vName

                            ' With a single selection, the name entered in the wizard stays in the
                            ' copied properties.
                            If blnFromFlexgrid Then
                                clnprop2Cln.VMName = VM.Name

                                ' Parent-Node is used for naming the objects
                                ' each name must be set separately from here
                                ' otherwise only the last name would be used
                                ' for every new clone
                                ctlWizard.ParentTreenodeItem = TreenodeItems.Item(VM.DBIndex)
                            End If

                            Dim lvParameters As CloneCreateResults = CloneCreateResults.UnknownError

                            ' Grid mode is passed on to the network validation. If validation
                            ' fails, CloneVM is not called and the result stays UnknownError.
                            If ctlWizard.AddAndValidateNetworkSettings(clnprop2Cln, blnFromFlexgrid) Then lvParameters = VMEnvironment.CloneVM(clnprop2Cln, strIdentifier)

                            ' Unlike CreateDirectly_Click, each failure is shown at once in its
                            ' own message box. VirtualDiskExists and UnknownError show nothing.
                            Select Case lvParameters

                                Case CloneCreateResults.NewVMCreated, CloneCreateResults.CloneFailedForAll, CloneCreateResults.CreateAndDeleteFailed, CloneCreateResults.SourceFailed

                                    ' error occured
                                    MessageBox.Show(MainResources.GetString(lvParameters.ToString), ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Error), MessageBoxButtons.OK, MessageBoxIcon.Error)

                                Case CloneCreateResults.Successful

                                    ChangeLogAccessor.ChangeLog.InsertChangeLog(VM.DBIndex, TopicTypes.VirtualMachine, GetModuleType, ChangeLogActions.Create, "VMCreated", VM.Name & "|" & VE.ServerAddress & "|" & clnprop2Cln.Host.Name)

                                    RaiseEvent VMCreated(VE, strIdentifier, VM.DBIndex)

                                    ' Each grid item receives its own Copy of the environment, not
                                    ' the shared VE object.
                                    VEItems.Item(VM.DBIndex.ToString).VMVirtualEnvironment = VE.Copy

                                    VEItems.Item(VM.DBIndex.ToString).TaskIdentifier = strIdentifier


                            End Select

                        Next

                    End If
                End If

                ctlWizard = Nothing

            Catch ex As Exception

                vCCException.LogError(vCCExceptionType.ValidationRoutine, ex, Me.GetExceptionSource, Me.MainResources.GetString("ErrorCreateVM"), True)

            Finally

                ' Rows are looked up by Identifier when one is set, and otherwise by the DBIndex
                ' text. The same key is used for VEItems.
                If lstSelectedVMs IsNot Nothing Then

                    For Each VM As VirtualMachine In lstSelectedVMs
                        If String.IsNullOrEmpty(VM.Identifier) Then
                            SetPropertiesInRow(FlexVMs.FindRow(VM.DBIndex.ToString, FlexVMs.Rows.Fixed, FlexVMs.Cols(GridCols.ID.ToString).Index, False), VEItems(VM.DBIndex.ToString))
                        Else
                            SetPropertiesInRow(FlexVMs.FindRow(VM.Identifier, FlexVMs.Rows.Fixed, FlexVMs.Cols(GridCols.ID.ToString).Index, False), VEItems(VM.Identifier))
                        End If

                    Next

                    ' Clearing the list empties the collection returned by GetSelectedItems once
                    ' the rows have been redrawn.
                    lstSelectedVMs.Clear()
                End If


                SetToolbar()

                Me.FlexVMs.Cursor = Cursors.Default

            End Try

        End Sub


        ''' <summary>
        ''' Create one or more virtual machines based on a template
        ''' </summary>
        ''' <param name="sender">The source of the event</param>
        ''' <param name="e">Describes this event</param>
        ''' <remarks></remarks>
        Friend Sub CreateNewConfig_Click(ByVal sender As Object, ByVal e As EventArgs)

            Dim lstSelectedVMs As List(Of VirtualMachine) = Nothing

            Try

                ' This handler works on selected templates, not on virtual machines.
                lstSelectedVMs = GetSelectedItems(ObjectTypes.Template, True)

                ' Unlike the other create handlers, this one also tolerates a Nothing result from
                ' GetSelectedItems.
                If lstSelectedVMs Is Nothing OrElse lstSelectedVMs.Count = 0 Then Return

                Dim blnFromFlexgrid As Boolean = lstSelectedVMs.Count > 1

                ' setting wizard up for creating virtual machines
                Dim ctlWizard As CreateVMWizard = Me.CreateWizard

                If Me.UIControl IsNot Nothing AndAlso Me.UIControl.ParentForm IsNot Nothing Then
                    ctlWizard.Owner = Me.UIControl.ParentForm
                End If

                ctlWizard.CurrentEnvironment = Nothing

                ctlWizard.Start(VMEnvironment)

                ' GetProperties4Create fills ctlWizard.Properties4Create, whose EnvironmentID
                ' selects the target environment below.
                If ctlWizard.GetProperties4Create(blnFromFlexgrid) Then

                    ' set environment property for virtual machine
                    Dim VE As VirtualEnvironment = EnvironmentList(ctlWizard.Properties4Create.EnvironmentID)

                    ' Credentials are requested only when the environment has no user name stored.
                    If VE.Username.Length = 0 Then
                        RaiseEvent GetEnvironmentClass(VE)
                    End If

                    Me.FlexVMs.Cursor = Cursors.WaitCursor

                    ' A failed connection ends the handler, and the Finally block redraws the
                    ' selected rows.
                    If Not VMEnvironment.ConnectEnvironment(VE) Then

                        Return

                    Else
                        ' creation finished
                        ' set properties and call CreateVM

                        ctlWizard.CurrentEnvironment = VE

                        ' create template
                        ctlWizard.SaveAsTemplate()

                        ' SaveAsTemplate runs once before this loop. The single shared
                        ' Properties4Create object is then updated and submitted for each VM in
                        ' turn. For example, with templates A and B selected, VMName becomes A's
                        ' vName and A is created, then the same happens for B.
                        For Each VM As VirtualMachine In lstSelectedVMs
                            Dim VMxxx As VirtualMachine = VEItems.Item(VM.DBIndex.ToString)
                            VMxxx.VMVirtualEnvironment = VE.Copy
                            ' With a single selection, the wizard's name is kept and written back
                            ' to the grid item as its Name.
                            If blnFromFlexgrid Then CreateWizard.Properties4Create.VMName = VMxxx.vName
                            VMxxx.Name = CreateWizard.Properties4Create.VMName

                            VMxxx = Nothing

                            ' Jobs are registered under the current VMName before CreateVM is
                            ' called with the same properties object.
                            ctlWizard.InsertJobs(ctlWizard.Properties4Create.VMName)

                            VMEnvironment.CreateVM(ctlWizard.Properties4Create)

                        Next

                    End If

                End If

                ctlWizard = Nothing


            Catch ex As Exception

                vCCException.LogError(vCCExceptionType.ValidationRoutine, ex, Me.GetExceptionSource, Me.MainResources.GetString("ErrorCreateVM"), True)

            Finally

                If lstSelectedVMs IsNot Nothing Then

                    For Each VM As VirtualMachine In lstSelectedVMs
                        If String.IsNullOrEmpty(VM.Identifier) Then
                            SetPropertiesInRow(FlexVMs.FindRow(VM.DBIndex.ToString, FlexVMs.Rows.Fixed, FlexVMs.Cols(GridCols.ID.ToString).Index, False), VEItems(VM.DBIndex.ToString))
                        Else
                            SetPropertiesInRow(FlexVMs.FindRow(VM.Identifier, FlexVMs.Rows.Fixed, FlexVMs.Cols(GridCols.ID.ToString).Index, False), VEItems(VM.Identifier))
                        End If

                    Next

                    lstSelectedVMs.Clear()

                End If

                SetToolbar()

                Me.FlexVMs.Cursor = Cursors.Default

            End Try

        End Sub

        ''' <summary>
        ''' Delete one or more selected virtual machines
        ''' </summary>
        ''' <param name="sender">The source of the event</param>
        ''' <param name="e">Describes this event</param>
        ''' <remarks></remarks>
        Friend Sub Delete_Click(ByVal sender As Object, ByVal e As EventArgs)

            ' The list stays unassigned if GetSelectedItems throws, which then goes straight to
            ' the Catch block.
            Dim lstVMsToDelete As List(Of VirtualMachine)

            Try

                Me.FlexVMs.Cursor = Cursors.WaitCursor

                ' Selection uses ObjectTypes.Template, the same as CreateNewConfig_Click.
                lstVMsToDelete = GetSelectedItems(ObjectTypes.Template, True)

                ' MessageBoxDefaultButton.Button2 makes No the default answer, so pressing Enter
                ' does not delete anything.
                Dim intResult As Integer = MessageBox.Show(MainResources.GetString("MessageConfirmDelete"), MainResources.GetString("TitleDeleteMessageBox"), MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button2)

                ' On No, the selected rows are redrawn from VEItems using Identifier as the key
                ' for both the row and the item.
                If intResult = DialogResult.No Then

                    For Each VM As VirtualMachine In lstVMsToDelete

                        SetPropertiesInRow(FlexVMs.FindRow(VM.Identifier, FlexVMs.Rows.Fixed, FlexVMs.Cols(GridCols.ID.ToString).Index, False), VEItems(VM.Identifier))

                    Next

                    Return

                End If


                ' The events and change log entries are written only when DeleteVMs reports
                ' success for the whole list.
                If VMEnvironment.DeleteVMs(lstVMsToDelete) Then

                    For Each VM As VirtualMachine In lstVMsToDelete
                        RaiseEvent VMDeleted(VM.DBIndex)
                        ' The change log entry is filed under the current tree node and
                        ' m_intTopic, not under the VM's DBIndex. It records the VM name and its
                        ' server address.
                        ChangeLogAccessor.ChangeLog.InsertChangeLog(CurrentTreeNodeItem.Id, m_intTopic, Me.GetModuleType, ChangeLogActions.Delete, "VMDeleted", VM.Name & "|" & VM.VMVirtualEnvironment.ServerAddress)
                    Next
                End If


                ' ReloadTabPage is raised whether the deletion succeeded or not, so the tab page
                ' is reloaded after any confirmed delete.
                RaiseEvent ReloadTabPage()

                lstVMsToDelete.Clear()

            Catch ex As Exception

                vCCException.LogError(vCCExceptionType.ValidationRoutine, ex, Me.GetExceptionSource, Me.MainResources.GetString("ErrorDeleteVM"), True)

            Finally

                SetToolbar()

                Me.FlexVMs.Cursor = Cursors.Default

            End Try

        End Sub


        ''' <summary>
        ''' Find a special machine
        ''' </summary>
        ''' <param name="sender">The source of the event</param>
        ''' <param name="e">Describes this event</param>
        ''' <remarks></remarks>
        Friend Sub Find_Click(ByVal sender As Object, ByVal e As EventArgs)

            Try

                ' Using disposes the search dialog when the block ends, including after the early
                ' Return.
                Using f As New SearchVMs
                    Dim dictVMList As Dictionary(Of String, VirtualMachine) = Me.VEItems

                    ' With no VMs or templates loaded, only an information message is shown and
                    ' the dialog is never opened.
                    If dictVMList.Count = 0 Then
                        MessageBox.Show(MainResources.GetString("MessageNoVMsOrTemplatesFound"), ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Information))
                        Return
                    End If

                    f.LoadVMs(VMEnvironment, String.Empty, MainResources, dictVMList)

                    f.ShowDialog()

                    If f.DialogResult = DialogResult.OK Then
                        With FlexVMs
                            ' The grid is searched for the chosen VM's Identifier in the ID
                            ' column. A result below Rows.Fixed, including not found, leaves the
                            ' selection unchanged.
                            Dim intRowPosition As Integer = .FindRow(f.GetSelectedVM.Identifier, .Rows.Fixed, .Cols(GridCols.ID.ToString).Index, False)
                            If intRowPosition >= .Rows.Fixed Then
                                ' Setting Row, TopRow and RowSel to the same index selects that
                                ' single row and scrolls it to the top of the grid.
                                .Row = intRowPosition
                                .TopRow = intRowPosition
                                .RowSel = intRowPosition
                            End If

                        End With
                    End If
                End Using


            Catch ex As Exception

            Finally

            End Try

        End Sub

#End Region

    End Class

End Namespace
