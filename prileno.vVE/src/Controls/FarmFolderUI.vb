' Shows a grid of virtual machines for one infrastructure folder and hands almost all of the work
' to a CommonUIFunctions instance that is created on first use. Callers run Initialize with a
' connector and a structure item, then LoadDatas with the folder's items and its pending create
' and clone properties. Events raised by CommonUIFunctions are raised again as this control's own
' events, so the host only needs to subscribe here. When CommonUIFunctions asks for it, the
' control attaches to the connector's child-count and child-read events and turns them into
' progress bar updates on the UI thread.
Imports vVE.Logic
Imports prileno.vCCAPI.User
Imports prileno.vCCCommonLib.Database
Imports prileno.vCCCommonLib.Factory

Namespace Controls
	Public Class FarmFolderUI

#Region "Members"
		''' <summary>
		''' Connector kept from Initialize. The add and remove handler routines subscribe to its
		''' child-read event, so Initialize must run before CommonUIFunctions asks for the handlers.
		''' </summary>
		Private m_clsEnvironment As VEConnector
		''' <summary>
		''' Declared WithEvents so that the Handles routines below are attached as soon as the
		''' property assigns an instance.
		''' </summary>
		Private WithEvents m_clsCommon As vVE.Controls.CommonUIFunctions
		Private m_bLoaded As Boolean
#End Region


#Region "Events"

        'Holt die Daten des VE-Servers
        Public Event FillEnvironmentClass(ByRef VE2Fill As VirtualEnvironment)

        'ein CloneTask wurde beendet
        Public Event CloneTaskFinish(ByVal CreatedVM As VirtualMachine, ByVal ItemID As Integer, ByVal Reload As Boolean)

        Public Event SaveAssignments(ByVal ListOfItems As List(Of VirtualMachine))

        Public Event VMCreated(ByVal VEEnvironment As VirtualEnvironment, ByVal TaskIdentifier As String, ByVal ItemID As Integer)
        Public Event VMDeleted(ByVal DBIndex As Integer)
        Public Event ReloadTabPage()

        'Raise an event when VM network adapters are refreshed
        Public Event VmNetworkAdaptersRefreshed(ByVal refreshedVM As VirtualMachine)

#End Region

#Region "Properties"
        ''' <summary>
        ''' Creates the helper on first access. Because the field is WithEvents, this assignment is
        ''' what connects every relay handler in this class.
        ''' </summary>
        Private ReadOnly Property CommonClass() As vVE.Controls.CommonUIFunctions
			Get
                If m_clsCommon Is Nothing Then
                    m_clsCommon = New vVE.Controls.CommonUIFunctions
                End If
                Return m_clsCommon
            End Get
		End Property

        ''' <summary>
        ''' Picks the per-user "show only VMs" setting key that matches the connector's environment
        ''' type. Any other environment type yields the enum's default value.
        ''' </summary>
        Private ReadOnly Property GetShowOnlyVMsUserSetting() As UserSettingTypes
            Get
                Select Case CommonClass.VMEnvironment.MyType
                    Case VirtualEnvironmentType.MicrosoftHyperV
                        Return UserSettingTypes.HyperV_Show_Only_VMs
                    Case VirtualEnvironmentType.VMwareVirtualCenter
                        Return UserSettingTypes.vCenterShowOnlyVMs
                    Case VirtualEnvironmentType.Essx
                        Return UserSettingTypes.EssxShowOnlyVMs
                    Case Else
                        Return Nothing
                End Select
            End Get
        End Property

		Public Property IsLoaded() As Boolean
			Get
				Return m_bLoaded
			End Get
			Set(ByVal Value As Boolean)
				m_bLoaded = Value
			End Set
		End Property

		Public WriteOnly Property TreenodeChilds() As System.Collections.Generic.Dictionary(Of Integer, prileno.vCCAPI.ITreeNodeItem)
			Set(ByVal Value As System.Collections.Generic.Dictionary(Of Integer, prileno.vCCAPI.ITreeNodeItem))
                CommonClass.TreenodeItems = Value
			End Set
		End Property

		Public WriteOnly Property VirtualEnvironmentList() As System.Collections.Generic.Dictionary(Of Integer, VirtualEnvironment)
			Set(ByVal Value As System.Collections.Generic.Dictionary(Of Integer, VirtualEnvironment))
                CommonClass.EnvironmentList = Value
			End Set
		End Property
