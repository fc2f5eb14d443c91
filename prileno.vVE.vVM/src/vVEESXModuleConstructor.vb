Imports prileno.vCCAPI.Modules

Namespace prileno.vVE.vVM
    Public Class vVEESXModuleConstructor
        Implements vCCAPI.Modules.IModule
        Implements vCCAPI.Modules.IModuleChangeLogs
        Implements vCCAPI.Modules.IModuleIsInUse

        ''' <summary>
        ''' This runs when the class is constructed, so construction fails if vVEResources.dll
        ''' cannot be loaded from the current execution path.
        ''' </summary>
        Private m_resBase As New Resources.ResourceManager("prileno.vVEResources.MainStringResources", _
                                                           Reflection.Assembly.LoadFrom(IO.Path.Combine(vCCCommonLib.ModuleAccess.ModuleAccessor.CurrentExecutionPath, "vVEResources.dll")))
        ''' <summary>
        ''' A Resourcemanager for the module
        ''' </summary>
        Public ReadOnly Property ResourceManager() As System.Resources.ResourceManager Implements vCCAPI.Modules.IModule.ResourceManager
            Get
                Return Me.m_resBase
            End Get
        End Property
        ''' <summary>
        ''' Gets a description of the module
        ''' </summary>
        Public ReadOnly Property ModuleDescription() As String Implements vCCAPI.Modules.IModule.ModuleDescription
            Get
                ' ResourceManager.GetString returns Nothing when the key is missing from the
                ' resources.
                Return m_resBase.GetString("ESXModuleDescription")
            End Get
        End Property
        ''' <summary>
        ''' Gets the title of the module
        ''' </summary>
        Public ReadOnly Property ModuleName() As String Implements vCCAPI.Modules.IModule.ModuleName
            Get
                Return m_resBase.GetString("ESXModuleName")
            End Get
        End Property
        ''' <summary>
        ''' Gets the xml of the modules structure
        ''' </summary>
        ''' <remarks>This xml contains all information about the element in the modules structure.</remarks>
        Public ReadOnly Property ModuleStructXmlName() As String() Implements vCCAPI.Modules.IModule.ModuleStructXmlName
            Get
                ' A new one-element array is built on each read, so a caller that changes it does
                ' not affect later reads.
                Dim ret(0) As String
                ret(0) = "prileno.ESXModuleStructure.xml"
                Return ret
            End Get
        End Property

        ''' <summary>
        ''' Checks if the module is used or not and is able to prevent an uninstall
        ''' </summary>
        ''' <returns>Returns true or false</returns>
        Public Function IsInUse() As Boolean Implements vCCAPI.Modules.IModuleIsInUse.IsInUse
            ' The data access object is disposed when the function returns, because Return exits
            ' through the Using block.
            Using db As New DataAccess.VEDataAccessSQL
                Return db.CheckModuleInUse(VirtualEnvironmentType.ESX)
            End Using
        End Function

        ''' <summary>
        ''' Resource store for the change history.
        ''' </summary>
        Private m_ChangeLogs As Resources.ResourceManager

        ''' <summary>
        ''' Get Resourcemanager for the ChangeHistory
        ''' </summary>
        Public ReadOnly Property ChangeLogResources() As System.Resources.ResourceManager Implements vCCAPI.Modules.IModuleChangeLogs.ChangeLogResources
            Get
                If m_ChangeLogs Is Nothing Then
                    ' This is created on first read and cached for later reads. It loads the
                    ' assembly by name, not from the execution path used above.
                    m_ChangeLogs = New Resources.ResourceManager("prileno.vVEResources.VEChangeLogs", System.Reflection.Assembly.Load("vVEResources"))
                End If
                Return m_ChangeLogs
            End Get
        End Property
    End Class
End Namespace
