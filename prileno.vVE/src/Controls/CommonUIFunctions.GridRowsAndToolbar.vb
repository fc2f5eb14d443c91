' Fills the rows of the virtual machine grid, keeps the toolbar and context menu enablement
' matched to the checked rows, switches detail columns, and handles the assignment dialog and
' cancelling the background loader. SetPropertiesInRow writes each row's cells, status image and
' select check box. It also stores either the Identifier or the DBIndex in the ID column.
' SetToolbar later reads that ID back to look up each checked machine and derive which actions
' apply. Each grid edit reruns SetToolbar. The context menu is always copied from the toolbar
' last, so the toolbar decisions must be complete before that copy.
#Region "Imports"

Imports C1.Win.C1FlexGrid
Imports System.ComponentModel
Imports prileno.vvConnector.Connector
Imports prileno.vVE.Dialogs
Imports prileno.vVE.BusinessLogic
Imports prileno.vVE.Common.Common

Imports prileno.vVE.Common.Logging

#End Region ' Imports

Namespace Controls

Partial Friend Class CommonUIFunctions
	Implements IDisposable

#Region "Events"

	''' <summary>
	''' Raised with the dialog's assigned items only when the assignment dialog closes with OK; a
	''' cancel raises nothing.
	''' </summary>
	Friend Event SetAssignments As SetAssignmentsEventHandler

#End Region ' Events

#Region "Properties (Friend)"

#End Region ' Properties

#Region "Properties (Private)"

#Region "Images"

#End Region ' Images

#End Region ' Properties

#Region "Events Handlers"

	''' <summary>
	''' Any finished edit, such as ticking a select check box, changes the selection, so the
	''' enablement is recalculated from scratch.
	''' </summary>
	Private Sub flxVMs_AfterEdit(ByVal sender As Object, ByVal e As RowColEventArgs) Handles m_flxGrid.AfterEdit
		SetToolbar()
	End Sub

#End Region ' Event Handlers

