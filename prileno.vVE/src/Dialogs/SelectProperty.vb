' Shows a modal dialog in which the user picks one VEStructureItem from a combo box. Initialize
' sets the icon and a title built from the value label. It fills the combo with the accessible
' items only and widens the drop-down to fit the longest of their names. It can also insert a
' placeholder "no selection" entry at the top, then selects the first entry. After the dialog
' closes with OK, the caller reads the choice through GetSelectedItem, which indexes the combo's
' items directly.
Namespace Dialogs
Friend Class SelectProperty

#Region "Ctor"

    Public Sub New()
        InitializeComponent()
    End Sub

#End Region

#Region "Props"

    Public Sub Initialize(ByVal ValueLabel As String, ByVal VEType As VirtualEnvironmentType, ByVal NoSelectEntry As Boolean, ByVal SelectObjects As SortedList(Of String, VEStructureItem), ByVal ItemType As VEStructureTypes)
        Select Case VEType
            Case VirtualEnvironmentType.VMware
                Me.Icon = New System.Drawing.Icon(System.Reflection.Assembly.Load("vVEResources").GetManifestResourceStream("prileno.vVEResources.vvmcategorie.ico"))
            Case VirtualEnvironmentType.XenServer
                Me.Icon = New System.Drawing.Icon(System.Reflection.Assembly.Load("vVEResources").GetManifestResourceStream("prileno.vVEResources.vcxscategorie.ico"))
            Case VirtualEnvironmentType.HyperV
                Me.Icon = New System.Drawing.Icon(System.Reflection.Assembly.Load("vVEResources").GetManifestResourceStream("prileno.vVEResources.vmshcategorie.ico"))
        End Select

        ' The label is shown unchanged in lblValue, but its colons and ampersands are removed
        ' before it is placed into the title format.
        Me.Text = String.Format(MainResources.GetString("SelectPropertyDialogTitle"), ValueLabel.Replace(":", String.Empty).Replace("&", String.Empty))
        lblValue.Text = ValueLabel
        btnCancel.Text = prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(prileno.vCCAPI.Resources.StandardStringTypes.Cancel)
        btnOK.Text = prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(prileno.vCCAPI.Resources.StandardStringTypes.OK)

        With cboValues
            ' Items are added in the SortedList's key order, skipping any that are not accessible.
            For Each VEitem As VEStructureItem In SelectObjects.Values
                If VEitem.IsAccessible Then .Items.Add(VEitem)
            Next
            .DisplayMember = "DisplayName"
            .ValueMember = "Identifier"
            ' Measuring starts from the current drop-down width, so the list can only grow wider,
            ' never narrower than its designed width.
            Dim maxwidth As Integer = .DropDownWidth
            Dim fn As Font = cboValues.Font
            ' This pass applies the same accessibility filter as the fill loop. The placeholder is
            ' inserted afterwards, so its text is not included in the width.
            For Each VEitem As VEStructureItem In SelectObjects.Values
                If VEitem.IsAccessible Then
                    Dim itemText As String = VEitem.DisplayName

                    Dim itemWidth As Integer = TextRenderer.MeasureText(itemText, fn).Width
                    If itemWidth > maxwidth Then
                        maxwidth = itemWidth
                    End If
                End If
            Next
            cboValues.DropDownWidth = maxwidth
            If NoSelectEntry Then
                ' The placeholder is built from the formatted, cleaned label, an empty string and
                ' ItemType. Inserting it at index 0 makes it the default selection.
                .Items.Insert(0, New VEStructureItem(String.Format(prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(prileno.vCCAPI.Resources.StandardStringTypes.ToPickaItemNoParameterTITLE), ValueLabel.Replace("&", String.Empty).Replace(":", String.Empty)), String.Empty, ItemType))
            End If
            ' With no accessible items and no placeholder, the combo stays empty, SelectedIndex
            ' stays -1, and OK is disabled.
            If .Items.Count > 0 Then
                .SelectedIndex = 0
            End If
            btnOK.Enabled = .SelectedIndex >= 0
        End With
    End Sub

    Friend ReadOnly Property GetSelectedItem() As VEStructureItem
        Get
            ' The combo must have a selection when this is read: with SelectedIndex -1, indexing
            ' Items throws ArgumentOutOfRangeException.
            Return CType(cboValues.Items(cboValues.SelectedIndex), VEStructureItem)
        End Get
    End Property

#End Region

#Region "Private Methods"

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Nothing is copied here; the choice stays in the combo for GetSelectedItem to read after
        ' the form closes.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

#End Region

#Region "Variables"

    Private m_resMain As Resources.ResourceManager

#End Region

#Region "Properties"

    ''' <summary>
    ''' Creates the resource manager the first time it is read, which is during Initialize for the
    ''' title format.
    ''' </summary>
    Private Property MainResources() As Resources.ResourceManager
        Get
            If (m_resMain Is Nothing) Then
                m_resMain = New Resources.ResourceManager("prileno.vVEResources.MainStringResources", System.Reflection.Assembly.Load("vVEResources"))
            End If
            Return m_resMain
        End Get
        Set(ByVal value As Resources.ResourceManager)
            m_resMain = value
        End Set
    End Property

#End Region

End Class
End Namespace
