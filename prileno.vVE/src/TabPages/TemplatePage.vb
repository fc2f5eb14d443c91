Imports prileno.vCCAPI
Imports prileno.vCCAPI.TabPage
Imports prileno.vVE.Controls

Namespace TabPages
    ''' <summary>
    ''' The template of a template node (CreateTemplateUI): the summary of the machine it makes, edited
    ''' with the platform's create wizard. A new template node keeps the wizard's properties.
    ''' </summary>
    Public Class TemplatePage
        Inherits VETabPage

        Private m_Template As CreateTemplateUI
        Private m_Wizard As Dialogs.CreateVMWizard
        Private m_IsCloneTemplate As Boolean

        Protected Overrides Sub LoadScreen(ByVal environmentNode As ITreeNodeItem)
            m_Wizard = LoadTemplate(environmentNode, m_IsCloneTemplate)
            m_Template = New CreateTemplateUI
            ShowScreen(m_Template)
            m_Template.Initialize(m_Wizard)
            m_Template.ShowProperties(If(m_IsCloneTemplate, m_Wizard.GetCloneSummitStrings, m_Wizard.GetCreateSummitStrings), Editable, m_IsCloneTemplate)
        End Sub

        Protected Overrides Sub ClearScreen()
        End Sub

        Public Overrides Function TreeNodeItemChanged() As SaveValidateResults
            If m_Template IsNot Nothing AndAlso m_Template.IsChanged Then Return SaveValidateResults.Save
            Return SaveValidateResults.Unchanged
        End Function

        Public Overrides Function TreeNodeItemSave() As Boolean
            If m_Template IsNot Nothing AndAlso m_Template.IsChanged Then
                SaveTemplate(If(m_IsCloneTemplate, CObj(m_Wizard.Properties4Clone), m_Wizard.Properties4Create))
                m_Template.ShowProperties(If(m_IsCloneTemplate, m_Wizard.GetCloneSummitStrings, m_Wizard.GetCreateSummitStrings), Editable, m_IsCloneTemplate)
            End If
            Return True
        End Function

        ''' <summary>The properties of the new template, from the platform's create wizard.</summary>
        Public Overrides Function TreeNodeItemCreate(ByVal newExtension As Object) As Boolean
            If TypeOf newExtension Is CreatePropertiesToCommit OrElse TypeOf newExtension Is PropertiesToCommit Then SaveTemplate(newExtension)
            Return True
        End Function

        ''' <summary>Stores create or clone properties as the node's settings, the way they write themselves into a table of settings.</summary>
        Private Sub SaveTemplate(ByVal properties As Object)
            Dim table As DataTable = GetSettings().Tables(0).Clone()
            properties.PropertiesInDataTable(table, Node.Id, VEType)
            SaveSettings(ChangedRows(table))
        End Sub

    End Class
End Namespace
