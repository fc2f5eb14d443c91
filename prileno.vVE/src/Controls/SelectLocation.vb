Option Explicit On
Option Strict On

Imports prileno.vCCCommonLib

Namespace Controls
''' <summary>
''' Hosts the environment/VM picker, target properties and options controls in three docked group
''' boxes, and reports their combined changes and validity to the hosting dialog.
''' </summary>
Public Class SelectLocation

#Region "Events"

    ''' <summary>
    ''' To notify the parent forms when a new environment has been selected.
    ''' This information will be required on the Edit Dialog, in order to allow editing
    ''' VM Items from a different Environment.
    ''' </summary>
    ''' <param name="SelectedVE">The new environment selected by the user.</param>
    ''' <remarks></remarks>
    Friend Event EnvironmentChanged(ByVal SelectedVE As VirtualEnvironment)

    ''' <summary>
    ''' To notify that this control should fill an instance of the Environment class
    ''' with the information it has (given by the user) about a specific VirtualEnvironment
    ''' object.
    ''' This is required because the Component must work with an Instance of the class 
    ''' Environment, but we also have the special objects, VInstance, EsxServer or vCenterServer classes.
    ''' </summary>
    ''' <param name="VE2Fill">The instance of VirtualEnvironment that must be filled with the Environment
    ''' that this control has loaded. The paramenter must be passed as a reference (ByRef) for all of this
    ''' to work correctly.</param>
    ''' <remarks>If the user hasn't specified a VE, or has only chosen the ConnectionType (Server, VEnv file,
    ''' or ESX server), the VirtualEnvironment object WON'T be filled out.</remarks>
    Public Event FillEnvironmentClass(ByRef VE2Fill As VirtualEnvironment)

    ''' <summary>
    ''' Event that should be thrown whenever one of the properties in this user
    ''' control has changed. This event gets thrown every time:
    ''' - New Window is loaded
    ''' - Properties of a Window may have changed.
    ''' - A Custom template is loaded
    ''' </summary>
    ''' <param name="IsValid">True if all the key properties needed to save a
    ''' CustomTemplate are set</param>
    ''' <remarks>When IsValid is set to True, the OK / Save button in the creation
    ''' / edit dialog is enabled.</remarks>
    Friend Event PropertiesChanged(ByVal IsValid As Boolean)
#End Region

