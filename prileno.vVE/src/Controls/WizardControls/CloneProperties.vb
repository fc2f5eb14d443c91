' Wraps a SelectLocation control as a wizard page for choosing the virtual environment server to
' clone to. The constructor docks the child to fill the page, and LoadControl must be called with
' a connector before the child is set up for server selection. The child's FillEnvironmentClass
' requests are passed on to this page's own listeners.
Imports prileno.vCCAPI
Imports prileno.vCCCommonLib
Imports prileno.vCCCommonLib.Dialogs
Imports System.Resources

Namespace Controls.WizardControls
Friend Class CloneProperties
    Implements prileno.vCCAPI.Wizard.IWizardUserControl
    Implements prileno.vCCAPI.Wizard.IWizardUserControlActivated

#Region " Events "

    ''' <summary>
    ''' Declared ByRef so a handler can replace the instance and the value flows back through the
    ''' forwarding handler to the child.
    ''' </summary>
    Public Event FillEnvironmentClass(ByRef VE2Fill As VirtualEnvironment)

#End Region

#Region " Data Members "
    ''' <summary>
    ''' Created once with the page. WithEvents connects the handlers below, and LoadControl reuses
    ''' this instance.
    ''' </summary>
    Private WithEvents m_objTemplate As New SelectLocation
    Private m_strTitle As String
    Private m_strHeader As String
#End Region

#Region " ReadOnly Properties "
    ''' <summary>
    ''' Standard.
    ''' </summary>
    Public ReadOnly Property HeaderDescription() As String Implements vCCAPI.Wizard.IWizardUserControl.HeaderDescription
        Get
            Return m_strTitle
        End Get
    End Property

    ''' <summary>
    ''' Standard.
    ''' </summary>
    Public ReadOnly Property HeaderTitle() As String Implements vCCAPI.Wizard.IWizardUserControl.HeaderTitle
        Get
            Return m_strHeader
        End Get
    End Property

    Public ReadOnly Property WelcomePage() As Boolean Implements vCCAPI.Wizard.IWizardUserControl.WelcomePage
        Get
            Return False
        End Get
    End Property
#End Region

#Region "User Control"
    ''' <summary>
    ''' Standard
    ''' </summary>
    Public Sub New(ByVal Strings As ResourceManager, ByVal IsMulti As Boolean)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_strTitle = Strings.GetString("TitleLocationPage")
        ' The multi-item flag chooses only which header string is shown.
        If IsMulti Then
            m_strHeader = Strings.GetString("HeaderLocationPageMulti")
        Else
            m_strHeader = Strings.GetString("HeaderLocationPage")
        End If

        With m_objTemplate
            .IsSubControl = True
            .Dock = DockStyle.Fill
        End With

        Me.Controls.Add(m_objTemplate)
    End Sub

    Friend Sub LoadControl(ByVal Connector As VEConnector)
        ' Clearing before re-adding keeps the child as the only control, so repeated calls do not
        ' stack duplicates.
        Me.Controls.Clear()

        With m_objTemplate
            .IsSubControl = True
            .Dock = DockStyle.Fill
            ' Starts with an empty initial selection and limits choices to virtual environment
            ' servers.
            .Initialize(Connector, String.Empty, ObjectTypes.VirtualEnvironmentServer)
        End With

        Me.Controls.Add(m_objTemplate)
    End Sub
#End Region

#Region " Functions "
    ''' <summary>
    ''' Standard.
    ''' </summary>
    Public Function ValidateDetails() As Boolean Implements vCCAPI.Wizard.IWizardUserControl.ValidateDetails
    End Function
    ''' <summary>
    ''' Standard.  Enables buttons when activated
    ''' </summary>
    Public Sub UserControlActivated() Implements prileno.vCCAPI.Wizard.IWizardUserControlActivated.UserControlActivated
    End Sub
#End Region


    Private Sub m_objTemplate_FillEnvironmentClass(ByRef VE2Fill As VirtualEnvironment) Handles m_objTemplate.FillEnvironmentClass
        ' VE2Fill is passed by reference, so any replacement a listener makes is returned to the
        ' child control.
        RaiseEvent FillEnvironmentClass(VE2Fill)

    End Sub

    Private Sub m_objTemplate_EnvironmentChanged(ByVal SelectedVE As VirtualEnvironment) Handles m_objTemplate.EnvironmentChanged
        If SelectedVE IsNot Nothing Then
            If String.IsNullOrEmpty(SelectedVE.ServerAddress) Then
            End If

        End If

    End Sub
End Class
End Namespace