#Region "UI Functions"

	''' <summary>
	''' Indexes below Rows.Fixed are ignored without error, so a failed FindRow result of -1 simply
	''' does nothing. The ID cell is written last; SetToolbar and the cancel path of
	''' AssignVMsTemplates_Click depend on it to find the machine again.
	''' </summary>
	Private Sub SetPropertiesInRow(ByVal RowIndex As Integer, ByVal VMObject As VirtualMachine)
		If RowIndex >= FlexVMs.Rows.Fixed Then
			Dim bSelectCol As Boolean
			Dim objVM As VirtualMachine = VMObject
			'if it is the infrastructure page you don't see the templates because they can't be assigned
			If IsInfrastructurePage = False Then
				' Sets RoleAssigned on the passed machine before the image and lock decisions
				' below read it, so outside the infrastructure page every row is treated as
				' assigned.
				objVM.RoleAssigned = True
			End If

			FlexVMs(RowIndex, GridCols.Name.ToString) = objVM.vName
			FlexVMs(RowIndex, GridCols.Description.ToString) = objVM.Description

			' An empty Identifier blanks the environment, host and object name cells; otherwise
			' they are filled from VMVirtualEnvironment and VMHost.
			If String.IsNullOrEmpty(objVM.Identifier) Then
				FlexVMs(RowIndex, GridCols.EnvironmentName.ToString) = String.Empty
				FlexVMs(RowIndex, GridCols.HostName.ToString) = String.Empty
				FlexVMs(RowIndex, GridCols.ObjectName.ToString) = String.Empty
			Else
				' With an empty DisplayName the ObjectName cell is not written and keeps whatever
				' value the row held before.
				If objVM.VMVirtualEnvironment.DisplayName.Length > 0 Then
					FlexVMs(RowIndex, GridCols.ObjectName.ToString) = objVM.Name
				End If
				FlexVMs(RowIndex, GridCols.EnvironmentName.ToString) = objVM.VMVirtualEnvironment.DisplayName
				FlexVMs(RowIndex, GridCols.HostName.ToString) = objVM.VMHost.Name

				SetFolderPath(RowIndex, objVM.VMHost.Name.Trim)
			End If
			FlexVMs(RowIndex, GridCols.GuestMemory.ToString) = objVM.GuestMemory.ToString
			FlexVMs(RowIndex, GridCols.vCPU.ToString) = objVM.vCPU.ToString

			Dim objVMCellRange As CellRange = FlexVMs.GetCellRange(RowIndex, FlexVMs.Cols(GridCols.PowerStatus.ToString).Index)

			' Decides the image and whether the check box is usable. For example, an assigned
			' non-template with no Identifier on the infrastructure page and no TaskIdentifier
			' gets the not-created image and is selectable only when UIIsLocked is True. With a
			' TaskIdentifier it gets the on-create image and is locked. On other pages the same
			' row gets no image but stays selectable.
			If objVM.RoleAssigned = True Then
				bSelectCol = True
				If objVM.IsTemplate = True Then
					objVMCellRange.Image = m_imgTemplate
				Else
					If String.IsNullOrEmpty(objVM.Identifier) Then
						If IsInfrastructurePage Then
							If String.IsNullOrEmpty(objVM.TaskIdentifier) Then
								bSelectCol = UIIsLocked
								objVMCellRange.Image = m_imgVMNotCreated
							Else
								bSelectCol = False
								objVMCellRange.Image = m_imgVMOnCreate
							End If
						Else
							objVMCellRange.Image = Nothing
						End If
					Else
						' Transitioning shares the On image, and Paused and Suspended share the
						' pause image; states not listed get no image.
						Select Case objVM.PowerStatus
							Case PowerState.On, PowerState.Transitioning
								objVMCellRange.Image = m_imgVMOn
							Case PowerState.Paused
								objVMCellRange.Image = m_imgVMPause
							Case PowerState.Suspended
								objVMCellRange.Image = m_imgVMPause
							Case PowerState.Off
								objVMCellRange.Image = m_imgVMOff
							Case PowerState.Unknown
								objVMCellRange.Image = m_imgVMError
							Case Else
								objVMCellRange.Image = Nothing
						End Select
					End If
				End If
			Else
				bSelectCol = False
				objVMCellRange.Image = m_imgRoleNotAssigned
			End If

			' Selectable rows are reset to Unchecked, so redrawing a row clears any earlier tick.
			' Locked rows only lose editing and get the locked style; their check state is left as
			' it was.
			If bSelectCol Then
				FlexVMs.SetCellCheck(RowIndex, FlexVMs.Cols(GridCols.SelectCol.ToString).Index, CheckEnum.Unchecked)
				FlexVMs.Rows(RowIndex).AllowEditing = True
				FlexVMs.SetCellStyle(RowIndex, FlexVMs.Cols(GridCols.SelectCol.ToString).Index, FlexVMs.Styles(GridStyles.SelectCol.ToString))
			Else
				FlexVMs.Rows(RowIndex).AllowEditing = False
				FlexVMs.SetCellStyle(RowIndex, FlexVMs.Cols(GridCols.SelectCol.ToString).Index, FlexVMs.Styles(GridStyles.LockedCol.ToString))
			End If

			FlexVMs(RowIndex, GridCols.ProvisionedStorage.ToString) = objVM.ProvisionedStorage.ToString
			FlexVMs(RowIndex, GridCols.NotSharedStorage.ToString) = objVM.NotSharedStorage.ToString
			FlexVMs(RowIndex, GridCols.UsedStorage.ToString) = objVM.UsedStorage.ToString
			FlexVMs(RowIndex, GridCols.Memory.ToString) = objVM.Memory.ToString
			FlexVMs(RowIndex, GridCols.OSSystem.ToString) = objVM.OSSystemname

			' The resource key is "ToolsStatus" followed by the enum member name; invalid shows an
			' empty cell instead of a lookup.
			If objVM.ToolsStatus = VMToolsStatus.invalid Then
				FlexVMs(RowIndex, GridCols.ToolsStatus.ToString) = String.Empty
			Else
				FlexVMs(RowIndex, GridCols.ToolsStatus.ToString) = MainResources.GetString("ToolsStatus" & objVM.ToolsStatus.ToString)
			End If
			FlexVMs(RowIndex, GridCols.UsedCPUMhz.ToString) = objVM.UsedCPUMhz.ToString

			If String.IsNullOrEmpty(objVM.Identifier) Then
				FlexVMs(RowIndex, GridCols.ID.ToString) = objVM.DBIndex.ToString
			Else
				FlexVMs(RowIndex, GridCols.ID.ToString) = objVM.Identifier
			End If

			objVM = Nothing
		End If
	End Sub

	''' <summary>
	''' Touches only rows whose select cell already has a check state other than None, which
	''' includes non-editable rows that were given one earlier.
	''' </summary>
	Private Sub SetSelectStatus(ByVal NewStatus As CheckEnum)
		With FlexVMs
			For Each objRow As Row In .Rows
				If .GetCellCheck(objRow.Index, .Cols(GridCols.SelectCol.ToString).Index) <> CheckEnum.None Then
					.SetCellCheck(objRow.Index, .Cols(GridCols.SelectCol.ToString).Index, NewStatus)
				End If
			Next
		End With
	End Sub

	''' <summary>
	''' Works in four phases: disable every Actions item and power button; scan the checked rows
	''' into flags; enable items from those flags and then narrow them by role; finally mirror
	''' everything onto the context menu.
	''' </summary>
	Private Sub SetToolbar()
		Dim ClicVMEnvId As String = String.Empty
		Dim bEnvironmentFound As Boolean
		Dim objSelectedVM As VirtualMachine

		' These start True and any checked row that breaks them clears them, so they mean every
		' checked row; bVMIsTemplate, for instance, stays True only if each checked row is an
		' existing template.
		Dim bVMNotSelected As Boolean = True
		Dim bVMIsTemplate As Boolean = True
		Dim bTempIsVM As Boolean = True
		Dim bVMStructureAssigned As Boolean = True

		' These start False and become True if any checked existing machine has that power state.
		Dim bVMPoweredOn As Boolean = False
		Dim bVMHasErrors As Boolean = False
		Dim bVMPoweredOff As Boolean = False

		Dim bIsEqual As Boolean = True

		' Stays True only while no checked row is an existing machine and, on the infrastructure
		' page, every checked row is assigned and has no TaskIdentifier.
		Dim bIsCreateVMsAssignPossible As Boolean = True

		Dim objToolItem As ToolStripDropDownButton = CType(m_objToolbar.Items.Item("tsbAktionen"), ToolStripDropDownButton)
		Dim objContextItem As ToolStripMenuItem

		For Each objItem As ToolStripItem In objToolItem.DropDownItems
			If Not TypeOf objItem Is ToolStripSeparator Then
				objItem.Enabled = False
			End If
		Next

		m_objToolbar.Items.Item("tsbStart").Enabled = False
		m_objToolbar.Items.Item("tsbStop").Enabled = False
		m_objToolbar.Items.Item("tsbPause").Enabled = False
		m_objToolbar.Items.Item("tsbReset").Enabled = False

		objContextItem = CType(m_objContextMenu.Items.Item("tsmAktionen"), ToolStripMenuItem)

		With FlexVMs

			For Each objRow As Row In .Rows
				If .GetCellCheck(objRow.Index, .Cols(GridCols.SelectCol.ToString).Index) = CheckEnum.Checked Then
					bVMNotSelected = False

					' The ID cell holds either a VEItems key or a DBIndex, so a miss in VEItems
					' falls back to GetVMByDBIndex.
					If VEItems.ContainsKey(.Item(objRow.Index, GridCols.ID.ToString).ToString) Then
						objSelectedVM = VEItems.Item(.Item(objRow.Index, GridCols.ID.ToString).ToString)
					Else
						objSelectedVM = GetVMByDBIndex(.Item(objRow.Index, GridCols.ID.ToString).ToString)
					End If

					' The first existing machine's environment name becomes the reference; any
					' later one with a different name clears bIsEqual, which blocks clone and
					' convert actions.
					If String.IsNullOrEmpty(objSelectedVM.Identifier) = False Then
						If Not bEnvironmentFound Then
							ClicVMEnvId = objSelectedVM.VMVirtualEnvironment.DisplayName
							bEnvironmentFound = True
						End If

						If String.Compare(ClicVMEnvId, objSelectedVM.VMVirtualEnvironment.DisplayName) <> 0 Then
							bIsEqual = False
						End If

						If objSelectedVM.IsTemplate = True Then
							bTempIsVM = False
						Else
							bVMIsTemplate = False
						End If

						' Only On and Unknown are singled out, so Off, Paused, Suspended and
						' Transitioning all count as powered off here.
						Select Case objSelectedVM.PowerStatus
							Case PowerState.On
								bVMPoweredOn = True
							Case PowerState.Unknown
								bVMHasErrors = True
							Case Else
								bVMPoweredOff = True
						End Select
						bIsCreateVMsAssignPossible = False
					Else
						' A machine with no Identifier means the selection is not entirely
						' existing machines, so the structure, template and VM paths are all
						' closed.
						bVMStructureAssigned = False

						bVMIsTemplate = False
						bTempIsVM = False

						If IsInfrastructurePage And bIsCreateVMsAssignPossible Then
							bIsCreateVMsAssignPossible = objSelectedVM.RoleAssigned And String.IsNullOrEmpty(objSelectedVM.TaskIdentifier) And String.IsNullOrEmpty(objSelectedVM.Identifier)
						End If
					End If

				End If
			Next

		End With

		' With nothing checked, every path is closed, so only the defaults from the first phase
		' remain.
		If bVMNotSelected = True Then
			bTempIsVM = False
			bVMIsTemplate = False

			bIsCreateVMsAssignPossible = False

			bVMStructureAssigned = False
		End If

		' Reached only when every checked row is an existing machine. Clone also needs all of them
		' in one environment.
		If bVMStructureAssigned Then
			objToolItem.Enabled = True

			With objToolItem.DropDownItems
				.Item("tsbClone").Enabled = (UIIsLocked And bIsEqual)
				.Item("tsbLoadDetails").Enabled = True
				.Item("tsbDelete").Enabled = UIIsLocked
			End With

			' Remove assignment is offered when create or assign is not possible. When this block
			' is skipped, the button keeps its earlier state unless nothing is checked, as handled
			' below.
			If m_objToolbar.Items.ContainsKey("tsbRemoveAssignment") = True Then
				If bIsCreateVMsAssignPossible Then
					m_objToolbar.Items.Item("tsbRemoveAssignment").Enabled = False
				Else
					m_objToolbar.Items.Item("tsbRemoveAssignment").Enabled = UIIsLocked
				End If
				m_objContextMenu.Items.Item("tsmRemoveAssignment").Enabled = m_objToolbar.Items.Item("tsbRemoveAssignment").Enabled
			End If
		End If

		If m_objToolbar.Items.ContainsKey("tsbRemoveAssignment") = True Then
			If bVMNotSelected Then
				m_objToolbar.Items.Item("tsbRemoveAssignment").Enabled = False
			End If
			m_objContextMenu.Items.Item("tsmRemoveAssignment").Enabled = m_objToolbar.Items.Item("tsbRemoveAssignment").Enabled
		End If

		' An all-template selection never allows power or guest actions; it can only be converted
		' back when every template shares one environment.
		If bVMIsTemplate Then

			m_objToolbar.Items.Item("tsbStart").Enabled = False
			m_objToolbar.Items.Item("tsbStop").Enabled = False
			m_objToolbar.Items.Item("tsbPause").Enabled = False
			m_objToolbar.Items.Item("tsbReset").Enabled = False

			With objToolItem.DropDownItems
				.Item("tsbGuestShutdown").Enabled = False
				.Item("tsbGuestReboot").Enabled = False

			End With
			objToolItem.Enabled = True

			objToolItem.DropDownItems.Item("tsbConvertInVM").Enabled = (UIIsLocked And bIsEqual)

		End If

		' Mixed states disable most items. For example, one VM On and one Off in the same
		' environment leaves Start, Stop, Pause, Reset and the guest actions off. Migrate and
		' CloneToTemplate stay on when UIIsLocked is True. Repair needs every checked machine to
		' be Unknown.
		If bTempIsVM Then
			objToolItem.Enabled = True

			m_objToolbar.Items.Item("tsbStart").Enabled = (UIIsLocked And (bVMPoweredOff) And (bVMPoweredOn = False) And (bVMHasErrors = False))
			m_objToolbar.Items.Item("tsbStop").Enabled = (UIIsLocked And (bVMPoweredOn) And (bVMPoweredOff = False) And (bVMHasErrors = False))
			m_objToolbar.Items.Item("tsbPause").Enabled = (UIIsLocked And (bVMPoweredOn) And (bVMPoweredOff = False) And (bVMHasErrors = False))
			m_objToolbar.Items.Item("tsbReset").Enabled = (UIIsLocked And (bVMPoweredOn) And (bVMPoweredOff = False) And (bVMHasErrors = False))

			objToolItem.DropDownItems.Item("tsbGuestShutdown").Enabled = (UIIsLocked And (bVMPoweredOn) And (bVMPoweredOff = False) And (bVMHasErrors = False))
			objToolItem.DropDownItems.Item("tsbGuestReboot").Enabled = (UIIsLocked And (bVMPoweredOn) And (bVMPoweredOff = False) And (bVMHasErrors = False))

			objToolItem.DropDownItems.Item("tsbMigrate").Enabled = (UIIsLocked And (bVMHasErrors = False))

			objToolItem.DropDownItems.Item("tsbConvertInTemplate").Enabled = (UIIsLocked And (bVMPoweredOff) And (bVMPoweredOn = False) And (bVMHasErrors = False))

			objToolItem.DropDownItems.Item("tsbCloneToTemplate").Enabled = (UIIsLocked And bIsEqual And (bVMHasErrors = False))

			objToolItem.DropDownItems.Item("tsbRepairVM").Enabled = (UIIsLocked And (bVMHasErrors) And (bVMPoweredOn = False) And (bVMPoweredOff = False))

		End If

		' The CreateVMs button, its submenu items and the context menu counterpart are all set
		' from the same expression, so they never disagree.
		If m_objToolbar.Items.ContainsKey("tsbCreateVMs") Then
			m_objToolbar.Items("tsbCreateVMs").Enabled = (UIIsLocked And bIsCreateVMsAssignPossible)
			For Each obj As ToolStripItem In CType(m_objToolbar.Items.Item("tsbCreateVMs"), ToolStripDropDownItem).DropDownItems
				obj.Enabled = (UIIsLocked And bIsCreateVMsAssignPossible)
			Next
			m_objContextMenu.Items("tsmCreateVMs").Enabled = (UIIsLocked And bIsCreateVMsAssignPossible)
			For Each obj As ToolStripItem In CType(m_objContextMenu.Items("tsmCreateVMs"), ToolStripDropDownItem).DropDownItems
				obj.Enabled = (UIIsLocked And bIsCreateVMsAssignPossible)
			Next
		End If

		If m_objToolbar.Items.ContainsKey("tsbAssign") = True Then
			If bIsCreateVMsAssignPossible Then
				m_objToolbar.Items.Item("tsbAssign").Enabled = UIIsLocked
			Else
				m_objToolbar.Items.Item("tsbAssign").Enabled = False
			End If
			m_objContextMenu.Items("tsmAssign").Enabled = m_objToolbar.Items("tsbAssign").Enabled
		End If

		' Role restrictions apply only when UIIsLocked is True; without it, the expressions above
		' already kept these items disabled.
		If UIIsLocked = True Then
			If m_bOperator = False Then
				If m_objToolbar.Items.ContainsKey("tsbImportStructure") Then
					m_objToolbar.Items.Item("tsbImportStructure").Enabled = False
				End If

				m_objToolbar.Items.Item("tsbStart").Enabled = False
				m_objToolbar.Items.Item("tsbStop").Enabled = False
				m_objToolbar.Items.Item("tsbPause").Enabled = False
				m_objToolbar.Items.Item("tsbReset").Enabled = False

				With objToolItem.DropDownItems
					.Item("tsbGuestShutdown").Enabled = False
					.Item("tsbGuestReboot").Enabled = False
				End With
			End If

			If m_bAdministrator = False Then
				With objToolItem.DropDownItems
					.Item("tsbConvertInVM").Enabled = False
					.Item("tsbConvertInTemplate").Enabled = False

					.Item("tsbDelete").Enabled = False
					.Item("tsbRepairVM").Enabled = False
				End With

				' The name tsbCreateVM differs from tsbCreateVMs used above, so the ContainsKey
				' check decides independently whether this item is touched.
				If m_objToolbar.Items.ContainsKey("tsbCreateVM") Then
					m_objToolbar.Items("tsbCreateVM").Enabled = False
				End If
			End If
		End If

		' The context menu entries copy their toolbar twins, so any new action needs a pair of
		' items with matching keys, or the lookup by key fails.
		objContextItem.Enabled = objToolItem.Enabled

		m_objContextMenu.Items.Item("tsmStart").Enabled = m_objToolbar.Items.Item("tsbStart").Enabled
		m_objContextMenu.Items.Item("tsmStop").Enabled = m_objToolbar.Items.Item("tsbStop").Enabled
		m_objContextMenu.Items.Item("tsmPause").Enabled = m_objToolbar.Items.Item("tsbPause").Enabled
		m_objContextMenu.Items.Item("tsmReset").Enabled = m_objToolbar.Items.Item("tsbReset").Enabled

		objContextItem.DropDownItems.Item("tsmDelete").Enabled = objToolItem.DropDownItems.Item("tsbDelete").Enabled
		objContextItem.DropDownItems.Item("tsmGuestShutdown").Enabled = objToolItem.DropDownItems.Item("tsbGuestShutdown").Enabled
		objContextItem.DropDownItems.Item("tsmGuestReboot").Enabled = objToolItem.DropDownItems.Item("tsbGuestReboot").Enabled

		objContextItem.DropDownItems.Item("tsmConvertInVM").Enabled = objToolItem.DropDownItems.Item("tsbConvertInVM").Enabled
		objContextItem.DropDownItems.Item("tsmConvertInTemplate").Enabled = objToolItem.DropDownItems.Item("tsbConvertInTemplate").Enabled

		objContextItem.DropDownItems.Item("tsmMigrate").Enabled = objToolItem.DropDownItems.Item("tsbMigrate").Enabled

		objContextItem.DropDownItems.Item("tsmClone").Enabled = objToolItem.DropDownItems.Item("tsbClone").Enabled
		objContextItem.DropDownItems.Item("tsmCloneToTemplate").Enabled = objToolItem.DropDownItems.Item("tsbCloneToTemplate").Enabled
		objContextItem.DropDownItems.Item("tsmLoadDetails").Enabled = objToolItem.DropDownItems.Item("tsbLoadDetails").Enabled

		objContextItem.DropDownItems.Item("tsmRepairVM").Enabled = objToolItem.DropDownItems.Item("tsbRepairVM").Enabled
	End Sub

	''' <summary>
	''' The basic detail columns are only ever shown here, never hidden, while the storage, memory
	''' and CPU columns follow the desktop expert mode flag in both directions.
	''' </summary>
	Private Sub ShowDetailCols()
		Dim objColumns As ColumnCollection
		Dim bExpertInformationEnabled As Boolean

		bExpertInformationEnabled = vCCAPI.Common.DesktopAccessor.DesktopInterface.ExpertMode

		objColumns = FlexVMs.Cols

		objColumns(GridCols.ToolsStatus.ToString).Visible = True
		objColumns(GridCols.OSSystem.ToString).Visible = True

		' The datastore and HostCPU columns are touched only when the grid actually contains them.
		If objColumns.Contains(GridCols.DatastoreCapacity.ToString) Then
			objColumns(GridCols.DatastoreCapacity.ToString).Visible = True
		End If
		If objColumns.Contains(GridCols.DatastoreFreeSpace.ToString) Then
			objColumns(GridCols.DatastoreFreeSpace.ToString).Visible = True
		End If


		objColumns(GridCols.Description.ToString).Visible = True


		objColumns(GridCols.ProvisionedStorage.ToString).Visible = bExpertInformationEnabled
		objColumns(GridCols.NotSharedStorage.ToString).Visible = bExpertInformationEnabled
		objColumns(GridCols.UsedStorage.ToString).Visible = bExpertInformationEnabled
		objColumns(GridCols.Memory.ToString).Visible = bExpertInformationEnabled
		objColumns(GridCols.GuestMemory.ToString).Visible = bExpertInformationEnabled
		objColumns(GridCols.UsedCPUMhz.ToString).Visible = bExpertInformationEnabled

		If objColumns.Contains(GridCols.HostCPU.ToString) Then
			objColumns(GridCols.HostCPU.ToString).Visible = bExpertInformationEnabled
		End If

		objColumns(GridCols.vCPU.ToString).Visible = bExpertInformationEnabled

		objColumns = Nothing
	End Sub

	''' <summary>
	''' Only machines of ObjectTypes.VM are passed to the dialog; a Nothing or empty selection
	''' returns without opening it.
	''' </summary>
	Friend Sub AssignVMsTemplates_Click(ByVal sender As Object, ByVal e As EventArgs)

		Dim objSelectedVMs As List(Of VirtualMachine) = GetSelectedItems(ObjectTypes.VM, False)
		If Not objSelectedVMs Is Nothing Then
			If objSelectedVMs.Count = 0 Then
				Exit Sub
			End If
			Using frmAssignVMs As New prileno.vVE.Dialogs.Assignments
				' The FillEnvironment handler is attached only for the dialog's lifetime and
				' removed before the Using block disposes the form.
				AddHandler frmAssignVMs.FillEnvironment, AddressOf GetTheEnvironmentClass

				With frmAssignVMs

					' Initialize runs before LoadData so the dialog has the environment object
					' before it receives the environment list and the machines.
					.Initialize(m_clsVMEnv)

					.LoadData(EnvironmentList, objSelectedVMs)

					If .ShowDialog = DialogResult.OK Then
						RaiseEvent SetAssignments(.GetAssignedItems)
					Else
						' On cancel the rows are redrawn from the machines found by DBIndex, which
						' resets their check boxes and images.
						For Each Entry As VirtualMachine In objSelectedVMs
							' FindRow searches the ID column from the first non-fixed row for the
							' DBIndex text. A row whose ID shows an Identifier instead yields -1,
							' and SetPropertiesInRow ignores that index.
							SetPropertiesInRow(FlexVMs.FindRow(Entry.DBIndex.ToString, FlexVMs.Rows.Fixed, FlexVMs.Cols(GridCols.ID.ToString).Index, False), GetVMByDBIndex(Entry.DBIndex.ToString))

						Next
					End If
				End With

				RemoveHandler frmAssignVMs.FillEnvironment, AddressOf GetTheEnvironmentClass
			End Using
		End If
	End Sub


	''' <summary>
	''' The flag is set before CancelAsync so the loader's completion code can tell a button cancel
	''' apart. The request is made only while the worker is busy, and any exception is swallowed.
	''' </summary>
	Friend Sub CancelAsync_Click(ByVal sender As Object, ByVal e As EventArgs)
		Try
			If m_bgwLoader IsNot Nothing Then
				If m_bgwLoader.IsBusy Then
					m_bCanceledByButton = True
					m_bgwLoader.CancelAsync()

				End If
			End If
		Catch ex As Exception

		End Try
	End Sub

#End Region ' UI Functions

End Class

End Namespace
