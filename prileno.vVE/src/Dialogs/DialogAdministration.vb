' Drives a two-page wizard that collects a virtual-environment host's address, display name, port
' and account, and turns them into a NewDialogData that carries a VirtualEnvironment copy.
' StartDialog builds and configures the pages according to the connector's environment type. It
' connects the account page's validation to CheckSettings, which forwards to the subclass's
' ValidateEnvironmentSettings, and then shows the wizard. On OK with the structure box checked,
' LoadEnvironmentStructure connects on a BackgroundWorker while a progress form is shown, and the
' worker's child list becomes the new data's children. The connector passed to the constructor is
' shared by every step and selects resources, help topics and error sources.
Imports prileno.vCCAPI
Imports prileno.vCCAPI.NewDialog
Imports prileno.vCCAPI.Resources
Imports prileno.vCCCommonLib
Imports prileno.vCCCommonLib.ModuleAccess
Imports prileno.vCCCommonLib.ExceptionHandler
Imports prileno.vCCCommonLib.Dialogs
Imports System.Reflection
Imports System.IO
Imports System.ComponentModel
Imports System.Threading
Imports prileno.vVE.Dialogs

Namespace Dialogs
Public MustInherit Class DialogAdministration
    Implements ICustomNewDialog, ICustomNewDialogList

#Region "Field"

    ''' <summary>
    ''' UI culture of the thread that starts the load, captured so the worker thread can run under
    ''' the same culture.
    ''' </summary>
    Private m_Culture As Globalization.CultureInfo
    ''' <summary>
    ''' Child nodes built on the worker thread; reset to Nothing at the start of each load and read
    ''' by StartDialog after LoadEnvironmentStructure returns.
    ''' </summary>
    Private m_lstStructure As List(Of NewDialogData)
    ''' <summary>
    ''' Both wizard pages are created anew on each StartDialog call and disposed when it finishes;
    ''' CheckSettings reads their controls while the wizard is open.
    ''' </summary>
    Private m_ctlPage1 As UserControl
    Private m_ctlPage2 As UserControl
    Private m_clsConnector As VEConnector

    Private m_NewData As NewDialogData
    Private m_ValidateNewData As ValidateNewData
    Private m_NodeObjectType As INodeObjectType

    Private m_resMain As System.Resources.ResourceManager
    Private m_resESX As System.Resources.ResourceManager
    Private m_resMSH As System.Resources.ResourceManager
    Private m_resCXS As System.Resources.ResourceManager

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below bind to it; created on the first load and
    ''' reused afterwards.
    ''' </summary>
    Private WithEvents m_bgwLoader As BackgroundWorker

#End Region 'Field

#Region "Abstract"

    ''' <summary>
    ''' Implemented per environment type; it sets IsValidate, which CheckSettings passes by
    ''' reference so the result reaches the account page that raised the validation.
    ''' </summary>
    Public MustOverride Sub ValidateEnvironmentSettings(ByVal Address As String, ByVal Username As String, ByVal Password As String, ByVal Port As Integer, ByRef IsValidate As Boolean)

#End Region 'Abstract

