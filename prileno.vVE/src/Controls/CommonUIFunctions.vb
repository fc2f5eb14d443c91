' Shared UI helper for a virtual-environment page, holding the VM grid, the cached VM list, status
' icons and the connector to one environment. Initialize stores the page settings, loads the
' status icons and attaches handlers to the connector's task and refresh events. Clear does the
' reverse: it cancels the background loader, stops and disconnects the connector, detaches those
' same handlers and saves the grid layout for the page. Between these calls, the grid and the
' VEItems dictionary stay in step, because each grid row's ID cell is a key into VEItems.
' GetSelectedItems reads the checked rows back into VM copies.
Imports System.ComponentModel
Imports System.IO.Path
Imports System.Net.NetworkInformation
Imports System.Reflection
Imports System.Resources
Imports System.Windows

Imports prileno.vCCAPI
Imports prileno.vCCAPI.Common
Imports prileno.vCCCommonLib
Imports prileno.vCCCommonLib.ExceptionHandler
Imports prileno.vCCCommonLib.Helper
Imports prileno.vCCCommonLib.Security
Imports prileno.vCCCommonLib.vWinProgBar
Imports prileno.vVE.Dialogs

Imports C1.Win.C1FlexGrid

Namespace Controls
	Partial Friend Class CommonUIFunctions
		Implements IDisposable


