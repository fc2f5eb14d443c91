' Shows a dialog where the user picks one run-as account from a list that can be filtered by text
' and sorted by clicking column headers. The caller calls Initialize with the environment type and
' the accounts, shows the dialog, and reads GetSelectedAccount after OK. Initialize sets the
' window icon, the localized texts and the columns, then fills the list. The account list passed
' to Initialize is kept, and every change of filter text rebuilds the list view from it.
' SelectedIndexChanged enables OK only while a row is selected, and each filter rebuild disables
' it.
Option Strict On
Option Explicit On

Imports prileno.html
Imports prileno.vCCAPI.Resources
Imports System.ComponentModel

Namespace Dialogs
Public Class SelectRunAsAccount
    Private m_MainResources As System.Resources.ResourceManager
    Private m_VEType As VirtualEnvironmentType
    ''' <summary>
    ''' Starts at -1, which no real column index matches, so the first header click always sorts
    ''' ascending.
    ''' </summary>
    Private m_SelectAccountLastSortedColumn As Integer = -1
    ''' <summary>
    ''' Together with the last sorted column, this decides whether a header click flips the sort
    ''' direction or restarts it at ascending.
    ''' </summary>
    Private m_SelectAccountSorting As SortOrder
    ''' <summary>
    ''' This is the reference passed to Initialize, not a copy. Filtering reads from it, so the list
    ''' view only ever shows a subset of these items.
    ''' </summary>
    Private m_RunAsAccountItems As List(Of VERunAsAccount)

    Private Class ListViewItemComparer
        Implements IComparer

        Private m_Column As Integer
        Private m_Sorting As SortOrder
        Private m_CapacityUnit As String

        Public Sub New(ByVal column As Integer, ByVal sorting As SortOrder)
            m_Column = column
            m_Sorting = sorting
        End Sub

        ''' <summary>
        ''' Compares the texts of the sub-item at the chosen column, where column 0 is the item's
        ''' own text. The comparison is a culture-sensitive ordinal-free String.Compare, so numbers
        ''' in text sort as strings: "10" comes before "9".
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim s1 As String = CType(x, ListViewItem).SubItems(m_Column).Text
            Dim s2 As String = CType(y, ListViewItem).SubItems(m_Column).Text

            Select Case m_Sorting
                Case System.Windows.Forms.SortOrder.Ascending
                    Return String.Compare(s1, s2)
                Case System.Windows.Forms.SortOrder.Descending
                    Return String.Compare(s2, s1)
                ' With SortOrder.None every pair counts as equal, so the items keep no defined
                ' order.
                Case Else
                    Return 0
            End Select
        End Function
    End Class

    ''' <summary>
    ''' Loads the resource manager on first use and reuses it afterwards. Initialize relies on it
    ''' for the title and column headers.
    ''' </summary>
    Private ReadOnly Property MainResources() As System.Resources.ResourceManager
        Get
            If m_MainResources Is Nothing Then
                m_MainResources = New System.Resources.ResourceManager("prileno.vVEResources.MainStringResources", System.Reflection.Assembly.Load("vVEResources"))
            End If
            Return m_MainResources
        End Get
    End Property

    ''' <summary>
    ''' Convenience overload that shows an empty list, so the filter also has nothing to match.
    ''' </summary>
    Sub Initialize(ByVal VEType As VirtualEnvironmentType)
        Initialize(VEType, New List(Of VERunAsAccount)())
    End Sub

    ''' <summary>
    ''' Must run before the dialog is shown, since it builds the columns and items. Calling it twice
    ''' would add the columns a second time.
    ''' </summary>
    Sub Initialize(ByVal VEType As VirtualEnvironmentType, ByVal runAsAccountItems As List(Of VERunAsAccount))
        m_VEType = VEType
        m_RunAsAccountItems = runAsAccountItems

        ' A type not listed here leaves the form's current icon in place.
        Select Case VEType
            Case VirtualEnvironmentType.vVMHost
                Me.Icon = New System.Drawing.Icon(System.Reflection.Assembly.Load("vVEResources").GetManifestResourceStream("prileno.vVEResources.vvmcategorie.ico"))

            Case VirtualEnvironmentType.vCloudDirector
                Me.Icon = New System.Drawing.Icon(System.Reflection.Assembly.Load("vVEResources").GetManifestResourceStream("prileno.vVEResources.vcxscategorie.ico"))

            Case VirtualEnvironmentType.vSphere
                Me.Icon = New System.Drawing.Icon(System.Reflection.Assembly.Load("vVEResources").GetManifestResourceStream("prileno.vVEResources.vmshcategorie.ico"))

        End Select

        Me.Text = MainResources.GetString("SelectRunAsAccountTitle")
        m_CancelButton.Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.eButtonCancel)
        m_OKButton.Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.eButtonOK)
        ' Starts disabled because no row is selected yet. The SelectedIndexChanged handler turns
        ' it on.
        m_OKButton.Enabled = False

        m_SelectAccountListView.View = View.Details
        m_SelectAccountListView.CheckBoxes = False
        m_SelectAccountListView.LabelEdit = False
        m_SelectAccountListView.AllowColumnReorder = True
        m_SelectAccountListView.FullRowSelect = True
        ' An ascending Sorting value makes the list view order items by their first-column text
        ' until a header click installs a comparer.
        m_SelectAccountListView.Sorting = SortOrder.Ascending
        m_SelectAccountListView.MultiSelect = False

        'Add column header
        m_SelectAccountListView.Columns.Add(MainResources.GetString("SelectAccountNameColumnHeader"), -2, HorizontalAlignment.Left)
        ' A width of -2 asks the ListView to size each column to its header text.
        m_SelectAccountListView.Columns.Add(MainResources.GetString("SelectAccountDescriptionColumnHeader"), -2, HorizontalAlignment.Left)
        m_SelectAccountListView.Columns.Add(MainResources.GetString("SelectAccountUserRoleColumnHeader"), -2, HorizontalAlignment.Left)

        ' Clickable headers raise ColumnClick, which drives the custom sorting below.
        m_SelectAccountListView.HeaderStyle = ColumnHeaderStyle.Clickable

        ' Imagelists
        Dim resourceManager As System.Reflection.Assembly = System.Reflection.Assembly.Load("vVEResources")
        Dim smallIconSize As New Size(16, 16)
        Dim imageListSmall As New ImageList()
        imageListSmall.ImageSize = smallIconSize
        imageListSmall.ColorDepth = ColorDepth.Depth32Bit
        ' Both images are stored under keys, so the filter handler switches the button's look just
        ' by changing ImageKey.
        imageListSmall.Images.Add("Filter", New Icon(resourceManager.GetManifestResourceStream("prileno.vVEResources.search.ico"), smallIconSize))
        imageListSmall.Images.Add("Cancel", New Icon(resourceManager.GetManifestResourceStream("prileno.vVEResources.close.ico"), smallIconSize))
        m_FilterClearButton.ImageList = imageListSmall
        m_FilterClearButton.ImageKey = "Filter"
        m_FilterClearButton.ImageAlign = ContentAlignment.MiddleCenter

        ' Each row's Tag holds the account object itself, and GetSelectedAccount and the filter
        ' read it back from there. Column order must match the three headers added above.
        For Each runAsAccountItem As VERunAsAccount In runAsAccountItems
            Dim item As New System.Windows.Forms.ListViewItem(runAsAccountItem.Name)
            item.Tag = runAsAccountItem
            item.SubItems.Add(runAsAccountItem.Description)
            item.SubItems.Add(runAsAccountItem.UserRole)
            m_SelectAccountListView.Items.Add(item)
        Next
    End Sub

    ''' <summary>
    ''' Returns Nothing when no row is selected or when the row's Tag is not an account. Since
    ''' MultiSelect is off, the first selected row is the only one.
    ''' </summary>
    Public ReadOnly Property GetSelectedAccount() As VERunAsAccount
        Get
            If m_SelectAccountListView.SelectedItems.Count > 0 Then
                If TypeOf (m_SelectAccountListView.SelectedItems(0).Tag) Is VERunAsAccount Then
                    Return DirectCast(m_SelectAccountListView.SelectedItems(0).Tag, VERunAsAccount)
                End If

            End If
            Return Nothing
        End Get
    End Property

    Private Sub m_FilterClearButton_Click(sender As Object, e As EventArgs) Handles m_FilterClearButton.Click
        If m_FilterTextBox IsNot Nothing Then
            m_FilterTextBox.Focus()
            ' Clearing the text raises TextChanged, which restores the full list and the filter
            ' icon.
            m_FilterTextBox.Text = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' Case-insensitive substring test done by lower-casing both sides. For example, "ServiceAdmin"
    ''' contains "admin" gives True. A Nothing on either side gives False instead of throwing.
    ''' </summary>
    Private Function StringContains(ByVal string1 As String, ByVal string2 As String) As Boolean
        If string1 Is Nothing OrElse string2 Is Nothing Then
            Return False
        End If
        Return string1.ToLower().Contains(string2.ToLower())
    End Function

    Private Sub m_FilterTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_FilterTextBox.TextChanged
        'Change filter icon according to text change
        If TypeOf (sender) Is TextBox Then
            Dim textbox As TextBox = DirectCast(sender, TextBox)
            ' The selection is captured before Items.Clear removes it, so the same account can be
            ' re-selected in the rebuilt list.
            Dim selectedAccount As VERunAsAccount = Nothing

            If m_SelectAccountListView.SelectedItems.Count > 0 Then
                If TypeOf (m_SelectAccountListView.SelectedItems(0).Tag) Is VERunAsAccount Then
                    selectedAccount = DirectCast(m_SelectAccountListView.SelectedItems(0).Tag, VERunAsAccount)
                End If
            End If

            ' An empty filter shows every account again and resets the button to the search icon.
            If String.IsNullOrEmpty(textbox.Text) Then
                m_FilterClearButton.ImageKey = "Filter"
                ' Disable OK Button since the user has to actively select a run as account
                m_OKButton.Enabled = False
                m_SelectAccountListView.Items.Clear()

                For Each runAsAccountItem As VERunAsAccount In m_RunAsAccountItems
                    Dim item As New System.Windows.Forms.ListViewItem(runAsAccountItem.Name)
                    item.Tag = runAsAccountItem
                    item.SubItems.Add(runAsAccountItem.Description)
                    item.SubItems.Add(runAsAccountItem.UserRole)
                    m_SelectAccountListView.Items.Add(item)
                    ' Re-selection relies on the account's Equals. When nothing was selected,
                    ' selectedAccount is Nothing and no row matches.
                    If runAsAccountItem.Equals(selectedAccount) Then
                        item.Selected = True
                    End If
                Next

            Else
                ' Change image to filter text
                m_FilterClearButton.ImageKey = "Cancel"
                Dim filterText As String = textbox.Text

                ' Disable OK Button since the user has to actively select a run as account
                m_OKButton.Enabled = False
                m_SelectAccountListView.Items.Clear()

                For Each runAsAccountItem As VERunAsAccount In m_RunAsAccountItems
                    ' Only the name and the description are searched, not the user role column.
                    ' With filter "db", an account named "DBUser" matches, and so does one whose
                    ' description mentions "db".
                    If StringContains(runAsAccountItem.Name, filterText) OrElse StringContains(runAsAccountItem.Description, filterText) Then
                        Dim item As New System.Windows.Forms.ListViewItem(runAsAccountItem.Name)
                        item.Tag = runAsAccountItem
                        item.SubItems.Add(runAsAccountItem.Description)
                        item.SubItems.Add(runAsAccountItem.UserRole)
                        m_SelectAccountListView.Items.Add(item)
                        If runAsAccountItem.Equals(selectedAccount) Then
                            item.Selected = True
                        End If
                    End If
                Next
            End If

        End If
    End Sub

    ''' <summary>
    ''' The caller should read GetSelectedAccount after ShowDialog returns OK. The button is only
    ''' enabled while a row is selected.
    ''' </summary>
    Private Sub m_OKButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_OKButton.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Cancel discards the choice, but the selection can still be read, so the caller must check
    ''' DialogResult.
    ''' </summary>
    Private Sub m_CancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_CancelButton.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Keeps the OK button tied to whether a row is selected. This also covers rows that lose their
    ''' selection when the filter rebuilds the list.
    ''' </summary>
    Private Sub m_SelectAccountListView_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_SelectAccountListView.SelectedIndexChanged
        If TypeOf (sender) Is ListView Then
            Dim listview As ListView = DirectCast(sender, ListView)
            If listview.SelectedItems.Count > 0 Then
                ' Enable OK Button for this run as account
                m_OKButton.Enabled = True
            Else
                ' Disable OK Button
                m_OKButton.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Example: the first click on column 1 sorts ascending, a second click on column 1 sorts
    ''' descending, and a click on column 2 then sorts ascending again.
    ''' </summary>
    Private Sub m_SelectAccountListView_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles m_SelectAccountListView.ColumnClick
        ' sort all run as account items by 'e.Column' property
        If m_SelectAccountLastSortedColumn = e.Column Then
            ' if the user clicks on the same column as last time then we only change the ascending/descending property
            If m_SelectAccountSorting = SortOrder.Ascending Then
                m_SelectAccountSorting = SortOrder.Descending
            Else
                m_SelectAccountSorting = SortOrder.Ascending
            End If
        Else
            ' start sorting in ascending mode
            m_SelectAccountSorting = SortOrder.Ascending
        End If

        ' The clicked column is remembered before a new comparer is assigned. Assigning
        ' ListViewItemSorter makes the ListView re-sort its items at once, and that comparer stays
        ' in place when the filter adds items later.
        m_SelectAccountLastSortedColumn = e.Column

        ' now do the sorting
        m_SelectAccountListView.ListViewItemSorter = New ListViewItemComparer(e.Column, m_SelectAccountSorting)
    End Sub

End Class
End Namespace
