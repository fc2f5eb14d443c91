Imports prileno.vCCAPI
Imports prileno.vVE.Controls

Namespace TabPages
    ''' <summary>
    ''' The machines of a folder node (a host, cluster or folder imported from the environment) in the
    ''' grid of FarmFolderUI with its batch actions. A new folder node keeps which item of the
    ''' environment's structure it stands for.
    ''' </summary>
    Public Class FolderPage
        Inherits VETabPage

        Private m_Grid As FarmFolderUI

        Protected Overrides Sub LoadScreen(ByVal environmentNode As ITreeNodeItem)
            Dim settings As Dictionary(Of VESettings, String) = GetSettingsDictionary()
            Dim item As New VEStructureItem(Node.Text, settings(VESettings.EnvironmentObjectIdentifier), CType(CInt(settings(VESettings.EnvironmentObjectType)), VEStructureTypes))
            item.VEType = VEType
            Dim machines As Dictionary(Of String, VirtualMachine) = Connector.GetVirtualMachinesAndTemplates(item)
            For Each machine As VirtualMachine In machines.Values
                machine.VMVirtualEnvironment = Environment
                machine.RoleAssigned = True
            Next
            m_Grid = New FarmFolderUI
            ShowScreen(m_Grid)
            m_Grid.Initialize(Connector, item)
            m_Grid.VirtualEnvironmentList = New Dictionary(Of Integer, VirtualEnvironment) From {{Environment.DBIndex, Environment}}
            m_Grid.LoadDatas(Node, machines, New Dictionary(Of Integer, CreatePropertiesToCommit), New Dictionary(Of Integer, PropertiesToCommit), Editable)
        End Sub

        Protected Overrides Sub ClearScreen()
            If m_Grid IsNot Nothing Then m_Grid.Clear()
        End Sub

        Public Overrides Function TreeNodeItemCreate(ByVal newExtension As Object) As Boolean
            Dim item As VEStructureItem = TryCast(newExtension, VEStructureItem)
            If item IsNot Nothing Then
                SaveSettings(New Dictionary(Of VESettings, String) From {{VESettings.EnvironmentObjectType, CInt(item.MyType).ToString}, {VESettings.EnvironmentObjectIdentifier, item.Identifier}})
            End If
            Return True
        End Function

    End Class
End Namespace
