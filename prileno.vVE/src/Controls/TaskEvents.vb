' A Windows Forms user control that lists tasks, events or alarms for one item of a virtual
' environment in a C1FlexGrid, filtered by four combo boxes for view type, scope, count and time
' range. Initialize loads icons, captions, combo entries and the user's stored combo indexes.
' SetItemParameter then binds the connector, environment and item and triggers a load through
' tsbRun. Every load goes through GetSearchOptions, which turns the combos into a query dictionary
' and rebuilds the grid columns when the view type differs from the layout currently built
' (m_intHolded). Loads run either once on the UI thread in tsbRun_Click, with retries, or
' repeatedly in a BackgroundWorker that streams items to the UI through ReportProgress and repeats
' every 30 seconds; SaveSettings stops that worker, stores the grid layout and persists the combo
' indexes.
Imports System.Globalization
Imports prileno.vCCAPI
Imports prileno.vCCAPI.User
Imports prileno.vCCCommonLib
Imports prileno.vCCCommonLib.Helper
Imports prileno.vCCAPI.Resources
Imports System.ComponentModel
Imports System.Threading
Imports System.Resources
Imports C1.Win.C1FlexGrid

Namespace Controls
Friend Class TaskEvents
    Inherits System.Windows.Forms.UserControl

#Region "Member"

    ''' <summary>
    ''' Column keys: the grid builders name each column with a member's ToString, and cells are
    ''' addressed by that name, so the numeric values other than Fixed do not match column
    ''' positions; Fixed = 0 is used directly as the index of the row-header column.
    ''' </summary>
    Private Enum GridCols As Byte
        Fixed = 0
        Name = 1
        Target = 2
        Status = 3
        Started = 4
        Complete = 5
        Queued = 6
        Username = 7
        StatusIcon = 8
        ErrorDescription = 9
        Description = 10
        Time = 11
        Task = 12
    End Enum

    ''' <summary>
    ''' Lets the background worker run GetSearchOptions on the UI thread through Control.Invoke,
    ''' since that function reads the combo boxes and rebuilds the grid.
    ''' </summary>
    Private Delegate Function GetCurrentSearchOptions() As Dictionary(Of SearchOptions, String)

    'Form Closing
    Private m_bClosing As Boolean
    ''' <summary>
    ''' Copied from SetItemParameter; the cancel button can only be enabled while this is True (see
    ''' flxEntries_AfterRowColChange).
    ''' </summary>
    Private m_UILocked As Boolean

    'Settings
    Private m_intHolded, m_intCurrent As SearchOptions

    'Information
    Private m_intMyVEType As VirtualEnvironmentType
    ''' <summary>
    ''' Connector used for every query and for task cancelling; set through VMEnvironment in
    ''' SetItemParameter, so GetExceptionSource and every load depend on SetItemParameter having
    ''' run.
    ''' </summary>
    Private m_clsVE As VEConnector
    ''' <summary>
    ''' Environment handed to ConnectEnvironment at the start of each background refresh cycle.
    ''' </summary>
    Private m_clsEnv As VirtualEnvironment
    ''' <summary>
    ''' Structure item whose type and identifier become the query's Type and Identifier entries;
    ''' also passed to CancelTask.
    ''' </summary>
    Private m_clsItem As VEStructureItem

    'Icons
    Private m_imgQueued, m_imgRunning, m_imgSuccess, m_imgAlarm, m_imgError, m_imgEvent As Image

    'BackgroundWorker
    Private m_resMain As ResourceManager
    ''' <summary>
    ''' Created the first time auto refresh is switched on and reused afterwards; WithEvents lets
    ''' the Handles clauses below attach to it.
    ''' </summary>
    Private WithEvents m_bgw As BackgroundWorker

    ''' <summary>
    ''' Gates tsbRun_Click: while False, combo changes made during setup (which all call
    ''' tsbRun.PerformClick) do not start a load. It is False until Initialize finishes and again
    ''' while SetItemParameter rebuilds cboObject.
    ''' </summary>
    Private m_IsInitialized As Boolean = False
#End Region

#Region "Properties"

    ''' <summary>
    ''' Maps the connector's environment type to the source tag used when logging errors; types
    ''' other than the three listed fall back to the general vVE source. Reads m_clsVE, so it needs
    ''' SetItemParameter to have run.
    ''' </summary>
    Private ReadOnly Property GetExceptionSource() As vCCCommonLib.ExceptionHandler.vCCExceptionSource
        Get
            Select Case m_clsVE.MyType
                Case VirtualEnvironmentType.VMWareVC
                    Return ExceptionHandler.vCCExceptionSource.vVEvSphereTaskEvents
                Case VirtualEnvironmentType.VMWareVI
                    Return ExceptionHandler.vCCExceptionSource.vVEvESXTaskEvents
                Case VirtualEnvironmentType.XenServer
                    Return ExceptionHandler.vCCExceptionSource.vVEXenServerTaskEvents
                Case Else
                    Return ExceptionHandler.vCCExceptionSource.vVE
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Chooses the user-settings key under which the combo indexes are loaded and saved, from
    ''' m_intMyVEType. For a type not listed the Get ends without Return, so Visual Basic yields the
    ''' enum's default value.
    ''' </summary>
    Private ReadOnly Property GetUserSettingID() As vCCCommonLib.Factory.UserSettingTypes
        Get
            Select Case m_intMyVEType
                Case VirtualEnvironmentType.VMWareVC
                    Return Factory.UserSettingTypes.VMwareVMWareVCestructureOptions
                Case VirtualEnvironmentType.VMWareVI
                    Return Factory.UserSettingTypes.VMwareVMWareVIestructureOptions
                Case VirtualEnvironmentType.XenServer
                    Return Factory.UserSettingTypes.VMwareXenServerestructureOptions
                Case VirtualEnvironmentType.Microsoft
                    Return Factory.UserSettingTypes.vMSHTasksEventsDialog
            End Select
        End Get
    End Property

#End Region

#Region "Internal Properties"

    ''' <summary>
    ''' Created on first use from the MainStringResources resources in the vVEResources assembly and
    ''' then cached; the setter lets a caller supply another manager.
    ''' </summary>
    Friend Property MainResources() As ResourceManager
        Get
            If (m_resMain Is Nothing) Then
                m_resMain = New ResourceManager("prileno.vVEResources.MainStringResources", System.Reflection.Assembly.Load("vVEResources"))
            End If
            Return m_resMain
        End Get
        Set(ByVal Value As ResourceManager)
            m_resMain = Value
        End Set
    End Property

    Private Property VMEnvironment() As VEConnector
        Get
            Return m_clsVE
        End Get
        Set(ByVal Value As VEConnector)
            m_clsVE = Value
        End Set
    End Property

#End Region

