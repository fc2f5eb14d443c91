''' <summary>
''' Defines the possible ways how access is done with the component
''' </summary>
Public Enum VEAccountUseCase As Byte
  ''' <summary>
  ''' TemporarySessionUser is zero, so an unset Byte value selects it.
  ''' </summary>
  TemporarySessionUser = 0
  SavedSessionUser = 1
  GlobalAccount = 2

  'other spellings of the same use cases
  UseCaseAdministratorToOthers = TemporarySessionUser
  UseCaseLocalEnvironment = SavedSessionUser
  SessionAccount = SavedSessionUser
  UseCaseNone = GlobalAccount
End Enum
