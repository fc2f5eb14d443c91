' Helper routines for the virtual-environment module: a process-wide cache of environment
' credentials and recursive searches over the VEStructureItem tree, plus a one-instance
' task-events dialog and a one-instance loading dialog kept in shared fields. Other methods build
' the data for the new-object dialog and write setting changes into the VESettings table and the
' change log. The adapter checks compare a machine's IPv4/IPv6 data against a saved list.
' SetChangedSettingsInDataset fills each ChangedSetting's OldValue, which the change-log writer
' reads through OldLogValue/NewLogValue. Callers pair StartProgressForm with StopProgressForm,
' because the loading form stays open until closed.
Imports prileno.vCCCommonLib
Imports System.Reflection
Imports System.Management.Automation
Imports System.Resources
Imports prileno.vCCAPI

Public Class VEHelperClass

  Public Const SPLITTER As Char = "|"c

  Public Const CLONE_EXTENSION As String = "-Clone"
  Public Const CLONE_TO_TEMPLATE_EXTENSION As String = "-Template"

  Public Const ROOT_FOLDER_DESCRIPTION As String = "@ROOTFOLDER@"

  ''' <summary>
  ''' Credentials cache keyed by environment index. It is created on first write, so readers must
  ''' allow for Nothing.
  ''' </summary>
  Private Shared m_lstEnvAccounts As Dictionary(Of Integer, VirtualEnvironment)
  Private Shared m_dlgVMwareProto As Dialogs.TaskEventsDialog
  Private Shared m_dlgLoading As Dialogs.Loading
  ''' <summary>
  ''' Confirmation format string, loaded once from the resource assembly and reused after that.
  ''' </summary>
  Private Shared m_strReallyExecute As String


  ''' <summary>
  ''' Returns True only if the drop-down exists, contains a child with that key, and the child's
  ''' visibility was set. On any other path nothing changes and the result is False.
  ''' </summary>
  Public Shared Function TrySetVisible(ByVal tsDropDownItem As System.Windows.Forms.ToolStripDropDownItem,
                                       ByVal Itemname As String, ByVal Visible As Boolean) As Boolean

     If Not tsDropDownItem Is Nothing AndAlso tsDropDownItem.DropDownItems.ContainsKey(Itemname) Then
        Dim tsItem As System.Windows.Forms.ToolStripItem = tsDropDownItem.DropDownItems(Itemname)

        If Not tsItem Is Nothing Then
           tsItem.Visible = Visible
           Return True
        End If
     End If

     Return False

  End Function


#Region " STRUCTURE HELPER "

  ''' <summary>
  ''' Single-type wrapper: wraps the one type in a list and runs the same recursive search. The
  ''' result is empty, never Nothing, when the input is missing or empty.
  ''' </summary>
  Friend Shared Function GetChildsByType(ByVal ChildCollection As SortedList(Of String, VEStructureItem), ByVal VEStructureType As VEStructureTypes) As Dictionary(Of String, VEStructureItem)

     Dim ListOfItems As New Dictionary(Of String, VEStructureItem)

     If ChildCollection Is Nothing OrElse ChildCollection.Count = 0 Then Return ListOfItems

     Dim ListOfItemTypes As New List(Of VEStructureTypes)
     ListOfItemTypes.Add(VEStructureType)

     GetChildsByTypeList(ChildCollection, ListOfItems, ListOfItemTypes)

     Return ListOfItems

  End Function

  Friend Shared Function GetChildsByType(ByVal ChildCollection As SortedList(Of String, VEStructureItem), ByVal VEStructureTypes As List(Of VEStructureTypes)) As Dictionary(Of String, VEStructureItem)

     Dim ListOfItems As New Dictionary(Of String, VEStructureItem)

     If ChildCollection Is Nothing OrElse ChildCollection.Count = 0 Then Return ListOfItems

     GetChildsByTypeList(ChildCollection, ListOfItems, VEStructureTypes)

     Return ListOfItems

  End Function

  ''' <summary>
  ''' Depth-first walk that adds a clone of every item whose type is in the list, keyed by its
  ''' Identifier. It still descends into the children of matched items, so nested matches are found
  ''' too. Dictionary.Add throws if two matching items anywhere in the tree share an Identifier.
  ''' </summary>
  Private Shared Sub GetChildsByTypeList(ByVal Items As SortedList(Of String, VEStructureItem), ByRef List2Fill As Dictionary(Of String, VEStructureItem), ByVal ListOfItemTypes As List(Of VEStructureTypes))

     If Items Is Nothing Then Exit Sub
     If Items.Count = 0 Then Exit Sub

     Dim Item As VEStructureItem
     For Each Item In Items.Values


        If ListOfItemTypes.Contains(Item.MyType) Then
           List2Fill.Add(Item.Identifier, CType(Item.Clone, VEStructureItem))
        End If

        GetChildsByTypeList(Item.Childs, List2Fill, ListOfItemTypes)

     Next
  End Sub

  ''' <summary>
  ''' Parameterised read-only property mapping an environment type to its module type. Types not
  ''' listed give Undefined.
  ''' </summary>
  Friend Shared ReadOnly Property GetModuleType(ByVal VEType As VirtualEnvironmentType) As vCCAPI.Modules.ModuleTypes
     Get
        Select Case VEType

           Case VirtualEnvironmentType.VMWARE
              Return vCCAPI.Modules.ModuleTypes.vVEVMware
           Case VirtualEnvironmentType.Hyper_V
              Return vCCAPI.Modules.ModuleTypes.vVEHyperV
           Case VirtualEnvironmentType.Xen
              Return vCCAPI.Modules.ModuleTypes.vVEXen
           Case Else
              Return vCCAPI.Modules.ModuleTypes.Undefined

        End Select
     End Get
  End Property

  ''' <summary>
  ''' Maps the environment type to the exception source of its module. Unlisted types fall back to
  ''' vVEGeneral.
  ''' </summary>
  Friend Shared Function GetExceptionSource(ByVal virtualEnviromentType As VirtualEnvironmentType) As vCCCommonLib.ExceptionHandler.vCCExceptionSource
     Select Case virtualEnviromentType
        Case VirtualEnvironmentType.VMWARE
           Return vCCCommonLib.ExceptionHandler.vCCExceptionSource.vVEVMware
        Case VirtualEnvironmentType.Hyper_V
           Return vCCCommonLib.ExceptionHandler.vCCExceptionSource.vVEHyperV
        Case VirtualEnvironmentType.Xen
           Return vCCCommonLib.ExceptionHandler.vCCExceptionSource.vVEXen
        Case Else
           Return vCCCommonLib.ExceptionHandler.vCCExceptionSource.vVEGeneral
     End Select
  End Function

  ''' <summary>
  ''' Nothing is treated like an unknown type, so callers can pass a missing connector without a
  ''' separate check.
  ''' </summary>
  Friend Shared Function GetExceptionSource(ByVal connector As VEConnector) As vCCCommonLib.ExceptionHandler.vCCExceptionSource
     If (connector Is Nothing) Then Return vCCCommonLib.ExceptionHandler.vCCExceptionSource.vVEGeneral

     Return GetExceptionSource(connector.MyType)
  End Function

  ''' <summary>
  ''' Builds the tree for the new-object dialog. Each node is marked as not renamable and not
  ''' deletable, and carries the structure item as its extension object. Returns Nothing, not an
  ''' empty list, for missing or empty input, so leaf nodes end up with a Nothing child collection.
  ''' </summary>
  Public Shared Function GetObjectChilds(ByVal ChildCollection As SortedList(Of String, VEStructureItem)) As List(Of prileno.vCCAPI.NewDialog.NewDialogData)

     If ChildCollection Is Nothing OrElse ChildCollection.Count = 0 Then Return Nothing

     Dim ListOfItems As New List(Of prileno.vCCAPI.NewDialog.NewDialogData)
     Dim newItem As prileno.vCCAPI.NewDialog.NewDialogData

     For Each Item As VEStructureItem In ChildCollection.Values

        ' Root folders get no node of their own. Their converted children are lifted into this
        ' level, so the dialog shows the root's contents directly.
        If Item.MyType = VEStructureTypes.RootFolder Then
           ' The count guard matters because the recursive call returns Nothing for empty input,
           ' and For Each over Nothing would throw.
           If Item.Childs IsNot Nothing AndAlso Item.Childs.Count > 0 Then
              For Each RootItem As prileno.vCCAPI.NewDialog.NewDialogData In GetObjectChilds(Item.Childs)
                 ListOfItems.Add(CType(RootItem.Clone, prileno.vCCAPI.NewDialog.NewDialogData))
              Next
           End If
        Else

           ' Only structure types whose numeric value is below 100 become nodes. An item at 100 or
           ' above is dropped together with its whole subtree, since recursion happens only inside
           ' this branch.
           If (CInt(Item.MyType) < 100) Then
              newItem = New prileno.vCCAPI.NewDialog.NewDialogData
              newItem.DoNotSelectFirstNode = True
              newItem.NewText = Item.Name
              newItem.ExtraTag = "NORENAME,NODELETE"
              newItem.ObjectType = GetObjectType(Item.VEType, Item.MyType)
              newItem.NewExtensionObject = CType(Item, Object)
              newItem.NewDialogDataChildCollection = GetObjectChilds(Item.Childs)
              ListOfItems.Add(CType(newItem.Clone, vCCAPI.NewDialog.NewDialogData))
           End If


        End If

     Next

     Return ListOfItems

  End Function

  ''' <summary>
  ''' Picks the dialog object type from the structure type and the environment type together.
  ''' Cluster children map to the same host/server types as hosts.
  ''' </summary>
  Private Shared Function GetObjectType(ByVal VEType As VirtualEnvironmentType, ByVal VEStructureType As VEStructureTypes) As vCCAPI.ObjectTypes

     Select Case VEStructureType

        Case VEStructureTypes.VMwareCluster

           Select Case VEType
              Case VirtualEnvironmentType.VMWARE
                 Return vCCAPI.ObjectTypes.VMwareCluster
              Case VirtualEnvironmentType.Hyper_V
                 Return vCCAPI.ObjectTypes.HyperVCluster
              Case VirtualEnvironmentType.Xen
                 Return vCCAPI.ObjectTypes.XenCluster
           End Select

        Case VEStructureTypes.VMwareESXHost

           Select Case VEType
              Case VirtualEnvironmentType.VMWARE
                 Return vCCAPI.ObjectTypes.VMwareESXHost
              Case VirtualEnvironmentType.Hyper_V
                 Return vCCAPI.ObjectTypes.HyperVServer
              Case VirtualEnvironmentType.Xen
                 Return vCCAPI.ObjectTypes.XenServer
           End Select

        Case VEStructureTypes.Clusterchild

           Select Case VEType
              Case VirtualEnvironmentType.VMWARE
                 Return vCCAPI.ObjectTypes.VMwareESXHost
              Case VirtualEnvironmentType.Hyper_V
                 Return vCCAPI.ObjectTypes.HyperVServer
              Case VirtualEnvironmentType.Xen
                 Return vCCAPI.ObjectTypes.XenServer
           End Select

        Case VEStructureTypes.VMFolder

           Select Case VEType
              Case VirtualEnvironmentType.VMWARE
                 Return vCCAPI.ObjectTypes.VMwareFolder
              Case VirtualEnvironmentType.Hyper_V
                 Return vCCAPI.ObjectTypes.HyperVFolder
              Case VirtualEnvironmentType.Xen
                 Return vCCAPI.ObjectTypes.XenFolder
           End Select

        Case VEStructureTypes.VMTemplateFolder

           Select Case VEType
              Case VirtualEnvironmentType.VMWARE
                 Return vCCAPI.ObjectTypes.VMWareTemplateFolder
              Case VirtualEnvironmentType.Hyper_V
                 Return vCCAPI.ObjectTypes.HyperVTemplateFolder
              Case VirtualEnvironmentType.Xen
                 Return vCCAPI.ObjectTypes.XenTemplateFolder
           End Select

     End Select

     ' Any pair not matched above, including environment types other than these three, yields the
     ' zero value of ObjectTypes, because Nothing converts to an enum's default.
     Return Nothing

  End Function

#End Region

#Region " ENVIRONMENT LOGIN HOLD "

  ''' <summary>
  ''' Lookup only; never creates the cache. Unknown IDs and an uncreated cache both give Nothing.
  ''' </summary>
  Public Shared Function GetEnvironmentAccount(ByVal EnvironmentID As Integer) As VirtualEnvironment

     If m_lstEnvAccounts Is Nothing Then
        Return Nothing
     End If

     If m_lstEnvAccounts.ContainsKey(EnvironmentID) Then
        Return m_lstEnvAccounts(EnvironmentID)
     End If

     Return Nothing

  End Function

  ''' <summary>
  ''' Stores a fresh record holding only index, username and password. An existing entry for the ID
  ''' is replaced entirely, so any other properties it carried are lost. The stored object is a
  ''' clone, so the local record is not shared with the cache.
  ''' </summary>
  Public Shared Sub HoldEnvironmentAccount(ByVal EnvironmentID As Integer, ByVal Username As String, ByVal Password As String)

     Dim VEEnvironment As New VirtualEnvironment
     With VEEnvironment
        .Index = EnvironmentID
        .Username = Username
        .Password = Password
     End With


     If m_lstEnvAccounts Is Nothing Then
        m_lstEnvAccounts = New Dictionary(Of Integer, VirtualEnvironment)
     End If

     If m_lstEnvAccounts.ContainsKey(EnvironmentID) Then
        m_lstEnvAccounts(EnvironmentID) = CType(VEEnvironment.Clone, VirtualEnvironment)
     Else
        m_lstEnvAccounts.Add(EnvironmentID, CType(VEEnvironment.Clone, VirtualEnvironment))
     End If

  End Sub

  ''' <summary>
  ''' Asks the user to confirm an action and returns True only for Yes. The name is cleaned first,
  ''' so a menu caption such as "&amp;Delete..." becomes "Delete" in both the message and the title.
  ''' If the resource lookup yields an empty string, the lookup is repeated on the next call.
  ''' </summary>
  Public Shared Function ReallyExecuteFunction(ByVal FunctionName As String) As Boolean
     If String.IsNullOrEmpty(m_strReallyExecute) Then
        Dim mgr As ResourceManager = New ResourceManager("prileno.vVEResources.MainStringResources", System.Reflection.Assembly.Load("vVEResources"))
        m_strReallyExecute = mgr.GetString("MessageReallyExecuteFunction")
     End If

     FunctionName = FunctionName.Replace("&", String.Empty).Replace(".", String.Empty)
     Return Windows.Forms.MessageBox.Show(String.Format(m_strReallyExecute, FunctionName), FunctionName, MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes
  End Function


  ''' <summary>
  ''' Unlike HoldEnvironmentAccount, an existing entry is updated in place: only username and
  ''' password change and its other properties stay. A new ID is stored as a clone of the argument.
  ''' The result is False on every path.
  ''' </summary>
  Public Shared Function SetEnvironmentAccount(ByRef VEEnvironment As vVE.VirtualEnvironment) As Boolean

     If m_lstEnvAccounts Is Nothing Then
        m_lstEnvAccounts = New Dictionary(Of Integer, VirtualEnvironment)
     End If

     If m_lstEnvAccounts.ContainsKey(VEEnvironment.Index) Then

        With m_lstEnvAccounts(VEEnvironment.Index)
           .Username = VEEnvironment.Username
           .Password = VEEnvironment.Password
        End With

     Else

        m_lstEnvAccounts.Add(VEEnvironment.Index, CType(VEEnvironment.Clone, VirtualEnvironment))

     End If

     Return False

  End Function

#End Region

#Region " "

  ''' <summary>
  ''' Public entry point that hides the recursion flag used to stop the search.
  ''' </summary>
  Friend Shared Sub SetChildInList(ByVal Items As SortedList(Of String, VEStructureItem), ByVal Child2Set As VEStructureItem)
     Dim ItemReplaced As Boolean
     SetChildInList(Items, Child2Set, ItemReplaced)
  End Sub

  ''' <summary>
  ''' Finds the item with the same Identifier as Child2Set at any depth and swaps a clone into the
  ''' list that holds it, under the existing key. At each level an item is checked before its
  ''' subtree is searched. ItemReplaced is passed by reference so every outer loop stops once a
  ''' nested list has done the replacement.
  ''' </summary>
  Private Shared Sub SetChildInList(ByVal Items As SortedList(Of String, VEStructureItem), ByVal Child2Set As VEStructureItem, ByRef ItemReplaced As Boolean)

     If Items Is Nothing Then Exit Sub
     If Items.Count = 0 Then Exit Sub

     Dim ChildID As String = String.Empty

     For Each BKey As String In Items.Keys

        If Items(BKey).Identifier = Child2Set.Identifier Then
           ChildID = BKey
           Exit For
        End If

        SetChildInList(Items(BKey).Childs, Child2Set, ItemReplaced)
        If ItemReplaced Then Exit For

     Next

     ' The write happens after the loop, so the Keys collection is not changed while it is being
     ' enumerated.
     If ChildID.Length > 0 Then
        Items.Item(ChildID) = CType(Child2Set.Clone, VEStructureItem)
        ItemReplaced = True
     End If


  End Sub

#End Region

#Region " SETTINGS "


  ''' <summary>
  ''' Applies changed settings to the VESettings table. Existing rows, found by SettingID, are
  ''' updated in place; missing settings get new rows. New rows receive temporary negative IDs taken
  ''' from the tick count and counting down. For example, a tick count of 5000 gives IDs -5000 and
  ''' -5001 to the first two new rows.
  ''' </summary>
  Public Shared Sub SetChangedSettingsInDataset(ByRef Settings As DataSet, ByVal ChangedList As List(Of ChangedSetting), ByVal Type As VirtualEnvironmentType, ByVal ObjectID As Integer)

     Dim DR As DataRow
     Dim DRC() As DataRow
     Dim CSID As Integer = Environment.TickCount

     If CSID > 0 Then
        CSID *= -1
     End If

     For Each SettingChanged As ChangedSetting In ChangedList

        ' SettingID is numeric, so it is concatenated into the filter without quotes.
        DRC = Settings.Tables("VESettings").Select("SettingID=" & CType(SettingChanged.SettingID, String))

        If Not DRC Is Nothing AndAlso DRC.Length > 0 Then
           DR = DRC(0)

           ' The old value is captured before SettingValue is overwritten below, and only when the
           ' change is going to be logged.
           If SettingChanged.WriteLog Then
              SettingChanged.OldValue = DR("SettingValue").ToString
           End If

        Else
           DR = Settings.Tables("VESettings").NewRow
           DR("ID") = CSID
           DR("ObjectID") = ObjectID
           DR("SettingID") = SettingChanged.SettingID
           DR("VEType") = Type
           CSID -= 1
        End If

        DR("SettingValue") = SettingChanged.NewValue
        DR("Modified") = Date.Now
        DR("ModifiedFrom") = vCCAPI.User.vCCUser.GetUserIdentity.FullName

        ' Only newly created rows are still detached and need adding; rows found by Select already
        ' belong to the table.
        If DR.RowState = DataRowState.Detached Then
           Settings.Tables("VESettings").Rows.Add(DR)
        End If

     Next


  End Sub

  Friend Shared Sub ShowTaskEventDialog(ByVal VEClass As VEConnector,
                                        ByVal CurrentEnvironment As VirtualEnvironment,
                                        ByVal StructureItem As VEStructureItem,
                                        ByVal UILocked As Boolean)

     ' Only VMware, Xen and Microsoft connectors open a dialog; other types do nothing.
     Select Case VEClass.MyType
        Case VirtualEnvironmentType.VMWARE, VirtualEnvironmentType.Xen, VirtualEnvironmentType.Microsoft
           ShowVMwareProtokoll(VEClass, CurrentEnvironment, StructureItem, UILocked)

     End Select

  End Sub

  ''' <summary>
  ''' One shared dialog is reused. Initialze runs only when a new dialog is created, so the
  ''' connector type from that first creation stays while the dialog lives, even if a later call
  ''' passes another connector. SetParameter runs on every call; setting WindowState to Normal
  ''' afterwards restores a minimised window.
  ''' </summary>
  Private Shared Sub ShowVMwareProtokoll(ByVal VMwareConnector As VEConnector, ByVal CurrentEnvironment As VirtualEnvironment, ByVal VMwareItem As VEStructureItem, ByVal UILocked As Boolean)
     If m_dlgVMwareProto Is Nothing OrElse m_dlgVMwareProto.IsDisposed Then
        m_dlgVMwareProto = New Dialogs.TaskEventsDialog
        m_dlgVMwareProto.Initialze(VMwareConnector.MyType)
     End If

     With m_dlgVMwareProto
        .SetParameter(VMwareConnector, CurrentEnvironment, VMwareItem, UILocked)

        .BringToFront()
        .Focus()
        .Show()
        .WindowState = FormWindowState.Normal
     End With

  End Sub

#End Region

#Region " PROGRESS "


  ''' <summary>
  ''' Non-modal: the caller keeps running while the loading form shows. Any previous live loading
  ''' form is stopped and disposed first, so at most one exists. Refresh paints it at once, before
  ''' the caller starts its work. StopProgressForm must be called to close it.
  ''' </summary>
  Friend Shared Sub StartProgressForm()
     If m_dlgLoading Is Nothing OrElse m_dlgLoading.IsDisposed Then
        m_dlgLoading = New Dialogs.Loading
     Else
        StopProgressForm()
        m_dlgLoading = New Dialogs.Loading
     End If

     With m_dlgLoading
        .Cursor = Cursors.WaitCursor
        .TimerStart()
        .BringToFront()
        .Focus()
        .Show()
        .Activate()
        .Refresh()
     End With
  End Sub

  Friend Shared Sub StartProgressFormModal()
     StartProgressFormModal(Nothing)
  End Sub

  ''' <summary>
  ''' ShowDialog blocks the calling code until the loading form is closed. Whatever ends the wait
  ''' must close it while it is shown, for example through StopProgressForm.
  ''' </summary>
  Friend Shared Sub StartProgressFormModal(owner As System.Windows.Forms.IWin32Window)
     If m_dlgLoading Is Nothing OrElse m_dlgLoading.IsDisposed Then
        m_dlgLoading = New Dialogs.Loading
     Else
        StopProgressForm()
        m_dlgLoading = New Dialogs.Loading
     End If

     With m_dlgLoading
        .Cursor = Cursors.WaitCursor
        .TimerStart()
        If owner IsNot Nothing Then
           .ShowDialog(owner)
        Else
           .ShowDialog()
        End If
     End With
  End Sub


  ''' <summary>
  ''' Can be called repeatedly: a missing or already disposed form is ignored. The field keeps the
  ''' disposed form, which the IsDisposed checks in the start methods handle.
  ''' </summary>
  Friend Shared Sub StopProgressForm()
     If m_dlgLoading Is Nothing Then
        Exit Sub
     End If

     If m_dlgLoading.IsDisposed Then
        Exit Sub
     End If

     With m_dlgLoading
        .TimerStop()
        .Cursor = Cursors.Default
        .Close()
        .Dispose()
     End With

  End Sub

#End Region

#Region " CHANGE LOGS "

  ''' <summary>
  ''' Writes one change-log entry for each setting flagged WriteLog, under the template or machine
  ''' topic. The detail text is the environment type, the setting name and the old and new log
  ''' values, joined with SPLITTER. For example, VMWARE with "&amp;Memory:" changed from 1024 to
  ''' 2048 gives "VMWARE|Memory|1024|2048". A Nothing list writes nothing.
  ''' </summary>
  Public Shared Sub WriteChangeLogs(ByVal ObjectID As Integer, ByVal Type As VirtualEnvironmentType, ByVal IsTemplate As Boolean, ByVal ChangedList As List(Of ChangedSetting))

     If ChangedList Is Nothing Then Exit Sub

     Dim TopicType As vCCAPI.TopicTypes
     Dim TopicKey As String

     If IsTemplate Then
        TopicType = vCCAPI.TopicTypes.vVETemplate
        TopicKey = "TemplateSettingChanged"
     Else
        TopicType = vCCAPI.TopicTypes.vVEVM
        TopicKey = "MachineSettingChanged"
     End If

     For Each Item As ChangedSetting In ChangedList
        If Item.WriteLog Then
           vCCAPI.Helper.ChangeLogAccessor.ChangeLog.InsertChangeLog(ObjectID, TopicType, GetModuleType(Type), vCCAPI.Helper.ChangeLogActions.ValueChanged, TopicKey, _
                                                                     Type.ToString & VEHelperClass.SPLITTER & Item.SettingName.Replace("&", String.Empty).Replace(":", String.Empty) & VEHelperClass.SPLITTER & Item.OldLogValue & VEHelperClass.SPLITTER & Item.NewLogValue)
        End If
     Next

  End Sub

#End Region

#Region " Virtual Machine "

  ''' <summary>
  ''' True only when every adapter has a non-empty IPv4 string; the address format is not checked. A
  ''' missing machine or adapter collection gives False. An empty collection gives True, because no
  ''' adapter clears the result.
  ''' </summary>
  Public Shared Function HasValidIPAdresses(virtualMachine As vVE.VirtualMachine) As Boolean
     HasValidIPAdresses = True

     If (virtualMachine Is Nothing OrElse virtualMachine.NetworkAdapter Is Nothing) Then
        Return False
     End If

     For Each currentAdapter As WinCommonLib.Networking.NetworkAdapter In virtualMachine.NetworkAdapter.Values
        If (String.IsNullOrEmpty(currentAdapter.IP_v4)) Then
           HasValidIPAdresses = False
        End If
     Next
  End Function

  ''' <summary>
  ''' Same rule as HasValidIPAdresses, but every adapter also needs a non-empty IPv4 subnet mask.
  ''' </summary>
  Public Shared Function HasValidIPAdressesAndSubnets(virtualMachine As vVE.VirtualMachine) As Boolean
     HasValidIPAdressesAndSubnets = True

     If (virtualMachine Is Nothing OrElse virtualMachine.NetworkAdapter Is Nothing) Then
        Return False
     End If

     For Each currentAdapter As WinCommonLib.Networking.NetworkAdapter In virtualMachine.NetworkAdapter.Values
        If (String.IsNullOrEmpty(currentAdapter.IP_v4) OrElse String.IsNullOrEmpty(currentAdapter.Subnetmask_v4)) Then
           HasValidIPAdressesAndSubnets = False
        End If
     Next
  End Function

  ''' <summary>
  ''' Reports a change when the counts differ, or when some refreshed adapter matches no saved
  ''' adapter on both IPv4 and IPv6. Keys and order are ignored, and a saved adapter may match
  ''' several refreshed ones. So refreshed {A, A} against saved {A, B} reports no change. A Nothing
  ''' list on either side reports no change.
  ''' </summary>
  Public Shared Function HasChangedIpAddress(refreshedAdapters As SortedList(Of Integer, WinCommonLib.Networking.NetworkAdapter),
                                             savedAdapters As SortedList(Of Integer, WinCommonLib.Networking.NetworkAdapter)) As Boolean
     Dim result As Boolean = False

     If (refreshedAdapters Is Nothing OrElse savedAdapters Is Nothing) Then
        Return result
     End If

     If (refreshedAdapters.Count <> savedAdapters.Count) Then
        result = True
     Else
        For i As Integer = 0 To refreshedAdapters.Count - 1
           Dim refreshedAdapter As WinCommonLib.Networking.NetworkAdapter = refreshedAdapters(refreshedAdapters.Keys(i))
           ' Starts True meaning "no match found yet". It is cleared as soon as one saved adapter
           ' matches.
           Dim specialFoundit As Boolean = True

           For j As Integer = 0 To savedAdapters.Count - 1
              Dim savedAdapter As WinCommonLib.Networking.NetworkAdapter = savedAdapters(savedAdapters.Keys(j))
              If (refreshedAdapter.IP_v4 = savedAdapter.IP_v4 AndAlso refreshedAdapter.IP_v6 = savedAdapter.IP_v6) Then
                 specialFoundit = False
                 Exit For
              End If
           Next

           If (specialFoundit) Then
              result = True
              Exit For
           End If
        Next
     End If

     Return result
  End Function

  ''' <summary>
  ''' Same matching scheme as HasChangedIpAddress, but an adapter matches only if address, subnet
  ''' mask and gateway agree for both IPv4 and IPv6. A changed subnet or gateway therefore counts as
  ''' a change too.
  ''' </summary>
  Public Shared Function HasChangedIpAddressOrSubnetsOrGateways(refreshedAdapters As SortedList(Of Integer, WinCommonLib.Networking.NetworkAdapter),
                                                                savedAdapters As SortedList(Of Integer, WinCommonLib.Networking.NetworkAdapter)) As Boolean
     Dim result As Boolean = False

     If (refreshedAdapters Is Nothing OrElse savedAdapters Is Nothing) Then
        Return result
     End If

     If (refreshedAdapters.Count <> savedAdapters.Count) Then
        result = True
     Else
        For i As Integer = 0 To refreshedAdapters.Count - 1
           Dim refreshedAdapter As WinCommonLib.Networking.NetworkAdapter = refreshedAdapters(refreshedAdapters.Keys(i))
           Dim specialFoundit As Boolean = True

           For j As Integer = 0 To savedAdapters.Count - 1
              Dim savedAdapter As WinCommonLib.Networking.NetworkAdapter = savedAdapters(savedAdapters.Keys(j))
              If (refreshedAdapter.IP_v4 = savedAdapter.IP_v4 AndAlso refreshedAdapter.Subnetmask_v4 = savedAdapter.Subnetmask_v4 AndAlso refreshedAdapter.Gateway_v4 = savedAdapter.Gateway_v4 AndAlso
                 refreshedAdapter.IP_v6 = savedAdapter.IP_v6 AndAlso refreshedAdapter.Subnetmask_v6 = savedAdapter.Subnetmask_v6 AndAlso refreshedAdapter.Gateway_v6 = savedAdapter.Gateway_v6) Then
                 specialFoundit = False
                 Exit For
              End If
           Next

           If (specialFoundit) Then
              result = True
              Exit For
           End If
        Next
     End If

     Return result
  End Function

#End Region


End Class
