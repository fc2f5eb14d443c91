''' <summary>
''' The wizard's base page, all other wizard pages muss inherit from this class.
''' </summary>
Public Interface IVECreateViaCloneWizardPage

  ''' <summary>
  ''' Get the ploperties from the wizard page to the wizard.
  ''' </summary>
  Sub GetCloneProperties(ByRef PropertiesClass As PropertiesToCommit)


  ''' <summary>
  ''' Set the properties from the wizard to the page.
  ''' </summary>
  Sub SetCloneProperties(ByVal PropertiesClass As PropertiesToCommit)

  ''' <summary>
  ''' True when the page is used to clone a template.
  ''' </summary>
  Property IsCloneTemplatePage() As Boolean
End Interface
