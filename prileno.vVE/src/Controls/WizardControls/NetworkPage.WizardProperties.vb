' Exposes the wizard-facing properties of the network page, answering the wizard interfaces'
' header, clone-template and custom-page queries from private fields kept elsewhere in the class.
' Only the clone-template flag can be set from outside; the header text and custom flag are
' read-only here. A separate write-only switch toggles the four MAC address checkboxes for
' multi-clone use.
Namespace Controls.WizardControls
Partial Public Class NetworkPage
    Inherits System.Windows.Forms.UserControl
    Implements prileno.vCCAPI.Wizard.IWizardUserControl
    Implements prileno.vCCAPI.Wizard.IWizardUserControlActivated
    Implements IVECreateWizardPage, IVECreateViaCloneWizardPage

#Region " Windows Control Generated Code "

#End Region

#Region " Properties "
    Public ReadOnly Property HeaderDescription() As String Implements IWizardUserControl.HeaderDescription
        Get
            Return Me.m_strHeader
        End Get
    End Property

    Public ReadOnly Property HeaderTitle() As String Implements IWizardUserControl.HeaderTitle
        Get
            Return Me.m_strTitle
        End Get
    End Property

    ''' <summary>
    ''' Plain backing-field accessor; whatever a caller assigns is returned unchanged on the next
    ''' read.
    ''' </summary>
    Public Property IsCloneTemplatePage() As Boolean Implements IVECreateViaCloneWizardPage.IsCloneTemplatePage
        Get
            Return Me.m_bCloneTempPage
        End Get
        Set(ByVal Value As Boolean)
            Me.m_bCloneTempPage = Value
        End Set
    End Property

    Public ReadOnly Property IsCustomPage() As Boolean Implements IVECreateWizardPage.IsCustomPage
        Get
            Return Me.m_bCustom
        End Get
    End Property

    ''' <summary>
    ''' Indicates to the page to render multi clone specific information
    ''' </summary>
    ''' <value>True, to render multi clone information, false otherwise</value>
    Public WriteOnly Property IsMultiClone() As Boolean
        Set(ByVal value As Boolean)
            ' Each assignment recomputes all four checkboxes from the value. True disables them
            ' and false re-enables them, so no separate flag is stored.
            Me.chkMACAddress1.Enabled = Not value
            Me.chkMACAddress2.Enabled = Not value
            Me.chkMACAddress3.Enabled = Not value
            Me.chkMACAddress4.Enabled = Not value
        End Set
    End Property

#End Region
End Class

End Namespace