#End Region

		Public Overloads Sub Clear()
            CommonClass.Clear(True)
        End Sub

		Public Sub ExpertModusChanged()
            CommonClass.ExpertModusChanged()
		End Sub

		Public Sub LoadDatas(ByVal TreenodeItemObject As prileno.vCCAPI.ITreeNodeItem, ByVal Childs As System.Collections.Generic.Dictionary(Of String, VirtualMachine), ByVal CreateProperties As Dictionary(Of Integer, CreatePropertiesToCommit), ByVal CloneProperties As Dictionary(Of Integer, PropertiesToCommit), ByVal IsLocked As Boolean)
			Dim UserSetting As UserSetting

			Try

                ' The setting is looked up under the current user's full identity name, using the
                ' key chosen for this environment type.
                UserSetting = UserSettingsDb.GetUserSettings(vCCUser.GetUserIdentity.FullName, GetShowOnlyVMsUserSetting)
                If Not UserSetting Is Nothing AndAlso UserSetting.UserSetting1 <> 0 Then
                End If

                ' All lists and the lock flag are handed over before LoadVMs, which builds the
                ' grid from the helper's state.
                With CommonClass
                    .ClonePropertiesList = CloneProperties
                    .CreatePropertiesList = CreateProperties
                    .VEItems = Childs
                    .UIIsLocked = IsLocked
                    .CurrentTreeNodeItem = TreenodeItemObject
                    .LoadVMs()
                End With

				' Reached only when loading succeeded. Any exception above propagates to the
				' caller and leaves IsLoaded unchanged.
				IsLoaded = True
			Catch ex As Exception
				Throw
			End Try
		End Sub

		''' <summary>
		''' Sets the grid, toolbars and context menu up for the environment's connector and the folder's
		''' structure item; CommonUIFunctions then runs the toolbar's actions. It runs before LoadDatas.
		''' </summary>
		Public Sub Initialize(ByVal Connector As VEConnector, ByVal StructureItem As VEStructureItem)
			m_clsEnvironment = Connector
			With CommonClass
				.VMEnvironment = Connector
				.StructureItem = StructureItem
				' Marks the helper as working on the infrastructure page, which matches the
				' Infrastructure topic passed to Initialize below.
				.IsInfrastructurePage = True
				.InitializeGrid(flxVMs, False, False)
				.InitializeToolstripContextMenu(tspHost, tspBottom, cmsHost)
				.Initialize(prileno.vCCAPI.TopicTypes.Infrastructure, 0, False)
			End With
		End Sub

		''' <summary>
		''' Each handler from here on relays a CommonUIFunctions event unchanged, so the hosting
		''' code never subscribes to the helper directly.
		''' </summary>
		Private Sub m_clsCommon_CloneTaskFinish(ByVal CreatedVM As VirtualMachine, ByVal ItemID As Integer, ByVal Reload As Boolean) Handles m_clsCommon.CloneTaskFinish
			RaiseEvent CloneTaskFinish(CreatedVM, ItemID, Reload)
		End Sub

		''' <summary>
		''' The parameter is ByRef on both sides, so a subscriber that fills or replaces VE2Fill
		''' hands that value back to CommonUIFunctions.
		''' </summary>
		Private Sub m_clsCommon_GetEnvironmentClass(ByRef VE2Fill As VirtualEnvironment) Handles m_clsCommon.GetEnvironmentClass
            RaiseEvent FillEnvironmentClass(VE2Fill)
		End Sub

		''' <summary>
		''' The list is raised again by value, so subscribers can change its items, but a list they
		''' replace would not reach CommonUIFunctions.
		''' </summary>
		Private Sub m_clsCommon_SetAssignments(ByRef ListOfItems As System.Collections.Generic.List(Of VirtualMachine)) Handles m_clsCommon.SetAssignments
			RaiseEvent SaveAssignments(ListOfItems)
		End Sub

		Private Sub m_clsCommon_VMCreated(ByVal VEEnvironment As VirtualEnvironment, ByVal TaskIdentifier As String, ByVal ItemID As Integer) Handles m_clsCommon.VMCreated
			RaiseEvent VMCreated(VEEnvironment, TaskIdentifier, ItemID)
		End Sub

		Private Sub m_clsCommon_VMDeleted(ByVal DBIndex As Integer) Handles m_clsCommon.VMDeleted
			RaiseEvent VMDeleted(DBIndex)
		End Sub

		Private Sub m_clsCommon_AddEnvironmentHandler() Handles m_clsCommon.AddEnvironmentHandler
			' ObjectChildCount is a shared event of VEConnector, while StepReadObjectChilds
			' belongs to the connector instance stored by Initialize.
			AddHandler VEConnector.ObjectChildCount, AddressOf m_clsEnvironment_HostChildCount
			AddHandler m_clsEnvironment.StepReadObjectChilds, AddressOf m_clsEnvironment_ReadChildProperties
		End Sub

		Private Sub m_clsCommon_RemoveEnvironmentHandler() Handles m_clsCommon.RemoveEnvironmentHandler
			' The shared event can be detached without a connector; the instance event is detached
			' only when a connector has been stored.
			RemoveHandler VEConnector.ObjectChildCount, AddressOf m_clsEnvironment_HostChildCount
			If Not m_clsEnvironment Is Nothing Then
				RemoveHandler m_clsEnvironment.StepReadObjectChilds, AddressOf m_clsEnvironment_ReadChildProperties
			End If
		End Sub

        Private Sub m_clsCommon_ReloadTabPage() Handles m_clsCommon.ReloadTabPage
            RaiseEvent ReloadTabPage()
        End Sub

        Private Sub m_clsCommon_VmNetworkAdaptersRefreshed(ByVal virtualMachine As VirtualMachine) Handles m_clsCommon.VmNetworkAdaptersRefreshed
            RaiseEvent VmNetworkAdaptersRefreshed(virtualMachine)
        End Sub