#Region "Class Variables"
		'--> Friend Private Variables
		Private m_CreateWizard As CreateVMWizard
		Private m_lstEnvironments As Dictionary(Of Integer, VirtualEnvironment)
		Private m_lstTreenodeChilds As Dictionary(Of Integer, ITreeNodeItem)
		Private m_lstHiddenCols As List(Of GridCols)

		'--> Private Variables
		Private m_colItems As Dictionary(Of String, VirtualMachine)
		Private m_lstDetails As List(Of VirtualMachine)
		Private m_colCreate As Dictionary(Of Integer, CreatePropertiesToCommit)
		Private m_colClone As Dictionary(Of Integer, PropertiesToCommit)
		Private m_resMain As ResourceManager
		Private m_bgwLoader As BackgroundWorker
		Private m_clsVMEnv As VEConnector
		Private WithEvents m_flxGrid As C1FlexGrid
		Private m_clsStruc As VEStructureItem
		Private m_cls4ConvertInVM As VEStructureItem
		Private m_objToolbar As ToolStrip
		Private m_objBottomToolbar As ToolStrip
		Private m_objProgress As ToolStripProgressBar
		Private m_objContextMenu As ContextMenuStrip
		Private m_clsTrItem As ITreeNodeItem
		Private m_intPageID As Integer
		Private m_intParentCols As Integer
		Private m_intTopic As TopicTypes
		''' <summary>
		''' Starts as None, so no object type is set for the page until a caller assigns one.
		''' </summary>
		Friend m_ShowTypes As ObjectTypes = ObjectTypes.None
		Private m_bLocked As Boolean
		Private m_bRestartWorker As Boolean
		Private m_bOnLoadRefreshChildList As Boolean
		Private m_bOperator As Boolean
		Private m_bAdministrator As Boolean
		Private m_bCanceledByButton As Boolean
		Private m_First As Boolean
		Private m_bRestartCanceledWorker As Boolean

		Friend IsInfrastructurePage As Boolean

		Private m_imgVMError As Image
		Private m_imgVMOn As Image
		Private m_imgVMOff As Image
		Private m_imgVMPause As Image
		Private m_imgTemplate As Image
		Private m_imgRoleNotAssigned As Image
		Private m_imgProcessStarted As Image
		Private m_imgVMOnCreate As Image
		Private m_imgVMNotCreated As Image

		Private m_UIControl As UserControl

		Private disposedValue As Boolean

#End Region

#Region "Private Events"
		'--> Raised if VM was deleted
		Friend Event VMDeleted As VMDeletedEventHandler

		'--> Raised if Assigments has to be set/save
		Friend Event CloneTaskFinish As CloneTaskFinishEventHandler
		Friend Event VMCreated As VMCreatedEventHandler
		Friend Event RemoveEnvironmentHandler As RemoveEnvironmentHandlerEventHandler
		Friend Event ReloadTabPage As ReloadTabPageEventHandler

		Public Event VmNetworkAdaptersRefreshed As VmNetworkAdaptersRefreshedEventHandler
#End Region

#Region "Public Properties"
		Friend Property ClonePropertiesList() As Dictionary(Of Integer, PropertiesToCommit)
			Get
				Return m_colClone
			End Get
			Set(ByVal value As Dictionary(Of Integer, PropertiesToCommit))
				m_colClone = value
			End Set
		End Property
		Friend Property CreatePropertiesList() As Dictionary(Of Integer, CreatePropertiesToCommit)
			Get
				Return m_colCreate
			End Get
			Set(ByVal value As Dictionary(Of Integer, CreatePropertiesToCommit))
				m_colCreate = value
			End Set
		End Property

		Friend Property CreateWizard() As CreateVMWizard
			Get
				Return m_CreateWizard
			End Get
			Set(ByVal value As CreateVMWizard)
				m_CreateWizard = value
			End Set
		End Property
		Friend Property CurrentTreeNodeItem() As ITreeNodeItem
			Get
				Return m_clsTrItem
			End Get
			Set(ByVal value As ITreeNodeItem)
				m_clsTrItem = value
			End Set
		End Property

		Friend Property EnvironmentList() As Dictionary(Of Integer, VirtualEnvironment)
			Get
				Return m_lstEnvironments
			End Get
			Set(ByVal value As Dictionary(Of Integer, VirtualEnvironment))
				m_lstEnvironments = value
			End Set
		End Property

		Private Property FlexVMs() As C1FlexGrid
			Get
				Return m_flxGrid
			End Get
			Set(ByVal value As C1FlexGrid)
				m_flxGrid = value
			End Set
		End Property

		''' <summary>
		''' Maps the connector's environment type to an exception source, falling back to vVE_Common
		''' for any other type. VMEnvironment must already be set.
		''' </summary>
		Private ReadOnly Property GetExceptionSource() As vCCExceptionSource
			Get
				Dim Source As vCCExceptionSource = vCCExceptionSource.None

				Select Case VMEnvironment.MyType
					Case VirtualEnvironmentType.vCenter
						Source = vCCExceptionSource.vVE_vCenter
					Case VirtualEnvironmentType.Hyper_V
						Source = vCCExceptionSource.vVE_HyperV
					Case VirtualEnvironmentType.Xenserver
						Source = vCCExceptionSource.vVE_XenServer
					Case Else
						Source = vCCExceptionSource.vVE_Common
				End Select

				Return Source
			End Get
		End Property

		''' <summary>
		''' Same mapping as GetExceptionSource, but to module types; an unrecognised environment
		''' gives ModuleTypes.None.
		''' </summary>
		Friend ReadOnly Property GetModuleType() As Modules.ModuleTypes
			Get
				Dim Modul As Modules.ModuleTypes = Modules.ModuleTypes.None

				Select Case VMEnvironment.MyType
					Case VirtualEnvironmentType.vCenter
						Modul = Modules.ModuleTypes.VMware
					Case VirtualEnvironmentType.Hyper_V
						Modul = Modules.ModuleTypes.HyperV
					Case VirtualEnvironmentType.Xenserver
						Modul = Modules.ModuleTypes.Xen
					Case Else
						Modul = Modules.ModuleTypes.None
				End Select

				Return Modul
			End Get
		End Property

		Friend Property VEItems() As Dictionary(Of String, VirtualMachine)
			Get
				' Created lazily, so this getter never returns Nothing even before any items are
				' loaded.
				If m_colItems Is Nothing Then
					m_colItems = New Dictionary(Of String, VirtualMachine)
				End If
				Return m_colItems
			End Get
			Set(ByVal value As Dictionary(Of String, VirtualMachine))
				m_colItems = value
			End Set
		End Property

		Friend Property MainResources() As ResourceManager
			Get
				If m_resMain Is Nothing Then
					' Loaded on first use from the vVEResources assembly and kept for later calls.
					m_resMain = New ResourceManager("prileno.vVEResources.MainStringResources", Assembly.Load("vVEResources"))
				End If
				Return m_resMain
			End Get
			Set(ByVal value As ResourceManager)
				m_resMain = value
			End Set
		End Property

		Friend Property StructureItem() As VEStructureItem
			Get
				Return m_clsStruc
			End Get
			Set(ByVal value As VEStructureItem)
				m_clsStruc = value
			End Set
		End Property

		Friend Property StructureItem4ConvertInVM() As VEStructureItem
			Get
				' Falls back to the ordinary structure item when no separate conversion target has
				' been assigned.
				If m_cls4ConvertInVM Is Nothing Then
					Return m_clsStruc
				Else
					Return m_cls4ConvertInVM
				End If
			End Get
			Set(ByVal value As VEStructureItem)
				m_cls4ConvertInVM = value
			End Set
		End Property

		Friend Property TreenodeItems() As Dictionary(Of Integer, ITreeNodeItem)
			Get
				Return m_lstTreenodeChilds
			End Get
			Set(ByVal value As Dictionary(Of Integer, ITreeNodeItem))
				m_lstTreenodeChilds = value
			End Set
		End Property

		Friend Property UIIsLocked() As Boolean
			Get
				Return m_bLocked
			End Get
			Set(ByVal value As Boolean)
				m_bLocked = value
			End Set
		End Property

		Friend Property VMEnvironment() As VEConnector
			Get
				Return m_clsVMEnv
			End Get
			Set(ByVal value As VEConnector)
				m_clsVMEnv = value
			End Set
		End Property

		Friend Property UIControl() As UserControl
			Get
				Return m_UIControl
			End Get
			Set(ByVal objControl As UserControl)
				m_UIControl = objControl
			End Set
		End Property

#End Region


#Region "Public Methods"

		Friend Sub Clear(ByVal DeleteItems As Boolean)

			If Not m_bgwLoader Is Nothing Then
				If m_bgwLoader.IsBusy Then
					' Resets the flag before cancelling, so this cancellation is not treated as
					' one the user requested with the cancel button.
					m_bCanceledByButton = False
					m_bgwLoader.CancelAsync()
				End If
			End If

			'--> Stop the Environment
			If Not m_clsVMEnv Is Nothing Then
				m_clsVMEnv.StopThreads()
				m_clsVMEnv.DisconnectEnvironment()
				' These handlers are on shared connector events, so they must be removed here to
				' match the AddHandler calls in Initialize. Otherwise the events keep calling into
				' this instance after the page is cleared.
				RemoveHandler VEConnector.CloneVMTaskComplete, AddressOf m_clsVMEnv_CreateCloneVMTaskComplete
				RemoveHandler VEConnector.CreateVMTaskComplete, AddressOf m_clsVMEnv_CreateCloneVMTaskComplete
				RemoveHandler VEConnector.ObjectChildDeleted, AddressOf m_clsVMEnv_HostChildDeleted
				RemoveHandler m_clsVMEnv.CreateVMTaskIdentifier, AddressOf m_clsVMEnv_CreateVMTaskIdentifier
				RemoveHandler VEConnector.RefreshChildProperties, AddressOf m_clsVMEnv_RefreshChildProperties
				RemoveHandler VEConnector.RefreshVMPowerStatus, AddressOf m_clsVMEnv_RefreshVMPowerStatus
				RemoveHandler VEConnector.TaskErrorOccurred, AddressOf m_clsVMEnv_TaskErrorOccurred
			End If

			If DeleteItems Then
				If Not m_colItems Is Nothing Then
					m_colItems.Clear()
				End If
			End If

			If FlexVMs IsNot Nothing Then
				'--> Remove the parent cols
				If m_intParentCols > 0 Then
					For i As Integer = 1 To m_intParentCols
						If FlexVMs.Cols.Contains(GridCols.Parent.ToString & i.ToString) Then
							FlexVMs.Cols.Remove(FlexVMs.Cols(GridCols.Parent.ToString & i.ToString).Index)
						End If
					Next
				End If

				' The layout is saved after the dynamic parent columns are removed, so they are
				' not stored as part of the page's saved layout. m_First is then set again for the
				' next load.
				FlexGridHelper.SaveFlexGridProperties(FlexVMs, m_intPageID)
				m_First = True
			End If
		End Sub

		Friend Sub ExpertModusChanged()

			' The twelve detail columns below follow the expert-mode setting. A column is left
			' unchanged if the user hid it, if the environment lists it as unsupported, or if the
			' grid lacks it. For example, with expert mode off, a shown Memory column is hidden,
			' but a column in m_lstHiddenCols is not touched.
			Dim ExpertModus = DesktopAccessor.DesktopInterface.ExpertMode

			Dim GridColsObj() = {GridCols.EnvironmentName, GridCols.HostName, GridCols.vCPU, GridCols.HostCPU, _
								 GridCols.UsedCPUMhz, GridCols.Memory, GridCols.GuestMemory, GridCols.ProvisionedStorage, _
					  GridCols.NotSharedStorage, GridCols.UsedStorage, GridCols.DatastoreCapacity, GridCols.DatastoreFreeSpace}

			For Each CurrentCol As GridCols In GridColsObj
				If (Not m_lstHiddenCols.Contains(CurrentCol) AndAlso Not VMEnvironment.NotSupportedVEProperties.Contains(CurrentCol.ToString) AndAlso FlexVMs.Cols.Contains(CurrentCol.ToString)) Then
					FlexVMs.Cols(CurrentCol.ToString).Visible = ExpertModus
				End If
			Next

		End Sub

#End Region

#Region "Private Methods"
		''' <summary>
		''' Returns the VEItems key of the first item whose Name matches, ignoring case. If none
		''' matches, a second pass compares vName, but only for items whose Name is empty. Returns
		''' Nothing when neither pass finds a match.
		''' </summary>
		Private Function GetListItemKeyByName(ByVal ItemName As String) As String
			Dim MyKey As String = Nothing

			For Each strKey As String In VEItems.Keys
				If String.Compare(VEItems(strKey).Name, ItemName, True) = 0 Then
					MyKey = strKey
					Exit For
				End If
			Next

			If String.IsNullOrEmpty(MyKey) Then
				For Each strKey As String In VEItems.Keys
					If String.IsNullOrEmpty(VEItems(strKey).Name) Then
						If String.Compare(VEItems(strKey).vName, ItemName, True) = 0 Then
							MyKey = strKey
							Exit For
						End If
					End If
				Next
			End If
			Return MyKey
		End Function

		''' <summary>
		''' Raises an event so that a handler can fill in the ByRef environment argument.
		''' </summary>
		Private Sub GetTheEnvironmentClass(ByRef TheVEClass As VirtualEnvironment)
			RaiseEvent GetEnvironmentClass(TheVEClass)
		End Sub

		''' <summary>
		''' Compares DBIndex formatted with "d" against the given text, case-sensitively. Returns
		''' the result of Clone, not the dictionary entry, or Nothing if no item matches.
		''' </summary>
		Private Function GetVMByDBIndex(ByVal DBIndex As String) As VirtualMachine
			If VEItems Is Nothing Then
				Return Nothing
			Else
				For Each objItem As VirtualMachine In VEItems.Values
					If String.Compare(objItem.DBIndex.ToString("d"), DBIndex, False) = 0 Then
						Return objItem.Clone
					End If
				Next
			End If
			Return Nothing
		End Function

		''' <summary>
		''' Collects the checked grid rows. Each row's ID cell must be a key in VEItems, or the
		''' dictionary lookup throws. ObjectType None accepts every checked row, vTemplate accepts
		''' only templates, and vVirtualMachine accepts only non-templates; any other value adds
		''' nothing.
		''' </summary>
		Private Function GetSelectedItems(ByVal ObjectType As ObjectTypes, ByVal LockSelectCell As Boolean) As List(Of VirtualMachine)
			Dim lstReturn As New List(Of VirtualMachine)
			Dim objCopy As VirtualMachine
			Dim bItemOK As Boolean
			Try
				With FlexVMs

					For Each objRow As Row In .Rows
						If .GetCellCheck(objRow.Index, .Cols(GridCols.SelectCol.ToString).Index) = CheckEnum.Checked Then
							bItemOK = False

							objCopy = VEItems(.Item(objRow.Index, GridCols.ID.ToString).ToString).Copy()

							If ObjectType = ObjectTypes.None Then
								bItemOK = True
							ElseIf ObjectType = ObjectTypes.vTemplate And objCopy.IsTemplate Then
								bItemOK = True
							ElseIf ObjectType = ObjectTypes.vVirtualMachine And Not objCopy.IsTemplate Then
								bItemOK = True
							End If

							If bItemOK Then
								lstReturn.Add(objCopy.Clone())

								' Unchecking the row keeps the same item from being picked up
								' again by a later call while its operation runs.
								If LockSelectCell Then
									.SetCellCheck(objRow.Index, .Cols(GridCols.SelectCol.ToString).Index, CheckEnum.None)
								End If


								' The power-status cell of each accepted row shows the
								' process-started icon, and the grid is refreshed right away so
								' the change is visible before the caller begins the work.
								Dim objRange As CellRange = .GetCellRange(objRow.Index, .Cols(GridCols.PowerStatus.ToString).Index)
								objRange.Image = m_imgProcessStarted
								.Refresh()
							End If

						End If

					Next
				End With
			Catch ex As Exception
				Throw
			End Try

			Return lstReturn
		End Function


#End Region


		''' <summary>
		''' VMEnvironment must be set before this runs, because one handler is attached to an
		''' instance event of m_clsVMEnv. Calling this twice without Clear in between attaches the
		''' handlers twice, so each event would be handled twice.
		''' </summary>
		Friend Sub Initialize(ByVal TopicType As TopicTypes, ByVal PageID As Integer, ByVal OnLoadRefreshChildList As Boolean)

			m_bOnLoadRefreshChildList = OnLoadRefreshChildList
			m_intPageID = PageID
			m_intTopic = TopicType

			Dim assImages As Assembly = Assembly.Load("vVEResources")

			' Each icon is looked up in vVEResources by its full embedded resource name, so these
			' strings must match the resource names exactly.
			m_imgVMOn = LoadIconBitmap(assImages, "prileno.vVEResources.vmon.ico")
			m_imgVMError = LoadIconBitmap(assImages, "prileno.vVEResources.vmerror.ico")
			m_imgVMOff = LoadIconBitmap(assImages, "prileno.vVEResources.vmoff.ico")
			m_imgVMPause = LoadIconBitmap(assImages, "prileno.vVEResources.vmpause.ico")
			m_imgTemplate = LoadIconBitmap(assImages, "prileno.vVEResources.template.ico")
			m_imgProcessStarted = LoadIconBitmap(assImages, "prileno.vVEResources.processstarted.ico")
			m_imgRoleNotAssigned = LoadIconBitmap(assImages, "prileno.vVEResources.noverole.ico")
			m_imgVMOnCreate = LoadIconBitmap(assImages, "prileno.vVEResources.vmoncreate.ico")
			m_imgVMNotCreated = LoadIconBitmap(assImages, "prileno.vVEResources.vmnotcreated.ico")

			AddHandler VEConnector.CloneVMTaskComplete, AddressOf m_clsVMEnv_CreateCloneVMTaskComplete
			AddHandler VEConnector.CreateVMTaskComplete, AddressOf m_clsVMEnv_CreateCloneVMTaskComplete
			AddHandler m_clsVMEnv.CreateVMTaskIdentifier, AddressOf m_clsVMEnv_CreateVMTaskIdentifier
			AddHandler VEConnector.ObjectChildDeleted, AddressOf m_clsVMEnv_HostChildDeleted
			AddHandler VEConnector.RefreshChildProperties, AddressOf m_clsVMEnv_RefreshChildProperties
			AddHandler VEConnector.RefreshVMPowerStatus, AddressOf m_clsVMEnv_RefreshVMPowerStatus
			AddHandler VEConnector.TaskErrorOccurred, AddressOf m_clsVMEnv_TaskErrorOccurred
		End Sub

		''' <summary>
		''' Reads the embedded icon stream, builds an Icon from it and returns it as a new Bitmap.
		''' The stream and the Icon are both disposed on exit, while the returned bitmap stays
		''' usable after they are closed.
		''' </summary>
		Friend Shared Function LoadIconBitmap(ByVal assImages As Assembly, ByVal ResourceName As String) As Image
			Using stmIcon As System.IO.Stream = assImages.GetManifestResourceStream(ResourceName)
				Using icoImage As New Icon(stmIcon)
					Return icoImage.ToBitmap()
				End Using
			End Using
		End Function
	End Class
End Namespace
