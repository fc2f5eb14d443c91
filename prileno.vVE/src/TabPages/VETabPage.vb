Imports System.IO
Imports System.Reflection
Imports prileno.vCCAPI
Imports prileno.vCCAPI.TabPage
Imports prileno.vCCAPI.User
Imports prileno.vCCCommonLib.Database
Imports prileno.vCCCommonLib.ExceptionHandler
Imports prileno.vCCCommonLib.Factory
Imports prileno.vCCCommonLib.ModuleAccess
Imports prileno.vSIT
Imports prileno.vVE.DataAccess
Imports prileno.vVE.Dialogs

Namespace TabPages
    ''' <summary>
    ''' The host of a vVE screen in the desktop's detail panel, as the module structure names it for a
    ''' node's object type. From the node it finds what the screen needs: the environment node above it
    ''' with its stored settings (and, where no account is stored, the account the user works with), the
    ''' platform's connector and create wizard, and the node's own settings.
    ''' </summary>
    Public MustInherit Class VETabPage
        Inherits UserControl
        Implements ITabPageBase, ITabPageDataItem

#Region "Members"
        ''' <summary>The environment node types and the template type of their platform.</summary>
        Private Shared ReadOnly s_TemplateTypes As New Dictionary(Of vCCAPI.ObjectTypes, vCCAPI.ObjectTypes) From {
            {vCCAPI.ObjectTypes.vVE_ESXEnvironment, vCCAPI.ObjectTypes.vVE_ESXServerTemplate},
            {vCCAPI.ObjectTypes.vVE_MSHEnvironment, vCCAPI.ObjectTypes.vVE_MSHServerTemplate}}

        Private m_TabPageData As ITabPageData
        Private m_EnvironmentNode As ITreeNodeItem
        Private m_Environment As VirtualEnvironment
        Private m_Connector As VEConnector
        Private m_LoadedId As Integer
#End Region

#Region "Properties"
        Public Property TabPageData() As ITabPageData Implements ITabPageBase.TabPageData
            Get
                Return m_TabPageData
            End Get
            Set(ByVal value As ITabPageData)
                m_TabPageData = value
            End Set
        End Property

        Public ReadOnly Property TabPageUserControl() As UserControl Implements ITabPageBase.TabPageUserControl
            Get
                Return Me
            End Get
        End Property

        Protected ReadOnly Property Node() As ITreeNodeItem
            Get
                Return m_TabPageData.TreeNodeItem
            End Get
        End Property

        Protected ReadOnly Property Environment() As VirtualEnvironment
            Get
                Return m_Environment
            End Get
        End Property

        Protected ReadOnly Property Connector() As VEConnector
            Get
                Return m_Connector
            End Get
        End Property

        ''' <summary>The type the settings of the node's environment are kept under.</summary>
        Protected ReadOnly Property VEType() As VirtualEnvironmentType
            Get
                Return EnvironmentType(EnvironmentNode(Node))
            End Get
        End Property

        ''' <summary>The node can be changed unless another user holds its lock.</summary>
        Protected ReadOnly Property Editable() As Boolean
            Get
                Dim item As TreeNodeItem = TryCast(Node, TreeNodeItem)
                Return item Is Nothing OrElse Not item.Locked OrElse item.LockedByCurrentUser
            End Get
        End Property
#End Region

#Region "Node environment"
        ''' <summary>The environment node of a node: the node itself or the nearest one above it.</summary>
        Friend Shared Function EnvironmentNode(ByVal item As ITreeNodeItem) As ITreeNodeItem
            While item IsNot Nothing AndAlso Not s_TemplateTypes.ContainsKey(item.ObjectType)
                item = DataItemsDb.GetDataItemById(item.ParentId)
            End While
            Return item
        End Function

        Friend Shared Function EnvironmentType(ByVal environmentNode As ITreeNodeItem) As VirtualEnvironmentType
            If environmentNode.ObjectType = vCCAPI.ObjectTypes.vVE_ESXEnvironment Then Return VirtualEnvironmentType.ESX
            Return VirtualEnvironmentType.HyperV
        End Function

        ''' <summary>
        ''' The environment from its stored settings. Without a stored account it takes the account the
        ''' user works with: the one held for this run, the user's session account, or the one the user
        ''' gives (kept as the session account when the user asks for it).
        ''' </summary>
        Friend Shared Function LoadEnvironment(ByVal environmentNode As ITreeNodeItem, ByVal owner As IWin32Window) As VirtualEnvironment
            Dim type As VirtualEnvironmentType = EnvironmentType(environmentNode)
            Dim identity As String = vCCUser.GetUserIdentity().FullName
            Using data As IDataAccess = VEDataAccessFactorySQL.GetInstance.GetDataAccess()
                Dim environment As VirtualEnvironment = data.GetVirtualEnvironment(environmentNode.Id, type)
                environment.DisplayName = environmentNode.Text
                If environment.Username.Length > 0 Then Return environment

                Dim account As VirtualEnvironment = VEHelperClass.GetEnvironmentAccount(environment.DBIndex)
                If account Is Nothing Then
                    account = data.GetEnvironmentSessionAccount(environment.DBIndex, identity)
                    If account IsNot Nothing Then
                        account.Password = vSecureIT.Decrypt(account.Password)
                    Else
                        Using dialog As New VESessionAccount
                            dialog.Initialize(type, environment.ServerAddress)
                            If dialog.ShowDialog(owner) <> DialogResult.OK Then Return environment
                            If dialog.SaveAccount Then data.SetEnvironmentSessionAccount(environment.DBIndex, identity, dialog.Username, vSecureIT.Encrypt(dialog.Password))
                            account = New VirtualEnvironment With {.Username = dialog.Username, .Password = dialog.Password}
                        End Using
                    End If
                    VEHelperClass.HoldEnvironmentAccount(environment.DBIndex, account.Username, account.Password)
                End If
                environment.Username = account.Username
                environment.Password = account.Password
                Return environment
            End Using
        End Function

        ''' <summary>The class the module structure names for a new item of the type, created as the tree creates it.</summary>
        Private Shared Function NewItemDialog(ByVal objectType As vCCAPI.ObjectTypes, ByRef nodeType As NodeObjectType) As Object
            nodeType = ModuleAccessor.GetNodeObjectTypeCollection(TopicTypes.Infrastructure).GetItem(objectType)
            Return Assembly.LoadFrom(Path.Combine(ModuleAccessor.CurrentExecutionPath, nodeType.CustomNewDialogAssembly)).CreateInstance(nodeType.CustomNewDialogClass)
        End Function

        ''' <summary>The platform's connector on the environment: the kind the environment's add dialog checks with.</summary>
        Friend Shared Function NewConnector(ByVal environmentNode As ITreeNodeItem, ByVal environment As VirtualEnvironment) As VEConnector
            Dim dialog As DialogAdministration = DirectCast(NewItemDialog(environmentNode.ObjectType, Nothing), DialogAdministration)
            Return DirectCast(Activator.CreateInstance(dialog.MyConnector.GetType(), environment), VEConnector)
        End Function

        ''' <summary>The platform's create wizard: the one of its template type, on the connector and environment.</summary>
        Friend Shared Function NewWizard(ByVal environmentNode As ITreeNodeItem, ByVal connector As VEConnector, ByVal environment As VirtualEnvironment) As CreateVMWizard
            Dim nodeType As NodeObjectType = Nothing
            Dim wizard As CreateVMWizard = DirectCast(NewItemDialog(s_TemplateTypes(environmentNode.ObjectType), nodeType), CreateVMWizard)
            wizard.NodeObjectType = nodeType
            wizard.Start(connector)
            wizard.CurrentEnvironment = environment
            Return wizard
        End Function

        ''' <summary>
        ''' The platform's create wizard holding the template the node keeps: its create properties, or
        ''' its clone properties where the node keeps no create template.
        ''' </summary>
        Protected Function LoadTemplate(ByVal environmentNode As ITreeNodeItem, ByRef isCloneTemplate As Boolean) As CreateVMWizard
            Dim wizard As CreateVMWizard = NewWizard(environmentNode, Connector, Environment)
            Dim settings As DataSet = GetSettings()
            isCloneTemplate = settings.Tables(0).Select("SettingID = " & CInt(VESettings.CreateTemplateSettings)).Length = 0
            ' the template's machine has the node's name
            If isCloneTemplate Then
                wizard.Properties4Clone.LoadProperties(settings.Tables(0).Select())
                wizard.Properties4Clone.VMName = Node.Text
            Else
                wizard.Properties4Create.LoadProperties(settings)
                wizard.Properties4Create.VMName = Node.Text
            End If
            Return wizard
        End Function

        ''' <summary>Stores settings of the node one by one, each under its setting.</summary>
        Protected Sub SaveSettings(ByVal settings As IEnumerable(Of KeyValuePair(Of VESettings, String)))
            Using data As IDataAccess = VEDataAccessFactorySQL.GetInstance.GetDataAccess()
                For Each setting As KeyValuePair(Of VESettings, String) In settings
                    data.SetSetting(Node.Id, VEType, setting.Key, setting.Value, vCCUser.GetUserIdentity().FullName)
                Next
            End Using
        End Sub

        ''' <summary>The rows of a settings table that are new or changed, as settings.</summary>
        Protected Shared Function ChangedRows(ByVal table As DataTable) As IEnumerable(Of KeyValuePair(Of VESettings, String))
            Return From row As DataRow In table.Rows
                   Where row.RowState = DataRowState.Added OrElse row.RowState = DataRowState.Modified
                   Select New KeyValuePair(Of VESettings, String)(CType(CInt(row("SettingID")), VESettings), Convert.ToString(row("SettingValue")))
        End Function

        Protected Function GetSettings() As DataSet
            Using data As IDataAccess = VEDataAccessFactorySQL.GetInstance.GetDataAccess()
                Return data.GetSettings(Node.Id, VEType)
            End Using
        End Function

        Protected Function GetSettingsDictionary() As Dictionary(Of VESettings, String)
            Using data As IDataAccess = VEDataAccessFactorySQL.GetInstance.GetDataAccess()
                Return data.GetSettingsDictionary(Node.Id, VEType)
            End Using
        End Function
