' Implements a wizard page that collects settings for up to four new virtual disks: how many to
' create and, for each, a size with an MB/GB/TB unit, a hard disk format, a fault tolerance flag
' and an IDE or SCSI bus. Initialize fills the captions and the count and unit lists, and
' SetHardDiskTypes fills the format lists. SetDefaults and SetProperties push values into the
' controls. Before activation, the owner must link the location, SCSI and CD-ROM pages, because
' UserControlActivated reads the datastore and restricts the bus choices from them.
' ValidateDetails checks the total requested size against the datastore's free space.
' GetProperties, GetDiskList and GetSummitInfos read the controls back out as CreateDiskOptions
' entries and as "label|value" summary lines.
Imports prileno.vCCAPI.Wizard
Imports prileno.vCCAPI
Imports prileno.vCCCommonLib.Dialogs

Namespace Controls.WizardControls
Public Class CreateDiskPage
    Inherits System.Windows.Forms.UserControl
    Implements IWizardUserControl, IWizardUserControlActivated, IVECreateWizardPage

    Private m_bVisible As Boolean
    Private m_bCustom As Boolean
    Private m_intIndex As Integer
    Private m_objLocation As LocationPage
    Private m_strHeader As String
    Private m_strTitle As String
    Private m_strKey As String
    ''' <summary>
    ''' Warning texts looked up in ValidateDetails by position, where the position is the key of the
    ''' format chosen for disk 1. The list therefore needs an entry at every index that is used as a
    ''' format key. It stays Nothing until the two-argument SetHardDiskTypes is called, and while it
    ''' is Nothing no warning dialog is shown.
    ''' </summary>
    Private m_DiskSizeWarnings As List(Of Generic.KeyValuePair(Of Integer, String))
    Private m_MessageBoxCaption As String
    ''' <summary>
    ''' Resolved lazily as the control's third ancestor, cast to DialogWizardTemplate, and only
    ''' after the page has been placed in its parent chain.
    ''' </summary>
    Private m_WizardForm As DialogWizardTemplate
    Private m_objSCSI As SCSIControllerOptionsPage
    Private m_objCDRom As CDRomFloppyPage
#Region "properties"

    ''' <summary>
    ''' Must be assigned before UserControlActivated runs, because it decides whether a CD-ROM
    ''' limits the IDE disks. optIDE_CheckedChanged skips its work while this is still Nothing.
    ''' </summary>
    Public Property CDRomOptions() As CDRomFloppyPage
        Get
            Return m_objCDRom
        End Get
        Set(ByVal value As CDRomFloppyPage)
            m_objCDRom = value
        End Set
    End Property

