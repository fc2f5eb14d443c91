Imports prileno.vCCAPI
Imports prileno.vCCAPI.NewDialog
Imports prileno.vCCAPI.User
Imports prileno.vSIT
Imports prileno.vVE.Controls
Imports prileno.vVE.DataAccess

Namespace TabPages
    ''' <summary>
    ''' The infrastructure view (StructureObjectUI) of an environment node: the environment's machines
    ''' with the platform's create wizard; importing the structure adds the environment's hosts below
    ''' the node. A new environment node keeps its address and account.
    ''' </summary>
    Public Class InfrastructurePage
        Inherits VETabPage

        Private WithEvents m_View As StructureObjectUI

        Protected Overrides Sub LoadScreen(ByVal environmentNode As ITreeNodeItem)
            m_View = New StructureObjectUI
            ShowScreen(m_View)
            m_View.VECreateWizard = NewWizard(environmentNode, Connector, Environment)
            m_View.Initialize(Connector, Environment, New VEStructureItem(Environment.DisplayName, String.Empty, VEStructureTypes.Root))
            m_View.LoadDatas(Node, GetSettings(), Editable)
        End Sub

        Protected Overrides Sub ClearScreen()
            If m_View IsNot Nothing Then m_View.Clear()
        End Sub

        ''' <summary>The structure read from the environment goes below the node, as the tree adds new items.</summary>
        Private Sub m_View_ReImportStructure(ByVal EnvironmentStructure As List(Of NewDialogData)) Handles m_View.ReImportStructure
            Dim tree As Object = TabPageData.DetailFormObject.TreeViewControl
            tree.NewTreeNodeChilds(Node, EnvironmentStructure)
        End Sub

        ''' <summary>
        ''' Keeps the new environment's address and port, and its account as the account chosen says:
        ''' the environment's account for every user, the session account of this user, or none when
        ''' every user gives his own.
        ''' </summary>
        Public Overrides Function TreeNodeItemCreate(ByVal newExtension As Object) As Boolean
            Dim added As VirtualEnvironment = TryCast(newExtension, VirtualEnvironment)
            If added Is Nothing Then Return True
            Dim settings As New Dictionary(Of VESettings, String) From {{VESettings.ServerAddress, added.ServerAddress}, {VESettings.Port, added.Port.ToString}}
            Select Case added.AccountType
                Case VEAccountUseCase.GlobalAccount
                    settings.Add(VESettings.Username, added.Username)
                    settings.Add(VESettings.Password, vSecureIT.Encrypt(added.Password))
                Case VEAccountUseCase.SavedSessionUser
                    Using data As IDataAccess = VEDataAccessFactorySQL.GetInstance.GetDataAccess()
                        data.SetEnvironmentSessionAccount(Node.Id, vCCUser.GetUserIdentity().FullName, added.Username, vSecureIT.Encrypt(added.Password))
                    End Using
            End Select
            SaveSettings(settings)
            Return True
        End Function

    End Class
End Namespace
