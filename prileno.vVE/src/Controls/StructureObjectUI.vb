' Hosts the settings and virtual-machine view for one virtual-environment structure object: it
' edits the host address, port, account and password, and hands the machine grid, toolbars and
' context menu to a shared CommonUIFunctions helper. A caller runs Initialize, then LoadDatas with
' a settings DataSet, later IsChanged to check the connection, GetChanges to write edited values
' back into that DataSet, and WriteChangeLogs to record them. The loaded VirtualEnvironment is the
' baseline that IsChanged and GetChanges compare the text boxes against. Connector progress events
' and a background structure re-import are marshalled back to the UI thread.
Imports System.Threading
Imports C1.Win.C1FlexGrid
Imports prileno.vVE.Common.ComponentModel
Imports System.ComponentModel
Imports prileno.vVE.Dialogs
Imports prileno.vVE.Logic
Imports prileno.vCCAPI.Common
Imports prileno.vCCAPI
Imports prileno.vCCAPI.Helper
Imports prileno.vCCAPI.User
Imports prileno.vCCAPI.NewDialog
Imports prileno.vCCCommonLib
Imports prileno.vCCCommonLib.Factory
Imports prileno.vCCCommonLib.Database
Imports prileno.vCCCommonLib.Dialogs
Imports prileno.WinCommonLibC.Controls
Imports prileno.vCCAPI.Modules
Imports prileno.vVE.Common
Imports prileno.vSIT

Namespace Controls
Partial Public Class StructureObjectUI

#Region "Global delegates/events"

    Public Event CreateVM()    
    ''' <summary>
    ''' Raised on the UI thread once a background re-import has produced a non-null list of
    ''' structure entries.
    ''' </summary>
    Public Event ReImportStructure(ByVal EnvironmentStructure As List(Of NewDialogData))

    ''' <summary>
    ''' Delegate types used with Invoke so connector progress events raised on other threads update
    ''' the progress bar on the UI thread.
    ''' </summary>
    Private Delegate Sub ProgressStep()
    Private Delegate Sub SetProgressMaxValue(ByVal MaxCount As Integer)

#End Region