#Region "Main Functions"

    ''' <summary>
    ''' One-time setup: loads the status icons, localizes labels and buttons, fills the combo boxes,
    ''' restores the user's stored selections and prepares the two grid styles used by the column
    ''' builders. Setting SelectedIndex here fires the combo handlers, but m_IsInitialized is still
    ''' False so no load starts; the first load comes from SetItemParameter.
    ''' </summary>
    Friend Sub Initialize(ByVal VEType As VirtualEnvironmentType)
        m_intMyVEType = VEType
        Dim asm As Reflection.Assembly = Reflection.Assembly.Load("vVEResources")
        m_imgAlarm = CommonUIFunctions.LoadIconBitmap(asm, "prileno.vVEResources.alarm.ico")
        m_imgError = ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.Error)
        m_imgQueued = ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.Task_Pending)
        m_imgSuccess = ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.Available)
        m_imgRunning = ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.Search)
        m_imgEvent = CommonUIFunctions.LoadIconBitmap(asm, "prileno.vVEResources.event.ico")

        lblObject.Text = MainResources.GetString("EntryLabel")
        lblTaskEvents.Text = MainResources.GetString("ViewLabel")
        lblNumber.Text = MainResources.GetString("NumberLabel")
        lblTimeRange.Text = MainResources.GetString("TimeRangeLabel")
        tsbCancelTask.Text = MainResources.GetString("CancelTask")
        tsbCancelTask.Image = ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.Stop_Red)
        tsbAutoRefresh.Text = MainResources.GetString("AutoRefreshProcess")
        tsbAutoRefresh.Image = CommonUIFunctions.LoadIconBitmap(asm, "prileno.vVEResources.autorefresh.ico")
        tsbRun.Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Run)
        tsbRun.Image = ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.Process)

        ' XenServer hides the scope and view-type combos, so the view stays on its first entry,
        ' Tasks, unless a restored setting selects another index.
        If VEType = VirtualEnvironmentType.XenServer Then
            lblObject.Visible = False
            cboObject.Visible = False
            lblTaskEvents.Visible = False
            cboTasksEventsAlarms.Visible = False
        End If

        'Fill Combo-Boxes
        With cboTasksEventsAlarms
            .Items.Clear()
            .Items.Add(MainResources.GetString("Tasks"))
            .Items.Add(MainResources.GetString("Events"))
            .Items.Add(MainResources.GetString("Alarms"))
            .SelectedIndex = 0
        End With

        With cboNumber
            .Items.Clear()
            .Items.Add(MainResources.GetString("Number20"))
            .Items.Add(MainResources.GetString("Number50"))
            .Items.Add(MainResources.GetString("Number200"))
            ' Only XenServer gets a fourth entry; GetSearchOptions maps index 3 to NumberInfinity,
            ' so other types can only request 20, 50 or 200 entries.
            If VEType = VirtualEnvironmentType.XenServer Then .Items.Add(MainResources.GetString("All"))
            .SelectedIndex = 0
        End With

        With cboTimeRange
            .Items.Clear()
            ' Entry order matters: GetSearchOptions maps index 0 to one hour back, then 3, 12 and
            ' 24 hours, 7 days and 28 days for indexes 1 to 5.
            .Items.Add(MainResources.GetString("TimeRange1"))
            .Items.Add(MainResources.GetString("TimeRange2"))
            .Items.Add(MainResources.GetString("TimeRange3"))
            .Items.Add(MainResources.GetString("TimeRange4"))
            .Items.Add(MainResources.GetString("TimeRange5"))
            .Items.Add(MainResources.GetString("TimeRange6"))
            .SelectedIndex = 0
        End With

        With cboObject
            .Items.Add(MainResources.GetString("All"))
            .Items.Add(String.Format(MainResources.GetString("OnlyItem"), VEType.ToString))
            .SelectedIndex = 0
        End With

        'Check if User has the same Logon and use stored Settings if yes
        Dim clsSettings As New Factory.UserSetting
        ' Looks up settings stored for the current user's full name and this environment type's
        ' key; the four values are the combo indexes written by SaveSettings.
        clsSettings = vCCCommonLib.Database.UserSettingsDb.GetUserSettings(vCCUser.GetUserIdentity.FullName, GetUserSettingID)
        If Not clsSettings Is Nothing Then
            If clsSettings.UserSettingExists Then

                'Load restored Settings
                cboNumber.SelectedIndex = clsSettings.UserSetting1
                cboObject.SelectedIndex = clsSettings.UserSetting2
                cboTasksEventsAlarms.SelectedIndex = clsSettings.UserSetting3
                ' UserSetting4 is written as a string by SaveSettings, hence the conversion back
                ' to an integer here.
                cboTimeRange.SelectedIndex = Convert.ToInt32(clsSettings.UserSetting4)
            End If
        End If

        'Set Grid
        With flxEntries

            'Set Column
            .Cols(GridCols.Fixed).Width = 20
            .Cols(GridCols.Fixed).AllowResizing = False

            'Set Styles
            If Not .Styles.Contains(GridStyles.LockedCol.ToString) Then
                ' LockedCol starts as an empty style; the grid builders later copy the fixed-cell
                ' back colour and border into it.
                With .Styles.Add(GridStyles.LockedCol.ToString)
                End With
            End If
            If Not .Styles.Contains(GridStyles.IconCol.ToString) Then
                ' IconCol inherits from LockedCol and overlays a scaled image, so status icons
                ' fill the narrow first data column.
                With .Styles.Add(GridStyles.IconCol.ToString, .Styles(GridStyles.LockedCol.ToString))
                    .Display = DisplayEnum.Overlay
                    .ImageAlign = ImageAlignEnum.Scale
                End With
            End If
        End With

        'Set Status
        m_intHolded = SearchOptions.NotDefined

        'Initialization done
        m_IsInitialized = True

    End Sub

