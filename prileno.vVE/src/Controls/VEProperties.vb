Imports System.Resources
Imports prileno.vVE.Dialogs

Namespace Controls

    ''' <summary>
    ''' Shows the target of a create, clone, convert or migrate operation within one virtual
    ''' environment: datacenter, host or cluster, resource pool, VM folder, datastore and, for
    ''' Microsoft environments, the path on the host. Each value is picked with its browse button
    ''' (SelectProperty, SelectStorageAndDatastore, SelectDiskVolumeAndPath) from the lists the
    ''' connector handed to Initialize reads; the choice is read back through SelectedProperties.
    ''' </summary>
    Public Class VEProperties
        Inherits UserControl

        ''' <summary>
        ''' DialogType values. Each LoadItems4* method sets one before it loads. None stays until
        ''' the first of them is called. Only MigrateDialog changes what IsValid asks for.
        ''' </summary>
        Public Enum UseType
            None = 0
            CloneDialog = 1
            MigrateDialog = 2
            ConvertToVMDialog = 3
            CreateVM = 4
            CreateByCloning = 5
            Template = 6
        End Enum

#Region "Events"
        ''' <summary>
        ''' Raised after LoadInfrastructure and after every browse-button click, including clicks
        ''' where the user cancelled the dialog, so handlers must not assume a value changed.
        ''' </summary>
        Public Event SelectionChanged()
        ''' <summary>
        ''' ByRef, so a handler that assigns a new object replaces the caller's variable.
        ''' cboEnvironment_SelectedIndexChanged and LoadItems4Template go on with whatever the
        ''' handler left in it.
        ''' </summary>
        Public Event FillSelectedEnvironmentClass(ByRef VE2Fill As VirtualEnvironment)
        Public Event GuestOsDefaultsChanged(ByRef guestOsDefaults As List(Of GuestOsDefaultConfiguration))
        ''' <summary>
        ''' Raised only from the environment combo, after FillSelectedEnvironmentClass and before
        ''' the infrastructure of the new environment is read.
        ''' </summary>
        Public Event EnvironmentSelectionChanged(selectedEnvironment As VirtualEnvironment)
        ''' <summary>
        ''' Raised with the type of the item picked in the host row, for example Cluster when a
        ''' cluster was chosen, so the parent can adapt to a cluster or a single host.
        ''' </summary>
        Public Event HostTypeChanged(hostType As VEStructureTypes)
#End Region