#Region "Global variables"

    ''' <summary>
    ''' Created on the first re-import click and reused afterwards; its handlers are attached per
    ''' run and detached on completion.
    ''' </summary>
    Private m_bgwLoader As BackgroundWorker    
    Private m_clsVEConnector As VEConnector
    Private m_clsStructureItem As VEStructureItem
    ''' <summary>
    ''' Declared WithEvents, so every assignment, including the lazy one in CommonClass, rewires the
    ''' AddEnvironmentHandler and RemoveEnvironmentHandler handlers below.
    ''' </summary>
    Private WithEvents m_clsCommon As CommonUIFunctions
    Private m_clsEnvironment As VirtualEnvironment
    ''' <summary>
    ''' Pending change-log entries in the form "type|label|old|new", filled by GetChanges and
    ''' emptied by WriteChangeLogs.
    ''' </summary>
    Private m_lstChanges As List(Of String)

    Private m_bLoaded As Boolean
    ''' <summary>
    ''' Lock state from the last LoadDatas call; it is passed on to the task event dialog.
    ''' </summary>
    Private m_bUILocked As Boolean

#End Region

#Region "Properties"

    Public WithEvents VECreateWizard As CreateVMWizard

    ''' <summary>
    ''' Creates the helper on first read, so callers never see Nothing even before Initialize has
    ''' run.
    ''' </summary>
    Private Property CommonClass() As CommonUIFunctions
        Get
            If m_clsCommon Is Nothing Then
                m_clsCommon = New CommonUIFunctions
            End If
            Return m_clsCommon
        End Get
        Set(ByVal Value As CommonUIFunctions)
            m_clsCommon = Value
        End Set
    End Property

    ''' <summary>
    ''' Maps the connector's environment type to the user-setting key for its view; other
    ''' environment types fall to the enum's default value.
    ''' </summary>
    Private ReadOnly Property GetShowType() As UserSettingTypes
        Get
            Select Case CommonClass.VMEnvironment.MyType
                Case VirtualEnvironmentType.Citrix_Xen : Return UserSettingTypes.VEXenShow
                Case VirtualEnvironmentType.Microsoft_Virtual_Server : Return UserSettingTypes.VEMsVsShow
                Case VirtualEnvironmentType.Microsoft_VirtPC : Return UserSettingTypes.VEMsVpcShow
                Case Else
                    Return Nothing
            End Select
        End Get
    End Property

    Public Property IsLoaded() As Boolean
        Get
            Return m_bLoaded
        End Get
        Set(ByVal Value As Boolean)
            m_bLoaded = Value
        End Set
    End Property

#End Region

#Region "Functions/Methods"

#Region "Global"

    ''' <summary>
    ''' Clear
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Clear()
        CommonClass.Clear(True)
    End Sub

#End Region

#Region "ExpertModus"

    ''' <summary>
    ''' ExpertModusChanged
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ExpertModusChanged()
        Me.CommonClass.ExpertModusChanged()
    End Sub

#End Region

#Region "Nothing from AddStructureItem"

    ''' <summary>
    ''' IsChanged
    ''' </summary>
    ''' <param name="ErrorMessage"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsChanged(ByRef ErrorMessage As String) As vCCAPI.TabPage.SaveValidateResults
        ' A change in any field triggers a live connection test with the typed values; with no
        ' change the environment is not contacted and Unchanged is returned.
        Dim bValueChanged As Boolean

        ' An empty port is written back as "0" in the text box itself, so it compares and converts
        ' as a number; this also raises txtPort_TextChanged.
        If txtPort.Text.Trim.Length = 0 Then
            txtPort.Text = "0"
        End If

        ' The port counts only while its panel is visible; a hidden port field never marks the
        ' settings as changed.
        If panPort.Visible Then
            If String.Compare(txtPort.Text, m_clsEnvironment.Port.ToString) <> 0 Then
                bValueChanged = True
            End If
        End If

        If String.Compare(txtHostAddress.Text, m_clsEnvironment.ServerAddress) <> 0 Then
            bValueChanged = True
        End If
        If String.Compare(txtUser.Text, m_clsEnvironment.Username) <> 0 Then
            bValueChanged = True
        End If
        If bValueChanged OrElse String.Compare(txtPassword.Text, m_clsEnvironment.Password) <> 0 Then
            bValueChanged = True
        End If

        If bValueChanged Then
            Try
                ' Convert.ToInt32 throws on a port too large for Int32, for example "99999999999";
                ' the catch below then turns that into Fail with the exception's message.
                If Me.CommonClass.VMEnvironment.CheckEnvironmentSettings(txtHostAddress.Text, txtUser.Text, txtPassword.Text, Convert.ToInt32(txtPort.Text)) Then
                    Return vCCAPI.TabPage.SaveValidateResults.Successful
                Else
                    ErrorMessage = String.Format(Me.CommonClass.MainResources.GetString("ErrorConnectEnvironment"), Me.CommonClass.VMEnvironment.MyType.ToString, txtHostAddress.Text)
                    Return vCCAPI.TabPage.SaveValidateResults.Fail
                End If

            Catch ex As Exception
                ' Connection errors thrown by the check are reported through ErrorMessage rather
                ' than propagated, so the caller always gets a result.
                ErrorMessage = ex.Message
                Return vCCAPI.TabPage.SaveValidateResults.Fail
            End Try

        Else
            Return vCCAPI.TabPage.SaveValidateResults.Unchanged
        End If
    End Function

    ''' <summary>
    ''' KillThreads
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub KillThreads()
        Me.CommonClass.KillThreads()
    End Sub

    ''' <summary>
    ''' Sets the grid, toolbars and context menu up for the environment's connector, the environment
    ''' and the structure object shown; CommonUIFunctions then runs the toolbar's actions and loads
    ''' the object's machines from the environment. It runs before LoadDatas.
    ''' </summary>
    Public Sub Initialize(ByVal Connector As VEConnector, ByVal Environment As VirtualEnvironment, ByVal StructureItem As VEStructureItem)
        m_clsVEConnector = Connector
        m_clsEnvironment = Environment
        m_clsStructureItem = StructureItem
        With Me.CommonClass
            .VMEnvironment = Connector
            .StructureItem = StructureItem
            .InitializeGrid(flxVMs, False, False)
            .InitializeToolstripContextMenu(tspHost, tspBottom, cmsHost)
            .Initialize(TopicTypes.Infrastructure, 0, True)
        End With
    End Sub

    ''' <summary>
    ''' LoadDatas
    ''' </summary>
    ''' <param name="TreenodeItemObject"></param>
    ''' <param name="Settings"></param>
    ''' <param name="IsLocked"></param>
    ''' <remarks></remarks>
    Public Sub LoadDatas(ByVal TreenodeItemObject As ITreeNodeItem, _
                         ByVal Settings As DataSet, ByVal IsLocked As Boolean)

        Dim dr As DataRow
        Dim setExpande As UserSetting
        Dim env As VirtualEnvironment

        Try
            ' Kept so the task event dialog opened later gets the same lock state as the fields.
            m_bUILocked = IsLocked

            Select Case TreenodeItemObject.ObjectType
                Case vCCAPI.ObjectTypes.vVEMsVsStructure
                    ' Editing is enabled only when IsLocked is True and the object is an MsVs or
                    ' Xen structure. Other types disable the fields but the host address, which
                    ' follows IsLocked.
                    btnAccountBrowsing.Enabled = IsLocked
                    txtHostAddress.Enabled = IsLocked
                    txtPort.Enabled = IsLocked
                    txtUser.Enabled = IsLocked
                    txtPassword.Enabled = IsLocked

                Case vCCAPI.ObjectTypes.vVEXenStructure
                    btnAccountBrowsing.Enabled = IsLocked
                    txtHostAddress.Enabled = IsLocked
                    txtPort.Enabled = IsLocked
                    txtUser.Enabled = IsLocked
                    txtPassword.Enabled = IsLocked
                Case Else
                    btnAccountBrowsing.Enabled = False
                    txtHostAddress.Enabled = IsLocked
                    txtPort.Enabled = False
                    txtUser.Enabled = False
                    txtPassword.Enabled = False
            End Select

            ' env points at the same object as m_clsEnvironment, so the values read here become
            ' the baseline that IsChanged and GetChanges compare against.
            env = m_clsEnvironment
            For Each dr In Settings.Tables("VESettings").Rows

                Select Case CType(dr("SettingID"), VESettings)
                    Case VESettings.Address
                        env.ServerAddress = dr("SettingValue").ToString

                    Case VESettings.Port
                        ' A non-numeric stored port makes Convert.ToInt32 throw; the exception
                        ' leaves the method through the rethrow below and IsLoaded stays
                        ' unchanged.
                        env.Port = Convert.ToInt32(dr("SettingValue").ToString)

                    Case VESettings.User
                        env.Username = dr("SettingValue").ToString.Trim

                    Case VESettings.Password
                        ' Stored passwords are encrypted; GetChanges encrypts them again with
                        ' vSecureIT.Encrypt before writing them back.
                        env.Password = vSecureIT.Decrypt(dr("SettingValue").ToString)

                End Select
            Next

            txtHostAddress.Text = env.ServerAddress
            txtPort.Text = env.Port.ToString
            txtUser.Text = env.Username
            ' The account panel is shown only when a username is stored, for example hidden for an
            ' empty username.
            panAccount.Visible = (txtUser.Text.Length > 0)
            txtPassword.Text = env.Password

            setExpande = UserSettingsDb.GetUserSettings(vCCUser.GetUserIdentity().FullName, GetShowType)

            ' The helper needs the structure item, wizard, lock state and tree node set before
            ' LoadVMs, because it loads the machines and logs changes against that node.
            With Me.CommonClass
                .StructureItem = m_clsStructureItem
                .CreateWizard = Me.VECreateWizard
                .UIIsLocked = IsLocked
                .CurrentTreeNodeItem = TreenodeItemObject

                .LoadVMs()
            End With

            ' Clears only the local reference; m_clsEnvironment still holds the loaded settings.
            env = Nothing

            ' Set only after all settings and machines loaded without an exception.
            Me.IsLoaded = True

        Catch ex As Exception
            ' Rethrows the original exception with its stack trace to the caller.
            Throw

        End Try
    End Sub

    ''' <summary>
    ''' GetChanges
    ''' </summary>
    ''' <param name="Settings"></param>
    ''' <remarks></remarks>
    Public Sub GetChanges(ByRef Settings As DataSet)
        Dim dr As DataRow

        Try
            ' The list is reset on each call, so only changes from the latest GetChanges are
            ' logged.
            If m_lstChanges Is Nothing Then
                m_lstChanges = New List(Of String)
            End If
            m_lstChanges.Clear()

            For Each dr In Settings.Tables("VESettings").Rows
                Select Case CType(dr("SettingID"), VESettings)
                    Case VESettings.Address
                        ' Compared untrimmed but stored trimmed: a value differing only by
                        ' surrounding spaces still counts as a change. The baseline is not updated
                        ' here, so repeated calls report the same change again.
                        If String.Compare(txtHostAddress.Text, m_clsEnvironment.ServerAddress) <> 0 Then
                            dr("SettingValue") = txtHostAddress.Text.Trim
                            dr("Modified") = Date.Now
                            dr("ModifiedFrom") = vCCUser.GetUserIdentity.FullName
                            ' The label text has ampersands and colons removed, so a label
                            ' "&Address:" is logged as "Address", followed by the old and the new
                            ' value.
                            m_lstChanges.Add(Me.CommonClass.VMEnvironment.MyType.ToString & "|" & Me.lblHostAddress.Text.Replace("&", String.Empty).Replace(":", String.Empty) & "|" & Me.m_clsEnvironment.ServerAddress & "|" & Me.txtHostAddress.Text)
                        End If

                    Case VESettings.Port
                        ' Same empty-to-"0" rule as IsChanged, so both methods see the same port
                        ' value.
                        If txtPort.Text.Trim.Length = 0 Then
                            txtPort.Text = "0"
                        End If

                        If String.Compare(txtPort.Text, m_clsEnvironment.Port.ToString) <> 0 Then
                            dr("SettingValue") = txtPort.Text.Trim
                            dr("Modified") = Date.Now
                            dr("ModifiedFrom") = vCCUser.GetUserIdentity.FullName
                            m_lstChanges.Add(Me.CommonClass.VMEnvironment.MyType.ToString & "|" & Me.lblPort.Text.Replace("&", String.Empty).Replace(":", String.Empty) & "|" & Me.m_clsEnvironment.Port.ToString() & "|" & Me.txtPort.Text)
                        End If

                    Case VESettings.User
                        If String.Compare(txtUser.Text, m_clsEnvironment.Username) <> 0 Then
                            dr("SettingValue") = txtUser.Text.Trim
                            dr("Modified") = Date.Now
                            dr("ModifiedFrom") = vCCUser.GetUserIdentity.FullName
                            m_lstChanges.Add(Me.CommonClass.VMEnvironment.MyType.ToString & "|" & Me.lblUser.Text.Replace("&", String.Empty).Replace(":", String.Empty) & "|" & Me.m_clsEnvironment.Username & "|" & Me.txtUser.Text)
                        End If

                    Case VESettings.Password
                        If String.Compare(txtPassword.Text, m_clsEnvironment.Password) <> 0 Then
                            ' The new password is trimmed and encrypted before it is stored; the
                            ' change-log entry below shows only masks instead of the old and new
                            ' values.
                            dr("SettingValue") = vSecureIT.Encrypt(txtPassword.Text.Trim)
                            dr("Modified") = Date.Now
                            dr("ModifiedFrom") = vCCUser.GetUserIdentity.FullName
                            m_lstChanges.Add(Me.CommonClass.VMEnvironment.MyType.ToString & "|" & Me.lblPassword.Text.Replace("&", String.Empty).Replace(":", String.Empty) & "|***************|***************")
                        End If
                End Select
            Next

        Finally
        End Try
    End Sub

    ''' <summary>
    ''' WriteChangeLogs
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub WriteChangeLogs()
        Dim change As String

        ' Nothing to write when GetChanges has never run.
        If m_lstChanges Is Nothing Then
            Return
        End If

        ' Each entry is logged under the current tree node's Id as a changed setting; the entry
        ' text becomes the change details.
        For Each change In m_lstChanges
            ChangeLogAccessor.ChangeLog.InsertChangeLog(Me.CommonClass.CurrentTreeNodeItem.Id, TopicTypes.Setting, Me.CommonClass.GetModuleType, _
                                                        ChangeLogActions.Changed, "EnvironmentSettingChanged", change)
        Next

        ' Clearing after a full pass keeps a second call from writing duplicates; if an insert
        ' throws, the list is kept as it is.
        m_lstChanges.Clear()
    End Sub

