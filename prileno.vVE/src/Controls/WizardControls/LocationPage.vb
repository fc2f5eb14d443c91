' Hosts an embedded VEProperties control in which the user picks where a new or cloned virtual
' machine goes: environment, datacenter, folder, cluster, host, datastore and resource pool, or
' the SCVMM library and path settings. Callers first prepare it with SetEnvironments,
' SetCurrentEnvironment or Prepare4Clone, each of which initializes the embedded control with a
' connector before loading items. The wizard then reads the selection back through GetProperties,
' GetCloneProperties and GetSummitInfos. Four of the embedded control's events are re-raised
' outward, while its SelectionChanged event re-runs validation to enable or disable the wizard's
' Next button. m_Cloning, set only by Prepare4Clone, changes both validation and the summary.
Option Strict On
Option Explicit On
Imports prileno.vCCAPI.Wizard
Imports prileno.vCCAPI.Dialogs
Imports System.Resources
Imports prileno.vCCAPI
Imports prileno.vCCCommonLib
Imports System.Windows.Forms

Namespace Controls.WizardControls
    Public Class LocationPage

        Implements IWizardUserControl, IWizardUserControlActivated, _
        IVECreateWizardPage, IVECreateViaCloneWizardPage

#Region "Events"
        ''' <summary>
        ''' ByRef is passed straight through from the embedded control's event, so a handler that
        ''' assigns a new instance hands it back to VEProperties.
        ''' </summary>
        Public Event FillEnvironmentClass(ByRef VE2Fill As VirtualEnvironment)
        Public Event GuestOsDefaultsListChanged(ByRef guestOsDefaultsList As List(Of GuestOsDefaultConfiguration))
        Public Event SelectedEnvironmentChanged(selectedEnvironment As VirtualEnvironment)
        Public Event SelectedHostTypeChanged(hostType As VEStructureTypes)
#End Region

#Region "Fields"
        ' Environment
        Private m_Env As VirtualEnvironment

        ' evironment type
        Private m_VEType As VirtualEnvironmentType = VirtualEnvironmentType.VMware

        ' Default properties
        Private m_DefProps As PropertiesToCommit

        ' Connector
        Private WithEvents m_objProps As VEProperties
        ''' <summary>
        ''' Set by SetEnvironments, SetCurrentEnvironment or Prepare4Clone; GetSummitInfos reads its
        ''' MyType, so it must be set before a summary that shows the environment.
        ''' </summary>
        Private m_Connector As VEConnector

        ' is visible
        Private m_bVisible As Boolean

        ' is custom
        Private m_bCustom As Boolean
        ''' <summary>
        ''' Set to True by UserControlActivated just before it calls ValidateDetails, so validation
        ''' from activation skips the datastore reload; ValidateDetails resets it to False on every
        ''' call.
        ''' </summary>
        Private m_bInternCheck As Boolean

        ' is cloning
        Private m_Cloning As Boolean

        ' clone template page
        Private m_bCloneTempPage As Boolean

        ' page index
        Private m_intIndex As Int32

        ' Page key
        Private m_Strings As ResourceManager
        ''' <summary>
        ''' Header and title are read from the resource manager once, in Initialize.
        ''' </summary>
        Private m_strHeader As String
        Private m_strTitle As String
        Private m_strKey As String

        ' form remember
        Private m_WizardForm As prileno.vCCCommonLib.Dialogs.DialogWizardTemplate
#End Region