#Region "FlexGrid Helper"

    ''' <summary>
    ''' Rebuilds the grid for the Alarms view: drops all data columns and rows, then adds an icon
    ''' column followed by name, triggered time, target and description. Columns get GridCols names
    ''' so SetAlarmInGrid can address cells by name.
    ''' </summary>
    Private Sub InitialzeGrid4Alarms()
        With flxEntries
            ' Cutting the counts back to the fixed ones removes the previous view's columns and
            ' rows before the new columns are added.
            .Cols.Count = .Cols.Fixed
            .Rows.Count = .Rows.Fixed

            'Status Icon
            Dim clsCol As C1.Win.C1FlexGrid.Column = .Cols.Add
            clsCol.Width = 20
            clsCol.AllowSorting = False
            clsCol.AllowDragging = False
            clsCol.AllowEditing = False
            clsCol.AllowResizing = False
            clsCol.Style = .Styles(GridStyles.IconCol.ToString)
            clsCol.Name = GridCols.StatusIcon.ToString

            'Alarm Name
            clsCol = .Cols.Add
            clsCol.Style = .Styles(GridStyles.LockedCol.ToString)
            clsCol.Caption = MainResources.GetString("ColName")
            clsCol.Name = GridCols.Name.ToString

            'Time
            clsCol = .Cols.Add
            clsCol.Style = .Styles(GridStyles.LockedCol.ToString)
            clsCol.Caption = MainResources.GetString("ColTriggered")
            clsCol.Name = GridCols.Time.ToString

            'Target
            clsCol = .Cols.Add
            clsCol.Style = .Styles(GridStyles.LockedCol.ToString)
            clsCol.Caption = MainResources.GetString("ColTarget")
            clsCol.Name = GridCols.Target.ToString

            'Description
            clsCol = .Cols.Add
            clsCol.Style = .Styles(GridStyles.LockedCol.ToString)
            clsCol.Caption = MainResources.GetString("ColDescription")
            clsCol.Name = GridCols.Description.ToString

            ' The fixed-style colours are copied after this shared styling call, so whatever it
            ' sets for the fixed style is what the locked and icon columns pick up.
            FlexGridHelper.SetFlexGridStyle(flxEntries)

            'Set Font (Change Fixed-Style 0 at the cell 0,0 an the fist row)
            .Styles(GridStyles.LockedCol.ToString).BackColor = .Styles(C1.Win.C1FlexGrid.CellStyleEnum.Fixed).BackColor
            .Styles(GridStyles.LockedCol.ToString).Border.Color = .Styles(C1.Win.C1FlexGrid.CellStyleEnum.Fixed).Border.Color
            .Styles(GridStyles.IconCol.ToString).BackColor = .Styles(C1.Win.C1FlexGrid.CellStyleEnum.Fixed).BackColor
            .Styles(GridStyles.IconCol.ToString).Border.Color = .Styles(C1.Win.C1FlexGrid.CellStyleEnum.Fixed).Border.Color

            .AutoSizeCols()
        End With
    End Sub

    ''' <summary>
    ''' Rebuilds the grid for the Events view with icon, date-time, task, target, initiating user
    ''' and description columns; same reset and styling steps as the alarm builder.
    ''' </summary>
    Private Sub InitialzeGrid4Events()
        With flxEntries
            .Cols.Count = .Cols.Fixed
            .Rows.Count = .Rows.Fixed

            'Status Icon
            Dim clsCol As C1.Win.C1FlexGrid.Column = .Cols.Add
            clsCol.Width = 20
            clsCol.AllowSorting = False
            clsCol.AllowDragging = False
            clsCol.AllowEditing = False
            clsCol.AllowResizing = False
            clsCol.Style = .Styles(GridStyles.IconCol.ToString)
            clsCol.Name = GridCols.StatusIcon.ToString

            'TimeStart
            clsCol = .Cols.Add
            clsCol.Style = .Styles(GridStyles.LockedCol.ToString)
            clsCol.Caption = MainResources.GetString("ColDateTime")
            clsCol.Name = GridCols.Time.ToString

            'Task
            clsCol = .Cols.Add
            clsCol.Style = .Styles(GridStyles.LockedCol.ToString)
            clsCol.Caption = MainResources.GetString("ColTask")
            clsCol.Name = GridCols.Task.ToString

            'Target
            clsCol = .Cols.Add
            clsCol.Style = .Styles(GridStyles.LockedCol.ToString)
            clsCol.Caption = MainResources.GetString("ColTarget")
            clsCol.Name = GridCols.Target.ToString

            'Username
            clsCol = .Cols.Add
            clsCol.Style = .Styles(GridStyles.LockedCol.ToString)
            clsCol.Caption = MainResources.GetString("ColInitiate")
            clsCol.Name = GridCols.Username.ToString

            'Description
            clsCol = .Cols.Add
            clsCol.Style = .Styles(GridStyles.LockedCol.ToString)
            clsCol.Caption = MainResources.GetString("ColDescription")
            clsCol.Name = GridCols.Description.ToString

            FlexGridHelper.SetFlexGridStyle(flxEntries)

            'Set Font (Change Fixed-Style 0 at the cell 0,0 an the fist row)
            .Styles(GridStyles.LockedCol.ToString).BackColor = .Styles(C1.Win.C1FlexGrid.CellStyleEnum.Fixed).BackColor
            .Styles(GridStyles.LockedCol.ToString).Border.Color = .Styles(C1.Win.C1FlexGrid.CellStyleEnum.Fixed).Border.Color
            .Styles(GridStyles.IconCol.ToString).BackColor = .Styles(C1.Win.C1FlexGrid.CellStyleEnum.Fixed).BackColor
            .Styles(GridStyles.IconCol.ToString).Border.Color = .Styles(C1.Win.C1FlexGrid.CellStyleEnum.Fixed).Border.Color

            .AutoSizeCols()
        End With
    End Sub

    ''' <summary>
    ''' Rebuilds the grid for the Tasks view with icon, name, target, status, queued, started,
    ''' completed, user and error columns, and switches to whole-row selection so the selected row
    ''' drives the cancel button. Unlike the other builders it leaves column sizing to the caller
    ''' after rows are loaded.
    ''' </summary>
    Private Sub InitialzeGrid4Tasks()
        With flxEntries
            .Cols.Count = .Cols.Fixed
            .Rows.Count = .Rows.Fixed

            'Status Icon
            Dim clsCol As C1.Win.C1FlexGrid.Column = .Cols.Add
            clsCol.Width = 20
            clsCol.AllowSorting = False
            clsCol.AllowDragging = False
            clsCol.AllowEditing = False
            clsCol.AllowResizing = False
            clsCol.Style = .Styles(GridStyles.IconCol.ToString)
            clsCol.Name = GridCols.StatusIcon.ToString

            'Name
            clsCol = .Cols.Add
            clsCol.Style = .Styles(GridStyles.LockedCol.ToString)
            clsCol.Caption = MainResources.GetString("ColName")
            clsCol.Name = GridCols.Name.ToString

            'Target
            clsCol = .Cols.Add
            clsCol.Style = .Styles(GridStyles.LockedCol.ToString)
            clsCol.Caption = MainResources.GetString("ColTarget")
            clsCol.Name = GridCols.Target.ToString

            'State
            clsCol = .Cols.Add
            clsCol.Style = .Styles(GridStyles.LockedCol.ToString)
            clsCol.Caption = MainResources.GetString("ColStatus")
            clsCol.Name = GridCols.Status.ToString

            'TimeQueued
            clsCol = .Cols.Add
            clsCol.Style = .Styles(GridStyles.LockedCol.ToString)
            clsCol.Caption = MainResources.GetString("ColQueued")
            clsCol.Name = GridCols.Queued.ToString
            ' The queued column stays in the grid for XenServer but is hidden, so SetTaskInGrid
            ' can still write to it by name.
            If m_clsVE.MyType = VirtualEnvironmentType.XenServer Then
                clsCol.Visible = False
            End If

            'TimeStart
            clsCol = .Cols.Add
            clsCol.Style = .Styles(GridStyles.LockedCol.ToString)
            clsCol.Caption = MainResources.GetString("ColStart")
            clsCol.Name = GridCols.Started.ToString

            'TimeComplete
            clsCol = .Cols.Add
            clsCol.Style = .Styles(GridStyles.LockedCol.ToString)
            clsCol.Caption = MainResources.GetString("ColComplete")
            clsCol.Name = GridCols.Complete.ToString

            'Username
            clsCol = .Cols.Add
            clsCol.Style = .Styles(GridStyles.LockedCol.ToString)
            clsCol.Caption = MainResources.GetString("ColInitiate")
            clsCol.Name = GridCols.Username.ToString

            'Description
            clsCol = .Cols.Add
            clsCol.Style = .Styles(GridStyles.LockedCol.ToString)
            clsCol.Caption = MainResources.GetString("ColErrorDescription")
            clsCol.Name = GridCols.ErrorDescription.ToString

            FlexGridHelper.SetFlexGridStyle(flxEntries)

            'Set Font (Change Fixed-Style 0 at the cell 0,0 an the fist row)
            .Styles(GridStyles.LockedCol.ToString).BackColor = .Styles(C1.Win.C1FlexGrid.CellStyleEnum.Fixed).BackColor
            .Styles(GridStyles.LockedCol.ToString).Border.Color = .Styles(C1.Win.C1FlexGrid.CellStyleEnum.Fixed).Border.Color
            .Styles(GridStyles.IconCol.ToString).BackColor = .Styles(C1.Win.C1FlexGrid.CellStyleEnum.Fixed).BackColor
            .Styles(GridStyles.IconCol.ToString).Border.Color = .Styles(C1.Win.C1FlexGrid.CellStyleEnum.Fixed).Border.Color

            'Editing
            .SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        End With
    End Sub

#End Region

#Region "Settings"

    ''' <summary>
    ''' Builds the query dictionary from the combos and prepares the grid for the chosen view; it
    ''' must run on the UI thread because it touches controls. It also sets m_intCurrent, which the
    ''' load loops and the progress handler read to pick the view. Every value is a string; enums
    ''' are written with format "d" as their number.
    ''' </summary>
    Private Function GetSearchOptions() As Dictionary(Of SearchOptions, String)
        Dim clsReturn As New Dictionary(Of SearchOptions, String)
        Dim clsNewTime As Date
        Dim bGridLayoutChanged As Boolean

        'Type
        Select Case cboTasksEventsAlarms.SelectedIndex
            ' An index outside 0 to 2 leaves m_intCurrent as it was after the previous call.
            Case 0
                m_intCurrent = SearchOptions.Tasks
            Case 1
                m_intCurrent = SearchOptions.Events
            Case 2
                m_intCurrent = SearchOptions.Alarms
        End Select

        'Type
        clsReturn.Add(SearchOptions.Type, m_clsItem.MyType.ToString("d"))
        ' The bound item's type, as a number, and its identifier tell the connector which object
        ' the query is about.
        clsReturn.Add(SearchOptions.Identifier, m_clsItem.Identifier)

        'Drilldown/Not
        If cboObject.SelectedIndex = 0 Then
            ' Index 0, the All entry, sends Drilldown True; index 1, the single-item entry, sends
            ' False.
            clsReturn.Add(SearchOptions.Drilldown, SearchOptions.True.ToString("d"))
        Else
            clsReturn.Add(SearchOptions.Drilldown, SearchOptions.False.ToString("d"))
        End If

        'Number
        Select Case cboNumber.SelectedIndex
            Case 1
                clsReturn.Add(SearchOptions.Number, SearchOptions.Number50.ToString("d"))
            Case 2
                clsReturn.Add(SearchOptions.Number, SearchOptions.Number200.ToString("d"))
            Case 3
                clsReturn.Add(SearchOptions.Number, SearchOptions.NumberInfinity.ToString("d"))
            Case Else
                ' Index 0 and any unexpected index fall back to 20 entries.
                clsReturn.Add(SearchOptions.Number, SearchOptions.Number20.ToString("d"))
        End Select

        'TimeSpawn
        Select Case cboTimeRange.SelectedIndex
            Case 1
                clsNewTime = Date.Now.AddHours(-3)
            Case 2
                clsNewTime = Date.Now.AddHours(-12)
            Case 3
                clsNewTime = Date.Now.AddHours(-24)
            Case 4
                clsNewTime = Date.Now.AddDays(-7)
            Case 5
                clsNewTime = Date.Now.AddDays(-28)
            Case Else
                ' Index 0 and any other index default to one hour back; for example index 4 gives
                ' a start seven days before now.
                clsNewTime = Date.Now.AddHours(-1)
        End Select

        ' Both bounds are sent as Windows file times in decimal. Date.Now is read separately for
        ' each bound, so the two come from slightly different instants. Example: time-range index
        ' 2 sends an end of now and a start twelve hours earlier.
        clsReturn.Add(SearchOptions.DateEnd, (Date.Now.ToFileTime.ToString("d")))
        clsReturn.Add(SearchOptions.DateStart, clsNewTime.ToFileTime.ToString("d"))

        'Adapt Grid for current seleceted Item
        If m_intHolded <> m_intCurrent Then
            ' m_intHolded names the layout currently built in the grid; when it differs, the
            ' outgoing layout is saved under its own key before the columns are rebuilt. After
            ' Initialize it is NotDefined, so the first call always builds columns and saves
            ' nothing.
            bGridLayoutChanged = True

            ' Save status
            Select Case m_intHolded
                Case SearchOptions.Tasks
                    FlexGridHelper.SaveFlexGridProperties(flxEntries, Factory.UserSettingTypes.VMwareTasksFlexGridLayout)

                Case SearchOptions.Events
                    FlexGridHelper.SaveFlexGridProperties(flxEntries, Factory.UserSettingTypes.VMwareEventsFlexGridLayout)

                Case SearchOptions.Alarms
                    FlexGridHelper.SaveFlexGridProperties(flxEntries, Factory.UserSettingTypes.VMwareAlarmsFlexGridLayout)
            End Select
        End If
        ' Rows are emptied on every call, so each load or refresh cycle starts from an empty grid
        ' even when the columns stay.
        flxEntries.Rows.Count = flxEntries.Rows.Fixed
        Select Case m_intCurrent
            Case SearchOptions.Tasks
                ' m_intHolded is not updated here; tsbRun_Click or the LoadingComplete progress
                ' step sets it after loading and then applies the stored layout.
                If bGridLayoutChanged Then InitialzeGrid4Tasks()
            Case SearchOptions.Events
                If bGridLayoutChanged Then InitialzeGrid4Events()
            Case SearchOptions.Alarms
                If bGridLayoutChanged Then InitialzeGrid4Alarms()
        End Select

        Return clsReturn
    End Function

    ''' <summary>
    ''' Called when the control is closed: it raises m_bClosing so pending worker callbacks leave
    ''' the UI alone, asks the worker to stop, saves the visible grid layout and stores the four
    ''' combo indexes under this environment type's key.
    ''' </summary>
    Friend Sub SaveSettings()
        'Stop Backgroundworker
        m_bClosing = True
        If Not m_bgw Is Nothing Then
            ' CancelAsync only sets a flag; DoWork notices it at its next check, so the worker may
            ' still be sleeping or fetching when this returns.
            If m_bgw.IsBusy Then m_bgw.CancelAsync()
        End If

        'Save GridSettings
        Select Case m_intHolded
            Case SearchOptions.Tasks
                FlexGridHelper.SaveFlexGridProperties(flxEntries, Factory.UserSettingTypes.VMwareTasksFlexGridLayout)

            Case SearchOptions.Events
                FlexGridHelper.SaveFlexGridProperties(flxEntries, Factory.UserSettingTypes.VMwareEventsFlexGridLayout)

            Case SearchOptions.Alarms
                FlexGridHelper.SaveFlexGridProperties(flxEntries, Factory.UserSettingTypes.VMwareAlarmsFlexGridLayout)
        End Select

        Dim clsSaveSettings As New Factory.UserSetting
        clsSaveSettings.UserSetting1 = cboNumber.SelectedIndex
        clsSaveSettings.UserSetting2 = cboObject.SelectedIndex
        clsSaveSettings.UserSetting3 = cboTasksEventsAlarms.SelectedIndex
        ' Stored as a string, which Initialize converts back with Convert.ToInt32.
        clsSaveSettings.UserSetting4 = cboTimeRange.SelectedIndex.ToString("d")

        vCCCommonLib.Database.UserSettingsDb.SaveUserSettings(vCCUser.GetUserIdentity.FullName, GetUserSettingID, clsSaveSettings)
    End Sub