#Region "Property"

    ''' <summary>
    ''' Always reports True; the setter ignores the value.
    ''' </summary>
    Public Property CreateByList() As Boolean Implements ICustomNewDialogList.CreateByList
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property

    ''' <summary>
    ''' Always Nothing; assignments are discarded.
    ''' </summary>
    Public Property CurrentTreeNodeItem() As ITreeNodeItem Implements ICustomNewDialogList.CurrentTreeNodeItem, ICustomNewDialog.CurrentTreeNodeItem
        Get
            Return Nothing
        End Get
        Set(ByVal value As ITreeNodeItem)

        End Set
    End Property

    ''' <summary>
    ''' Maps the connector's environment type to the source used when logging errors, e.g. Esx logs
    ''' as VEx; any other type falls back to DialogAdministration.
    ''' </summary>
    Private ReadOnly Property GetExceptionSource() As vCCExceptionSource
        Get
            Select Case MyConnector.MyType
                Case VirtualEnvironmentType.Esx
                    Return vCCExceptionSource.VEx
                Case VirtualEnvironmentType.Cxs
                    Return vCCExceptionSource.VXs
                Case VirtualEnvironmentType.MicrosoftHyperV
                    Return vCCExceptionSource.VSH
                Case Else
                    Return vCCExceptionSource.DialogAdministration
            End Select
        End Get
    End Property

    Protected Friend ReadOnly Property MainStrings() As System.Resources.ResourceManager
        Get
            ' Loaded on first use and cached, so the assembly is loaded by name only once per
            ' instance.
            If m_resMain Is Nothing Then
                m_resMain = New System.Resources.ResourceManager("prileno.vVEResources.MainStringResources", Reflection.Assembly.Load("vVEResources"))
            End If
            Return m_resMain
        End Get
    End Property

    Public Property NewData() As NewDialogData Implements ICustomNewDialog.NewData
        Get
            Return m_NewData
        End Get
        Set(ByVal value As NewDialogData)
            m_NewData = value
        End Set
    End Property

    Public Property NewDialogDataList() As System.Collections.Generic.List(Of NewDialogData) Implements ICustomNewDialogList.NewDialogDataList
        Get
            ' Each read builds a fresh one-element list around NewData, so changes to the returned
            ' list do not affect this object; the setter discards its value.
            Dim List As New List(Of NewDialogData)
            List.Add(NewData)
            Return List
        End Get
        Set(ByVal value As System.Collections.Generic.List(Of NewDialogData))

        End Set
    End Property

    Public Property NodeObjectType() As INodeObjectType Implements ICustomNewDialog.NodeObjectType
        Get
            Return m_NodeObjectType
        End Get
        Set(ByVal value As INodeObjectType)
            m_NodeObjectType = value
        End Set
    End Property

    Public Property ValidateNewData() As ValidateNewData Implements ICustomNewDialog.ValidateNewData
        Get
            Return m_ValidateNewData
        End Get
        Set(ByVal value As ValidateNewData)
            m_ValidateNewData = value
        End Set
    End Property

    Friend Property MyConnector() As VEConnector
        Get
            Return m_clsConnector
        End Get
        Set(ByVal value As VEConnector)
            m_clsConnector = value
        End Set
    End Property

    Private ReadOnly Property VEStrings() As System.Resources.ResourceManager
        Get
            ' One lazily created resource manager per environment type; any other type falls back
            ' to MainStrings.
            Select Case MyConnector.MyType
                Case VirtualEnvironmentType.Esx
                    If m_resESX Is Nothing Then
                        m_resESX = New System.Resources.ResourceManager("prileno.vVEResources.ESXStringResources", Reflection.Assembly.Load("vVEResources"))
                    End If
                    Return m_resESX
                Case VirtualEnvironmentType.Cxs
                    If m_resCXS Is Nothing Then
                        m_resCXS = New System.Resources.ResourceManager("prileno.vVEResources.CXSStringResources", Reflection.Assembly.Load("vVEResources"))
                    End If
                    Return m_resCXS
                Case VirtualEnvironmentType.MicrosoftHyperV
                    If m_resMSH Is Nothing Then
                        m_resMSH = New System.Resources.ResourceManager("prileno.vVEResources.MSHStringResources", Reflection.Assembly.Load("vVEResources"))
                    End If
                    Return m_resMSH
                Case Else
                    Return MainStrings
            End Select
        End Get
    End Property

#End Region 'Property

#Region "Ctor"

    ''' <summary>
    ''' Every later step reads MyConnector.MyType, so a connector must be set before StartDialog or
    ''' GetExceptionSource is used.
    ''' </summary>
    Public Sub New(ByVal Connector As VEConnector)
        MyConnector = Connector
    End Sub

#End Region 'Ctor