#Region "Properties"
        Friend Property EnvironmentConnector() As VEConnector
            Get
                Return m_Connector
            End Get
            Set(Value As VEConnector)
                m_Connector = Value
            End Set
        End Property
        Public ReadOnly Property HeaderDescription() As String Implements prileno.vCCAPI.Wizard.IWizardUserControl.HeaderDescription
            Get
                Return m_strHeader
            End Get
        End Property

        Public ReadOnly Property HeaderTitle() As String Implements prileno.vCCAPI.Wizard.IWizardUserControl.HeaderTitle
            Get
                Return m_strTitle
            End Get
        End Property

        Public Property IsCloneTemplatePage() As Boolean Implements IVECreateViaCloneWizardPage.IsCloneTemplatePage
            Get
                Return m_bCloneTempPage
            End Get
            Set(ByVal Value As Boolean)
                m_bCloneTempPage = Value
            End Set
        End Property

        Public ReadOnly Property IsCustomPage() As Boolean Implements IVECreateWizardPage.IsCustomPage
            Get
                Return m_bCustom
            End Get
        End Property
        Friend ReadOnly Property LocationControl() As VEProperties
            Get
                Return m_objProps
            End Get
        End Property
        Friend ReadOnly Property LocationProperties() As PropertiesToCommit
            Get
                Return m_objProps.SelectedProperties
            End Get
        End Property

        Public Property PageIndex() As Int32 Implements IVECreateWizardPage.PageIndex
            Get
                Return m_intIndex
            End Get
            Set(ByVal Value As Int32)
                m_intIndex = Value
            End Set
        End Property

        Public Property PageKey() As System.String Implements IVECreateWizardPage.PageKey
            Get
                Return m_strKey
            End Get
            Set(ByVal Value As System.String)
                m_strKey = Value
            End Set
        End Property

        Public Property PageIsVisible() As Boolean Implements IVECreateWizardPage.PageIsVisible
            Get
                Return m_bVisible
            End Get
            Set(ByVal Value As Boolean)
                m_bVisible = Value
            End Set
        End Property

        ''' <summary>
        ''' Always False, so this page is never treated as the wizard's welcome page.
        ''' </summary>
        Public ReadOnly Property WelcomePage() As Boolean Implements prileno.vCCAPI.Wizard.IWizardUserControl.WelcomePage
            Get
                Return False
            End Get
        End Property
#End Region

#Region "Constructors"
        ''' <summary>
        ''' The key defaults to the index as text, so index 3 gives the key "3". m_VEType is
        ''' assigned before Initialize because Initialize builds the VEProperties control for that
        ''' type.
        ''' </summary>
        Public Sub New(ByVal Index As Int32, ByVal Strings As ResourceManager, _
                                                 ByVal IsCustom As Boolean, Optional ByVal VEType As VirtualEnvironmentType = VirtualEnvironmentType.VMware)

            ' Dieser Aufruf ist für den Designer erforderlich.
            InitializeComponent()

            Me.m_VEType = VEType

            Me.Initialize(Index, Index.ToString, Strings, IsCustom)
        End Sub
        Public Sub New(ByVal Index As Int32, ByVal Key As String, ByVal Strings As ResourceManager, _
                                                 ByVal IsCustom As Boolean, Optional ByVal VEType As VirtualEnvironmentType = VirtualEnvironmentType.VMware)

            ' Dieser Aufruf ist für den Designer erforderlich.
            InitializeComponent()

            Me.m_VEType = VEType

            ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
            Me.Initialize(Index, Key, Strings, IsCustom)
        End Sub

        ''' <summary>
        ''' Strings must not be Nothing, since two resource strings are read from it here. The page
        ''' starts out visible.
        ''' </summary>
        Private Sub Initialize(ByVal Index As Int32, ByVal Key As String, ByVal Strings As ResourceManager, _
                                                 ByVal IsCustom As Boolean)
            Me.m_Strings = Strings
            Me.m_bCustom = IsCustom
            Me.PageIndex = Index
            Me.PageKey = Key
            Me.PageIsVisible = True
            Me.m_strHeader = Strings.GetString("HeaderLocationPage")
            Me.m_strTitle = Strings.GetString("TitleLocationPage")

            ' Assigning the WithEvents field attaches the Handles methods below. Every other
            ' member uses m_objProps, so it exists only after construction.
            Me.m_objProps = New VEProperties(Me.m_VEType)
            Me.panFill.Controls.Add(Me.m_objProps)
            Me.m_objProps.Dock = System.Windows.Forms.DockStyle.Top

        End Sub

