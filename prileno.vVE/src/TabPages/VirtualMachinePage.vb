Imports prileno.vCCAPI
Imports prileno.vVE.Controls

Namespace TabPages
    ''' <summary>
    ''' The machine of a template node (ServerClientUI): created from the node's template or assigned,
    ''' then run from the tab on the environment's connector. The node keeps the machine's environment,
    ''' its creation task and the machine itself.
    ''' </summary>
    Public Class VirtualMachinePage
        Inherits VETabPage

        Private WithEvents m_Machine As ServerClientUI

        Protected Overrides Sub LoadScreen(ByVal environmentNode As ITreeNodeItem)
            m_Machine = New ServerClientUI
            ShowScreen(m_Machine)
            m_Machine.Initialize(Connector, LoadTemplate(environmentNode, Nothing), Node)
            m_Machine.EnvironmentList = New Dictionary(Of Integer, VirtualEnvironment) From {{Environment.DBIndex, Environment}}
            m_Machine.LoadDatas(GetSettingsDictionary(), Editable)
        End Sub

        Protected Overrides Sub ClearScreen()
            If m_Machine IsNot Nothing Then m_Machine.Clear()
        End Sub

        Private Sub m_Machine_VMOnCreate(ByVal VEEnvironment As VirtualEnvironment, ByVal TaskIdentifier As String) Handles m_Machine.VMOnCreate
            SaveSettings(New Dictionary(Of VESettings, String) From {{VESettings.VirtualEnvironmentsId, VEEnvironment.DBIndex.ToString}, {VESettings.TaskIdentifier, TaskIdentifier}})
        End Sub

        ''' <summary>The machine created or assigned is the node's machine from now on, and the tab shows it.</summary>
        Private Sub m_Machine_CloneTaskFinish(ByVal CreatedVM As VirtualMachine) Handles m_Machine.CloneTaskFinish
            If CreatedVM Is Nothing Then Return
            SaveSettings(New Dictionary(Of VESettings, String) From {{VESettings.VirtualEnvironmentsId, CreatedVM.VMVirtualEnvironment.DBIndex.ToString}, {VESettings.Parent_VM_ID, CreatedVM.Identifier}, {VESettings.TaskIdentifier, String.Empty}})
            BeginInvoke(New MethodInvoker(AddressOf Reload))
        End Sub

    End Class
End Namespace
