''' <summary>
''' The wizard's base page, all other wizard pages muss inherit from this class.
''' </summary>
Public Interface IVECreateWizardPage

  ''' <summary>
  ''' Get the ploperties from the wizard page to the wizard.
  ''' </summary>
  Sub GetProperties(ByRef PropertiesClass As CreatePropertiesToCommit)

  ''' <summary>
  ''' Get the "summary" information from the page.
  ''' </summary>
  Sub GetSummitInfos(ByRef Infos As Queue(Of String))

  ''' <summary>
  ''' Set the properties from the wizard to the page.
  ''' </summary>
  Sub SetProperties(ByVal PropertiesClass As CreatePropertiesToCommit)

  ''' <summary>
  ''' Position, key and visibility of the page within the wizard.
  ''' </summary>
  Property PageIndex() As Integer
  Property PageKey() As String
  Property PageIsVisible() As Boolean

  ''' <summary>
  ''' True for pages shown only for a custom configuration.
  ''' </summary>
  ReadOnly Property IsCustomPage() As Boolean
End Interface