#Region "Class Variables"
        ''' <summary>
        ''' Set by the constructor and overwritten by Initialize with the connector's type. It
        ''' decides whether the path row shows and which type new PropertiesToCommit objects get.
        ''' </summary>
        Private m_VEType As VirtualEnvironmentType
        ''' <summary>
        ''' Nothing until Initialize. While it is Nothing, LoadEnvironment only records the
        ''' environment, and the browse buttons do nothing.
        ''' </summary>
        Private m_Connector As VEConnector
        Private m_Environment As VirtualEnvironment
        ''' <summary>
        ''' Replaced as a whole through SelectedProperties, but the browse buttons change its
        ''' members in place. An object handed in as defaults is therefore changed by the user's
        ''' picks.
        ''' </summary>
        Private m_Properties As PropertiesToCommit
        Private m_DialogType As UseType = UseType.None
        Private m_ShowEnvironments As Boolean
        ''' <summary>
        ''' True while the combo is refilled, so that clearing and adding items does not run the
        ''' selection handler and load an environment half-way.
        ''' </summary>
        Private m_Loading As Boolean
        ''' <summary>
        ''' Structure tree read by LoadInfrastructure. While it is Nothing, BrowseButton_Click exits
        ''' at once. Datacenter children are filled into it lazily by GetDatacenterItem.
        ''' </summary>
        Private m_Infrastructure As SortedList(Of String, VEStructureItem)
        ''' <summary>
        ''' Set only by LoadItems4Migrate; in every other mode it is Nothing when passed to the
        ''' datastore dialog.
        ''' </summary>
        Private m_VirtualMachines As List(Of VirtualMachine)
        Private m_resMain As ResourceManager

        ''' <summary>
        ''' WithEvents so that the Handles clause of cboEnvironment_SelectedIndexChanged is wired
        ''' up.
        ''' </summary>
        Private WithEvents cboEnvironment As New ComboBox
        ''' <summary>
        ''' Three columns: label, value box and button. Controls are added without cell positions,
        ''' so each row must add exactly three controls or the later rows shift.
        ''' </summary>
        Private m_Table As New TableLayoutPanel
        Private m_EnvironmentLabel As Label
        ''' <summary>
        ''' The value box of each row, keyed by the structure type the row picks. Volume is the
        ''' path row.
        ''' </summary>
        Private m_Values As New Dictionary(Of VEStructureTypes, TextBox)
        ''' <summary>
        ''' Label of each row, keyed like m_Values. SelectItem uses its text as the dialog title,
        ''' and ShowValues hides the Volume label.
        ''' </summary>
        Private m_Labels As New Dictionary(Of VEStructureTypes, Label)
        ''' <summary>
        ''' Browse button of each row. SetLockModeUI enables or disables them all, and ShowValues
        ''' hides the Volume button outside Microsoft environments.
        ''' </summary>
        Private m_Buttons As New Dictionary(Of VEStructureTypes, Button)
#End Region

#Region "Constructors"
        ''' <summary>
        ''' Builds the environment row and then one row per structure type. VEType only matters
        ''' until Initialize replaces it with the connector's type.
        ''' </summary>
        Public Sub New(ByVal VEType As VirtualEnvironmentType)
            m_VEType = VEType
            m_Properties = New PropertiesToCommit(VEType)

            m_Table.ColumnCount = 3
            m_Table.AutoSize = True
            m_Table.Dock = DockStyle.Fill
            m_Table.ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
            m_Table.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
            m_Table.ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
            m_EnvironmentLabel = NewLabel("EnvironmentLabel")
            cboEnvironment.DropDownStyle = ComboBoxStyle.DropDownList
            cboEnvironment.Dock = DockStyle.Fill
            m_Table.Controls.Add(m_EnvironmentLabel)
            m_Table.Controls.Add(cboEnvironment)
            ' An empty third cell keeps the environment row at three controls, so the rows below
            ' stay aligned with the three columns.
            m_Table.Controls.Add(New Label)
            AddRow("DatacenterLabel", VEStructureTypes.DataCenter)
            AddRow("HostLabel", VEStructureTypes.HostSystem)
            AddRow("ResourcePoolLabel", VEStructureTypes.ResourcePool)
            AddRow("VMFolderLabel", VEStructureTypes.VMFolder)
            AddRow("DatastoreLabel", VEStructureTypes.Datastore)
            AddRow("PathLabel", VEStructureTypes.Volume)
            Me.Controls.Add(m_Table)
            Me.AutoSize = True
            ' The environment row stays hidden unless LoadItems4CreateVM is called with a list of
            ' environments.
            ShowEnvironmentRow(False)
            ' Fills the boxes from the fresh PropertiesToCommit. Nothing is shown when it carries
            ' no host, since ShowValues exits early in that case.
            ShowValues()
        End Sub

        ''' <summary>
        ''' Label text comes from the string resources. GetLabelText falls back to the key itself,
        ''' so a missing resource shows the raw key, for example "HostLabel".
        ''' </summary>
        Private Function NewLabel(ByVal Key As String) As Label
            Return New Label With {.AutoSize = True, .Anchor = AnchorStyles.Left, .Text = GetLabelText(Key)}
        End Function

        ''' <summary>
        ''' The button's Tag carries the row's structure type, so a single click handler serves all
        ''' rows. Dictionary.Add throws if the same type is added twice, so each type gets one row.
        ''' </summary>
        Private Sub AddRow(ByVal Key As String, ByVal ItemType As VEStructureTypes)
            Dim lbl As Label = NewLabel(Key)
            Dim txt As New TextBox With {.ReadOnly = True, .Dock = DockStyle.Fill}
            Dim btn As New Button With {.Text = "...", .AutoSize = True, .Tag = ItemType}
            AddHandler btn.Click, AddressOf BrowseButton_Click
            m_Table.Controls.Add(lbl)
            m_Table.Controls.Add(txt)
            m_Table.Controls.Add(btn)
            m_Values.Add(ItemType, txt)
            m_Labels.Add(ItemType, lbl)
            m_Buttons.Add(ItemType, btn)
        End Sub
#End Region

#Region "Properties"
        Public ReadOnly Property DialogType() As UseType
            Get
                Return m_DialogType
            End Get
        End Property

        ''' <summary>
        ''' Setting a value redraws the boxes. Setting Nothing keeps the old texts on screen,
        ''' because ShowValues returns early.
        ''' </summary>
        Public Property SelectedProperties() As PropertiesToCommit
            Get
                Return m_Properties
            End Get
            Set(ByVal value As PropertiesToCommit)
                m_Properties = value
                ShowValues()
            End Set
        End Property

        ''' <summary>
        ''' Setting an environment connects the connector to it and reads its infrastructure again.
        ''' </summary>
        Public Property SelectedEnvironment() As VirtualEnvironment
            Get
                Return m_Environment
            End Get
            Set(ByVal value As VirtualEnvironment)
                m_Environment = value
                ' LoadInfrastructure is given Nothing, so the current target is replaced by empty
                ' properties for the new environment.
                If value IsNot Nothing AndAlso m_Connector IsNot Nothing Then LoadInfrastructure(Nothing)
            End Set
        End Property

        Public ReadOnly Property ShowEnvironments() As Boolean
            Get
                Return m_ShowEnvironments
            End Get
        End Property

        ''' <summary>
        ''' Read by LoadItems4Template through GetSaved, so it has to be set before that call. A
        ''' missing key reads as an empty string.
        ''' </summary>
        Public Property SavedSettings() As Dictionary(Of VESettings, String)

        Private ReadOnly Property MainResources() As ResourceManager
            Get
                ' Loaded by assembly name on first use and cached afterwards. A load failure there
                ' is caught by GetLabelText, which then shows the key.
                If m_resMain Is Nothing Then
                    m_resMain = New ResourceManager("prileno.vVEResources.MainStringResources", System.Reflection.Assembly.Load("vVEResources"))
                End If
                Return m_resMain
            End Get
        End Property
