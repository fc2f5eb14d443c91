' Hosts a SelectLocation user control in a dialog so the user can pick properties for a new item
' in a virtual environment. Initialze sets up the window and the control and adds the control to
' the panel, and ShowSelectProperties then docks it and loads the environment list. The OK button
' follows the validity the control reports. On OK the control's selection is stored and exposed
' through CreateVMResult, while the control's fill request is relayed to the dialog's owner.
Imports System.Windows.Forms
Imports prileno.vVE.Controls
Imports prileno.vVE.DataAccess
Imports System.Resources
Imports prileno.vCCAPI
Imports prileno.vCCAPI.Resources

Namespace Dialogs
Friend Class SelectCreateProperties

    ''' <summary>
    ''' Declared ByRef so a handler can fill in or replace the VirtualEnvironment, and the change
    ''' reaches the control that asked.
    ''' </summary>
    Friend Event FillTheEnvironmentClass(ByRef VE2Fill As VirtualEnvironment)
    ''' <summary>
    ''' Set only in btnOK_Click, so it stays Nothing after Cancel or after closing the window any
    ''' other way.
    ''' </summary>
    Private m_SelectResult As PropertiesToCommit

    Private m_resMain As ResourceManager
    Private m_VEEnv As VEConnector
    Private WithEvents m_conProps As New SelectLocation

    ReadOnly Property CreateVMResult() As PropertiesToCommit
        Get
            Return m_SelectResult
        End Get
    End Property

    Private Property MainResources() As ResourceManager
        Get
            ' The ResourceManager is created on first use and then reused, unless the setter
            ' replaces it.
            If m_resMain Is Nothing Then
                m_resMain = New System.Resources.ResourceManager("prileno.vVEResources.MainStringResources", _
                                                          System.Reflection.Assembly.Load("vVEResources"))
            End If
            Return m_resMain
        End Get
        Set(ByVal value As ResourceManager)
            m_resMain = value
        End Set
    End Property

    Public Sub Initialze(ByVal CurrentEnvironment As VEConnector, ByVal TreenodeName As String)
        ' Any other environment type gets no icon here, so the form keeps its existing icon.
        Select Case CurrentEnvironment.MyType
            Case VirtualEnvironmentType.VMware
                Me.Icon = New Drawing.Icon(System.Reflection.Assembly.Load("vVEResources").GetManifestResourceStream("prileno.vVEResources.vvmcategorie.ico"))
            Case VirtualEnvironmentType.XenServer
                Me.Icon = New Drawing.Icon(System.Reflection.Assembly.Load("vVEResources").GetManifestResourceStream("prileno.vVEResources.vcxscategorie.ico"))
            Case VirtualEnvironmentType.Hyperv
                Me.Icon = New Drawing.Icon(System.Reflection.Assembly.Load("vVEResources").GetManifestResourceStream("prileno.vVEResources.vmshcategorie.ico"))
        End Select
        ' Trenner aus String entfernen.
        Me.Text = MainResources.GetString("CreateNow").Replace(":", String.Empty).Replace("&", String.Empty)
        btnCancel.Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.CancelText)
        btnOK.Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.OKText)

        m_conProps.Initialize(CurrentEnvironment, TreenodeName, ObjectTypes.virtualEnvironment)
        m_conProps.IsSubControl = True
        Me.panFill.Controls.Add(m_conProps)
        m_VEEnv = CurrentEnvironment

        ' OK stays disabled until the control raises PropertiesChanged with True.
        btnOK.Enabled = False
    End Sub

    Public Sub ShowSelectProperties(ByVal EnvironmentList As Dictionary(Of Integer, VirtualEnvironment), ByVal IsMultiSelect As Boolean, ByVal MACAddress As String)
        With m_conProps
            .Dock = DockStyle.Fill
            .MACAddress = MACAddress
            .LoadDatas(EnvironmentList, Nothing, True)
        End With
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        DialogResult = Windows.Forms.DialogResult.OK
        ' Get the datas from the user control.
        m_SelectResult = m_conProps.GetSelectedProperties()
        ' Close the dialog.
        Me.Close()
    End Sub

    Private Sub m_conProps_FillEnvironmentClass(ByRef VE2Fill As VirtualEnvironment) Handles m_conProps.FillEnvironmentClass
        RaiseEvent FillTheEnvironmentClass(VE2Fill)
    End Sub

    Private Sub m_conProps_PropertiesChanged(ByVal IsValid As Boolean) Handles m_conProps.PropertiesChanged
        ' This enables or disables OK each time the control re-checks its input.
        btnOK.Enabled = IsValid
    End Sub

End Class
End Namespace
