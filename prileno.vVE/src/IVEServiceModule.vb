''' <summary>
''' All future vVM plug-ins have to derive from this class
''' </summary>
Public Interface IVEServiceModule

  ''' <summary>
  ''' Method MoniteringTasks handles all monitering operations
  ''' </summary>
  Sub MonitoringCloneTask()
End Interface