#End Region

#Region "Methods"
        ''' <summary>
        ''' Copies each location field from the current selection into the caller's object by direct
        ''' assignment, unlike GetProperties, which calls Copy. HardDiskFormat is transferred only
        ''' for VMware; for other types the caller's value stays.
        ''' </summary>
        Public Sub GetCloneProperties(ByRef PropertiesClass As PropertiesToCommit) Implements IVECreateViaCloneWizardPage.GetCloneProperties
            With PropertiesClass
                .Datacenter = Me.m_objProps.SelectedProperties.Datacenter
                .VMFolder = Me.m_objProps.SelectedProperties.VMFolder
                .Cluster = Me.m_objProps.SelectedProperties.Cluster
                .Host = Me.m_objProps.SelectedProperties.Host
                .Datastore = Me.m_objProps.SelectedProperties.Datastore
                .ResourcePool = Me.m_objProps.SelectedProperties.ResourcePool
                .SCVMMAddPathToList = Me.m_objProps.SelectedProperties.SCVMMAddPathToList
                .SCVMMFilePath = Me.m_objProps.SelectedProperties.SCVMMFilePath
                .SCVMMPinToPath = Me.m_objProps.SelectedProperties.SCVMMPinToPath
                .SCVMMStoreInLibrary = Me.m_objProps.SelectedProperties.SCVMMStoreInLibrary
                If Me.m_VEType = VirtualEnvironmentType.VMware Then
                    .HardDiskFormat = Me.m_objProps.SelectedProperties.HardDiskFormat
                End If
            End With
        End Sub
        ''' <summary>
        ''' EnvironmentID and EnvironmentName are written only when an environment is selected;
        ''' otherwise they keep the caller's values. Each structure item goes through its Copy
        ''' method, so none of the six may be Nothing.
        ''' </summary>
        Public Sub GetProperties(ByRef PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.GetProperties
            Dim props As PropertiesToCommit = Me.m_objProps.SelectedProperties

            If Me.m_objProps.SelectedEnvironment IsNot Nothing Then
                PropertiesClass.EnvironmentID = Me.m_objProps.SelectedEnvironment.DBIndex
                PropertiesClass.EnvironmentName = Me.m_objProps.SelectedEnvironment.DisplayName
            End If
            PropertiesClass.Datacenter = props.Datacenter.Copy
            PropertiesClass.Cluster = props.Cluster.Copy
            PropertiesClass.Host = props.Host.Copy
            PropertiesClass.ResourcePool = props.ResourcePool.Copy
            PropertiesClass.Datastore = props.Datastore.Copy
            PropertiesClass.VMFolder = props.VMFolder.Copy
        End Sub
        ''' <summary>
        ''' Appends "label|value" entries whose labels come from resources. Example: VMware while
        ''' cloning gives Datacenter, Folder, Cluster, Host, Datastore or Datastore Cluster,
        ''' Resource Pool, then Hard Disk Format. SCVMM storing in the library gives Library,
        ''' Library Share and File Path. An Environment entry comes first when environments are
        ''' shown and one is selected.
        ''' </summary>
        Public Sub GetSummitInfos(ByRef Infos As Queue(Of String)) Implements IVECreateWizardPage.GetSummitInfos
            If Me.m_objProps.ShowEnvironments AndAlso Me.m_objProps.SelectedEnvironment IsNot Nothing Then
                ' The EnvironmentLabel resource is used as a format string whose placeholder takes
                ' the connector's type name, so m_Connector must be set here.
                Infos.Enqueue(String.Format(m_Strings.GetString("EnvironmentLabel"), Me.m_Connector.MyType.ToString) & "|" & Me.m_objProps.SelectedEnvironment.DisplayName)
            End If
            With Me.m_objProps.SelectedProperties
                If Not Me.m_VEType = VirtualEnvironmentType.SCVMM Then
                    Infos.Enqueue(m_Strings.GetString("DatacenterLabel") & "|" & .Datacenter.DisplayName)
                    Infos.Enqueue(m_Strings.GetString("FolderLabel") & "|" & .VMFolder.DisplayName)
                    Infos.Enqueue(m_Strings.GetString("ClusterComputeResourceLabel") & "|" & .Cluster.DisplayName)
                End If
                ' When SCVMM stores the machine in the library, the host item holds the library,
                ' so it gets the library label instead of the host label.
                If Me.m_VEType = VirtualEnvironmentType.SCVMM AndAlso .SCVMMStoreInLibrary Then
                    Infos.Enqueue(m_Strings.GetString("LibraryLabel") & "|" & .Host.DisplayName)
                Else
                    Infos.Enqueue(m_Strings.GetString("HostLabel") & "|" & .Host.DisplayName)
                End If
                If Me.m_VEType = VirtualEnvironmentType.SCVMM Then
                    If .SCVMMStoreInLibrary Then
                        Infos.Enqueue(m_Strings.GetString("LibraryShareLabel") & "|" & .Datastore.Name)
                    Else
                        Infos.Enqueue(m_Strings.GetString("HostVolumeLabel") & "|" & .Datastore.Name)
                    End If
                Else
                    ' A datastore cluster is labelled apart from a single datastore, though both
                    ' show the item's Name.
                    If .Datastore.MyType = VEStructureTypes.DatastoreCluster Then
                        Infos.Enqueue(m_Strings.GetString("SummitDatastoreCluster") & "|" & .Datastore.Name)
                    Else
                        Infos.Enqueue(m_Strings.GetString("SummitDatastore") & "|" & .Datastore.Name)
                    End If
                End If
                If Me.m_VEType = VirtualEnvironmentType.SCVMM Then
                    Infos.Enqueue(m_Strings.GetString("FilePathLabel") & "|" & .SCVMMFilePath)
                Else
                    Infos.Enqueue(m_Strings.GetString("ResourcePoolLabel") & "|" & .ResourcePool.DisplayName)
                End If
                ' The hard disk format is listed only for VMware clones, matching
                ' GetCloneProperties, which transfers it only for VMware.
                If Me.m_VEType = VirtualEnvironmentType.VMware AndAlso Me.m_Cloning Then
                    Infos.Enqueue(m_Strings.GetString("HardDiskFormatLabel") & "|" & Me.m_objProps.GetHardDiskFormatString)
                End If
            End With
        End Sub

        ''' <summary>
        ''' Keeps the connector, environment and defaults so SetCloneProperties can reload them
        ''' later. m_Cloning is set after loading, and nothing in this class resets it.
        ''' </summary>
        Public Sub Prepare4Clone(ByVal Connector As VEConnector, ByVal CurrentEnvironment As VirtualEnvironment, ByVal DefaultProperties As PropertiesToCommit)
            Me.m_Connector = Connector
            Me.m_Env = CurrentEnvironment
            Me.m_DefProps = DefaultProperties
            With Me.m_objProps
                .Initialize(Connector)
                .LoadItems4CreateByCloning(CurrentEnvironment, DefaultProperties)
            End With
            Me.m_Cloning = True
        End Sub

        ''' <summary>
        ''' Clears the stored defaults and records the connector even when CurrentEnvironment is
        ''' Nothing. In that case it returns before the embedded control is reinitialized, leaving
        ''' its previous state.
        ''' </summary>
        Public Sub SetCurrentEnvironment(Connector As VEConnector, ByVal CurrentEnvironment As VirtualEnvironment)
            Me.m_Connector = Connector
            Me.m_DefProps = Nothing
            If CurrentEnvironment Is Nothing Then Return
            With Me.m_objProps
                .Initialize(Connector)
                .SelectedEnvironment = CurrentEnvironment
                ' Existing selections are cleared for the connector's type before the items are
                ' loaded again for the new environment.
                If Not .SelectedProperties Is Nothing Then .SelectedProperties.Clear(Connector.MyType)
                .LoadItems4CreateVM(True)
            End With

        End Sub

        ''' <summary>
        ''' Keeps DefaultProperties itself in m_DefProps for later restores, but hands the embedded
        ''' control a Copy. As in the two-argument overload, a Nothing environment returns right
        ''' after storing the connector and defaults.
        ''' </summary>
        Public Sub SetCurrentEnvironment(Connector As VEConnector, ByVal CurrentEnvironment As VirtualEnvironment, DefaultProperties As PropertiesToCommit)
            Me.m_Connector = Connector
            Me.m_DefProps = DefaultProperties
            If CurrentEnvironment Is Nothing Then Return

            With Me.m_objProps
                .Initialize(Connector)
                .SelectedEnvironment = CurrentEnvironment
                If Not .SelectedProperties Is Nothing Then .SelectedProperties.Clear(Connector.MyType)
                If DefaultProperties Is Nothing Then
                    .LoadItems4CreateByCloning(CurrentEnvironment, Nothing)
                Else
                    .LoadItems4CreateByCloning(CurrentEnvironment, DefaultProperties.Copy)
                End If
            End With
        End Sub

        ''' <summary>
        ''' Gives the embedded control the whole dictionary of environments to choose from, keyed by
        ''' Int32, instead of a single preselected one.
        ''' </summary>
        Public Sub SetEnvironments(ByVal Connector As VEConnector, _
                                                    ByVal Environments As System.Collections.Generic.IDictionary(Of Int32, VirtualEnvironment))
            Me.m_Connector = Connector

            With Me.m_objProps
                .Initialize(Connector)
                .LoadItems4CreateVM(Environments)
            End With
        End Sub

        ''' <summary>
        ''' Order matters. With no properties given and stored defaults present, it reloads a copy
        ''' of the defaults for the currently selected environment and stops. Otherwise it needs
        ''' m_Env, which only Prepare4Clone sets, and does nothing without it. Then it reselects
        ''' m_Env and loads a copy of the given properties, or none.
        ''' </summary>
        Public Sub SetCloneProperties(ByVal PropertiesClass As PropertiesToCommit) Implements IVECreateViaCloneWizardPage.SetCloneProperties
            If PropertiesClass Is Nothing AndAlso Me.m_DefProps IsNot Nothing Then
                Me.m_objProps.LoadItems4CreateByCloning(Me.m_objProps.SelectedEnvironment, Me.m_DefProps.Copy)
                Return
            End If
            If Me.m_Env Is Nothing Then Return
            Me.m_objProps.SelectedEnvironment = Me.m_Env
            If PropertiesClass Is Nothing Then
                Me.m_objProps.LoadItems4CreateByCloning(Me.m_Env, Nothing)
            Else
                Me.m_objProps.LoadItems4CreateByCloning(Me.m_Env, PropertiesClass.Copy)
            End If
        End Sub

        ''' <summary>
        ''' Passes the create properties straight to the embedded control.
        ''' </summary>
        Public Sub SetProperties(ByVal PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.SetProperties

            Me.m_objProps.SetPropertiesCreate(PropertiesClass, True)
        End Sub


        ''' <summary>
        ''' The wizard form is taken three parents up and cached on first use; CType throws if that
        ''' ancestor is not a DialogWizardTemplate, so the page must already sit at that depth in
        ''' the wizard.
        ''' </summary>
        Public Sub UserControlActivated() Implements prileno.vCCAPI.Wizard.IWizardUserControlActivated.UserControlActivated
            Me.m_bInternCheck = True
            If Me.m_WizardForm Is Nothing Then
                Me.m_WizardForm = CType(Me.Parent.Parent.Parent, prileno.vCCCommonLib.Dialogs.DialogWizardTemplate)
            End If
            ' Next is enabled exactly when the selection validates.
            Me.m_WizardForm.buttonNext.Enabled = Me.ValidateDetails()
        End Sub

        ''' <summary>
        ''' When called from outside activation for a non-clone whose selected datastore reports
        ''' zero total capacity, it refills datastores and swaps in the host's entry with the same
        ''' Identifier. Example: the wizard calls it directly with a datastore whose CapacityTotal
        ''' is 0, so FillDatastores runs and the matching entry replaces the selection. Through
        ''' UserControlActivated the flag is True and the reload is skipped.
        ''' </summary>
        Public Function ValidateDetails() As Boolean Implements IWizardUserControl.ValidateDetails
            If Not Me.m_Cloning AndAlso Not Me.m_bInternCheck AndAlso _
                    Me.m_objProps.SelectedProperties.Datastore IsNot Nothing AndAlso _
                    Me.m_objProps.SelectedProperties.Datastore.CapacityTotal = Decimal.Zero Then
                ' get data again from new host
                Me.m_objProps.FillDatastores()
                ' If the host has no datastore list, the selected datastore stays unchanged, and
                ' so does its zero capacity.
                If Me.m_objProps.SelectedProperties.Host.Datastores IsNot Nothing Then
                    For Each kvp As Generic.KeyValuePair(Of String, VEStructureItem) In Me.m_objProps.SelectedProperties.Host.Datastores
                        ' String.Compare with two arguments is case-sensitive and
                        ' culture-sensitive; the first match ends the search.
                        If String.Compare(kvp.Value.Identifier, Me.m_objProps.SelectedProperties.Datastore.Identifier) = 0 Then
                            Me.m_objProps.SelectedProperties.Datastore = kvp.Value
                            Exit For
                        End If
                    Next
                End If
            End If
            ' Reset so the next call that does not come through activation can reload datastores
            ' again.
            Me.m_bInternCheck = False
            Return Me.m_objProps.IsValid()
        End Function

        ''' <summary>
        ''' Re-raised unchanged so the page's owner can fill the environment the embedded control
        ''' asks for.
        ''' </summary>
        Private Sub m_objProps_FillSelectedEnvironmentClass(ByRef VE2Fill As VirtualEnvironment) Handles m_objProps.FillSelectedEnvironmentClass
            RaiseEvent FillEnvironmentClass(VE2Fill)
        End Sub

        ''' <summary>
        ''' Not re-raised; every selection change revalidates and updates the Next button through
        ''' the same path as activation, which skips the datastore reload.
        ''' </summary>
        Private Sub m_objProps_SelectionChanged() Handles m_objProps.SelectionChanged
            Me.UserControlActivated()
        End Sub

        ''' <summary>
        ''' The list is forwarded to listeners of GuestOsDefaultsListChanged.
        ''' </summary>
        Private Sub m_opjProps_GuestOsDefaultsChanged(ByRef guestOsDefaults As System.Collections.Generic.List(Of GuestOsDefaultConfiguration)) Handles m_objProps.GuestOsDefaultsChanged
            RaiseEvent GuestOsDefaultsListChanged(guestOsDefaults)
        End Sub

        ''' <summary>
        ''' Forwarded so the wizard learns of environment changes made inside the embedded control.
        ''' </summary>
        Private Sub m_objProps_EnvironmentSelectionChanged(selectedEnvironment As VirtualEnvironment) Handles m_objProps.EnvironmentSelectionChanged
            RaiseEvent SelectedEnvironmentChanged(selectedEnvironment)
        End Sub

        ''' <summary>
        ''' Forwarded as SelectedHostTypeChanged with the same VEStructureTypes value.
        ''' </summary>
        Private Sub m_objProps_HostTypeChanged(hostType As VEStructureTypes) Handles m_objProps.HostTypeChanged
            RaiseEvent SelectedHostTypeChanged(hostType)
        End Sub

#End Region

    End Class
End Namespace
