' Shows one virtual machine's properties in localized labels and text boxes. Initialize must run
' first: it loads the label captions, caches the two host-label texts and applies the expert-mode
' panel visibility. LoadDatas can be called from any thread. It moves the work onto the control's
' thread, where ShowProperties either clears every field (for Nothing) or fills them from the
' virtual machine.
Imports prileno.vVE.Logic
Imports prileno.vCCAPI.Common

Namespace Controls
Friend Class CreatedServerClientUI

    ''' <summary>
    ''' Its signature matches ShowProperties, so LoadDatas can hand that method to Invoke with the
    ''' virtual machine as the single argument.
    ''' </summary>
    Private Delegate Sub SetThreadProperties(ByVal VMObject As VirtualMachine) 'definiert threaddelegate

    Private m_resMain As System.Resources.ResourceManager
    Private m_HostSystemLabelText As String
    Private m_LibraryServerLabelText As String

    Private Property MainResources As System.Resources.ResourceManager
        Get
            ' The resource manager is created lazily from the vVEResources assembly only if
            ' Initialize has not already supplied one through the setter.
            If m_resMain Is Nothing Then
                m_resMain = New System.Resources.ResourceManager("prileno.vVEResources.MainStringResources", System.Reflection.Assembly.Load("vVEResources"))
            End If
            Return m_resMain
        End Get
        Set(ByVal value As System.Resources.ResourceManager)
            m_resMain = value
        End Set
    End Property

    ' for VM editing
    Friend Sub ExpertModusChanged()

        ' Panel visibility follows the desktop's expert flag. Initialize calls this once at its
        ' end, and it can be called again whenever the mode switches.
        If DesktopAccessor.DesktopInterface.ExpertMode Then
            panExpert.Visible = True
        Else
            panExpert.Visible = False
        End If

    End Sub

    Friend Sub Initialize(ByVal StringResources As System.Resources.ResourceManager, ByVal EnvironmentType As VirtualEnvironmentType)
        Me.MainResources = StringResources
        Me.grbHost.Text = Me.MainResources.GetString("Environment")
        Me.grbVM.Text = Me.MainResources.GetString("GuestGroupbox")
        Me.lblObjectName.Text = Me.MainResources.GetString("NameInEnvironment")

        ' Both texts have their ampersand access-key markers stripped. They are cached so
        ' ShowProperties can swap the host caption for each virtual machine without rereading
        ' resources.
        m_HostSystemLabelText = Me.MainResources.GetString("HostLabel").Replace("&", String.Empty)
        m_LibraryServerLabelText = Me.MainResources.GetString("LibraryLabel").Replace("&", String.Empty)

        lblHost.Text = m_HostSystemLabelText
        lblCPU.Text = Me.MainResources.GetString("vCPU") & ":"
        lblCPUUsed.Text = Me.MainResources.GetString("UsedCPUMhz") & ":"
        lblDesc.Text = Me.MainResources.GetString("Description") & ":"
        lblGuest.Text = Me.MainResources.GetString("GuestMemory") & ":"
        ' The ServerAddress resource is a format string, and the environment type's name is
        ' inserted as its {0} argument.
        lblEnvironmentAddress.Text = String.Format(Me.MainResources.GetString("ServerAddress"), EnvironmentType.ToString())
        lblEnvironmentname.Text = Me.MainResources.GetString("DisplayName")
        lblIsTemplate.Text = Me.MainResources.GetString("IsTemplate") & ":"
        lblMemory.Text = Me.MainResources.GetString("Memory") & ":"
        lblOSSystem.Text = Me.MainResources.GetString("OSSystem") & ":"
        lblPowerStatus.Text = Me.MainResources.GetString("PowerStatus") & ":"
        lblTools.Text = Me.MainResources.GetString("ToolsStatus") & ":"

        ' for VM editing        
        Me.lblProvStorage.Text = Me.MainResources.GetString("ProvisionedStorage") & ":"
        Me.lblNotSharedStorage.Text = Me.MainResources.GetString("NotSharedStorage") & ":"
        Me.lblUsedStorage.Text = Me.MainResources.GetString("UsedStorage") & ":"

        'Change Expert mode
        Me.ExpertModusChanged()

    End Sub

    Friend Sub LoadDatas(ByVal VM2Load As VirtualMachine)
        Try
            ' Off the UI thread, Invoke blocks until ShowProperties has run on the control's
            ' thread. Any exception from either path is caught here, so callers never see it.
            If Me.InvokeRequired Then
                Dim d As New SetThreadProperties(AddressOf ShowProperties)
                Me.Invoke(d, New Object() {VM2Load})
            Else
                ShowProperties(VM2Load)
            End If
        Catch ex As Exception
            'do nothing
        End Try
    End Sub
    Private Sub ShowProperties(ByVal VMObject As VirtualMachine)

        ' Passing Nothing clears every text box and unticks the template box, but the captions
        ' keep their current text.
        If VMObject Is Nothing Then
            chkTemplate.Checked = False
            txtObjectName.ResetText()
            txtDescription.ResetText()
            txtEnvironment.ResetText()
            txtGuest.ResetText()
            txtHAddress.ResetText()
            txtvCPU.ResetText()
            txtMemory.ResetText()
            txtOS.ResetText()
            txtPowerStatus.ResetText()
            txtToolsStatus.ResetText()
            txtUsedCPU.ResetText()
            txtProvisionedStorage.ResetText()
            txtNotSharedStorage.ResetText()
            txtUsedStorage.ResetText()
            txtHost.ResetText()
            Exit Sub
        End If

        '*** General
        'added new behaviour
        If Not VMObject.VMHost Is Nothing AndAlso VMObject.VMHost.HostType = VEStructureTypes.SystemLibraryServer Then
            Me.lblHost.Text = Me.m_LibraryServerLabelText
        Else
            Me.lblHost.Text = Me.m_HostSystemLabelText
        End If

        With VMObject
            txtObjectName.Text = .Name
            ' A virtual machine without a host shows an empty host field rather than failing.
            If .VMHost Is Nothing Then
                txtHost.ResetText()
            Else
                txtHost.Text = .VMHost.Name
            End If

            txtEnvironment.Text = .VMVirtualEnvironment.DisplayName
            txtHAddress.Text = .VMVirtualEnvironment.ServerAddress

            '*** VM specific
            chkTemplate.Checked = .IsTemplate
            txtDescription.Text = .Description
            ' The resource key is "PowerState." plus the enum member's name, so each power state
            ' needs its own matching string resource.
            txtPowerStatus.Text = Me.MainResources.GetString("PowerState." & .PowerStatus.ToString)
            txtOS.Text = .OSSystemname
            '*** Computation
            chkTemplate.Checked = .IsTemplate
            txtvCPU.Text = .vCPU.ToString
            txtUsedCPU.Text = .UsedCPUMhz.ToString
            txtMemory.Text = .Memory.ToString
            txtGuest.Text = .GuestMemory.ToString
            '*** Storage

            txtProvisionedStorage.Text = .ProvisionedStorage.ToString
            txtNotSharedStorage.Text = .NotSharedStorage.ToString
            txtUsedStorage.Text = .UsedStorage.ToString
            '*** Status
            txtToolsStatus.Text = Me.MainResources.GetString("ToolsStatus" & .ToolsStatus.ToString)

        End With

    End Sub

End Class
End Namespace