#End Region

#Region "Screen"
        ''' <summary>Builds the screen of the node on the environment's connector; it is shown before it is loaded.</summary>
        Protected MustOverride Sub LoadScreen(ByVal environmentNode As ITreeNodeItem)

        ''' <summary>Lets the screen shown go (its handlers of the connector's shared events).</summary>
        Protected MustOverride Sub ClearScreen()

        Protected Sub ShowScreen(ByVal screen As Control)
            screen.Dock = DockStyle.Fill
            Controls.Add(screen)
            screen.CreateControl()
        End Sub

        ''' <summary>Shows the node's screen; the screen of the node shown already stays.</summary>
        Public Sub TabPageLoadData() Implements ITabPageBase.TabPageLoadData
            If m_EnvironmentNode IsNot Nothing AndAlso m_LoadedId = Node.Id Then Return
            Reload()
        End Sub

        ''' <summary>Builds the node's screen anew.</summary>
        Protected Sub Reload()
            ClearScreen()
            For Each screen As Control In Controls.Cast(Of Control).ToList()
                screen.Dispose()
            Next
            ' the screens report their loading through their window, also before the page is placed
            CreateControl()
            m_LoadedId = Node.Id
            Try
                m_EnvironmentNode = EnvironmentNode(Node)
                m_Environment = LoadEnvironment(m_EnvironmentNode, ParentForm)
                m_Connector = NewConnector(m_EnvironmentNode, m_Environment)
                LoadScreen(m_EnvironmentNode)
            Catch ex As Exception
                vCCException.LogError(vCCExceptionType.Error, ex, vCCExceptionSource.vVEGeneral, String.Format(New System.Resources.ResourceManager("prileno.vVEResources.MainStringResources", Assembly.Load("vVEResources")).GetString("ErrorOnEnvironment"), Node.Text, ex.Message), True)
            End Try
        End Sub

        ''' <summary>The screen lets go of the connector's shared events with the page.</summary>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then ClearScreen()
            MyBase.Dispose(disposing)
        End Sub

        Public Sub TabPageShow() Implements ITabPageBase.TabPageShow
        End Sub

        Public Sub TreeNodeItemLeft() Implements ITabPageBase.TreeNodeItemLeft
        End Sub

        Public Overridable Function TreeNodeItemSave() As Boolean Implements ITabPageBase.TreeNodeItemSave
            Return True
        End Function

        Public Overridable Function TreeNodeItemChanged() As SaveValidateResults Implements ITabPageBase.TreeNodeItemChanged
            Return SaveValidateResults.Unchanged
        End Function
#End Region

#Region "Node"
        ''' <summary>Keeps what the new node was created with (the dialog's extension object).</summary>
        Public Overridable Function TreeNodeItemCreate(ByVal newExtension As Object) As Boolean Implements ITabPageDataItem.TreeNodeItemCreate
            Return True
        End Function

        ''' <summary>The node's settings go with it.</summary>
        Public Function TreeNodeItemDelete(ByVal firstItem As Boolean) As Boolean Implements ITabPageDataItem.TreeNodeItemDelete
            Using data As IDataAccess = VEDataAccessFactorySQL.GetInstance.GetDataAccess()
                data.DeleteSettings(Node.Id, VEType)
            End Using
            Return True
        End Function

        Public Function TreeNodeItemRename(ByVal oldName As String, ByVal newName As String) As Boolean Implements ITabPageDataItem.TreeNodeItemRename
            Return True
        End Function
#End Region

    End Class
End Namespace