#Region "Methode"

    Public Function StartDialog() As DialogResult Implements ICustomNewDialog.StartDialog
        Dim StrServer As String = String.Empty
        Dim StrUser As String = String.Empty
        Dim objType As ObjectTypes

        Using ctlWizard As New DialogWizardTemplate
            Try
                ' A fresh NewData for each run, so results from an earlier run of the same
                ' instance are not carried over.
                NewData = New NewDialogData()

                ' The enum name, e.g. Esx, serves as the server label in the title, the page texts
                ' and the error message.
                StrServer = MyConnector.MyType.ToString

                ' Chooses the node object type and the help topic; for any other type objType
                ' keeps its default value and no help topic is set.
                Select Case MyConnector.MyType
                    Case VirtualEnvironmentType.Cxs
                        objType = ObjectTypes.CitrixEnvironment
                        ctlWizard.HelpTopicId = 6011
                    Case VirtualEnvironmentType.Esx
                        objType = ObjectTypes.EsxEnvironment
                        ctlWizard.HelpTopicId = 2401
                    Case VirtualEnvironmentType.MicrosoftHyperV
                        objType = ObjectTypes.MicrosoftHyperVEnvironment
                        ctlWizard.HelpTopicId = 6021
                    Case Else
                End Select

                ctlWizard.Title = String.Format(MainStrings.GetString("CreateEnvironment.Title"), StrServer)

                ' The icon is read from vVEResources.dll in the execution path and converted at 32
                ' by 32 pixels for the wizard image; if the stream is missing, the image is left
                ' unchanged.
                Dim AssemblyVeRes As Reflection.Assembly = Reflection.Assembly.LoadFrom(Path.Combine(ModuleAccessor.CurrentExecutionPath, "vVEResources.dll"))

                If AssemblyVeRes IsNot Nothing Then
                    Dim stmIcon As Stream = AssemblyVeRes.GetManifestResourceStream("prileno.vVEResources.host.ico")
                    If stmIcon IsNot Nothing Then
                        Using icoHost As New Icon(stmIcon, 32, 32)
                            ctlWizard.Image = icoHost.ToBitmap()
                        End Using
                        stmIcon.Close()
                        stmIcon.Dispose()
                    End If
                End If

                m_ctlPage1 = New CreateHostSettingsPage()
                m_ctlPage2 = New CreateEnvironmentAccount()

                ' The pages are registered as steps 1 and 2 of the wizard.
                ctlWizard.AddDetailUserControl(m_ctlPage1, 1)
                ctlWizard.AddDetailUserControl(m_ctlPage2, 2)

                With DirectCast(m_ctlPage1, CreateHostSettingsPage)
                    .Initialize(MainStrings, StrServer)
                    ' Cxs keeps the port controls visible; Esx hides them and unchecks structure
                    ' loading by default; Hyper-V also hides the structure controls, so its box
                    ' stays unchecked.
                    Select Case MyConnector.MyType
                        Case VirtualEnvironmentType.Cxs
                        Case VirtualEnvironmentType.Esx
                            .ShowPortControls = False
                            .chkCreateStructure.CheckState = CheckState.Unchecked
                        Case VirtualEnvironmentType.MicrosoftHyperV
                            .ShowPortControls = False
                            .ShowCreateStructureControls = False
                            .chkCreateStructure.CheckState = CheckState.Unchecked
                        Case Else
                            .ShowPortControls = False
                    End Select
                End With

                With DirectCast(m_ctlPage2, CreateEnvironmentAccount)
                    .Initialize(MainStrings, StrServer)
                    ' The account page asks CheckSettings to validate the entered data; the
                    ' handler is detached again after an OK result.
                    AddHandler .ValidateEnvironmentDatas, AddressOf Me.CheckSettings
                End With


                Dim wRes As DialogResult

                ' Blocks until the wizard closes; only OK creates an environment.
                wRes = ctlWizard.ShowWizard()


                If wRes = DialogResult.OK Then
                    ' Neue Umgebung erzeugen
                    Using clsEnv As New VirtualEnvironment

                        ' The account type is the key of the KeyValuePair selected in the account
                        ' combo box; the user name and password are trimmed.
                        With DirectCast(m_ctlPage2, CreateEnvironmentAccount)

                            ' Credentials bereit stellen
                            clsEnv.AccountType = CType(.cboAccountOptions.SelectedItem, KeyValuePair(Of VEAccountUseCase, String)).Key
                            clsEnv.Password = .tbxPasswordShare.Text.Trim
                            clsEnv.Username = .tbxUserNameShare.Text.Trim

                            RemoveHandler .ValidateEnvironmentDatas, AddressOf Me.CheckSettings

                        End With

                        With DirectCast(m_ctlPage1, CreateHostSettingsPage)
                            clsEnv.ServerAddress = .tbxServerAddress.Text.Trim
                            clsEnv.DisplayName = .tbxDisplayName.Text.Trim
                            ' Convert.ToInt32 throws on non-numeric port text; the outer Catch
                            ' then logs the error instead of creating the environment.
                            clsEnv.Port = Convert.ToInt32(.txtPort.Text)

                            ' 1.0.1.34
                            If .chkCreateStructure.Checked Then
                                ' Runs the connection and structure load on the worker;
                                ' m_lstStructure is read right after this call, which relies on
                                ' StartProgressFormModal not returning before the worker has
                                ' completed.
                                LoadEnvironmentStructure(clsEnv)
                                ' If the connection failed, m_lstStructure is Nothing here.
                                NewData.NewDialogDataChildCollection = m_lstStructure
                            End If

                        End With

                        ' Füllen des New-Objects, welches dann an das User-Control weitergegeben wird
                        NewData.NewText = clsEnv.DisplayName
                        ' The clone is stored because clsEnv is disposed when the Using block
                        ' ends.
                        NewData.NewExtensionObject = clsEnv.Clone()
                        NewData.ObjectType = objType

                    End Using
                End If
                ' Reached for OK and cancel alike.
                m_ctlPage1.Dispose()
                m_ctlPage2.Dispose()

                Return wRes
            Catch ex As Exception
                ' After logging, the function ends without a Return, so the caller receives the
                ' default DialogResult value, None.
                vCCException.LogError(vCCExceptionType.Information, ex, GetExceptionSource, String.Format(MainStrings.GetString("ErrorCreateEnvironment"), StrServer), True)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Gathers the credentials from the account page and the address and port from the host page,
    ''' then hands them to ValidateEnvironmentSettings; because IsValidate is ByRef, the subclass's
    ''' verdict flows back to the raising page. A non-numeric port makes Convert.ToInt32 throw here.
    ''' </summary>
    Private Sub CheckSettings(ByRef IsValidate As Boolean)
        Dim user As String
        Dim pass As String

        With DirectCast(m_ctlPage2, CreateEnvironmentAccount)
            user = .tbxUserNameShare.Text
            pass = .tbxPasswordShare.Text
        End With

        With DirectCast(m_ctlPage1, CreateHostSettingsPage)
            ValidateEnvironmentSettings(.tbxServerAddress.Text.Trim, user, pass, Convert.ToInt32(.txtPort.Text), IsValidate)
        End With

    End Sub

    Private Sub LoadEnvironmentStructure(ByVal SelectedEnvironment As VirtualEnvironment)

        ' The worker is created once; if a load is still running, no new one starts and only the
        ' progress form is shown.
        If m_bgwLoader Is Nothing Then
            m_bgwLoader = New BackgroundWorker()
        End If
        ' Captured on the calling thread so DoWork can apply it to the worker thread.
        m_Culture = Thread.CurrentThread.CurrentUICulture
        With m_bgwLoader
            .WorkerReportsProgress = True
            .WorkerSupportsCancellation = True
            If Not m_bgwLoader.IsBusy Then
                .RunWorkerAsync(SelectedEnvironment)
            End If
        End With

        VEHelperClass.StartProgressFormModal()

    End Sub

    ''' <summary>
    ''' Runs on a worker thread. Any exception ends the load and is passed on as the result;
    ''' RunWorkerCompleted still runs, closes the progress form and logs it.
    ''' </summary>
    Private Sub m_bgwLoader_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles m_bgwLoader.DoWork
        Try

            ' 1.0.1.34 Cultureproblem initial Aufruf auf die MainForm
            Thread.CurrentThread.CurrentUICulture = m_Culture


            Dim clsEnv As VirtualEnvironment
            Dim bRetValue As Boolean

            ' The argument is the VirtualEnvironment passed to RunWorkerAsync.
            clsEnv = DirectCast(e.Argument, VirtualEnvironment)
            ' On a failed connection, the structure list stays Nothing.
            m_lstStructure = Nothing
            ' A False result ends the load without an exception, so RunWorkerCompleted logs
            ' nothing.
            bRetValue = MyConnector.ConnectEnvironment(clsEnv)

            If bRetValue = False Then
                Exit Sub
            End If

            ' 1.0.1.31
            If m_lstStructure Is Nothing Then
                m_lstStructure = New List(Of NewDialogData)
            End If
            m_lstStructure.Clear()

            ' The connected environment's infrastructure is turned into child NewDialogData
            ' entries, replacing the list prepared above.
            m_lstStructure = VEHelperClass.GetObjectChilds(MyConnector.GetEnvironmentInfrastructure())

        Catch ex As Exception
            e.Result = ex
        End Try
    End Sub

    Private Sub m_bgwLoader_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles m_bgwLoader.RunWorkerCompleted
        ' BackgroundWorker raises this through the synchronization context of the thread that
        ' started it, such as the UI thread, so the progress form is closed from there.
        VEHelperClass.StopProgressForm()
        If TypeOf e.Result Is Exception Then
            vCCException.LogError(vCCExceptionType.Information, DirectCast(e.Result, Exception), GetExceptionSource, String.Format(MainStrings.GetString("ErrorCreateEnvironment"), MyConnector.MyType.ToString), True)
        End If
    End Sub

#End Region 'Methoden

End Class
End Namespace