#Region "Progress"
		Private Sub m_clsEnvironment_HostChildCount(ByVal ChildCount As Integer)
			' The connector can raise its events from another thread. Invoke runs the update on
			' the control's thread and waits until it finishes.
			If Me.InvokeRequired Then
				Dim InvokeProgressMaxValue As New SetProgressMaxValue(AddressOf SetProgressMaximum)
				Me.Invoke(InvokeProgressMaxValue, ChildCount)
			Else
				SetProgressMaximum(ChildCount)
			End If
		End Sub

		Private Sub m_clsEnvironment_ReadChildProperties()
			' Same marshalling as for the child count, so every progress step touches the bar only
			' on the UI thread.
			If Me.InvokeRequired Then
				Dim InvokeProgressStep As New ProgressStep(AddressOf DoProgressStep)
				Me.Invoke(InvokeProgressStep)
			Else
				DoProgressStep()
			End If
		End Sub

		Private Sub SetProgressMaximum(ByVal MaxValue As Integer)
            ' The maximum is twice the child count, so 5 children give a maximum of 10, and the
            ' bar restarts at 0 for each new count.
            tpbLoader.Maximum = MaxValue * 2
			tpbLoader.Value = 0
		End Sub

		Private Sub DoProgressStep()
			' Advances by the bar's configured Step each time the connector reports a child read.
			tpbLoader.PerformStep()
		End Sub

		''' <summary>
		''' Delegate types used only to pass the progress updates through Invoke.
		''' </summary>
		Private Delegate Sub SetProgressMaxValue(ByVal MaxCount As Integer)
		Private Delegate Sub ProgressStep()

#End Region

#Region "CTR/DTR"
		Public Sub New()
			MyBase.New()
            'This call is required by the Windows Form Designer.
            InitializeComponent()

			'Add any initialization after the InitializeComponent() call
		End Sub
#End Region

	End Class
End Namespace
