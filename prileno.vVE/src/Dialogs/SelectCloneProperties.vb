' Collects the target properties for cloning virtual machines to a template or migrating them, and
' hands the chosen settings back to the caller. Initialize must run first: it sets the icon and
' captions from the connector's type, hosts the CreateOptions panel and initializes the embedded
' VEProperties control with that connector. After that, Init4CloneToTemplate or Init4Migrate
' decides which fields are shown and loads the items into VEProperties. Its SelectionChanged event
' and edits to the name box decide whether OK is enabled. On OK, the properties object is taken
' from VEProperties and passed to the options panel, and callers read it back through
' CloneProperties or MigrateProperties.
Imports prileno.vVE.Controls
Imports prileno.vCCAPI.Resources

Namespace Dialogs
Friend Class SelectCloneProperties
    Private m_clsVECon As VEConnector
    Private m_clsVE As VirtualEnvironment

    ''' <summary>
    ''' Stays Nothing unless OK is clicked, so it is still Nothing after Cancel; both read-only
    ''' properties return this same field.
    ''' </summary>
    Private m_SelectedProperties As PropertiesToCommit

    Private m_resMain As Resources.ResourceManager
    Private m_VEType As VirtualEnvironmentType


    ''' <summary>
    ''' Constructed with the vCenter type, but Initialize later passes the real connector;
    ''' WithEvents is what lets the SelectionChanged handler below be wired up.
    ''' </summary>
    Private WithEvents m_conProps As New prileno.vVE.Controls.VEProperties(VirtualEnvironmentType.vCenter)

    Private m_Options As New prileno.vVE.Controls.CreateOptions()

    Friend ReadOnly Property CloneProperties() As PropertiesToCommit
        Get
            Return m_SelectedProperties
        End Get
    End Property

    Private Property MainResources() As Resources.ResourceManager
        Get
            If m_resMain Is Nothing Then
                ' Created lazily on first access by loading the resources assembly by name; the
                ' setter lets another manager replace it.
                m_resMain = New Resources.ResourceManager("prileno.vVEResources.MainStringResources", Reflection.Assembly.Load("vVEResources"))
            End If
            Return m_resMain
        End Get
        Set(ByVal value As Resources.ResourceManager)
            m_resMain = value
        End Set
    End Property


    Friend ReadOnly Property MigrateProperties() As PropertiesToCommit
        Get
            Return m_SelectedProperties
        End Get
    End Property


    Friend Property NewName() As String
        Get
            Return Me.txtName.Text
        End Get
        Set(ByVal value As String)
            ' The getter returns the whole box text, so it includes this prefix: a value of
            ' "-Copy" reads back as the localized Name string followed by " +-Copy".
            txtName.Text = Me.MainResources.GetString("Name") & " +" & value
            txtName.Enabled = False
        End Set
    End Property

    Private Property VMEnvironment() As VirtualEnvironment
        Get
            Return m_clsVE
        End Get
        Set(ByVal value As VirtualEnvironment)
            m_clsVE = value
        End Set
    End Property

    Sub Initialize(ByVal Title As String, ByVal Connector As VEConnector)
        m_clsVECon = Connector
        ' Clearing first keeps a second Initialize call from adding the options control to the
        ' panel twice.
        Me.panOptions.Controls.Clear()


        ' Connector types not listed here keep the form's existing icon.
        Select Case Connector.MyType
            Case VirtualEnvironmentType.vCenter
                Icon = New System.Drawing.Icon(Reflection.Assembly.Load("vVEResources").GetManifestResourceStream("prileno.vVEResources.vvmcategorie.ico"))
            Case VirtualEnvironmentType.VirtualCenter
                Icon = New System.Drawing.Icon(Reflection.Assembly.Load("vVEResources").GetManifestResourceStream("prileno.vVEResources.vcxscategorie.ico"))
            Case VirtualEnvironmentType.Hyper_V
                Icon = New System.Drawing.Icon(Reflection.Assembly.Load("vVEResources").GetManifestResourceStream("prileno.vVEResources.vmshcategorie.ico"))
        End Select


        ' Removes colons, ampersands and ellipses from menu-style captions, e.g. "&Clone...:"
        ' becomes "&Clone...", then "Clone...", then "Clone".
        Me.Text = Title.Replace(":", String.Empty).Replace("&", String.Empty).Replace("...", String.Empty)
        grbName.Text = MainResources.GetString("Name")
        grbSettings.Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Settings)
        grbOptions.Text = MainResources.GetString("Options")

        m_Options.Initialize(MainResources)
        panOptions.Controls.Add(m_Options)
        m_Options.Dock = DockStyle.Fill

        btnCancel.Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Cancel)
        btnOK.Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.OK)

        m_conProps.Initialize(Connector)
        panFill.Controls.Add(m_conProps)

        m_VEType = Connector.MyType
        ' OK stays disabled until a SelectionChanged event reports a valid selection.
        btnOK.Enabled = False

    End Sub
    ''' <summary>
    ''' Initialse the dialog for cloning the virtual machine
    ''' </summary>
    ''' <param name="CurrentEnvironment">Connect vm environment</param>
    ''' <param name="MultiSelect">True if multiselect</param>
    ''' <remarks></remarks>
    Sub Init4CloneToTemplate(ByVal CurrentEnvironment As VirtualEnvironment, ByVal MultiSelect As Boolean)
        VMEnvironment = CurrentEnvironment

        lblName.Text = MainResources.GetString("TemplateName")
        panExtra.Visible = False

        ' With several machines selected there is no single name, so the box gets a fixed, locked
        ' pattern in the same format the NewName setter produces.
        If MultiSelect Then
            txtName.Text = MainResources.GetString("Name") & " +-Clone"
            txtName.Enabled = False
        End If

        With m_conProps
            .LoadItems4Clone(CurrentEnvironment, True)
        End With

    End Sub
    ''' <summary>
    ''' Initialise the migrate single/multiple virtual machine property dialog
    ''' </summary>
    ''' <param name="CurrentEnvironment">Parent environment</param>
    ''' <param name="ItemsList">items to migrate</param>
    ''' <remarks></remarks>
    Sub Init4Migrate(ByVal CurrentEnvironment As VirtualEnvironment, ByVal ItemsList As List(Of VirtualMachine))

        VMEnvironment = CurrentEnvironment

        ' The name group is hidden here, so the name check in the SelectionChanged handler only
        ' applies when VEProperties reports the clone dialog type.
        grbName.Visible = False
        panExtra.Visible = False
        panSep.Visible = False

        With m_conProps
            .SetLockModeUI(True)
            .LoadItems4Migrate(CurrentEnvironment, True, ItemsList)
        End With

    End Sub
    ''' <summary>
    ''' Initialise the Relocate item dialog
    ''' </summary>
    ''' <param name="CurrentEnvironment">Connector Environmnet</param>
    ''' <param name="ItemsList">List of items</param>
    ''' <remarks></remarks>
    Private Sub Init4Relocate(ByVal CurrentEnvironment As VEConnector, ByVal ItemsList As SortedList(Of String, VEStructureItem))
    End Sub


#Region " Gui Controls"

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click

        DialogResult = System.Windows.Forms.DialogResult.OK
        ' Must run before FillPropertiesClass so the options are written into the object the
        ' caller later reads.
        m_SelectedProperties = m_conProps.SelectedProperties
        m_Options.FillPropertiesClass(m_SelectedProperties)
        Me.Close()

    End Sub


    Private Sub m_conProps_SelectionChanged() Handles m_conProps.SelectionChanged
        ' OK needs a valid selection, and in the clone dialog also a name that is not just
        ' whitespace; other dialog types need only the valid selection.
        If m_conProps.IsValid Then
            If m_conProps.DialogType = VEProperties.UseType.CloneDialog Then
                btnOK.Enabled = txtName.Text.Trim.Length > 0
            Else
                btnOK.Enabled = True
            End If
        Else
            btnOK.Enabled = False
        End If
    End Sub

    Private Sub txtName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.TextChanged
        ' Runs the same validation so that typing or clearing a name updates OK without waiting
        ' for a selection change.
        m_conProps_SelectionChanged()
    End Sub

#End Region
End Class
End Namespace