#End Region

#Region "Detail Functions"

    ''' <summary>
    ''' Appends one alarm row; the time is written only for years after 1950, which leaves an unset
    ''' Date (year 1) blank, and the icon cell always shows the alarm image.
    ''' </summary>
    Private Sub SetAlarmInGrid(ByVal AlarmItem As VEAlarm)
        With flxEntries
            Dim clsRow As C1.Win.C1FlexGrid.Row = .Rows.Add
            Dim clsCellRange As C1.Win.C1FlexGrid.CellRange

            .Item(clsRow.Index, GridCols.Name.ToString) = AlarmItem.AlarmName
            If AlarmItem.AlarmTime.Year > 1950 Then
                .Item(clsRow.Index, GridCols.Time.ToString) = AlarmItem.AlarmTime.ToString("G")
            End If
            .Item(clsRow.Index, GridCols.Description.ToString) = AlarmItem.AlarmDescription
            .Item(clsRow.Index, GridCols.Target.ToString) = AlarmItem.Target

            ' The icon column is located by its name, then the image is set on that single cell.
            clsCellRange = .GetCellRange(clsRow.Index, .Cols.Item(GridCols.StatusIcon.ToString).Index)
            clsCellRange.Image = m_imgAlarm

        End With
    End Sub

    ''' <summary>
    ''' Appends one event row with description, time, user, target and task text plus the event
    ''' icon; the same 1950 check keeps unset times blank.
    ''' </summary>
    Private Sub SetEventInGrid(ByVal EventObject As VEEvent)
        With flxEntries
            Dim clsRow As C1.Win.C1FlexGrid.Row = .Rows.Add
            Dim clsCellRange As C1.Win.C1FlexGrid.CellRange

            .Item(clsRow.Index, GridCols.Description.ToString) = EventObject.EventDescription
            If EventObject.EventTime.Year > 1950 Then
                .Item(clsRow.Index, GridCols.Time.ToString) = EventObject.EventTime.ToString("G")
            End If
            .Item(clsRow.Index, GridCols.Username.ToString) = EventObject.Username
            .Item(clsRow.Index, GridCols.Target.ToString) = EventObject.Target
            .Item(clsRow.Index, GridCols.Task.ToString) = EventObject.TaskDescription

            clsCellRange = .GetCellRange(clsRow.Index, .Cols.Item(GridCols.StatusIcon.ToString).Index)
            clsCellRange.Image = m_imgEvent

        End With
    End Sub

    ''' <summary>
    ''' Binds the control to a connector, environment and structure item, rebuilds the scope combo's
    ''' second entry for the item type, and then loads through tsbRun. UILocked is kept for the
    ''' cancel button. m_IsInitialized is held False during the rebuild so clearing and refilling
    ''' cboObject cannot start a load early; the Finally restores it whatever happens, and only then
    ''' does the single load run.
    ''' </summary>
    Friend Sub SetItemParameter(ByVal VMEnvironmentClass As VEConnector, ByVal CurrentEnvironment As VirtualEnvironment, ByVal Item As VEStructureItem, ByVal UILocked As Boolean)
        Dim strTextBuffer As String = String.Empty
        Try
            Dim intBuffer As Integer
            m_IsInitialized = False
            m_UILocked = UILocked
            ' Clearing the closing flag lets progress callbacks update the UI again after an
            ' earlier SaveSettings.
            m_bClosing = False

            'Store local Items
            VMEnvironment = VMEnvironmentClass
            m_intMyVEType = VMEnvironmentClass.MyType
            m_clsItem = Item
            m_clsEnv = CurrentEnvironment

            ' Emptying the rows at once keeps the previous item's entries from showing while the
            ' new item loads.
            flxEntries.Rows.Count = flxEntries.Rows.Fixed

            'Name of Object
            Select Case Item.MyType
                Case VEStructureTypes.Templates, VEStructureTypes.Templates_VirtualMachines
                    strTextBuffer = MainResources.GetString("VMsTemplates")
                Case VEStructureTypes.VirtualEnvironment
                    strTextBuffer = String.Format(MainResources.GetString("EnvironmentLabel"), VMEnvironmentClass.MyType.ToString)
                Case VEStructureTypes.Datacenter
                    strTextBuffer = MainResources.GetString("DatacenterLabel")
                Case VEStructureTypes.Cluster, VEStructureTypes.ResourcePool
                    strTextBuffer = MainResources.GetString("ClusterComputeResourceLabel")
                Case VEStructureTypes.Host
                    strTextBuffer = MainResources.GetString("HostLabel")
                Case VEStructureTypes.Folder
                    strTextBuffer = MainResources.GetString("FolderLabel")
            End Select

            'Set Combo-Boxes
            With cboObject
                intBuffer = .SelectedIndex
                .Items.Clear()
                .Items.Add(MainResources.GetString("All"))
                ' Every & and colon is removed from the label text before it is inserted; for
                ' example a text "&Host:" would become "Host".
                .Items.Add(String.Format(MainResources.GetString("OnlyItem"), strTextBuffer.Replace("&", String.Empty).Replace(":", String.Empty)))
                ' A previous choice of the single-item entry survives the rebuild; -1 or 0 both
                ' become All.
                If intBuffer > 0 Then
                    .SelectedIndex = intBuffer

                Else
                    .SelectedIndex = 0
                End If
            End With
        Finally
            m_IsInitialized = True
        End Try

        tsbRun.PerformClick()
    End Sub

    ''' <summary>
    ''' Writes a task into a grid row and stores the result of TaskItem.Copy in the row's UserData
    ''' for the cancel button. A RowIndex below the fixed rows, such as the 0 the loaders pass,
    ''' appends a new row; a data-row index overwrites that row in place, which tsbCancelTask_Click
    ''' relies on.
    ''' </summary>
    Private Sub SetTaskInGrid(ByVal TaskItem As TaskItemComplete, ByVal RowIndex As Integer)
        Dim clsCellRange As C1.Win.C1FlexGrid.CellRange
        With flxEntries
            If RowIndex < .Rows.Fixed Then
                RowIndex = .Rows.Add.Index
            End If

            .Item(RowIndex, GridCols.Name.ToString) = TaskItem.TaskDescription
            If TaskItem.EndTime.Year > 1950 Then
                .Item(RowIndex, GridCols.Complete.ToString) = TaskItem.EndTime.ToString("G")
            End If
            If TaskItem.StartTime.Year > 1950 Then
                .Item(RowIndex, GridCols.Started.ToString) = TaskItem.StartTime.ToString("G")
            End If
            ' Unlike the start and end times, the queued time is written without the 1950 check.
            .Item(RowIndex, GridCols.Queued.ToString) = TaskItem.QueuedTime.ToString("G")
            ' Running tasks show their progress after the state text; for example state text
            ' "Running" with Progress 40 gives "Running 40%".
            If TaskItem.State = TaskStatus.Running Then
                .Item(RowIndex, GridCols.Status.ToString) = TaskItem.StateDescription & " " & CStr(TaskItem.Progress) & "%"
            Else
                .Item(RowIndex, GridCols.Status.ToString) = TaskItem.StateDescription
            End If
            .Item(RowIndex, GridCols.Username.ToString) = TaskItem.ReasonUsername
            .Item(RowIndex, GridCols.Target.ToString) = TaskItem.EntityName
            .Item(RowIndex, GridCols.ErrorDescription.ToString) = TaskItem.ErrorMessage
            .Rows(RowIndex).UserData = TaskItem.Copy

            'Icon
            clsCellRange = .GetCellRange(RowIndex, .Cols.Item(GridCols.StatusIcon.ToString).Index)
            ' Canceled and Error share the error icon; a state not listed keeps whatever image the
            ' cell already had.
            Select Case TaskItem.State
                Case TaskStatus.Pending
                    clsCellRange.Image = m_imgQueued
                Case TaskStatus.Running
                    clsCellRange.Image = m_imgRunning
                Case TaskStatus.Canceled, TaskStatus.Error
                    clsCellRange.Image = m_imgError
                Case TaskStatus.Complete
                    clsCellRange.Image = m_imgSuccess
            End Select

        End With
    End Sub

    ''' <summary>
    ''' Alarms (index 2) disable the count, scope and time-range combos, the other views enable
    ''' them; any view change then reloads through tsbRun.
    ''' </summary>
    Private Sub cboTasksEventsAlarms_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTasksEventsAlarms.SelectedIndexChanged
        'Enable or disable the Elements for a new Search
        If cboTasksEventsAlarms.SelectedIndex = 2 Then
            cboNumber.Enabled = False
            cboObject.Enabled = False
            cboTimeRange.Enabled = False
        Else
            cboNumber.Enabled = True
            cboObject.Enabled = True
            cboTimeRange.Enabled = True
        End If
        tsbRun.PerformClick()
    End Sub

    ''' <summary>
    ''' Enables the cancel button only when Tasks is the view, m_UILocked is True, the new top row
    ''' is a data row with a stored task, and that task is Running; every other path falls through
    ''' to disabling it.
    ''' </summary>
    Private Sub flxEntries_AfterRowColChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles flxEntries.AfterRowColChange
        If m_intCurrent = SearchOptions.Tasks Then
            If (m_UILocked) Then
                If e.NewRange.TopRow >= flxEntries.Rows.Fixed Then
                    If Not flxEntries.Rows(e.NewRange.TopRow).UserData Is Nothing Then
                        tsbCancelTask.Enabled = CType(flxEntries.Rows(e.NewRange.TopRow).UserData, TaskItemComplete).State = TaskStatus.Running
                        Exit Sub
                    End If
                End If
            End If
            tsbCancelTask.Enabled = False
        Else
            tsbCancelTask.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Checking starts the repeating background load and disables manual Run; the current UI
    ''' culture is passed so the worker thread can adopt it. Unchecking only requests cancellation
    ''' and re-enables Run. RunWorkerCompleted also unchecks this button, which re-enters here with
    ''' the worker already stopped.
    ''' </summary>
    Private Sub tsbAutoRefresh_CheckStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tsbAutoRefresh.CheckStateChanged
        If tsbAutoRefresh.Checked Then
            tsbRun.Enabled = False
            If m_bgw Is Nothing Then
                m_bgw = New BackgroundWorker
            End If
            With m_bgw
                .WorkerReportsProgress = True
                .WorkerSupportsCancellation = True
                ' While a previous run is still winding down after a cancel, IsBusy is True and no
                ' new run starts.
                If Not m_bgw.IsBusy Then .RunWorkerAsync(Thread.CurrentThread.CurrentUICulture)
            End With
        Else
            'Stop Backgroundworker
            If Not m_bgw Is Nothing Then
                If m_bgw.IsBusy Then m_bgw.CancelAsync()
            End If
            tsbRun.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Cancels the task stored in the current row through the connector. On Success the stored task
    ''' is set to the Error state and its row is rewritten in place, which shows the error icon; a
    ''' permission failure is shown and logged; any other result changes nothing on screen.
    ''' </summary>
    Private Sub tsbCancelTask_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsbCancelTask.Click
        Dim objResult As VEFunctionsResult
        If Not flxEntries.Rows(flxEntries.Row).UserData Is Nothing Then
            objResult = VMEnvironment.CancelTask(CType(flxEntries.Rows(flxEntries.Row).UserData, TaskItemComplete).TaskIdentifier, m_clsItem)

            'Result
            Select Case objResult
                Case VEFunctionsResult.Success
                    'Success
                    CType(flxEntries.Rows(flxEntries.Row).UserData, TaskItemComplete).State = TaskStatus.Error
                    SetTaskInGrid(CType(flxEntries.Rows(flxEntries.Row).UserData, TaskItemComplete), flxEntries.Row)
                    tsbCancelTask.Enabled = False
                Case VEFunctionsResult.LackOfPermissions
                    'No Permissions
                    MessageBox.Show(MainResources.GetString("ErrorPermissionFailed"), ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Handling_Error), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ExceptionHandler.vCCException.LogError(ExceptionHandler.vCCExceptionType.Error, GetExceptionSource, MainResources.GetString("ErrorCancelTask"), MainResources.GetString("ErrorPermissionFailed"), False)
            End Select

        End If
    End Sub

    ''' <summary>
    ''' Manual single load on the UI thread, doing nothing until m_IsInitialized is True. It gathers
    ''' options (which also clears rows and may rebuild columns), fills the grid for m_intCurrent,
    ''' then sizes columns and applies the saved layout. Any exception left after the retries is
    ''' logged, and the Finally always restores the cursor and redrawing.
    ''' </summary>
    Private Sub tsbRun_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbRun.Click
        Try
            Dim bResult As Boolean
            Dim intTry As Integer

            If m_IsInitialized Then

                Me.Cursor = Cursors.WaitCursor
                ' Redraw is off while rows are added so the grid paints once at the end.
                flxEntries.Redraw = False

                'Get and Set SearchOptions
                Dim clsOptions As Dictionary(Of SearchOptions, String) = GetSearchOptions()

                'Load Events
                intTry = 1
                ' Retries on SOAP faults: after a fault on try 1 or 2 it waits two seconds and
                ' goes again; a fault on try 3 is rethrown to the outer Catch and logged. Other
                ' exceptions are not retried.
                Do
                    Try
                        Select Case m_intCurrent
                            Case SearchOptions.Tasks
                                For Each clsTask As TaskItemComplete In VMEnvironment.GetTasks(clsOptions).Values
                                    SetTaskInGrid(clsTask, 0)
                                Next

                            Case SearchOptions.Events
                                For Each clsEvent As VEEvent In VMEnvironment.GetEvents(clsOptions).Values
                                    SetEventInGrid(clsEvent)
                                Next

                            Case SearchOptions.Alarms
                                For Each clsAlarm As VEAlarm In VMEnvironment.GetAlerts(clsOptions).Values
                                    SetAlarmInGrid(clsAlarm)
                                Next
                        End Select
                        bResult = True
                    Catch ex As System.Web.Services.Protocols.SoapException
                        If intTry < 3 Then
                            intTry += 1
                            Thread.Sleep(2000)
                        Else
                            Throw
                        End If
                    End Try
                Loop Until bResult

                'Size Cols
                If m_intHolded <> m_intCurrent OrElse True Then
                    ' The OrElse True above makes this block run after every manual load, so
                    ' columns are resized and the stored layout reapplied each time, while the
                    ' progress handler does so only on a view change.
                    m_intHolded = m_intCurrent
                    If m_intHolded = SearchOptions.Tasks Then
                        flxEntries.AutoSizeCols()
                        FlexGridHelper.CustomizeFlexGridWithProperties(flxEntries, Factory.UserSettingTypes.VMwareTasksFlexGridLayout)
                    ElseIf m_intHolded = SearchOptions.Alarms Then
                        flxEntries.AutoSizeCols()
                        FlexGridHelper.CustomizeFlexGridWithProperties(flxEntries, Factory.UserSettingTypes.VMwareAlarmsFlexGridLayout)
                    ElseIf m_intHolded = SearchOptions.Events Then
                        With flxEntries
                            .AutoSizeCols()
                        End With
                        FlexGridHelper.CustomizeFlexGridWithProperties(flxEntries, Factory.UserSettingTypes.VMwareEventsFlexGridLayout)
                    End If
                End If
                ' Row 0 first, then the first data row when any exist, so an empty grid keeps the
                ' selection on the header row.
                flxEntries.Row = 0
                If flxEntries.Rows.Count > flxEntries.Rows.Fixed Then flxEntries.Row = flxEntries.Rows.Fixed
            End If

        Catch ex As Exception
            ExceptionHandler.vCCException.LogError(ExceptionHandler.vCCExceptionType.Error, ex, GetExceptionSource, MainResources.GetString("ErrorFindTaskEvents"), True)
        Finally
            Me.Cursor = Cursors.Default
            flxEntries.Redraw = True
        End Try
    End Sub

#Region "BackgroundWorker"

    ''' <summary>
    ''' Auto-refresh loop on the worker thread. Each cycle checks for cancellation, connects the
    ''' environment, fetches options on the UI thread, fetches items and reports each one so
    ''' ProgressChanged adds it to the grid on the UI thread, then reports completion and sleeps 30
    ''' seconds. It leaves through an Exit Sub, since e.Cancel is set only just before one, or
    ''' through the Catch, which logs the error.
    ''' </summary>
    Private Sub m_bgw_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles m_bgw.DoWork
        Dim clsGetCurrentSearchOptions As New GetCurrentSearchOptions(AddressOf GetSearchOptions)

        Try
            'Set Culture
            Thread.CurrentThread.CurrentUICulture = CType(e.Argument, CultureInfo)

            'Start Progressbar
            Do

                'Check Status
                If m_bgw.CancellationPending Then
                    m_bgw.ReportProgress(ProgressValues.Cancel)
                    e.Cancel = True
                    Exit Sub
                Else
                    'Step Started
                    m_bgw.ReportProgress(ProgressValues.Running)
                End If

                'Connect Datacenter
                VMEnvironment.ConnectEnvironment(m_clsEnv)

                'Get given SearchOptions
                Dim dicSearchOptions As Dictionary(Of SearchOptions, String) = Nothing
                Try
                    ' Invoke runs GetSearchOptions on the UI thread and waits for it, so the grid
                    ' rows are cleared there before this cycle's items arrive. It throws
                    ' InvalidOperationException when the control has no window handle, for example
                    ' after it was closed; the worker then stops without logging.
                    dicSearchOptions = CType(Me.Invoke(clsGetCurrentSearchOptions), Dictionary(Of SearchOptions, String))
                Catch ex As System.InvalidOperationException
                    'Suppress the Error, CurrentUICulture will be not set
                    e.Cancel = True
                    Exit Sub
                End Try

                ' m_intCurrent was just set by GetSearchOptions on the UI thread and is read here
                ' on the worker thread. Tasks and alarms report their count first so the progress
                ' bar gets its maximum before the items follow.
                If m_intCurrent = SearchOptions.Tasks Then
                    'Load Tasks
                    Dim srtList As SortedList(Of Integer, TaskItemComplete) = VMEnvironment.GetTasks(dicSearchOptions)

                    'Load Tasks
                    m_bgw.ReportProgress(ProgressValues.LoadingMainStarted, srtList.Count)

                    'Step Progressbar
                    For Each item As TaskItemComplete In srtList.Values

                        'Step Performed
                        m_bgw.ReportProgress(ProgressValues.StepPerformed, item)

                        'Cancel Worker on Error
                        If m_bgw.CancellationPending Then
                            m_bgw.ReportProgress(ProgressValues.Cancel)
                            e.Cancel = True
                            Exit Sub
                        End If
                    Next
                ElseIf m_intCurrent = SearchOptions.Alarms Then
                    'Load Alarms
                    Dim srtList As SortedList(Of Integer, VEAlarm) = VMEnvironment.GetAlerts(dicSearchOptions)

                    'Load Alarms
                    m_bgw.ReportProgress(ProgressValues.LoadingMainStarted, srtList.Count)

                    'Step Progressbar
                    For Each item As VEAlarm In srtList.Values

                        'Step Performed
                        m_bgw.ReportProgress(ProgressValues.StepPerformed, item)

                        'Cancel Worker on Error
                        If m_bgw.CancellationPending Then
                            m_bgw.ReportProgress(ProgressValues.Cancel)
                            e.Cancel = True
                            Exit Sub
                        End If
                    Next
                ElseIf m_intCurrent = SearchOptions.Events Then
                    ' Events report no count first, so the progress strip and the Redraw switch of
                    ' LoadingMainStarted are not applied for this view; items go straight to the
                    ' grid.
                    For Each item As VEEvent In VMEnvironment.GetEvents(dicSearchOptions).Values

                        'Laden und anzeigen
                        m_bgw.ReportProgress(ProgressValues.StepPerformed, item)

                        'Cancel Worker on Error
                        If m_bgw.CancellationPending Then
                            m_bgw.ReportProgress(ProgressValues.Cancel)
                            e.Cancel = True
                            Exit Sub
                        End If
                    Next
                End If

                'Stop Progressbar
                m_bgw.ReportProgress(ProgressValues.LoadingComplete)
                ' A cancel requested during this pause is seen only at the next loop start, up to
                ' 30 seconds later.
                Thread.Sleep(30000)
            Loop Until e.Cancel
        Catch ex As Exception
            ' Errors end the worker after logging; RunWorkerCompleted then unchecks auto refresh.
            ExceptionHandler.vCCException.LogError(ExceptionHandler.vCCExceptionType.Error, ex, GetExceptionSource, MainResources.GetString("ErrorFindTaskEvents"), True)
            e.Cancel = True
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the UI thread and applies worker reports by the ProgressValues code in
    ''' ProgressPercentage, with the count or item in UserState. Exceptions from the progress bar
    ''' are caught into errProgress so the item rows are still added.
    ''' </summary>
    Private Sub m_bgw_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles m_bgw.ProgressChanged
        Dim errProgress As Exception

        Select Case CType(e.ProgressPercentage, ProgressValues)
            Case ProgressValues.Running
                Me.Cursor = Cursors.WaitCursor
            Case ProgressValues.LoadingMainStarted
                flxEntries.Redraw = False
                panBottom.Visible = True
                tspBottom.Visible = True
                Try
                    ' Value is reset before Maximum is set, then Maximum takes the item count sent
                    ' with LoadingMainStarted.
                    tpbLoader.Value = 0
                    tpbLoader.Maximum = Convert.ToInt32(e.UserState)
                Catch ex As Exception
                    errProgress = ex
                End Try
            Case ProgressValues.StepPerformed
                Try
                    tpbLoader.PerformStep()
                Catch ex As Exception
                    errProgress = ex
                End Try
                'Add Items
                Select Case m_intCurrent
                    Case SearchOptions.Tasks
                        ' Row index 0 makes SetTaskInGrid append a new row for each reported task.
                        SetTaskInGrid(CType(e.UserState, TaskItemComplete), 0)
                    Case SearchOptions.Events
                        SetEventInGrid(CType(e.UserState, VEEvent))
                    Case SearchOptions.Alarms
                        SetAlarmInGrid(CType(e.UserState, VEAlarm))
                End Select
            ' Ends a cycle: on a view change it sizes columns and applies the stored layout, then
            ' hides the progress strip, selects the first data row and redraws. Skipped once
            ' SaveSettings has set m_bClosing.
            Case ProgressValues.LoadingComplete, 200 'ProgressValues.Cancel
                If Not m_bClosing Then
                    'Set Cols
                    If m_intHolded <> m_intCurrent Then
                        ' Set status
                        m_intHolded = m_intCurrent

                        If m_intHolded = SearchOptions.Tasks Then
                            flxEntries.AutoSizeCols()
                            FlexGridHelper.CustomizeFlexGridWithProperties(flxEntries, Factory.UserSettingTypes.VMwareTasksFlexGridLayout)
                        ElseIf m_intHolded = SearchOptions.Alarms Then
                            flxEntries.AutoSizeCols()
                            FlexGridHelper.CustomizeFlexGridWithProperties(flxEntries, Factory.UserSettingTypes.VMwareAlarmsFlexGridLayout)
                        ElseIf m_intHolded = SearchOptions.Events Then
                            With flxEntries
                                .AutoSizeCols()
                                ' Events widen the target column to at least 350 pixels after
                                ' autosizing and before the stored layout is applied.
                                If .Cols.Item(GridCols.Target.ToString).Width < 350 Then .Cols.Item(GridCols.Target.ToString).Width = 350
                            End With
                            FlexGridHelper.CustomizeFlexGridWithProperties(flxEntries, Factory.UserSettingTypes.VMwareEventsFlexGridLayout)
                        End If
                    End If

                    panBottom.Visible = False
                    tspBottom.Visible = False
                    Try
                        tpbLoader.Value = 0
                    Catch ex As Exception
                        errProgress = ex
                    End Try
                    flxEntries.Row = 0
                    If flxEntries.Rows.Count > flxEntries.Rows.Fixed Then flxEntries.Row = flxEntries.Rows.Fixed
                    flxEntries.Redraw = True
                    Me.Cursor = Cursors.Default
                End If
        End Select

    End Sub

    ''' <summary>
    ''' After the worker ends for any reason, unchecking auto refresh re-enables Run through the
    ''' CheckStateChanged handler, and the progress strip, redraw and cursor are reset. Skipped when
    ''' closing, so the control is left as SaveSettings put it.
    ''' </summary>
    Private Sub m_bgw_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles m_bgw.RunWorkerCompleted
        If Not m_bClosing Then
            'Empty Grid
            tsbAutoRefresh.Checked = False
            panBottom.Visible = False
            tspBottom.Visible = False
            tpbLoader.Value = 0
            flxEntries.Redraw = True
            Me.Cursor = Cursors.Default
        End If
    End Sub

#End Region

#End Region

#End Region

#Region "Handles"

    ''' <summary>
    ''' Each filter change reloads at once through tsbRun; during Initialize and SetItemParameter
    ''' the m_IsInitialized gate makes these calls return without loading.
    ''' </summary>
    Private Sub cboObject_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboObject.SelectedIndexChanged
        tsbRun.PerformClick()
    End Sub

    Private Sub cboTimeRange_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTimeRange.SelectedIndexChanged
        tsbRun.PerformClick()
    End Sub

    Private Sub cboNumber_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboNumber.SelectedIndexChanged
        tsbRun.PerformClick()
    End Sub

#End Region

End Class
End Namespace