#Region "IWizardUserControl Properties"

    Public ReadOnly Property IsCustomPage() As Boolean Implements IVECreateWizardPage.IsCustomPage
        Get
            Return m_bCustom
        End Get
    End Property

    Public ReadOnly Property HeaderDescription() As String Implements IWizardUserControl.HeaderDescription
        Get
            Return m_strHeader
        End Get
    End Property

    Public ReadOnly Property HeaderTitle() As String Implements IWizardUserControl.HeaderTitle
        Get
            Return m_strTitle
        End Get
    End Property

    Public Property PageIndex() As Integer Implements IVECreateWizardPage.PageIndex
        Get
            Return m_intIndex
        End Get
        Set(ByVal Value As Integer)
            m_intIndex = Value
        End Set
    End Property

    Public Property PageKey() As String Implements IVECreateWizardPage.PageKey
        Get
            Return m_strKey
        End Get
        Set(ByVal Value As String)
            m_strKey = Value
        End Set
    End Property

    Public Property PageIsVisible() As Boolean Implements IVECreateWizardPage.PageIsVisible
        Get
            Return m_bVisible
        End Get
        Set(ByVal Value As Boolean)
            m_bVisible = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Must be assigned before activation. Its AddSCSIController flag decides whether any disk may
    ''' use the SCSI bus.
    ''' </summary>
    Public Property SCSIOptions() As SCSIControllerOptionsPage
        Get
            Return m_objSCSI
        End Get
        Set(ByVal value As SCSIControllerOptionsPage)
            m_objSCSI = value
        End Set
    End Property

    ''' <summary>
    ''' Source of the datastore name and free space. Both UserControlActivated and ValidateDetails
    ''' dereference it without checks, so it has to be set first.
    ''' </summary>
    Public Property VMLocationPage() As LocationPage
        Get
            Return m_objLocation
        End Get
        Set(ByVal value As LocationPage)
            m_objLocation = value
        End Set
    End Property

    ''' <summary>
    ''' Always False, so the wizard never treats this page as its welcome page.
    ''' </summary>
    Public ReadOnly Property WelcomePage() As Boolean Implements IWizardUserControl.WelcomePage
        Get
            Return False
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Uses the index's text as the page key, so index 3 gets the key "3".
    ''' </summary>
    Public Sub New(ByVal Index As Integer, ByVal Strings As System.Resources.ResourceManager, ByVal IsCustom As Boolean)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Initialize(Index, Index.ToString, Strings, IsCustom)
    End Sub

    Public Sub New(ByVal Index As Integer, ByVal Key As String, ByVal Strings As System.Resources.ResourceManager, ByVal IsCustom As Boolean)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Initialize(Index, Key, Strings, IsCustom)
    End Sub

    ''' <summary>
    ''' Index and key are stored, the page is marked visible, and then every caption is filled from
    ''' the resource manager. The shared size, format, tolerance and bus captions are read once and
    ''' copied to all four disk tabs.
    ''' </summary>
    Private Sub Initialize(ByVal Index As Integer, ByVal Key As String, ByVal Strings As System.Resources.ResourceManager, ByVal IsCustom As Boolean)
        m_bCustom = IsCustom
        Me.PageIndex = Index
        Me.PageIsVisible = True
        Me.PageKey = Key

        tctDisks.SelectTab(0)
        lblDiskCount.Text = Strings.GetString("NumberOfDisks")
        lblMaxIDEDisks.Text = Strings.GetString("InfoMaxIDEDisks")
        ' Removes "&" so that a mnemonic marker in the resource text is not shown as a literal
        ' character in these labels.
        lblDatastore.Text = Strings.GetString("DataStoreClusterLabel").Replace("&", String.Empty)
        lblDSSize.Text = String.Format("{0}:", Strings.GetString("DatastoreFreeSpace").Replace("&", String.Empty))

        tbDisk1.Text = String.Format(Strings.GetString("DiskLabel"), "1")
        tbDisk2.Text = String.Format(Strings.GetString("DiskLabel"), "2")
        tbDisk3.Text = String.Format(Strings.GetString("DiskLabel"), "3")
        tbDisk4.Text = String.Format(Strings.GetString("DiskLabel"), "4")

        lblDiskSize1.Text = Strings.GetString("VirtualDiskSize")
        lblDiskSize2.Text = lblDiskSize1.Text
        lblDiskSize3.Text = lblDiskSize1.Text
        lblDiskSize4.Text = lblDiskSize1.Text

        lblHarddiskFormat1.Text = Strings.GetString("HardDiskFormatLabel")
        lblHarddiskFormat2.Text = lblHarddiskFormat1.Text
        lblHarddiskFormat3.Text = lblHarddiskFormat1.Text
        lblHarddiskFormat4.Text = lblHarddiskFormat1.Text

        chkTolerance1.Text = Strings.GetString("FaultTolerance")
        chkTolerance2.Text = chkTolerance1.Text
        chkTolerance3.Text = chkTolerance1.Text
        chkTolerance4.Text = chkTolerance1.Text

        optIDE1.Text = Strings.GetString("IDE")
        optIDE2.Text = Strings.GetString("IDE")
        optIDE3.Text = Strings.GetString("IDE")
        optIDE4.Text = Strings.GetString("IDE")
        optSCSI1.Text = Strings.GetString("SCSI")
        optSCSI2.Text = Strings.GetString("SCSI")
        optSCSI3.Text = Strings.GetString("SCSI")
        optSCSI4.Text = Strings.GetString("SCSI")

        m_strHeader = Strings.GetString("HeaderCreateDiskPage")
        m_strTitle = Strings.GetString("TitleCreateDiskPage")

        ' The entries have keys 0 to 4, where 0 means no disk, so each entry's list index equals
        ' its key. SetProperties depends on that when it selects by disk count.
        With cboDiskCount
            .Items.Clear()
            .Items.Add(New Generic.KeyValuePair(Of Integer, String)(0, Strings.GetString("None")))
            .Items.Add(New Generic.KeyValuePair(Of Integer, String)(1, "1"))
            .Items.Add(New Generic.KeyValuePair(Of Integer, String)(2, "2"))
            .Items.Add(New Generic.KeyValuePair(Of Integer, String)(3, "3"))
            .Items.Add(New Generic.KeyValuePair(Of Integer, String)(4, "4"))
            .DisplayMember = "Value"
            .ValueMember = "Key"
            ' Index 1 selects a single disk. The change fires cboDiskCount_SelectedIndexChanged,
            ' which enables only the first tab.
            .SelectedIndex = 1
        End With

        ' One array of three pairs is shared by all four unit lists, with the localized unit text
        ' as both key and display value. GetCapacityInKB compares that key with the literals "MB",
        ' "GB" and "TB".
        Dim UnitComboboxStrings(2) As Object
        UnitComboboxStrings(0) = New Generic.KeyValuePair(Of String, String)(Strings.GetString("MB"), Strings.GetString("MB"))
        UnitComboboxStrings(1) = New Generic.KeyValuePair(Of String, String)(Strings.GetString("GB"), Strings.GetString("GB"))
        UnitComboboxStrings(2) = New Generic.KeyValuePair(Of String, String)(Strings.GetString("TB"), Strings.GetString("TB"))

        Dim Boxes As New List(Of ComboBox)
        Boxes.Add(cboUnit1)
        Boxes.Add(cboUnit2)
        Boxes.Add(cboUnit3)
        Boxes.Add(cboUnit4)
        For Each Box As ComboBox In Boxes
            With Box
                .Items.Clear()
                .Items.AddRange(UnitComboboxStrings)
                .ValueMember = "Key"
                .DisplayMember = "Value"
                ' Index 1 makes GB the starting unit. Setting it fires Unit_SelectedIndexChanged,
                ' which raises the spinner's maximum.
                .SelectedIndex = 1
            End With
        Next

        m_MessageBoxCaption = Strings.GetString("CreateDiskMessageBoxCaption")
    End Sub

    ''' <summary>
    ''' Adds up the capacity of the enabled disks and compares the total with the datastore's free
    ''' space. An over-size request passes only if the user confirms the warning dialog. Without
    ''' warning texts, an over-size request simply fails.
    ''' </summary>
    Public Function ValidateDetails() As Boolean Implements IWizardUserControl.ValidateDetails
        Dim iNumber As Integer = DirectCast(cboDiskCount.Items(cboDiskCount.SelectedIndex), Generic.KeyValuePair(Of Integer, String)).Key
        Dim CapacityInKB As Long
        ' Only as many disks as the count selects are summed. For example, two disks of 40 GB and
        ' 512 MB give 41943040 + 524288 = 42467328 KB. Each GetCapacityInKB call may also lower a
        ' spinner value to its unit limit.
        If iNumber > 0 Then CapacityInKB = GetCapacityInKB(cboUnit1, nudSize1)
        If iNumber > 1 Then CapacityInKB += GetCapacityInKB(cboUnit2, nudSize2)
        If iNumber > 2 Then CapacityInKB += GetCapacityInKB(cboUnit3, nudSize3)
        If iNumber > 3 Then CapacityInKB += GetCapacityInKB(cboUnit4, nudSize4)

        ' Both sides are in KB, so the totals can be compared without conversion.
        If CapacityInKB > VMLocationPage.LocationProperties.Datastore.CapacityFreeInKB AndAlso m_DiskSizeWarnings IsNot Nothing Then
            ' Only disk 1's format chooses the warning text, whatever formats the other disks use.
            ' Cancel is the default button, so pressing Enter rejects the page.
            Dim current As Integer = DirectCast(cboHardDiskFormat1.SelectedItem, Generic.KeyValuePair(Of Integer, String)).Key
            Dim WarningMsg As String = m_DiskSizeWarnings(current).Value
            If MessageBox.Show(WarningMsg, m_MessageBoxCaption, MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
                Return True
            Else
                Return False
            End If
        End If

        ' Reached when there is enough space, or when there are no warning texts. In the second
        ' case an over-size total returns False with no message.
        Return (CapacityInKB <= VMLocationPage.LocationProperties.Datastore.CapacityFreeInKB)
    End Function

#Region "Interface Implementations"
    ''' <summary>
    ''' Runs each time the page is shown. It refreshes the datastore details, restricts the bus
    ''' choices to the hardware configured on earlier pages, and adds or removes the four-disk
    ''' choice.
    ''' </summary>
    Public Sub UserControlActivated() Implements IWizardUserControlActivated.UserControlActivated
        txtDatastore.Text = VMLocationPage.LocationProperties.Datastore.Name
        txtDSSize.Text = VMLocationPage.LocationProperties.Datastore.CapacityFree.ToString

        ' The parent chain only exists once the page is hosted, so the form is looked up here
        ' rather than in the constructor.
        If m_WizardForm Is Nothing Then
            m_WizardForm = DirectCast(Me.Parent.Parent.Parent, DialogWizardTemplate)
        End If

        ' Without a SCSI controller every disk is forced onto IDE and its SCSI option is disabled.
        ' With a controller the options are only re-enabled, and the current choices are kept.
        If SCSIOptions.AddSCSIController Then
            optSCSI1.Enabled = True
            optSCSI2.Enabled = True
            optSCSI3.Enabled = True
            optSCSI4.Enabled = True
        Else
            optIDE1.Checked = True
            optSCSI1.Enabled = False
            optIDE2.Checked = True
            optSCSI2.Enabled = False
            optIDE3.Checked = True
            optSCSI3.Enabled = False
            optIDE4.Checked = True
            optSCSI4.Enabled = False
        End If
        ' The IDE limit note is shown only when a CD-ROM is configured.
        lblMaxIDEDisks.Visible = (CDRomOptions.CDRomType = CDRomTypes.CDRom)
        ' With a CD-ROM present, the first three disks on IDE leave no IDE slot for disk 4. Disk 4
        ' then moves to SCSI when a controller exists, and otherwise has neither bus checked.
        ' optIDE_CheckedChanged applies the same rule when the user changes a bus choice.
        If (CDRomOptions.CDRomType = CDRomTypes.CDRom AndAlso optIDE1.Checked AndAlso optIDE2.Checked AndAlso optIDE3.Checked) Then
            optIDE4.Enabled = False
            optIDE4.Checked = False
            optSCSI4.Checked = SCSIOptions.AddSCSIController
        Else
            optIDE4.Enabled = True
        End If

        ' KeyValuePair is a structure, so Contains and Remove compare by field values. This new
        ' pair therefore matches the (4, "4") entry added in Initialize.
        Dim CD4Disks As New Generic.KeyValuePair(Of Integer, String)(4, "4")
        If CDRomOptions.CDRomType = CDRomTypes.CDRom AndAlso Not SCSIOptions.AddSCSIController Then
            If cboDiskCount.Items.Contains(CD4Disks) Then
                ' When four disks are selected, the selection is moved to the 3-disk entry before
                ' the removal, so the list is never left on a count it no longer offers.
                If cboDiskCount.SelectedIndex = cboDiskCount.Items.Count - 1 Then
                    cboDiskCount.SelectedIndex = cboDiskCount.Items.Count - 2
                End If
                cboDiskCount.Items.Remove(CD4Disks)
            End If
        Else
            ' The four-disk entry is added back at the end, which keeps the index-equals-key
            ' layout that SetProperties uses.
            If Not cboDiskCount.Items.Contains(CD4Disks) Then
                cboDiskCount.Items.Add(CD4Disks)
            End If
        End If

    End Sub
#End Region


#Region "IVECreateWizardPage Implementations"
    ''' <summary>
    ''' Converts one disk's spinner value to KB according to the chosen unit. Each unit's limit is
    ''' the same size: 4194304 MB = 4096 GB = 4 TB = 4294967296 KB. Values above the limit are
    ''' lowered and the spinner's maximum is set to it. If the unit key matches none of the
    ''' literals, no case applies and the function returns 0.
    ''' </summary>
    Private Function GetCapacityInKB(ByVal UnitCombobox As ComboBox, ByVal NumericControl As NumericUpDown) As Long

        With DirectCast(UnitCombobox.Items(UnitCombobox.SelectedIndex), Generic.KeyValuePair(Of String, String))
            Select Case .Key
                Case "MB"
                    If NumericControl.Value > 4194304 Then
                        NumericControl.Value = 4194304
                    End If
                    NumericControl.Maximum = 4194304
                    ' CLng rounds any fractional spinner value to the nearest whole number before
                    ' scaling. For example, 100 MB gives 102400 KB.
                    Return (CLng(NumericControl.Value) * 1024)
                Case "GB"
                    If NumericControl.Value > 4096 Then
                        NumericControl.Value = 4096
                    End If
                    NumericControl.Maximum = 4096
                    Return (CLng(NumericControl.Value) * 1024 * 1024)
                Case "TB"
                    If NumericControl.Value > 4 Then
                        NumericControl.Value = 4
                    End If
                    NumericControl.Maximum = 4
                    Return (CLng(NumericControl.Value) * 1024 * 1024 * 1024)
            End Select
        End With

    End Function

    ''' <summary>
    ''' Any existing disk list on the commit object is emptied and then replaced. The new value is
    ''' Nothing when no disks are selected.
    ''' </summary>
    Public Sub GetProperties(ByRef PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.GetProperties
        With PropertiesClass
            If .Disks IsNot Nothing Then .Disks.Clear()
            .Disks = GetDiskList(PropertiesClass.VEType)
        End With
    End Sub

    ''' <summary>
    ''' Builds entries keyed 0 to n-1 from the first n disk tabs, where n is the selected count.
    ''' Every format list must have a selection, which SetHardDiskTypes provides.
    ''' </summary>
    Public Function GetDiskList(ByVal VEType As VirtualEnvironmentType) As Generic.SortedList(Of Integer, CreateDiskOptions)
        Dim Disks As New Generic.SortedList(Of Integer, CreateDiskOptions)
        Dim number As Integer = DirectCast(cboDiskCount.Items(cboDiskCount.SelectedIndex), Generic.KeyValuePair(Of Integer, String)).Key
        ' Zero disks gives Nothing rather than an empty list, and callers must handle that.
        If number = 0 Then Return Nothing

        'this is very quick'n'dirty, instead of nummerous redudant code i just copy the same content
        'X times.
        Dim Disk As New CreateDiskOptions(VEType)
        With Disk
            .IsSCSIDisk = optSCSI1.Checked
            .ClusterFaultTolerance = chkTolerance1.Checked
            .HardDiskFormat = DirectCast(cboHardDiskFormat1.Items(cboHardDiskFormat1.SelectedIndex), Generic.KeyValuePair(Of Integer, String)).Key
            .VirtualDiskCapacityInKB = GetCapacityInKB(cboUnit1, nudSize1)
        End With
        ' One Disk object is reused for every tab, so each entry is stored through Disk.Copy and
        ' not as the shared instance. The key is the current count, which gives 0, 1, 2 and 3 in
        ' order.
        Disks.Add(Disks.Count, Disk.Copy)

        If number > 1 Then
            With Disk
                .IsSCSIDisk = optSCSI2.Checked
                .ClusterFaultTolerance = chkTolerance2.Checked
                .HardDiskFormat = DirectCast(cboHardDiskFormat2.Items(cboHardDiskFormat2.SelectedIndex), Generic.KeyValuePair(Of Integer, String)).Key
                .VirtualDiskCapacityInKB = GetCapacityInKB(cboUnit2, nudSize2)
            End With
            Disks.Add(Disks.Count, Disk.Copy)
        End If

        If number > 2 Then
            With Disk
                .IsSCSIDisk = optSCSI3.Checked
                .ClusterFaultTolerance = chkTolerance3.Checked
                .HardDiskFormat = DirectCast(cboHardDiskFormat3.Items(cboHardDiskFormat3.SelectedIndex), Generic.KeyValuePair(Of Integer, String)).Key
                .VirtualDiskCapacityInKB = GetCapacityInKB(cboUnit3, nudSize3)
            End With
            Disks.Add(Disks.Count, Disk.Copy)
        End If

        If number = 4 Then
            With Disk
                .IsSCSIDisk = optSCSI4.Checked
                .ClusterFaultTolerance = chkTolerance4.Checked
                .HardDiskFormat = DirectCast(cboHardDiskFormat4.Items(cboHardDiskFormat4.SelectedIndex), Generic.KeyValuePair(Of Integer, String)).Key
                .VirtualDiskCapacityInKB = GetCapacityInKB(cboUnit4, nudSize4)
            End With
            Disks.Add(Disks.Count, Disk.Copy)
        End If

        Return Disks
    End Function

    ''' <summary>
    ''' Adds "label|value" lines to the queue for the summary, and adds nothing while the page is
    ''' hidden. A line made of a single "|" acts as a blank spacer. For two disks the lines are a
    ''' spacer, four lines for disk 1, a spacer, four lines for disk 2 and a final spacer, which is
    ''' 11 in all.
    ''' </summary>
    Public Sub GetSummitInfos(ByRef Infos As Generic.Queue(Of String)) Implements IVECreateWizardPage.GetSummitInfos
        If Not PageIsVisible Then Exit Sub

        With DirectCast(cboDiskCount.Items(cboDiskCount.SelectedIndex), Generic.KeyValuePair(Of Integer, String))
            ' With no disks, a single "count|None" line is added, and the method returns before
            ' the final spacer.
            If .Key = 0 Then
                Infos.Enqueue(String.Concat(lblDiskCount.Text, "|", .Value))
                Exit Sub
            Else
                Infos.Enqueue(String.Concat(String.Empty, "|", String.Empty))
            End If

            ' disk 1
            If optIDE1.Checked Then
                Infos.Enqueue(String.Concat(tbDisk1.Text, "|", optIDE1.Text.Replace("&", String.Empty)))
            Else
                Infos.Enqueue(String.Concat(tbDisk1.Text, "|", optSCSI1.Text.Replace("&", String.Empty)))
            End If

            ' The size shows the spinner value exactly as entered, followed by the unit's display
            ' text, for example "40 GB".
            Infos.Enqueue(String.Concat(lblDiskSize1.Text, "|", nudSize1.Value.ToString, " ", DirectCast(cboUnit1.Items(cboUnit1.SelectedIndex), Generic.KeyValuePair(Of String, String)).Value))
            Infos.Enqueue(String.Concat(lblHarddiskFormat1.Text, "|", DirectCast(cboHardDiskFormat1.Items(cboHardDiskFormat1.SelectedIndex), Generic.KeyValuePair(Of Integer, String)).Value))
            ' The fault tolerance value is shown as the Boolean's text, True or False.
            Infos.Enqueue(String.Concat(chkTolerance1.Text, "|", chkTolerance1.Checked.ToString))

            If .Key > 1 Then ' disk 2
                Infos.Enqueue(String.Concat(String.Empty, "|", String.Empty))
                If optIDE2.Checked Then
                    Infos.Enqueue(String.Concat(tbDisk2.Text, "|", optIDE2.Text.Replace("&", String.Empty)))
                Else
                    Infos.Enqueue(String.Concat(tbDisk2.Text, "|", optSCSI2.Text.Replace("&", String.Empty)))
                End If
                Infos.Enqueue(String.Concat(lblDiskSize2.Text, "|", nudSize2.Value.ToString, " ", DirectCast(cboUnit2.Items(cboUnit2.SelectedIndex), Generic.KeyValuePair(Of String, String)).Value))
                Infos.Enqueue(String.Concat(lblHarddiskFormat2.Text, "|", DirectCast(cboHardDiskFormat2.Items(cboHardDiskFormat2.SelectedIndex), Generic.KeyValuePair(Of Integer, String)).Value))
                Infos.Enqueue(String.Concat(chkTolerance2.Text, "|", chkTolerance2.Checked.ToString))
            End If

            If .Key > 2 Then ' disk 3
                Infos.Enqueue(String.Concat(String.Empty, "|", String.Empty))
                If optIDE3.Checked Then
                    Infos.Enqueue(String.Concat(tbDisk3.Text, "|", optIDE3.Text.Replace("&", String.Empty)))
                Else
                    Infos.Enqueue(String.Concat(tbDisk3.Text, "|", optSCSI3.Text.Replace("&", String.Empty)))
                End If
                Infos.Enqueue(String.Concat(lblDiskSize3.Text, "|", nudSize3.Value.ToString, " ", DirectCast(cboUnit3.Items(cboUnit3.SelectedIndex), Generic.KeyValuePair(Of String, String)).Value))
                Infos.Enqueue(String.Concat(lblHarddiskFormat3.Text, "|", DirectCast(cboHardDiskFormat3.Items(cboHardDiskFormat3.SelectedIndex), Generic.KeyValuePair(Of Integer, String)).Value))
                Infos.Enqueue(String.Concat(chkTolerance3.Text, "|", chkTolerance3.Checked.ToString))
            End If

            If .Key = 4 Then ' Disk 4
                Infos.Enqueue(String.Concat(String.Empty, "|", String.Empty))
                If optIDE4.Checked Then
                    Infos.Enqueue(String.Concat(tbDisk4.Text, "|", optIDE4.Text.Replace("&", String.Empty)))
                Else
                    Infos.Enqueue(String.Concat(tbDisk4.Text, "|", optSCSI4.Text.Replace("&", String.Empty)))
                End If

                Infos.Enqueue(String.Concat(lblDiskSize4.Text, "|", nudSize4.Value.ToString, " ", DirectCast(cboUnit4.Items(cboUnit4.SelectedIndex), Generic.KeyValuePair(Of String, String)).Value))
                Infos.Enqueue(String.Concat(lblHarddiskFormat4.Text, "|", DirectCast(cboHardDiskFormat4.Items(cboHardDiskFormat4.SelectedIndex), Generic.KeyValuePair(Of Integer, String)).Value))
                Infos.Enqueue(String.Concat(chkTolerance4.Text, "|", chkTolerance4.Checked.ToString))
            End If
        End With

        ' A closing spacer that separates this page's lines from whatever is added to the queue
        ' next.
        Infos.Enqueue(String.Concat(String.Empty, "|", String.Empty))
    End Sub

    ''' <summary>
    ''' The recommendation is converted from MB to KB and applied to all four disks, including disks
    ''' that are currently disabled. For example, 40960 MB becomes 41943040 KB and is shown as 40
    ''' GB.
    ''' </summary>
    Public Sub SetDefaults(ByVal recommendedDiskSizeInMB As Long)
        Dim dSizeInKB As Long = CLng(recommendedDiskSizeInMB * 1024)
        SetCapacity(dSizeInKB, 1)
        SetCapacity(dSizeInKB, 2)
        SetCapacity(dSizeInKB, 3)
        SetCapacity(dSizeInKB, 4)
    End Sub

    ''' <summary>
    ''' Shows a KB capacity in the largest unit whose quotient is strictly greater than 1. Disk
    ''' numbers outside 1 to 4 are ignored.
    ''' </summary>
    Private Sub SetCapacity(ByVal CapacityInKB As Long, ByVal Disk As Integer)
        Dim combo As ComboBox
        Dim num As NumericUpDown
        Select Case Disk
            Case 1
                num = nudSize1
                combo = cboUnit1
            Case 2
                num = nudSize2
                combo = cboUnit2
            Case 3
                num = nudSize3
                combo = cboUnit3
            Case 4
                num = nudSize4
                combo = cboUnit4
            Case Else
                Exit Sub
        End Select
        ' The maximum is raised first so that a value up to the full MB limit can be assigned
        ' before the unit changes.
        If num.Maximum < 4194304 Then num.Maximum = 4194304


        ' Because the test is strictly greater than 1, exactly 1 TB (1073741824 KB) is shown as
        ' 1024 GB. Convert.ToInt64 rounds half to even, so 1536 MB (1.5 GB) is shown as 2 GB, and
        ' a fraction of a unit is lost.
        If CapacityInKB / 1024 / 1024 / 1024 > 1 Then 'TB
            num.Value = Convert.ToInt64(CapacityInKB / 1024 / 1024 / 1024)
            combo.SelectedIndex = 2
        ElseIf CapacityInKB / 1024 / 1024 > 1 Then 'GB
            num.Value = Convert.ToInt64(CapacityInKB / 1024 / 1024)
            combo.SelectedIndex = 1
        Else 'MB
            num.Value = Convert.ToInt64(CapacityInKB / 1024)
            combo.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Gives each of the four format lists the same pairs and selects the first one. A Nothing
    ''' argument leaves the lists unchanged, while an empty list clears them without any selection.
    ''' </summary>
    Public Sub SetHardDiskTypes(ByVal Types As List(Of Generic.KeyValuePair(Of Integer, String)))
        If Types Is Nothing Then Exit Sub

        Dim Boxes As New List(Of ComboBox)
        Boxes.Add(cboHardDiskFormat1)
        Boxes.Add(cboHardDiskFormat2)
        Boxes.Add(cboHardDiskFormat3)
        Boxes.Add(cboHardDiskFormat4)

        For Each Box As ComboBox In Boxes
            With Box
                .Items.Clear()
                For Each type As Generic.KeyValuePair(Of Integer, String) In Types
                    .Items.Add(type)
                Next
                If .Items.Count > 0 Then
                    .SelectedIndex = 0
                End If
                .DisplayMember = "Value"
                .ValueMember = "Key"
            End With
        Next
    End Sub

    ''' <summary>
    ''' Stores the warning texts before the lists are filled. Passing Nothing for the warnings turns
    ''' the over-size dialog off.
    ''' </summary>
    Public Sub SetHardDiskTypes(ByVal Types As List(Of Generic.KeyValuePair(Of Integer, String)), ByVal DiskSizeWarnings As List(Of Generic.KeyValuePair(Of Integer, String)))
        m_DiskSizeWarnings = DiskSizeWarnings
        SetHardDiskTypes(Types)
    End Sub

    ''' <summary>
    ''' With no commit object the controls are reset: one disk, no fault tolerance, the first format
    ''' and SCSI on all tabs. UserControlActivated later forces IDE when no SCSI controller is
    ''' configured. Otherwise the page is filled from the stored disks.
    ''' </summary>
    Public Sub SetProperties(ByVal PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.SetProperties
        If PropertiesClass Is Nothing Then
            ' Index 1 is the single-disk entry. The guard avoids an out-of-range index when the
            ' list is not yet filled.
            If cboDiskCount.Items.Count > 1 Then cboDiskCount.SelectedIndex = 1
            chkTolerance1.Checked = False
            chkTolerance2.Checked = False
            chkTolerance3.Checked = False
            chkTolerance4.Checked = False

            If cboHardDiskFormat1.Items.Count > 0 Then cboHardDiskFormat1.SelectedIndex = 0
            If cboHardDiskFormat2.Items.Count > 0 Then cboHardDiskFormat2.SelectedIndex = 0
            If cboHardDiskFormat3.Items.Count > 0 Then cboHardDiskFormat3.SelectedIndex = 0
            If cboHardDiskFormat4.Items.Count > 0 Then cboHardDiskFormat4.SelectedIndex = 0

            optSCSI1.Checked = True
            optSCSI2.Checked = True
            optSCSI3.Checked = True
            optSCSI4.Checked = True
            Exit Sub
        End If

        With PropertiesClass
            ' No stored disk list means none were chosen, so "None" is selected and the per-disk
            ' controls keep their values.
            If .Disks Is Nothing Then
                cboDiskCount.SelectedIndex = 0
                Exit Sub
            Else
                ' Relies on each entry's index being equal to its disk count. A stored count of 4
                ' needs the four-disk entry, which UserControlActivated removes in the CD-ROM case
                ' without a SCSI controller.
                cboDiskCount.SelectedIndex = .Disks.Count

                Dim sc As Integer = 0
                ' The sorted list yields its values in key order, so the first value fills tab 1.
                ' Values beyond the fourth match no case and are ignored.
                For Each Disk As CreateDiskOptions In .Disks.Values
                    sc += 1
                    Select Case sc
                        Case 1
                            SetCapacity(Disk.VirtualDiskCapacityInKB, 1)
                            chkTolerance1.Checked = Disk.ClusterFaultTolerance
                            ' Finds the entry whose key equals the stored format. If none matches,
                            ' the earlier selection stays.
                            For Each item In cboHardDiskFormat1.Items
                                With DirectCast(item, Generic.KeyValuePair(Of Integer, String))
                                    If .Key = Disk.HardDiskFormat Then
                                        cboHardDiskFormat1.SelectedItem = item
                                        Exit For
                                    End If
                                End With
                            Next
                            ' Both buttons are set, so the checked one always matches the stored
                            ' disk.
                            optSCSI1.Checked = Disk.IsSCSIDisk
                            optIDE1.Checked = Not Disk.IsSCSIDisk
                        Case 2
                            SetCapacity(Disk.VirtualDiskCapacityInKB, 2)
                            chkTolerance2.Checked = Disk.ClusterFaultTolerance
                            For Each item In cboHardDiskFormat2.Items
                                With DirectCast(item, Generic.KeyValuePair(Of Integer, String))
                                    If .Key = Disk.HardDiskFormat Then
                                        cboHardDiskFormat2.SelectedItem = item
                                        Exit For
                                    End If
                                End With
                            Next
                            optSCSI2.Checked = Disk.IsSCSIDisk
                            optIDE2.Checked = Not Disk.IsSCSIDisk
                        Case 3
                            SetCapacity(Disk.VirtualDiskCapacityInKB, 3)
                            chkTolerance3.Checked = Disk.ClusterFaultTolerance
                            For Each item In cboHardDiskFormat3.Items
                                With DirectCast(item, Generic.KeyValuePair(Of Integer, String))
                                    If .Key = Disk.HardDiskFormat Then
                                        cboHardDiskFormat3.SelectedItem = item
                                        Exit For
                                    End If
                                End With
                            Next
                            optSCSI3.Checked = Disk.IsSCSIDisk
                            optIDE3.Checked = Not Disk.IsSCSIDisk
                        Case 4
                            SetCapacity(Disk.VirtualDiskCapacityInKB, 4)
                            chkTolerance4.Checked = Disk.ClusterFaultTolerance
                            For Each item In cboHardDiskFormat4.Items
                                With DirectCast(item, Generic.KeyValuePair(Of Integer, String))
                                    If .Key = Disk.HardDiskFormat Then
                                        cboHardDiskFormat4.SelectedItem = item
                                        Exit For
                                    End If
                                End With
                            Next
                            optSCSI4.Checked = Disk.IsSCSIDisk
                            optIDE4.Checked = Not Disk.IsSCSIDisk
                    End Select
                Next
            End If
        End With
    End Sub
#End Region

#Region "Eventhandlers"

    ''' <summary>
    ''' Enables the tabs for the first n disks only. If the visible tab is beyond the new count, the
    ''' view moves back to disk 1, so a disabled tab is not left showing.
    ''' </summary>
    Private Sub cboDiskCount_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDiskCount.SelectedIndexChanged
        Select Case DirectCast(cboDiskCount.Items(cboDiskCount.SelectedIndex), Generic.KeyValuePair(Of Integer, String)).Key
            Case 0
                ' With no disks, even tab 1 is disabled, but it is still the tab shown.
                tctDisks.SelectedTab = tbDisk1
                tbDisk1.Enabled = False
                tbDisk2.Enabled = False
                tbDisk3.Enabled = False
                tbDisk4.Enabled = False
            Case 1
                tctDisks.SelectedTab = tbDisk1
                tbDisk1.Enabled = True
                tbDisk2.Enabled = False
                tbDisk3.Enabled = False
                tbDisk4.Enabled = False
            Case 2
                ' SelectedIndex is zero-based, so a value above 1 means tab 3 or 4 is showing.
                If tctDisks.SelectedIndex > 1 Then
                    tctDisks.SelectedTab = tbDisk1
                End If
                tbDisk1.Enabled = True
                tbDisk2.Enabled = True
                tbDisk3.Enabled = False
                tbDisk4.Enabled = False
            Case 3
                If tctDisks.SelectedIndex > 2 Then
                    tctDisks.SelectedTab = tbDisk1
                End If
                tbDisk1.Enabled = True
                tbDisk2.Enabled = True
                tbDisk3.Enabled = True
                tbDisk4.Enabled = False
            ' All tabs are enabled and the visible tab is left where it was.
            Case 4
                tbDisk1.Enabled = True
                tbDisk2.Enabled = True
                tbDisk3.Enabled = True
                tbDisk4.Enabled = True
        End Select
    End Sub

    ''' <summary>
    ''' Selects the whole text when a list gains focus, so typing replaces it.
    ''' </summary>
    Private Sub Combobox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboUnit1.Enter, cboHardDiskFormat1.Enter, cboUnit2.Enter, cboHardDiskFormat2.Enter, cboUnit3.Enter, cboHardDiskFormat3.Enter, cboUnit4.Enter, cboHardDiskFormat4.Enter
        DirectCast(sender, ComboBox).SelectAll()
    End Sub
    ''' <summary>
    ''' Selects the value's text when a spinner gains focus, so a new size can be typed over it.
    ''' </summary>
    Private Sub nudSize_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudSize1.Enter, nudSize2.Enter, nudSize3.Enter, nudSize4.Enter
        With DirectCast(sender, NumericUpDown)
            .Select(0, .Value.ToString.Length)
        End With
    End Sub

    ''' <summary>
    ''' Handles only disks 1 to 3, because their bus choices decide whether disk 4 may still use IDE
    ''' next to a CD-ROM. This mirrors the check in UserControlActivated.
    ''' </summary>
    Private Sub optIDE_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optIDE1.CheckedChanged, optIDE2.CheckedChanged, optIDE3.CheckedChanged
        ' Bus changes can happen, for example through SetProperties, before the CD-ROM page is
        ' linked, and those changes are ignored.
        If CDRomOptions Is Nothing Then Exit Sub
        If CDRomOptions.CDRomType = CDRomTypes.CDRom AndAlso optIDE1.Checked AndAlso optIDE2.Checked AndAlso optIDE3.Checked Then
            optIDE4.Enabled = False
            optIDE4.Checked = False
            optSCSI4.Checked = SCSIOptions.AddSCSIController
        Else
            optIDE4.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Another place where the hosting wizard form is resolved lazily. Nothing happens until the
    ''' page has a parent.
    ''' </summary>
    Private Sub Size_Changed(sender As Object, e As System.EventArgs) Handles nudSize1.SizeChanged, nudSize2.SizeChanged, nudSize3.SizeChanged, nudSize4.SizeChanged
        If Me.Parent Is Nothing Then Exit Sub

        If m_WizardForm Is Nothing Then
            m_WizardForm = DirectCast(Me.Parent.Parent.Parent, DialogWizardTemplate)
        End If
    End Sub

    ''' <summary>
    ''' Maps the unit list that raised the event to its spinner.
    ''' </summary>
    Private Sub Unit_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cboUnit2.SelectedIndexChanged, cboUnit3.SelectedIndexChanged, cboUnit4.SelectedIndexChanged, cboUnit1.SelectedIndexChanged
        Dim Num As NumericUpDown = Nothing
        If sender Is cboUnit1 Then Num = nudSize1
        If sender Is cboUnit2 Then Num = nudSize2
        If sender Is cboUnit3 Then Num = nudSize3
        If sender Is cboUnit4 Then Num = nudSize4
        ' GetCapacityInKB may have lowered the maximum to 4096 or 4. Raising it back to the MB
        ' limit lets the user enter a large value after switching units, and the next
        ' GetCapacityInKB call clamps the value to the chosen unit.
        If Num IsNot Nothing AndAlso Num.Maximum < 4194304 Then Num.Maximum = 4194304

        ' The form lookup needs the parent chain, which is absent while Initialize sets the
        ' starting unit.
        If Me.Parent Is Nothing Then Exit Sub

        If m_WizardForm Is Nothing Then
            m_WizardForm = DirectCast(Me.Parent.Parent.Parent, DialogWizardTemplate)
        End If
    End Sub
#End Region

End Class
End Namespace