#Region "Eventhandler"

    ''' <summary>
    ''' AddEventhandler
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub m_clsCommon_AddEnvironmentHandler() Handles m_clsCommon.AddEnvironmentHandler
        ' ObjectChildCount is reached through the type name, so it is a class-level event, while
        ' StepReadObjectChilds belongs to this control's connector instance.
        AddHandler VEConnector.ObjectChildCount, AddressOf m_clsVEConnector_ObjectChildCount
        AddHandler m_clsVEConnector.StepReadObjectChilds, AddressOf m_clsVEConnector_ReadChildProperties
    End Sub

    ''' <summary>
    ''' Remove Eventhandler
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub m_clsCommon_RemoveEnvironmentHandler() Handles m_clsCommon.RemoveEnvironmentHandler
        ' The class-level handler is removed every time; the instance handler only when a
        ' connector was set by Initialize.
        RemoveHandler VEConnector.ObjectChildCount, AddressOf m_clsVEConnector_ObjectChildCount
        If Not m_clsVEConnector Is Nothing Then
            RemoveHandler m_clsVEConnector.StepReadObjectChilds, AddressOf m_clsVEConnector_ReadChildProperties
        End If
    End Sub

#End Region

#End Region

#End Region

#Region "Eventhandler"

    ''' <summary>
    ''' SetProgressMaximum
    ''' </summary>
    ''' <param name="ChildCount"></param>
    ''' <remarks></remarks>
    Private Sub m_clsVEConnector_ObjectChildCount(ByVal ChildCount As Integer)
        ' Connector events can arrive on a worker thread, so the call is marshalled with Invoke
        ' and waits for the UI update.
        If Me.InvokeRequired Then
            Dim d As New SetProgressMaxValue(AddressOf SetProgressMaximum)
            Me.Invoke(d, New Object() {ChildCount})
        Else
            SetProgressMaximum(ChildCount)
        End If
    End Sub

    ''' <summary>
    ''' DoProgressStep
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub m_clsVEConnector_ReadChildProperties()
        If Me.InvokeRequired Then
            Dim d As New ProgressStep(AddressOf DoProgressStep)
            Me.Invoke(d)
        Else
            DoProgressStep()
        End If
    End Sub

#End Region

#Region "Methods/Functions"

    ''' <summary>
    ''' SetProgressMaximum
    ''' </summary>
    ''' <param name="MaxValue"></param>
    ''' <remarks></remarks>
    Private Sub SetProgressMaximum(ByVal MaxValue As Integer)
        ' The maximum is twice the child count, for example 5 children give 10; each
        ' StepReadObjectChilds event advances the bar by its Step value.
        tpbLoader.Maximum = MaxValue * 2
        tpbLoader.Value = 0
    End Sub

    ''' <summary>
    ''' DoProgressStep
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DoProgressStep()
        tpbLoader.PerformStep()
    End Sub