#End Region

#Region "Public Methods"
        ''' <summary>
        ''' Must run before any LoadItems4* call can read infrastructure. The connector's type
        ''' replaces the one given to the constructor, which can hide or show the path row.
        ''' </summary>
        Public Sub Initialize(ByVal Connector As VEConnector)
            m_Connector = Connector
            m_VEType = Connector.MyType
            ShowValues()
        End Sub

        ''' <summary>
        ''' With a Nothing environment only the dialog type changes. Otherwise the target starts
        ''' empty, since no defaults are passed.
        ''' </summary>
        Public Sub LoadItems4Clone(ByVal CurrentEnvironment As VirtualEnvironment, ByVal ShowItems As Boolean)
            m_DialogType = UseType.CloneDialog
            LoadEnvironment(CurrentEnvironment, Nothing)
        End Sub

        ''' <summary>
        ''' The machines are handed to the datastore dialog, which asks whether a storage DRS
        ''' recommendation can be used for them.
        ''' </summary>
        Public Sub LoadItems4Migrate(ByVal CurrentEnvironment As VirtualEnvironment, ByVal ShowItems As Boolean, ByVal ItemsList As List(Of VirtualMachine))
            ' Kept for SelectDatastore, which hands the machines to the datastore dialog.
            m_DialogType = UseType.MigrateDialog
            m_VirtualMachines = ItemsList
            LoadEnvironment(CurrentEnvironment, Nothing)
        End Sub

        Public Sub LoadItems4ConvertToVM(ByVal CurrentEnvironment As VirtualEnvironment, ByVal ShowItems As Boolean)
            m_DialogType = UseType.ConvertToVMDialog
            LoadEnvironment(CurrentEnvironment, Nothing)
        End Sub

        ''' <summary>
        ''' DefaultProperties becomes the target object itself, not a copy, after LoadInfrastructure
        ''' has written the environment identifier and name into it.
        ''' </summary>
        Public Sub LoadItems4CreateByCloning(ByVal CurrentEnvironment As VirtualEnvironment, ByVal DefaultProperties As PropertiesToCommit)
            m_DialogType = UseType.CreateByCloning
            LoadEnvironment(CurrentEnvironment, DefaultProperties)
        End Sub

        Public Sub LoadItems4CreateVM(ByVal ShowItems As Boolean)
            m_DialogType = UseType.CreateVM
            ' Uses the environment already stored, for example one set earlier through
            ' SelectedEnvironment. Without one, nothing is loaded.
            LoadEnvironment(m_Environment, Nothing)
        End Sub

        ''' <summary>
        ''' Shows the environment list; picking one reads its infrastructure.
        ''' </summary>
        Public Sub LoadItems4CreateVM(ByVal Environments As IDictionary(Of Int32, VirtualEnvironment))
            m_DialogType = UseType.CreateVM
            ShowEnvironmentRow(True)
            ' Guards the Clear and Add calls below. Clearing moves the selection to -1, and that
            ' change must not reach the handler.
            m_Loading = True
            cboEnvironment.Items.Clear()
            If Environments IsNot Nothing Then
                For Each env As VirtualEnvironment In Environments.Values
                    cboEnvironment.Items.Add(env)
                Next
            End If
            m_Loading = False
            ' Runs after m_Loading is reset, so setting index 0 does go through the handler and
            ' loads the first environment. An empty list leaves the stored environment unchanged.
            If cboEnvironment.Items.Count > 0 Then cboEnvironment.SelectedIndex = 0
        End Sub

        ''' <summary>
        ''' Loads the environment of the template and shows the items stored in SavedSettings.
        ''' </summary>
        Public Sub LoadItems4Template(ByVal EnvironmentItem As VEStructureItem, ByVal ItemIsLocked As Boolean, ByVal IsSubControl As Boolean)
            m_DialogType = UseType.Template
            ' Uses m_VEType as it stands at the time of the call, so calling Initialize first
            ' gives the connector's type.
            Dim defaults As New PropertiesToCommit(m_VEType)
            With defaults
                ' Each item gets the identifier and name saved under the matching Template*
                ' settings. A setting that is missing yields empty strings.
                SetSaved(.Datacenter, VESettings.TemplateDatacenterIdentifier, VESettings.TemplateDatacenterName)
                SetSaved(.Host, VESettings.TemplateHostIdentifier, VESettings.TemplateHostName)
                SetSaved(.Cluster, VESettings.TemplateClusterIdentifier, VESettings.TemplateClusterName)
                SetSaved(.ResourcePool, VESettings.TemplateResourcePoolIdentifier, VESettings.TemplateResourcePoolName)
                SetSaved(.VMFolder, VESettings.TemplateVMFolderIdentifier, VESettings.TemplateVMFolderName)
                SetSaved(.Datastore, VESettings.TemplateDatastoreIdentifier, VESettings.TemplateDatastoreName)
                .SCVMMFilePath = GetSaved(VESettings.SCVMMFilePath)
            End With
            If EnvironmentItem IsNot Nothing AndAlso Not String.IsNullOrEmpty(EnvironmentItem.Identifier) Then
                ' The item only names the environment; the parent fills in its address and account.
                Dim env As New VirtualEnvironment
                ' Convert.ToInt32 throws when the item identifier is not numeric. This is the
                ' reverse of LoadInfrastructure, which writes DBIndex back as a string.
                env.DBIndex = Convert.ToInt32(EnvironmentItem.Identifier)
                env.DisplayName = EnvironmentItem.Name
                RaiseEvent FillSelectedEnvironmentClass(env)
                ' The saved items become the starting target, and the environment fields are
                ' written into them.
                LoadEnvironment(env, defaults)
            Else
                SelectedProperties = defaults
            End If
            ' The flag is passed through unchanged to SetLockModeUI, where True enables the
            ' buttons and the combo.
            SetLockModeUI(ItemIsLocked)
        End Sub

        Public Sub SetPropertiesCreate(ByVal PropertiesClass As CreatePropertiesToCommit, ByVal Reload As Boolean)
            If PropertiesClass Is Nothing Then Exit Sub
            Dim props As New PropertiesToCommit(m_VEType)
            With props
                ' Items are copied, so later browse picks do not change PropertiesClass. Items
                ' that are Nothing there keep the defaults of the new object.
                If PropertiesClass.Datacenter IsNot Nothing Then .Datacenter = PropertiesClass.Datacenter.Copy
                If PropertiesClass.Host IsNot Nothing Then .Host = PropertiesClass.Host.Copy
                If PropertiesClass.Cluster IsNot Nothing Then .Cluster = PropertiesClass.Cluster.Copy
                If PropertiesClass.ResourcePool IsNot Nothing Then .ResourcePool = PropertiesClass.ResourcePool.Copy
                If PropertiesClass.VMFolder IsNot Nothing Then .VMFolder = PropertiesClass.VMFolder.Copy
                If PropertiesClass.Datastore IsNot Nothing Then .Datastore = PropertiesClass.Datastore.Copy
                .SCVMMFilePath = PropertiesClass.SCVMMFilePath
                .SCVMMStoreInLibrary = PropertiesClass.SCVMMStoreInLibrary
                .SCVMMAddPathToList = PropertiesClass.SCVMMAddPathToList
                .SCVMMPinToPath = PropertiesClass.SCVMMPinToPath
            End With
            ' A reload reconnects and reads the infrastructure again, with props as the starting
            ' target. Without an environment or a connector the values are only shown.
            If Reload AndAlso m_Environment IsNot Nothing AndAlso m_Connector IsNot Nothing Then
                LoadInfrastructure(props)
            Else
                SelectedProperties = props
            End If
        End Sub

        ''' <summary>
        ''' True enables the browse buttons, False disables them.
        ''' </summary>
        Public Sub SetLockModeUI(ByVal Unlock As Boolean)
            ' The environment combo follows the same flag as the buttons.
            cboEnvironment.Enabled = Unlock
            For Each btn As Button In m_Buttons.Values
                btn.Enabled = Unlock
            Next
        End Sub

        ''' <summary>
        ''' A target needs an environment, a host or cluster and, except for a migration, a
        ''' datastore.
        ''' </summary>
        Public Function IsValid() As Boolean
            ' Example: a host "h1" with no datastore counts as valid for MigrateDialog but not for
            ' any other dialog type. A cluster identifier alone also counts as a target.
            If m_Environment Is Nothing OrElse m_Properties Is Nothing OrElse m_Properties.Host Is Nothing Then Return False
            Dim hasTarget As Boolean = Not String.IsNullOrEmpty(m_Properties.Host.Identifier) OrElse Not String.IsNullOrEmpty(m_Properties.Cluster.Identifier)
            If m_DialogType = UseType.MigrateDialog Then Return hasTarget
            Return hasTarget AndAlso Not String.IsNullOrEmpty(m_Properties.Datastore.Identifier)
        End Function

        ''' <summary>
        ''' The disk format given with the loaded properties, empty when none was chosen (-1).
        ''' </summary>
        Public Function GetHardDiskFormatString() As String
            ' A negative value means no format was chosen; any other value is returned as its
            ' ToString text.
            If m_Properties Is Nothing OrElse m_Properties.HardDiskFormat < 0 Then Return String.Empty
            Return m_Properties.HardDiskFormat.ToString
        End Function

        ''' <summary>
        ''' Reads the datastores of the chosen host into SelectedProperties.Host.Datastores.
        ''' </summary>
        Public Sub FillDatastores()
            ' Does nothing when the target is a cluster, because picking a cluster clears
            ' Host.Identifier.
            If m_Connector Is Nothing OrElse String.IsNullOrEmpty(m_Properties.Host.Identifier) Then Exit Sub
            m_Properties.Host.Datastores = m_Connector.GetDatastores(m_Properties.Host.Identifier)
        End Sub

        ''' <summary>
        ''' Reads the networks of the chosen host into SelectedProperties.Host.Networks.
        ''' </summary>
        Public Sub FillNetworks()
            If m_Connector Is Nothing OrElse String.IsNullOrEmpty(m_Properties.Host.Identifier) Then Exit Sub
            m_Properties.Host.Networks = m_Connector.GetNetworks(m_Properties.Host.Identifier, m_Properties.Host.MyType)
        End Sub

        ''' <summary>
        ''' Adds a ChangedSetting for every target item that differs from the saved settings.
        ''' </summary>
        Public Sub GetChanges(ByVal Settings As Dictionary(Of VESettings, String), ByRef ChangedValuesList As List(Of ChangedSetting))
            ' Appends to the caller's list. Entries already in it are kept, so ChangedValuesList
            ' must not be Nothing.
            For Each change As ChangedSetting In GetChangedSettings(Settings)
                ChangedValuesList.Add(change)
            Next
        End Sub

        Public Function IsChanged(ByRef ErrorMessage As String, ByVal Settings As Dictionary(Of VESettings, String)) As vCCAPI.TabPage.SaveValidateResults
            ' Any differing identifier means Save; ErrorMessage is left untouched.
            If GetChangedSettings(Settings).Count > 0 Then Return vCCAPI.TabPage.SaveValidateResults.Save
            Return vCCAPI.TabPage.SaveValidateResults.RESULTS_OK
        End Function
#End Region

#Region "Private Methods"
        Private Function GetLabelText(ByVal Key As String) As String
            Try
                ' GetString returns Nothing for an unknown key, which If turns into the key
                ' itself. A load failure of the resources is caught and gives the key as well.
                Return If(MainResources.GetString(Key), Key)
            Catch ex As Exception
                Return Key
            End Try
        End Function

        Private Function GetSaved(ByVal Setting As VESettings) As String
            If SavedSettings IsNot Nothing AndAlso SavedSettings.ContainsKey(Setting) Then Return SavedSettings(Setting)
            Return String.Empty
        End Function

        ''' <summary>
        ''' Changes the given item in place. The caller passes the members of a new
        ''' PropertiesToCommit.
        ''' </summary>
        Private Sub SetSaved(ByVal Item As VEStructureItem, ByVal IdentifierSetting As VESettings, ByVal NameSetting As VESettings)
            Item.Identifier = GetSaved(IdentifierSetting)
            Item.Name = GetSaved(NameSetting)
        End Sub

        Private Sub ShowEnvironmentRow(ByVal Show As Boolean)
            ' Remembered so that ShowEnvironments reports whether the combo is in use.
            m_ShowEnvironments = Show
            m_EnvironmentLabel.Visible = Show
            cboEnvironment.Visible = Show
        End Sub

        ''' <summary>
        ''' Writes the chosen items into the value boxes; the path row is shown for Microsoft
        ''' environments only.
        ''' </summary>
        Private Sub ShowValues()
            If m_Properties Is Nothing OrElse m_Properties.Host Is Nothing Then Exit Sub
            m_Values(VEStructureTypes.DataCenter).Text = m_Properties.Datacenter.DisplayName
            ' A set cluster identifier decides the host row. Example: with cluster "c1" picked,
            ' the cluster's name shows even though Host still holds a display name.
            If String.IsNullOrEmpty(m_Properties.Cluster.Identifier) Then
                m_Values(VEStructureTypes.HostSystem).Text = m_Properties.Host.DisplayName
            Else
                m_Values(VEStructureTypes.HostSystem).Text = m_Properties.Cluster.DisplayName
            End If
            m_Values(VEStructureTypes.ResourcePool).Text = m_Properties.ResourcePool.DisplayName
            m_Values(VEStructureTypes.VMFolder).Text = m_Properties.VMFolder.DisplayName
            m_Values(VEStructureTypes.Datastore).Text = m_Properties.Datastore.DisplayName
            ' The path row is filled whatever the environment type; only its visibility depends on
            ' the type below.
            m_Values(VEStructureTypes.Volume).Text = m_Properties.SCVMMFilePath
            Dim showPath As Boolean = (m_VEType = VirtualEnvironmentType.Microsoft)
            m_Labels(VEStructureTypes.Volume).Visible = showPath
            m_Values(VEStructureTypes.Volume).Visible = showPath
            m_Buttons(VEStructureTypes.Volume).Visible = showPath
        End Sub

        ''' <summary>
        ''' Compares identifiers only, and always against the Template* identifier keys, whatever
        ''' the dialog type. Names and SCVMMFilePath are never compared.
        ''' </summary>
        Private Function GetChangedSettings(ByVal Settings As Dictionary(Of VESettings, String)) As List(Of ChangedSetting)
            Dim lst As New List(Of ChangedSetting)
            Dim items As New Dictionary(Of VESettings, VEStructureItem)
            With m_Properties
                items.Add(VESettings.TemplateDatacenterIdentifier, .Datacenter)
                items.Add(VESettings.TemplateHostIdentifier, .Host)
                items.Add(VESettings.TemplateClusterIdentifier, .Cluster)
                items.Add(VESettings.TemplateResourcePoolIdentifier, .ResourcePool)
                items.Add(VESettings.TemplateVMFolderIdentifier, .VMFolder)
                items.Add(VESettings.TemplateDatastoreIdentifier, .Datastore)
            End With
            For Each kvp As KeyValuePair(Of VESettings, VEStructureItem) In items
                Dim oldValue As String = String.Empty
                ' A missing key counts as empty. So an empty current identifier with no saved
                ' setting is not a change, while a saved "host-12" against a current "host-13" is.
                If Settings IsNot Nothing AndAlso Settings.ContainsKey(kvp.Key) Then oldValue = Settings(kvp.Key)
                Dim newValue As String = If(kvp.Value Is Nothing, String.Empty, kvp.Value.Identifier)
                ' String.Compare is case-sensitive here, so "Host-12" and "host-12" count as a
                ' change.
                If String.Compare(oldValue, newValue) <> 0 Then
                    ' The setting's enum name serves as the displayed setting name.
                    Dim change As New ChangedSetting(kvp.Key, kvp.Key.ToString, oldValue, newValue, True)
                    ' The display name goes to the log value, so readers of the log see names
                    ' rather than identifiers.
                    change.NewLogValue = If(kvp.Value Is Nothing, String.Empty, kvp.Value.DisplayName)
                    lst.Add(change)
                End If
            Next
            Return lst
        End Function

        Private Sub LoadEnvironment(ByVal CurrentEnvironment As VirtualEnvironment, ByVal Defaults As PropertiesToCommit)
            If CurrentEnvironment Is Nothing Then Exit Sub
            ' Stored even without a connector, so a later LoadItems4CreateVM(Boolean) or
            ' SelectedEnvironment call can load it.
            m_Environment = CurrentEnvironment
            If m_Connector Is Nothing Then Exit Sub
            LoadInfrastructure(Defaults)
        End Sub

        ''' <summary>
        ''' Connects to the selected environment and reads its infrastructure; the target starts as
        ''' Defaults or empty.
        ''' </summary>
        Private Sub LoadInfrastructure(ByVal Defaults As PropertiesToCommit)
            ' Reconnects only when the connector's address differs from the environment's server
            ' address. A connector already on the same address is reused as it is.
            If m_Connector.ConnectedAddress <> m_Environment.ServerAddress Then m_Connector.ConnectEnvironment(m_Environment)
            m_Infrastructure = m_Connector.GetEnvironmentInfrastructure()
            ' Defaults, when given, is used as the same object, so callers see the environment
            ' fields written into it.
            Dim props As PropertiesToCommit = If(Defaults, New PropertiesToCommit(m_VEType))
            If props.Environment Is Nothing Then props.Initialize(m_VEType)
            ' DBIndex is stored as plain text, for example 7 becomes "7". LoadItems4Template
            ' converts it back with Convert.ToInt32.
            props.Environment.Identifier = m_Environment.DBIndex.ToString
            props.Environment.Name = m_Environment.DisplayName
            SelectedProperties = props
            ' Raised after the boxes have been redrawn by the SelectedProperties setter.
            RaiseEvent SelectionChanged()
        End Sub

        ''' <summary>
        ''' Adds every item of the given types found in Items or below it, keyed by identifier.
        ''' </summary>
        Private Shared Sub CollectItems(ByVal Items As SortedList(Of String, VEStructureItem), ByVal Found As SortedList(Of String, VEStructureItem), ByVal ParamArray Types() As VEStructureTypes)
            ' Depth-first over the whole subtree. The children of matching items are searched too,
            ' so hosts inside a cluster are collected next to the cluster. When identifiers
            ' repeat, the first item found is kept.
            If Items Is Nothing Then Exit Sub
            For Each item As VEStructureItem In Items.Values
                If Array.IndexOf(Types, item.MyType) >= 0 AndAlso Not Found.ContainsKey(item.Identifier) Then Found.Add(item.Identifier, item)
                CollectItems(item.Childs, Found, Types)
            Next
        End Sub

        ''' <summary>
        ''' The chosen datacenter with its children read, or Nothing when none is chosen.
        ''' </summary>
        Private Function GetDatacenterItem() As VEStructureItem
            ' Collects from the whole tree, because datacenters may sit below folders rather than
            ' at the top.
            Dim datacenters As New SortedList(Of String, VEStructureItem)
            CollectItems(m_Infrastructure, datacenters, VEStructureTypes.DataCenter)
            If String.IsNullOrEmpty(m_Properties.Datacenter.Identifier) OrElse Not datacenters.ContainsKey(m_Properties.Datacenter.Identifier) Then Return Nothing
            Dim datacenter As VEStructureItem = datacenters(m_Properties.Datacenter.Identifier)
            ' Children are read from the connector only once. They are stored on the item inside
            ' m_Infrastructure, so later calls reuse them.
            If datacenter.Childs Is Nothing Then
                Dim filled As VEStructureItem = m_Connector.GetInfrastructureChilds(datacenter)
                If filled IsNot Nothing Then datacenter.Childs = filled.Childs
            End If
            Return datacenter
        End Function

        Private Function GetHosts() As SortedList(Of String, VEStructureItem)
            Dim hosts As New SortedList(Of String, VEStructureItem)
            Dim datacenter As VEStructureItem = GetDatacenterItem()
            ' With no datacenter chosen, every host, cluster, compute resource and standalone
            ' server in the whole infrastructure is offered.
            CollectItems(If(datacenter Is Nothing, m_Infrastructure, datacenter.Childs), hosts, VEStructureTypes.HostSystem, VEStructureTypes.Cluster, VEStructureTypes.ComputeResource, VEStructureTypes.VMStandaloneServer)
            Return hosts
        End Function

        ''' <summary>
        ''' The chosen host or cluster as read from the infrastructure, or Nothing.
        ''' </summary>
        Private Function GetTargetItem() As VEStructureItem
            ' The cluster identifier takes precedence, matching how ShowValues picks the name of
            ' the host row.
            Dim identifier As String = If(String.IsNullOrEmpty(m_Properties.Cluster.Identifier), m_Properties.Host.Identifier, m_Properties.Cluster.Identifier)
            Dim hosts As SortedList(Of String, VEStructureItem) = GetHosts()
            If String.IsNullOrEmpty(identifier) OrElse Not hosts.ContainsKey(identifier) Then Return Nothing
            Return hosts(identifier)
        End Function

        ''' <summary>
        ''' Shows SelectProperty with the given items; returns the picked item or Nothing when the
        ''' dialog was cancelled.
        ''' </summary>
        Private Function SelectItem(ByVal ItemType As VEStructureTypes, ByVal Items As SortedList(Of String, VEStructureItem), ByVal NoSelectEntry As Boolean) As VEStructureItem
            Using dialog As New SelectProperty
                ' Passed True for resource pools and VM folders and False for datacenters and
                ' hosts. A Nothing list becomes an empty one.
                dialog.Initialize(m_Labels(ItemType).Text, m_VEType, NoSelectEntry, If(Items, New SortedList(Of String, VEStructureItem)), ItemType)
                If dialog.ShowDialog(Me.ParentForm) <> DialogResult.OK Then Return Nothing
                ' The copy keeps later changes to the target from reaching the items held in the
                ' infrastructure lists.
                Return dialog.GetSelectedItem.Copy
            End Using
        End Function

        Private Function SelectDatastore() As VEStructureItem
            Dim target As VEStructureItem = GetTargetItem()
            Dim datastores As SortedList(Of String, VEStructureItem)
            ' Uses the datastores cached on the target when there are some. Otherwise they are
            ' asked from the connector by target identifier, or by datacenter identifier when no
            ' target is chosen.
            If target IsNot Nothing AndAlso target.Datastores IsNot Nothing Then
                datastores = target.Datastores
            Else
                datastores = m_Connector.GetDatastores(If(target Is Nothing, m_Properties.Datacenter.Identifier, target.Identifier))
            End If
            Using dialog As New SelectStorageAndDatastore
                ' The handler lives only as long as the dialog, which the Using block disposes.
                AddHandler dialog.CanUseDrsRecommendation, AddressOf Dialog_CanUseDrsRecommendation
                dialog.Initialize(m_Labels(VEStructureTypes.Datastore).Text, m_VEType, If(datastores, New SortedList(Of String, VEStructureItem)), m_VirtualMachines)
                If dialog.ShowDialog(Me.ParentForm) <> DialogResult.OK Then Return Nothing
                Return dialog.GetSelectedItem.Copy
            End Using
        End Function

        ''' <summary>
        ''' Shows the disk volumes and folders of the chosen host; returns the picked path or
        ''' Nothing when the dialog was cancelled.
        ''' </summary>
        Private Function SelectPath() As String
            ' Without a host identifier, for example when a cluster was picked, this returns
            ' Nothing, just like a cancelled dialog.
            If String.IsNullOrEmpty(m_Properties.Host.Identifier) Then Return Nothing
            Using dialog As New SelectDiskVolumeAndPath
                AddHandler dialog.FillSubNodesEvent, AddressOf Dialog_FillSubNodes
                dialog.Initialize(m_Properties.Host.DisplayName, m_VEType)
                ' A copy of the host is given to the dialog, so the dialog cannot change
                ' m_Properties.Host.
                dialog.LoadData(New TreeItemProperties(m_Properties.Host.Name, m_Properties.Host.DisplayName, TreeItemProperties.TreeItemType.Server, m_Properties.Host.Copy))
                If dialog.ShowDialog(Me.ParentForm) <> DialogResult.OK OrElse dialog.SelectedItem Is Nothing Then Return Nothing
                Return dialog.SelectedItem.GetPath
            End Using
        End Function

        ''' <summary>
        ''' Forwards the dialog's question to the connector, along with the machines and the
        ''' datastore cluster the dialog supplies.
        ''' </summary>
        Private Sub Dialog_CanUseDrsRecommendation(ByVal sender As Object, ByVal e As CanUseStorageDrsRecommendationEventArgs)
            e.CanUseStorageDrsRecommendation = m_Connector.CanUseStorageDrsRecommendation(e.VirtualMachines, e.DatastoreCluster)
        End Sub

        ''' <summary>
        ''' Below the host the disk volumes are listed, below a volume or folder its sub folders.
        ''' </summary>
        Private Sub Dialog_FillSubNodes(ByVal sender As Object, ByVal e As FillSubNodesEventArgs)
            Dim host As VEStructureItem = m_Properties.Host
            ' The server node lists the host's datastores as disk volumes. Every deeper node is
            ' treated as a path, whose sub folders are read.
            If e.Item.NodeType = TreeItemProperties.TreeItemType.Server Then
                Dim volumes As SortedList(Of String, VEStructureItem) = m_Connector.GetDatastores(host.Identifier)
                If volumes Is Nothing Then Exit Sub
                For Each volume As VEStructureItem In volumes.Values
                    Dim item As New TreeItemProperties(volume.Name, volume.DisplayName, TreeItemProperties.TreeItemType.DiskVolume, volume)
                    item.ParentItem = e.Item
                    e.SubItems.Add(item)
                Next
            Else
                Dim folders As List(Of String) = m_Connector.GetDatastoreSubFolders(host, e.Item.GetPath)
                If folders Is Nothing Then Exit Sub
                For Each folder As String In folders
                    ' Folder nodes carry no structure item, only their name, which is built into
                    ' the path.
                    Dim item As New TreeItemProperties(folder, folder, TreeItemProperties.TreeItemType.Folder, Nothing)
                    item.ParentItem = e.Item
                    e.SubItems.Add(item)
                Next
            End If
        End Sub

        Private Sub BrowseButton_Click(ByVal sender As Object, ByVal e As EventArgs)
            ' Nothing happens until an environment has been loaded through a connector.
            If m_Connector Is Nothing OrElse m_Infrastructure Is Nothing Then Exit Sub
            Dim itemType As VEStructureTypes = DirectCast(DirectCast(sender, Button).Tag, VEStructureTypes)
            Dim picked As VEStructureItem = Nothing
            Select Case itemType
                Case VEStructureTypes.DataCenter
                    Dim datacenters As New SortedList(Of String, VEStructureItem)
                    CollectItems(m_Infrastructure, datacenters, VEStructureTypes.DataCenter)
                    ' an infrastructure of hosts only: the datacenters of its hosts
                    If datacenters.Count = 0 Then
                        For Each host As VEStructureItem In GetHosts().Values
                            Dim datacenter As VEStructureItem = m_Connector.GetObjectDatacenter(host)
                            ' Assigning through the indexer collapses a datacenter shared by
                            ' several hosts into one entry.
                            If datacenter IsNot Nothing AndAlso Not String.IsNullOrEmpty(datacenter.Identifier) Then datacenters(datacenter.Identifier) = datacenter
                        Next
                    End If
                    picked = SelectItem(itemType, datacenters, False)
                    ' Other items are kept as they are, so a host from the earlier datacenter
                    ' stays selected.
                    If picked IsNot Nothing Then m_Properties.Datacenter = picked
                Case VEStructureTypes.HostSystem
                    picked = SelectItem(itemType, GetHosts(), False)
                    If picked IsNot Nothing Then
                        ' A cluster is kept as the cluster, any other target as the host.
                        If picked.MyType = VEStructureTypes.Cluster Then
                            ' Clearing the other identifier leaves only one of host and cluster
                            ' set. GetTargetItem, ShowValues and IsValid rely on an empty cluster
                            ' identifier meaning a host.
                            m_Properties.Cluster = picked
                            m_Properties.Host.Identifier = String.Empty
                        Else
                            m_Properties.Host = picked
                            m_Properties.Cluster.Identifier = String.Empty
                        End If
                        RaiseEvent HostTypeChanged(picked.MyType)
                    End If
                Case VEStructureTypes.ResourcePool
                    Dim pools As New SortedList(Of String, VEStructureItem)
                    Dim target As VEStructureItem = GetTargetItem()
                    ' Only pools below the chosen host or cluster are offered. With no target, the
                    ' list is empty.
                    If target IsNot Nothing Then CollectItems(target.Childs, pools, VEStructureTypes.ResourcePool)
                    picked = SelectItem(itemType, pools, True)
                    If picked IsNot Nothing Then m_Properties.ResourcePool = picked
                Case VEStructureTypes.VMFolder
                    ' VM folders are read from the connector for the chosen datacenter on each
                    ' click; they are not taken from m_Infrastructure.
                    picked = SelectItem(itemType, m_Connector.GetVMFolders(m_Properties.Datacenter.Identifier), True)
                    If picked IsNot Nothing Then m_Properties.VMFolder = picked
                Case VEStructureTypes.Datastore
                    picked = SelectDatastore()
                    If picked IsNot Nothing Then m_Properties.Datastore = picked
                Case VEStructureTypes.Volume
                    Dim path As String = SelectPath()
                    If path IsNot Nothing Then m_Properties.SCVMMFilePath = path
            End Select
            ' Runs even when the dialog was cancelled, so the boxes always match m_Properties.
            ShowValues()
            RaiseEvent SelectionChanged()
        End Sub

        Private Sub cboEnvironment_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboEnvironment.SelectedIndexChanged
            ' Suppresses the calls caused by clearing and refilling the list in
            ' LoadItems4CreateVM.
            If m_Loading Then Exit Sub
            Dim env As VirtualEnvironment = TryCast(cboEnvironment.SelectedItem, VirtualEnvironment)
            If env Is Nothing Then Exit Sub
            ' The parent can complete the account data of the chosen environment before it is used.
            RaiseEvent FillSelectedEnvironmentClass(env)
            ' Stores whatever object the FillSelectedEnvironmentClass handler left in env.
            m_Environment = env
            RaiseEvent EnvironmentSelectionChanged(env)
            ' The target is reset to empty properties for the newly chosen environment.
            If m_Connector IsNot Nothing Then LoadInfrastructure(Nothing)
        End Sub
#End Region

    End Class
End Namespace
