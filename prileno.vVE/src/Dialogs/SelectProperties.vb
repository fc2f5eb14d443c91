' Hosts a VEProperties control in a modal dialog so the user can pick properties for converting
' into a VM. Initialze sets the icon, a cleaned title and localized button captions, and hands the
' connector to the hosted control before adding it to panFill. ConvertInVM loads that control's
' items. Each SelectionChanged event enables OK only while the control reports it is valid.
' Pressing OK copies the control's selection into m_SelectResult, which ConvertInVMResult then
' returns.
Namespace Dialogs
Friend Class SelectProperties

#Region "Ctor"

    Public Sub New()
        InitializeComponent()
    End Sub

#End Region

#Region "Props"

    Public Sub Initialze(ByVal Title As String, ByVal Connector As VEConnector)
        ' Only these three environment types set an icon; any other value keeps the form's
        ' existing icon.
        Select Case Connector.MyType
            Case VirtualEnvironmentType.VMware
                Me.Icon = New System.Drawing.Icon(System.Reflection.Assembly.Load("vVEResources").GetManifestResourceStream("prileno.vVEResources.vvmcategorie.ico"))
            Case VirtualEnvironmentType.XenServer
                Me.Icon = New System.Drawing.Icon(System.Reflection.Assembly.Load("vVEResources").GetManifestResourceStream("prileno.vVEResources.vcxscategorie.ico"))
            Case VirtualEnvironmentType.HyperV
                Me.Icon = New System.Drawing.Icon(System.Reflection.Assembly.Load("vVEResources").GetManifestResourceStream("prileno.vVEResources.vmshcategorie.ico"))
        End Select

        ' Colons, ampersands and ellipses are stripped in that order, so a menu caption such as
        ' "&Convert..." becomes the title "Convert".
        Me.Text = Title.Replace(":", String.Empty).Replace("&", String.Empty).Replace("...", String.Empty)
        btnCancel.Text = prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(prileno.vCCAPI.Resources.StandardStringTypes.Cancel)
        btnOK.Text = prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(prileno.vCCAPI.Resources.StandardStringTypes.OK)
        m_conProps.Initialize(Connector)
        panFill.Controls.Add(m_conProps)
        m_VEType = Connector.MyType
        ' OK starts disabled and is re-evaluated only by m_conProps_SelectionChanged.
        btnOK.Enabled = False
    End Sub

    Public Sub ConvertInVM(ByVal VEnvironment As VirtualEnvironment)
        With m_conProps
            .LoadItems4ConvertToVM(VEnvironment, True)
        End With
    End Sub

    Public ReadOnly Property ConvertInVMResult() As PropertiesToCommit
        Get
            Return m_SelectResult
        End Get
    End Property

#End Region

#Region "Private Methods"

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        ' The selection is captured only here, so after Cancel ConvertInVMResult still holds any
        ' earlier value, or Nothing if OK was never pressed.
        m_SelectResult = m_conProps.SelectedProperties
        Me.Close()
    End Sub

    Private Sub m_conProps_SelectionChanged() Handles m_conProps.SelectionChanged
        btnOK.Enabled = m_conProps.IsValid()
    End Sub

#End Region

#Region "Variables"

    Private m_SelectResult As PropertiesToCommit
    Private m_resMain As Resources.ResourceManager
    Private m_VEType As VirtualEnvironmentType
    ''' <summary>
    ''' The control is always built for VMware when the form is created. Initialze later passes it
    ''' the real connector before adding it to the panel.
    ''' </summary>
    Private WithEvents m_conProps As New Controls.VEProperties(VirtualEnvironmentType.VMware)

#End Region

#Region "Properties"

    ''' <summary>
    ''' Loads the shared string resources on first read and reuses them afterwards; the setter can
    ''' replace the cached manager.
    ''' </summary>
    Private Property MainResources() As Resources.ResourceManager
        Get
            If (m_resMain Is Nothing) Then
                m_resMain = New Resources.ResourceManager("prileno.vVEResources.MainStringResources", System.Reflection.Assembly.Load("vVEResources"))
            End If
            Return m_resMain
        End Get
        Set(ByVal value As Resources.ResourceManager)
            m_resMain = value
        End Set
    End Property

#End Region

End Class
End Namespace