#End Region

#Region "Textbox"

    Private Sub txtPort_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPort.KeyPress
        ' Blocks typed characters that are neither digits nor control keys such as Backspace;
        ' pasted text is checked in TextChanged.
        If Not Char.IsControl(e.KeyChar) And Not Char.IsDigit(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtPort_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPort.TextChanged
        Dim c As Char

        ' Catches text that bypassed KeyPress, such as a paste: "80a" resets the whole field to
        ' "0". That assignment raises TextChanged again, and "0" then passes.
        For Each c In txtPort.Text.ToCharArray()
            If Not Char.IsControl(c) And Not Char.IsDigit(c) Then
                txtPort.Text = "0"
                txtPort.Focus()
            End If
        Next
    End Sub

    Private Sub Textbox_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtUser.Enter, txtPort.Enter, txtPassword.Enter, txtHostAddress.Enter
        Dim txtCurrentTextbox As TextBox

        ' Shared by all four text boxes, so the cast assumes every sender is a TextBox.
        txtCurrentTextbox = DirectCast(sender, TextBox)
        txtCurrentTextbox.SelectAll()
    End Sub

#End Region

    Private Sub btnAccountBrowsing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccountBrowsing.Click        
        Dim domainDialog As DialogUserAndGroup

        Try
            ' domainDialog stays Nothing if this constructor throws, which is why the Finally
            ' block checks it before disposing.
            domainDialog = New DialogUserAndGroup(prileno.vCCCommonLib.Dialogs.ADBrowseType.User, True, prileno.WinCommonLibC.Controls.SecurityObjectDisplayType.UserMail)

            If domainDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim tmpItem As SecurityListViewItem = domainDialog.ListViewSelectedItem
                If Not tmpItem Is Nothing Then
                    ' Builds the account as NT4 domain and name, for example DOMAIN\name;
                    ' cancelling or selecting nothing leaves the user field unchanged.
                    Me.txtUser.Text = tmpItem.DomainNT4 & "\" & tmpItem.Name
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        Finally
            If Not domainDialog Is Nothing Then
                domainDialog.Dispose()
            End If
        End Try
    End Sub

#Region "Create VM"

    ''' <summary>
    ''' CreateVM
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub tsbCreateVM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbCreateVM.Click, tsmCreateVM.Click
        ' Without an assigned wizard the toolbar and menu commands do nothing.
        If Me.VECreateWizard Is Nothing Then
            Return
        End If

        If Not Me.ParentForm Is Nothing Then
            Me.VECreateWizard.Owner = Me.ParentForm
        End If

        ' The wizard is started with this control's connector before the machine is created, so
        ' the new machine targets this environment.
        Me.VECreateWizard.Start(Me.CommonClass.VMEnvironment)
        Me.VECreateWizard.CreateVirtualMachine()
    End Sub

    ''' <summary>
    ''' VECreateVM_VMIsCreated
    ''' </summary>
    ''' <param name="NewVM"></param>
    ''' <remarks></remarks>
    Private Sub VECreateVM_VMIsCreated(ByVal NewVM As VirtualMachine) Handles VECreateWizard.VMIsCreated
        ' Logs the new machine as "name|server address|host name" under the current tree node,
        ' then adds it to the grid through the helper.
        ChangeLogAccessor.ChangeLog.InsertChangeLog(Me.CommonClass.CurrentTreeNodeItem.Id, TopicTypes.VirtualMachine, Me.CommonClass.GetModuleType, _
                                                    ChangeLogActions.Insert, "VMCreated", NewVM.Name & "|" & NewVM.VMVirtualEnvironment.ServerAddress & "|" & NewVM.VMHost.Name)
        Me.CommonClass.InsertVMTemplate(NewVM)
    End Sub

#End Region

#Region "reimport structure"

    ''' <summary>
    ''' ImportStructure
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub tsbImportStructure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbImportStructure.Click
        ' The confirmation prompt uses the resource text with accelerator ampersands removed;
        ' declining skips the re-import.
        If Not VEHelperClass.ReallyExecuteFunction(Me.CommonClass.MainResources.GetString("ImportStructure").Replace("&", String.Empty)) Then
            Return
        End If

        If m_bgwLoader Is Nothing Then
            m_bgwLoader = New BackgroundWorker
        End If

        With m_bgwLoader
            .WorkerReportsProgress = True
            .WorkerSupportsCancellation = True
            ' Handlers are attached on every click and detached in RunWorkerCompleted, so each run
            ' starts with one pair.
            AddHandler .DoWork, AddressOf m_bgwLoader_DoWork
            AddHandler .RunWorkerCompleted, AddressOf m_bgwLoader_RunWorkerCompleted

            If Not .IsBusy Then
                ' The UI culture is passed as the argument so the worker thread reads resources in
                ' the same language; the modal progress form is shown only when a run was actually
                ' started.
                .RunWorkerAsync(Thread.CurrentThread.CurrentUICulture)
                VEHelperClass.StartProgressFormModal(Me.ParentForm)
            End If
        End With
    End Sub

    ''' <summary>
    ''' m_bgwLoader_DoWork
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub m_bgwLoader_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Try
            ' Applies the caller's UI culture to the worker thread before any resources are read.
            Thread.CurrentThread.CurrentUICulture = DirectCast(e.Argument, System.Globalization.CultureInfo)

            ' Any exception is passed on to RunWorkerCompleted, so no ReImportStructure
            ' event follows.
            e.Result = VEHelperClass.GetObjectChilds(Me.CommonClass.VMEnvironment.GetEnvironmentInfrastructure)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' m_bgwLoader_RunWorkerCompleted
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub m_bgwLoader_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        ' Runs on the UI thread that started the worker, so the progress form can be closed and
        ' the event raised directly.
        VEHelperClass.StopProgressForm()

        RemoveHandler m_bgwLoader.DoWork, AddressOf m_bgwLoader_DoWork
        RemoveHandler m_bgwLoader.RunWorkerCompleted, AddressOf m_bgwLoader_RunWorkerCompleted

        ' An error is shown to the user and suppresses the event; a null result raises nothing.
        If Not e.Error Is Nothing Then
            MessageBox.Show(Me, e.Error.Message)
        ElseIf Not e.Result Is Nothing Then
            RaiseEvent ReImportStructure(DirectCast(e.Result, List(Of NewDialogData)))

        End If
    End Sub

#End Region

#Region "ProtokollEvents"

    ''' <summary>
    ''' ShowProtokoll
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub tsbProtokoll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmProtokoll.Click, tsbProtokoll.Click
        ' Passes the lock state recorded by the last LoadDatas call along with the connector,
        ' environment and structure item.
        VEHelperClass.ShowTaskEventDialog(Me.m_clsVEConnector, Me.m_clsEnvironment, Me.m_clsStructureItem, Me.m_bUILocked)
    End Sub

#End Region

End Class
End Namespace
