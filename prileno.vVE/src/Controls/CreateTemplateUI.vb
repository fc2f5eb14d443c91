' Shows a summary of a VM template and lets the user re-open the create-VM wizard to edit it. It
' also offers a check box for creating the VM directly in the environment. Initialize must run
' first, because it stores the wizard instance and places the SummitControl into panFill.
' ShowProperties then fills the summary, sets which controls are enabled, and clears the change
' flag. Both edit menu items run the same handler, which lets the wizard edit a copy of either its
' clone or its create properties. On success the handler refreshes the summary and marks the
' control as changed; on cancel it puts the original properties back.
Option Explicit On
Option Strict On

Imports System.Resources
Imports System.Reflection
Imports vCCGUIHelper = prileno.vCCAPI.GUIHelper
Imports vCCResources = prileno.vCCAPI.Resources
Imports vVEResources = prileno.vVEResources


Namespace Controls
Public Class CreateTemplateUI

#Region "Private member"
    Private m_VECreateVM As prileno.vVE.Dialogs.CreateVMWizard
    Private m_conSummit As New SummitControl
    Private m_resMain As ResourceManager
    ''' <summary>
    ''' Set by user edits through the check box or the wizard, and cleared at the end of
    ''' ShowProperties.
    ''' </summary>
    Private m_bChanged As Boolean
    ''' <summary>
    ''' Chooses whether an edit uses the wizard's clone properties or its create properties.
    ''' </summary>
    Private m_IsCloneTemplate As Boolean

#End Region
#Region "Publich Prperties"
    Public Property CreateDirectly() As Boolean
        Get
            Return chkCreateVMonCreate.Checked
        End Get
        Set(ByVal value As Boolean)
            chkCreateVMonCreate.Checked = value
        End Set
    End Property

    Public ReadOnly Property IsChanged() As Boolean
        Get
            Return m_bChanged
        End Get
    End Property

    ''' <summary>
    ''' Loads the resource manager on first use from the vVEResources assembly, then caches it.
    ''' </summary>
    Private Property MainResources() As ResourceManager
        Get
            If m_resMain Is Nothing Then
                m_resMain = New ResourceManager("prileno.vVEResources.MainStringResources", Assembly.Load("vVEResources"))
            End If
            Return m_resMain
        End Get
        Set(ByVal value As ResourceManager)
            m_resMain = value
        End Set
    End Property

#End Region
    Public Sub Initialize(ByVal CreateVMWizardInstance As prileno.vVE.Dialogs.CreateVMWizard)
        m_VECreateVM = CreateVMWizardInstance

        'get standard texts and images
        tsmEdit.Text = vCCResources.ResourcesAccessor.StandardStrings.GetString(vCCResources.StandardStringTypes.Edit)
        tsmEdit.Image = vCCResources.ResourcesAccessor.StandardImages.GetStandardImage16(vCCResources.StandardImageTypes.Edit)
        ' The context-menu entry reuses the toolstrip text without "&" mnemonic markers.
        cmEdit.Text = tsmEdit.Text.Replace("&", String.Empty)
        cmEdit.Image = tsmEdit.Image

        lblSummitInfo.Text = MainResources.GetString("CreateSummitLabel")
        grbOptions.Text = MainResources.GetString("Options")
        ' The resource string is a format pattern that receives the wizard's VEType.
        chkCreateVMonCreate.Text = String.Format(MainResources.GetString("CreateVMDirectlyInEnvironment"), CreateVMWizardInstance.VEType)
        ' The panel is cleared before adding, so calling Initialize again leaves just one summary
        ' control.
        panFill.Controls.Clear()
        m_conSummit.Initialize(MainResources)
        panFill.Controls.Add(m_conSummit)
        m_conSummit.Dock = DockStyle.Fill
    End Sub

    Public Sub ShowProperties(ByVal Infos As Queue(Of String), ByVal UIEnabled As Boolean, ByVal IsCloneTemplate As Boolean)
        m_IsCloneTemplate = IsCloneTemplate

        ShowSummit(Infos)
        chkCreateVMonCreate.Checked = CreateDirectly
        chkCreateVMonCreate.Enabled = UIEnabled
        tsmEdit.Enabled = UIEnabled
        cmEdit.Enabled = UIEnabled

        ' Reset last so that filling the controls is not reported as a user change.
        m_bChanged = False
    End Sub

    Public Sub ShowSummit(ByVal Infos As Queue(Of String))
        m_conSummit.ShowSummitData(Infos)
    End Sub

    Private Sub chkCreateVMonCreate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCreateVMonCreate.CheckedChanged
        m_bChanged = True
    End Sub

    ''' <summary>
    ''' Handles both the toolstrip item and the context-menu item. It does nothing until Initialize
    ''' has supplied a wizard.
    ''' </summary>
    Private Sub tsmEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmEdit.Click, cmEdit.Click
        Dim cur_CreateVM As Dialogs.CreateVMWizard = m_VECreateVM
        If cur_CreateVM Is Nothing = False Then
            ' An existing owner is kept; otherwise the form containing this control becomes the
            ' owner.
            If cur_CreateVM.Owner Is Nothing = True Then cur_CreateVM.Owner = Me.ParentForm
            cur_CreateVM.CurrentEnvironment = Nothing
            Dim oSourcePropertiesToCommit As PropertiesToCommit

            If m_IsCloneTemplate = True Then
                oSourcePropertiesToCommit = cur_CreateVM.Properties4Clone
                ' The wizard edits a Copy of the properties. If it returns False, the reference
                ' taken before the edit is assigned back, so a cancelled edit leaves the wizard
                ' holding the old properties.
                If cur_CreateVM.EditCloneTemplate(oSourcePropertiesToCommit.Copy) = True Then
                    m_conSummit.ShowSummitData(cur_CreateVM.GetCloneSummitStrings)
                    m_bChanged = True
                Else
                    cur_CreateVM.Properties4Clone = oSourcePropertiesToCommit
                End If
            Else
                Dim oSourceCreateProperties As CreatePropertiesToCommit = cur_CreateVM.Properties4Create
                ' Same pattern for create templates: on success the summary is rebuilt from the
                ' wizard's create summary strings, and on failure the original object is restored.
                If cur_CreateVM.EditTemplate(oSourceCreateProperties.Copy) = True Then
                    m_conSummit.ShowSummitData(cur_CreateVM.GetCreateSummitStrings)
                    m_bChanged = True
                Else
                    cur_CreateVM.Properties4Create = oSourceCreateProperties
                End If
            End If
            ' Runs after both the success path and the cancel path of either template kind.
            cur_CreateVM.DisposeWizardPages()
        End If
    End Sub

End Class
End Namespace
