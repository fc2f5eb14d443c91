''' <summary>
''' The create, clone, copy and edit wizard of Hyper-V environments: the shared wizard of name and
''' description, the target in the environment, processors and memory of a new machine, and the
''' summary.
''' </summary>
Public Class MSHCreateVMWizard
    Inherits vVE.Dialogs.BasicCreateVMWizard

    ''' <summary>
    ''' The tree creates the wizard by its class name, so it has no arguments.
    ''' </summary>
    Public Sub New()
        MyBase.New(VirtualEnvironmentType.Hyper_V)
    End Sub

End Class