#Region " Member Variables "

    ''' <summary>Object that contains all the options that will be shared between the different
    ''' creation dialogs.</summary>
    Private m_objOptions As CreateOptions = New CreateOptions

    'Internal object to host the Model, VM Template and Environment Folder options, 
    'by using the Tree structure of ConfigAPI.
    Private WithEvents m_conEnvVMs As EnvironmentVMs = New EnvironmentVMs

    'Contains the Properties (PVS -> Def -> Cluster, or Site -> Container)
    Private WithEvents m_conProps As VEProperties = New VEProperties( _
        VirtualEnvironmentType.ESXServer)

    Private m_resMain As Resources.ResourceManager

    'To keep track of all Environments (to pass it to other controls).
    Private m_lstEnvironments As Dictionary(Of Integer, VirtualEnvironment)

    ''' <summary>
    ''' Dictionary that contains the name of the Views that will be
    ''' used to get the items that will fill the combo boxes.
    ''' IMPORTANT: if you add a new view, be sure to add the relationship
    ''' between the view and the tab that will be using it.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_VEStructureItems As Dictionary(Of String, VEStructureItem)

    ''' <summary>
    ''' True when the UI is being populated.. To avoid the SelectedValueChanged event to be executed!
    ''' </summary>
    Private m_bLoading As Boolean

    'Used to determine whether the UI will be used in a separate dialog 
    ' or embedded in other UI. In the last case, some properties won't be loaded.
    Private m_bSubControl As Boolean

    ''' <summary>
    ''' List with the current template settings.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_lstSettings As Dictionary(Of VESettings, String)

    Private m_lstChanges As List(Of ChangedSetting)

    Private m_clsVMEnv As VEConnector

    ''' <summary>
    ''' Starts empty, so an unset MAC is passed on as an empty string.
    ''' </summary>
    Private m_strMAC As String = String.Empty

#End Region

#Region " Constructor "

    ''' <summary>
    ''' Only the layout is built here; the child controls are added in Initialize.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Maps the connector type to an exception source; reading it before Initialize sets
    ''' VMEnvironment throws.
    ''' </summary>
    Private ReadOnly Property GetExceptionSource() As vCCCommonLib.ExceptionHandler.vCCExceptionSource
        Get
            Select Case VMEnvironment.MyType
                Case VirtualEnvironmentType.ESXServer
                    Return vCCCommonLib.ExceptionHandler.vCCExceptionSource.vCentralESX
                Case VirtualEnvironmentType.VirtualCenter
                    Return vCCCommonLib.ExceptionHandler.vCCExceptionSource.vCentralVCenter
                Case VirtualEnvironmentType.vVEnvironment
                    Return vCCCommonLib.ExceptionHandler.vCCExceptionSource.vCentralPVS
                Case Else
                    ' Any connector type not listed above falls back to the general source.
                    Return vCCCommonLib.ExceptionHandler.vCCExceptionSource.vCentralGENERAL
            End Select

        End Get
    End Property

    ''' <summary>
    ''' To access the list with the Environments defined in the current Consoles
    ''' </summary>
    Private Property EnvironmentsList() As Dictionary(Of Integer, VirtualEnvironment)
        Get
            Return m_lstEnvironments
        End Get
        Set(ByVal value As Dictionary(Of Integer, VirtualEnvironment))
            m_lstEnvironments = value
        End Set
    End Property

    ''' <summary>
    ''' No need to explain!
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Property IsSubControl() As Boolean
        Get
            Return m_bSubControl
        End Get
        Set(ByVal value As Boolean)
            m_bSubControl = value
        End Set
    End Property

    ''' <summary>
    ''' To set the MAC Address from a different source (i.e. not within this UserControl).
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Friend WriteOnly Property MACAddress() As String
        Set(ByVal value As String)
            ' Set this before LoadDatas so the options control loads with it; IsChanged and
            ' GetChanges use the same value.
            m_strMAC = value
        End Set
    End Property

    Private Property MainResources() As Resources.ResourceManager
        Get
            ' Created on first read; a Nothing assigned through the setter is recreated on the
            ' next read. If the resource assembly cannot be loaded, this getter throws.
            If m_resMain Is Nothing Then
                m_resMain = New Global.System.Resources.ResourceManager( _
                    "prileno.vVEResources.MainStringResources", System.Reflection.Assembly.Load("vVEResources"))
            End If
            Return m_resMain
        End Get
        Set(ByVal value As Resources.ResourceManager)
            m_resMain = value
        End Set
    End Property

    ''' <summary>
    ''' To access the Options Control that hosts all the options.
    ''' Options = NumberOfCopies, PowerOnVM, NetworkSettings, etc
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend ReadOnly Property OptionControl() As CreateOptions
        Get
            Return m_objOptions
        End Get
    End Property

    ''' <summary>
    ''' Contains all the values that form the current new Template, with which
    ''' the UI will be filled
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TemplateSettings() As Dictionary(Of VESettings, String)
        Get
            ' Returns the dictionary itself, not a copy; SetPropertiesAsSaved writes into it, so
            ' the dictionary passed to LoadDatas is changed in place.
            Return m_lstSettings
        End Get
        Set(ByVal value As Dictionary(Of VESettings, String))
            m_lstSettings = value
        End Set
    End Property

    Private Property VMEnvironment() As VEConnector
        Get
            Return m_clsVMEnv
        End Get
        Set(ByVal value As VEConnector)
            m_clsVMEnv = value
        End Set
    End Property

    ''' <summary>
    ''' To store all the VEStructureItem that will be shared between the different
    ''' dialogs, such as the View Name, The Settings where the information will be saved
    ''' to (for example, the Configuration (for the Template Name) or Position based.
    ''' </summary>
    ''' <value></value>
    ''' <returns>A list of VEStructureItem objects where the key 
    ''' is the Name of the Setting to which the View is associated with</returns>
    ''' <remarks></remarks>
    Friend Property VEStructureItems() As Dictionary(Of String, VEStructureItem)
        Get
            ' Never returns Nothing; an empty dictionary is created on demand.
            If m_VEStructureItems Is Nothing Then
                m_VEStructureItems = New Dictionary(Of String, VEStructureItem)
            End If
            Return m_VEStructureItems
        End Get
        Set(ByVal value As Dictionary(Of String, VEStructureItem))
            m_VEStructureItems = value
        End Set
    End Property


#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Appends to ChangedValuesList and never replaces it, so the caller must pass an existing
    ''' list. Each changed source value adds two entries: the identifier (flag False), then its
    ''' label (flag True).
    ''' </summary>
    Public Sub GetChanges(ByVal Settings As DataSet, ByRef ChangedValuesList As List(Of ChangedSetting), ByRef MACAddress As String)
        'Evaluate the Source (combo Environment, Model, VM Folders
        ' Env, Model and Folder, info retrieved from ConfigAPI
        Dim strGuid As String = String.Empty    'Name "original" 
        Dim strDisplayName As String = String.Empty    'Display name


        Dim strTemplateValue As String

        ' A missing key counts as empty, so an unsaved setting with an empty selection is reported
        ' as unchanged.
        If Me.TemplateSettings.ContainsKey(VESettings.PVSEnvironment) Then
            strTemplateValue = Me.TemplateSettings.Item(VESettings.PVSEnvironment)
        Else
            strTemplateValue = String.Empty
        End If
        ' SelectedEnvironment must be set; With on Nothing throws when a member is read.
        With Me.m_conEnvVMs.SelectedEnvironment
            strGuid = .Identifier
            strDisplayName = .DisplayName
        End With

        ' String.Compare here is case-sensitive. Example: saved "12" and selected "12" adds
        ' nothing; selected "15" adds the PVSEnvironment and KEY_ENV_LABEL entries.
        If String.Compare(strGuid, strTemplateValue) = 0 Then
            'This information hasn't changed
        Else
            ChangedValuesList.Add(New ChangedSetting(VESettings.PVSEnvironment, _
                String.Empty, String.Empty, strGuid, False))
            ChangedValuesList.Add(New ChangedSetting(VESettings.KEY_ENV_LABEL, Me.m_conEnvVMs.GetEnvironmentLabel, String.Empty, strDisplayName, True))
        End If

        ' Cleared so values from the environment check cannot carry over into the template check.
        strGuid = String.Empty
        strDisplayName = String.Empty

        If Me.TemplateSettings.ContainsKey(VESettings.VMTemplateID) Then
            strTemplateValue = Me.TemplateSettings.Item(VESettings.VMTemplateID)
        Else
            strTemplateValue = String.Empty
        End If

        With Me.m_conEnvVMs.SelectedVMTemplate
            strGuid = .Identifier
            strDisplayName = .Name
        End With
        If String.Compare(strGuid, strTemplateValue) = 0 Then

        Else
            'Store the information in the temp list.
            ChangedValuesList.Add(New ChangedSetting(VESettings.VMTemplateID, _
                String.Empty, String.Empty, strGuid, False))
            ChangedValuesList.Add(New ChangedSetting(VESettings.KEY_VM_LABEL, Me.m_conEnvVMs.GetVMLabel, String.Empty, strDisplayName, True))
        End If

        ' Target and option changes come after the source entries, keeping the list in UI order.
        Call Me.m_conProps.GetChanges(Me.TemplateSettings, ChangedValuesList)

        ' The out parameter always receives the stored MAC before the options control sees it.
        MACAddress = Me.m_strMAC
        Call Me.m_objOptions.GetChanges(MACAddress, Me.TemplateSettings, ChangedValuesList)

    End Sub

    ''' <summary>
    ''' Starts from the target selection, then sets the source and power-on fields on it.
    ''' </summary>
    Friend Function GetSelectedProperties() As PropertiesToCommit
        'Return the properties configured by the user.
        Dim Props2Commit As PropertiesToCommit

        Props2Commit = Me.m_conProps.SelectedProperties
        With Props2Commit
            .Environment = Me.m_conEnvVMs.SelectedEnvironment
            .VirtualMachineItem = Me.m_conEnvVMs.SelectedVMTemplate
            .PowerOn = Me.m_objOptions.PowerOn
        End With
        Return Props2Commit
    End Function

    ''' <summary>
    ''' Must run before LoadDatas: this is where the child controls are added to their panels and
    ''' given the resources and connector.
    ''' </summary>
    Public Sub Initialize(ByVal MyEnvironment As VEConnector, ByVal TreenodeName As String, _
        ByVal ObjectType As prileno.vCCAPI.ObjectTypes)


        'Public sub useful to initialize the UserControl from a form.

        Me.VMEnvironment = MyEnvironment
        ' ResourceManager.GetString returns Nothing for a missing name, which leaves the caption
        ' blank.
        Me.grbSource.Text = Me.MainResources.GetString("Source")
        Me.grbTarget.Text = Me.MainResources.GetString("Target")
        Me.grbOptions.Text = Me.MainResources.GetString("Options")


        'Add the controls
        Me.panSource.Controls.Add(Me.m_conEnvVMs)
        Me.panTarget.Controls.Add(Me.m_conProps)
        Me.panOptions.Controls.Add(Me.m_objOptions)

        With Me.m_objOptions
            .Dock = DockStyle.Fill
            .Initialize(Me.MainResources)

            Select Case ObjectType
                Case vCCAPI.ObjectTypes.ADDTemplate
                    'This scenario should never happen

                Case vCCAPI.ObjectTypes.ALTVMID
                Case vCCAPI.ObjectTypes.ALTVMPASSWORD
                Case vCCAPI.ObjectTypes.ANTIVIRSUBCMD
                Case vCCAPI.ObjectTypes.ANTIVIRSUBMAN
                Case vCCAPI.ObjectTypes.ANTIVIRSUBQUAR
                Case vCCAPI.ObjectTypes.ANTIVIRSUBTARGET
                Case vCCAPI.ObjectTypes.ANTIVIRSUBSCHED
                Case vCCAPI.ObjectTypes.ASSIGNSTGAREA
                Case vCCAPI.ObjectTypes.ASSIGNPVSSITE
                    'This scenario, create template, will be handled by another dialog
                Case vCCAPI.ObjectTypes.ASSIGNCONTAINER

            End Select
        End With

        'Initialize both controls
        Me.m_conEnvVMs.Initialize(Me.MainResources, MyEnvironment, TreenodeName)
        Me.m_conProps.Initialize(MyEnvironment)

        'Enable the group box with the collection name or replace mode
        Me.m_conProps.SetLockModeUI(False)
    End Sub

    ''' <summary>
    ''' Checks in order source, target, options and returns the first result that is not OK. A
    ''' source change returns RESULTS_BAD_TEMPLATE without setting ErrorMessage.
    ''' </summary>
    Public Function IsChanged(ByRef ErrorMessage As String) As prileno.vCCAPI.TabPage.SaveValidateResults


        Dim objResult As prileno.vCCAPI.TabPage.SaveValidateResults

        ' Before LoadDatas there are no saved values to compare with, so nothing is reported as
        ' changed.
        If Me.TemplateSettings Is Nothing Then
            Return vCCAPI.TabPage.SaveValidateResults.RESULTS_OK
        End If

        If Me.m_conEnvVMs.IsChanged Then
            Return vCCAPI.TabPage.SaveValidateResults.RESULTS_BAD_TEMPLATE
        End If

        objResult = Me.m_conProps.IsChanged(ErrorMessage, Me.TemplateSettings)

        If objResult <> vCCAPI.TabPage.SaveValidateResults.RESULTS_OK Then
            Return objResult
        End If


        Return Me.m_objOptions.IsChanged(ErrorMessage, Me.TemplateSettings, Me.m_strMAC)

    End Function

    ''' <summary>
    ''' Returns whether a group with the minimum number of controls is filled
    ''' out properly. Currently, the group is composed of:
    ''' - VM Template
    ''' - PVSSite or Container
    ''' When any of those items are not selected, the Save / OK Button on the
    ''' CreateTemplate dialog will be disabled.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsValid() As Boolean

        Dim bReturn As Boolean
        Dim Props As PropertiesToCommit

        ' Valid only when the target properties are valid and a VM template with a non-empty
        ' identifier is selected.
        bReturn = Me.m_conProps.IsValid
        Props = Me.GetSelectedProperties
        If bReturn = False OrElse Props.VirtualMachineItem Is Nothing OrElse _
            String.IsNullOrEmpty(Props.VirtualMachineItem.Identifier) Then
            bReturn = False
        End If
        Return bReturn
    End Function


    ''' <summary>
    ''' Fills all three child controls from saved settings; Initialize must have run first.
    ''' </summary>
    Public Sub LoadDatas(ByVal Environments As Dictionary(Of Integer, VirtualEnvironment), ByVal Settings As Dictionary(Of VESettings, String), _
        ByVal ItemIsLocked As Boolean)

        'Fill out all the Details
        'The Custom Template parameter only receives a setting with the correct value
        ' when someone is trying to edit an already COMMITED Template.
        ' The information is actually stored on a per-vm basis. A simple evaluation of
        ' the differences within all VMs can trigger an option (to allow editing for 
        ' a full TemplateComposition)

        Try
            Me.Cursor = Cursors.WaitCursor
            Me.m_bLoading = True
            Me.EnvironmentsList = Environments
            ' A Nothing argument becomes an empty dictionary, so later key checks find nothing
            ' saved instead of throwing.
            If Settings Is Nothing Then
                Me.TemplateSettings = New Dictionary(Of VESettings, String)
            Else
                Me.TemplateSettings = Settings
            End If

            Dim StrEnv As String = String.Empty
            Dim VMTemplateStruct As VEStructureItem = Nothing

            If Me.TemplateSettings.ContainsKey(VESettings.PVSEnvironment) Then
                StrEnv = Me.TemplateSettings.Item(VESettings.PVSEnvironment)
            End If

            ' When VMTemplateID is saved, KEY_VM_LABEL must be saved too, or the Item lookup
            ' throws KeyNotFoundException.
            If Me.TemplateSettings.ContainsKey(VESettings.VMTemplateID) Then
                VMTemplateStruct = New VEStructureItem( _
                    Me.TemplateSettings.Item(VESettings.KEY_VM_LABEL), Me.TemplateSettings.Item(VESettings.VMTemplateID), VEStructureTypes.vmTemplateFolder)
            End If
            'Load the environments and VM templates
            Me.m_conEnvVMs.LoadData(Environments, StrEnv, VMTemplateStruct, Me.IsSubControl)

            'If a vVEnvironment was found....
            If String.IsNullOrEmpty(StrEnv) = False Then
                ' StrEnv must parse as an Int32 and be a key of Environments, or this throws; the
                ' event is raised only after the picker has loaded its data.
                RaiseEvent EnvironmentChanged(Environments.Item(Convert.ToInt32(StrEnv)))
            End If

            'Enable the controls
            Me.m_conEnvVMs.EnableControls(ItemIsLocked)

            'Load the destination properties
            Me.m_conProps.SavedSettings = Me.TemplateSettings
            ' SavedSettings is assigned first so the properties control loads against the same
            ' dictionary this control compares with; both share one reference.
            Me.m_conProps.LoadItems4Template(Me.m_conEnvVMs.SelectedEnvironment, ItemIsLocked, Me.IsSubControl)

            'Load the options values. All of them!
            Me.m_objOptions.LoadData(Me.m_strMAC, Settings, ItemIsLocked)

            ' Raised while m_bLoading is still True so the dialog gets the initial OK/Save state
            ' right after loading.
            RaiseEvent PropertiesChanged(Me.IsValid)


        Finally
            ' Runs even when loading throws, so the flag and the wait cursor never stay set.
            Me.m_bLoading = False
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' To enable / disable the Options and Properties groups
    ''' </summary>
    ''' <param name="Unlock">True to unlock the control (enable), false otherwise.</param>
    ''' <remarks></remarks>
    Friend Sub LockUI(ByVal Unlock As Boolean)

        ' The same flag goes to all three controls; True enables them.
        Me.m_conEnvVMs.EnableControls(Unlock)
        Me.m_conProps.SetLockModeUI(Unlock)
        Me.m_objOptions.LockUI(Unlock)
    End Sub

    ''' <summary>
    ''' Only the source keys are written here; target and option values in TemplateSettings are left
    ''' as they are. Throws if LoadDatas has not run, because TemplateSettings is then Nothing.
    ''' </summary>
    Friend Sub SetPropertiesAsSaved()
        'To "save" the current settings as they were saved in CC, and thus reset the
        'IsChanged state.

        'Source
        If Me.TemplateSettings.ContainsKey(VESettings.PVSEnvironment) Then
            ' Update when the key exists and Add otherwise, because Add throws on a duplicate key.
            Me.TemplateSettings.Item(VESettings.PVSEnvironment) = Me.m_conEnvVMs.SelectedEnvironment.Identifier
        Else
            Me.TemplateSettings.Add(VESettings.PVSEnvironment, Me.m_conEnvVMs.SelectedEnvironment.Identifier)
        End If

        If Me.TemplateSettings.ContainsKey(VESettings.VMTemplateID) Then
            Me.TemplateSettings.Item(VESettings.VMTemplateID) = Me.m_conEnvVMs.SelectedVMTemplate.Identifier
        Else
            Me.TemplateSettings.Add(VESettings.VMTemplateID, Me.m_conEnvVMs.SelectedVMTemplate.Identifier)
        End If

        ' Resets the picker's own changed state so the first check in IsChanged passes.
        Me.m_conEnvVMs.SetPropertiesAsSaved()

    End Sub

#End Region

#Region " Private Routines "


    ''' <summary>
    ''' When a new environment is selected, this method should fire the appropriate
    ''' events to refresh the contents of the combo and treeviews for the Properties
    ''' and the VM Template UI.
    ''' </summary>
    ''' <param name="SelectedVE"></param>
    ''' <remarks></remarks>
    Private Sub m_conEnvVMs_EnvironmentChanged(ByVal SelectedVE As VirtualEnvironment) Handles m_conEnvVMs.EnvironmentChanged

        'Fire the events to refresh all the data.
        If Me.m_conProps IsNot Nothing Then
            With Me.m_conProps
                ' The target properties are refreshed before the parent is notified, so the parent
                ' sees the new environment already applied.
                .SelectedEnvironment = SelectedVE
            End With
        End If

        RaiseEvent EnvironmentChanged(SelectedVE)

    End Sub

    ''' <summary>
    ''' This method should throw the event FillEnvironmentClass
    ''' that will be (hopefully) handled by a parent form that will
    ''' fill out a VirtualEnvironment object so it can be passed
    ''' up this call stack.
    ''' </summary>
    ''' <param name="VE2Fill">Determines which kind of VE type to return. 
    ''' It could be a VInstance, vCenterServer, EsxServer class.</param>
    ''' <remarks></remarks>
    Private Sub FillSelectedEnvironmentClass(ByRef VE2Fill As VirtualEnvironment) _
        Handles m_conEnvVMs.FillSelectedEnvironmentClass, m_conProps.FillSelectedEnvironmentClass

        ' The argument stays ByRef through both events, so a parent handler's assignment reaches
        ' the child that raised it; with no handler, VE2Fill stays as passed.
        RaiseEvent FillEnvironmentClass(VE2Fill)

    End Sub

    Private Sub m_conEnvVMs_SetCursor(ByVal Cursor2Set As System.Windows.Forms.Cursor) Handles m_conEnvVMs.SetCursor
        Me.Cursor = Cursor2Set
    End Sub

    Private Sub m_conProps_SelectionChanged() Handles m_conProps.SelectionChanged
        ' Apart from LoadDatas, this is the only place PropertiesChanged is raised; a source-only
        ' change does not raise it here.
        RaiseEvent PropertiesChanged(Me.IsValid)
    End Sub

#End Region

End Class
End Namespace
