' Sets up the toolbar, bottom toolbar and context menu passed in for working with virtual
' machines. Each main toolbar button gets its text and a 16-pixel icon from resources, and the
' matching context-menu item copies them. Entries are then hidden in three passes: functions the
' current environment lists as unsupported, power operations for users without the operator
' function, and create, assign and structural operations for users without the administrator
' function. HandleClicks then wires every tsb/tsm item, nested drop-downs included, to its click
' handler by name, using the fields set at the start of InitializeToolstripContextMenu.
Option Strict On
Option Explicit On

Imports System.Threading
Imports prileno.vVE.CommonBase.VirtualEnvironmentTypes
Imports prileno.vCCCommonLib
Imports prileno.vCCCommonLib.User
Imports prileno.vCCCommonLib.Factory.Security
Imports prileno.vCCAPI
Imports prileno.vCCAPI.Resources
Imports prileno.vCCAPI.User

Namespace Controls
Partial Class CommonUIFunctions
    Implements IDisposable

    ''' <summary>
    ''' Call this once for a given set of controls. A second call would run HandleClicks again, and
    ''' AddHandler would attach every handler a second time, so each click would fire twice. Items
    ''' are found by their designer names. ToolStripItemCollection returns Nothing for a name it
    ''' lacks, so using a property of a missing item throws NullReferenceException unless the lookup
    ''' is guarded.
    ''' </summary>
    Friend Sub InitializeToolstripContextMenu(ByVal ToolStrip2Init As ToolStrip, ByVal BottomToolStrip As ToolStrip, ByVal ConMenu As ContextMenuStrip)
        ' These three fields are what HandleClicks walks later, so they must be assigned before it
        ' runs at the end of this method.
        m_objToolbar = ToolStrip2Init
        m_objBottomToolbar = BottomToolStrip
        ' CType throws InvalidCastException if the item named tpbLoader exists but is not a
        ' progress bar. If no such item exists, the field is Nothing.
        m_objProgress = CType(BottomToolStrip.Items("tpbLoader"), ToolStripProgressBar)
        m_objContextMenu = ConMenu

        ' The toolbar's Actions drop-down and the context menu's Actions submenu mirror each
        ' other, using tsb/tsm names with the same suffix. Each block below sets the toolbar entry
        ' first and copies its Image and Text to the context-menu twin.
        Dim tsbAktionen As ToolStripDropDownButton = CType(ToolStrip2Init.Items("tsbAktionen"), ToolStripDropDownButton)

        Dim tsmAktionen As ToolStripMenuItem = CType(ConMenu.Items("tsmAktionen"), ToolStripMenuItem)

        ' Operations in the Toolstrips
        ' ----------------------------
        With tsbAktionen
            .Text = MainResources.GetString("Operation")
            .Image = ModuleAccess.ModuleAccessor.GetImageFromDll("vVEResources.dll", "prileno.vVEResources.operation.ico", 16)
            ' The context-menu submenu takes the toolbar button's values directly, so both always
            ' show the same text and icon.
            ConMenu.Items("tsmAktionen").Image = .Image
            ConMenu.Items("tsmAktionen").Text = .Text

            ' Guest Reboot
            .DropDownItems("tsbGuestReboot").Image = ModuleAccess.ModuleAccessor.GetImageFromDll("vVEResources.dll", "prileno.vVEResources.guestreboot.ico", 16)
            .DropDownItems("tsbGuestReboot").Text = MainResources.GetString("GuestReboot")
            tsmAktionen.DropDownItems("tsmGuestReboot").Image = .DropDownItems("tsbGuestReboot").Image
            tsmAktionen.DropDownItems("tsmGuestReboot").Text = .DropDownItems("tsbGuestReboot").Text
            ' Guest reboot depends on the power on/off capability, not on a function of its own,
            ' so an environment without that capability hides it in both menus.
            If VMEnvironment.NotSupportedVEFunctions.Contains(VEFunctions.PowerOnOffGuestSystem) Then
                tsmAktionen.DropDownItems("tsmGuestReboot").Visible = False
                .DropDownItems("tsbGuestReboot").Visible = False
            End If

            ' Guest Shutdown
            .DropDownItems("tsbGuestShutdown").Image = ModuleAccess.ModuleAccessor.GetImageFromDll("vVEResources.dll", "prileno.vVEResources.guestshutdown.ico", 16)
            .DropDownItems("tsbGuestShutdown").Text = MainResources.GetString("GuestShutdown")
            tsmAktionen.DropDownItems("tsmGuestShutdown").Image = .DropDownItems("tsbGuestShutdown").Image
            tsmAktionen.DropDownItems("tsmGuestShutdown").Text = .DropDownItems("tsbGuestShutdown").Text

            ' Delete
            .DropDownItems("tsbDelete").Image = ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.Delete)
            ' The standard strings can carry an ampersand that WinForms reads as an access-key
            ' marker. Removing it shows the plain word, so "&Delete" becomes "Delete".
            .DropDownItems("tsbDelete").Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Delete).Replace("&", String.Empty)
            tsmAktionen.DropDownItems("tsmDelete").Image = .DropDownItems("tsbDelete").Image
            tsmAktionen.DropDownItems("tsmDelete").Text = .DropDownItems("tsbDelete").Text

            ' Repair
            .DropDownItems("tsbRepairVM").Image = ModuleAccess.ModuleAccessor.GetImageFromDll("vVEResources.dll", "prileno.vVEResources.repair.ico", 16)
            .DropDownItems("tsbRepairVM").Text = MainResources.GetString("RepairVM")
            tsmAktionen.DropDownItems("tsmRepairVM").Image = .DropDownItems("tsbRepairVM").Image
            tsmAktionen.DropDownItems("tsmRepairVM").Text = .DropDownItems("tsbRepairVM").Text
            If VMEnvironment.NotSupportedVEFunctions.Contains(VEFunctions.Repair) Then
                tsmAktionen.DropDownItems("tsmRepairVM").Visible = False
                .DropDownItems("tsbRepairVM").Visible = False
            End If

            ' Load Details
            .DropDownItems("tsbLoadDetails").Image = ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.LoadDetails)
            .DropDownItems("tsbLoadDetails").Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.LoadDetails).Replace("&", String.Empty)
            tsmAktionen.DropDownItems("tsmLoadDetails").Image = .DropDownItems("tsbLoadDetails").Image
            tsmAktionen.DropDownItems("tsmLoadDetails").Text = .DropDownItems("tsbLoadDetails").Text

            ' ConvertInTemplate
            .DropDownItems("tsbConvertInTemplate").Image = ModuleAccess.ModuleAccessor.GetImageFromDll("vVEResources.dll", "prileno.vVEResources.convertintemplate.ico", 16)
            .DropDownItems("tsbConvertInTemplate").Text = MainResources.GetString("ConvertVMInTemplate")
            tsmAktionen.DropDownItems("tsmConvertInTemplate").Image = .DropDownItems("tsbConvertInTemplate").Image
            tsmAktionen.DropDownItems("tsmConvertInTemplate").Text = .DropDownItems("tsbConvertInTemplate").Text
            If VMEnvironment.NotSupportedVEFunctions.Contains(VEFunctions.ConvertInTemplate) Then
                tsmAktionen.DropDownItems("tsmConvertInTemplate").Visible = False
                .DropDownItems("tsbConvertInTemplate").Visible = False
            End If

            ' ConvertInVM
            .DropDownItems("tsbConvertInVM").Image = ModuleAccess.ModuleAccessor.GetImageFromDll("vVEResources.dll", "prileno.vVEResources.convertinvm.ico", 16)
            .DropDownItems("tsbConvertInVM").Text = MainResources.GetString("ConvertTemplateInVM")
            tsmAktionen.DropDownItems("tsmConvertInVM").Image = .DropDownItems("tsbConvertInVM").Image
            tsmAktionen.DropDownItems("tsmConvertInVM").Text = .DropDownItems("tsbConvertInVM").Text
            ' Converting to a VM is also hidden whenever StructureItem4ConvertInVM is a Document,
            ' even if the environment supports it.
            If StructureItem4ConvertInVM.MyType = VEStructureTypes.Document OrElse VMEnvironment.NotSupportedVEFunctions.Contains(VEFunctions.ConvertInVM) Then
                .DropDownItems("tsbConvertInVM").Visible = False
                tsmAktionen.DropDownItems("tsmConvertInVM").Visible = False
            End If
            ' The separator is hidden only when both conversion functions are unsupported. If just
            ' one of them is unsupported, the other item still needs it.
            If VMEnvironment.NotSupportedVEFunctions.Contains(VEFunctions.ConvertInTemplate) AndAlso VMEnvironment.NotSupportedVEFunctions.Contains(VEFunctions.ConvertInVM) Then
                .DropDownItems("tssVier").Visible = False
                tsmAktionen.DropDownItems("tssTre").Visible = False
            End If

            ' Clone
            .DropDownItems("tsbClone").Text = MainResources.GetString("CloneVM")
            .DropDownItems("tsbClone").Image = ModuleAccess.ModuleAccessor.GetImageFromDll("vVEResources.dll", "prileno.vVEResources.clonevm.ico", 16)
            tsmAktionen.DropDownItems("tsmClone").Image = .DropDownItems("tsbClone").Image
            tsmAktionen.DropDownItems("tsmClone").Text = .DropDownItems("tsbClone").Text
            ' Clone and CloneToTemplate are hidden separately. Their shared separators (tssNeun,
            ' tssNove) are dropped at 117 only when both are unsupported.
            If VMEnvironment.NotSupportedVEFunctions.Contains(VEFunctions.Clone) Then
                tsmAktionen.DropDownItems("tsmClone").Visible = False
                .DropDownItems("tsbClone").Visible = False
            End If

            ' CloneToTemplate
            .DropDownItems("tsbCloneToTemplate").Text = MainResources.GetString("CloneVMToTemplate")
            .DropDownItems("tsbCloneToTemplate").Image = ModuleAccess.ModuleAccessor.GetImageFromDll("vVEResources.dll", "prileno.vVEResources.clonetotemplate.ico", 16)
            tsmAktionen.DropDownItems("tsmCloneToTemplate").Image = .DropDownItems("tsbCloneToTemplate").Image
            tsmAktionen.DropDownItems("tsmCloneToTemplate").Text = .DropDownItems("tsbCloneToTemplate").Text
            If VMEnvironment.NotSupportedVEFunctions.Contains(VEFunctions.CloneToTemplate) Then
                tsmAktionen.DropDownItems("tsmCloneToTemplate").Visible = False
                .DropDownItems("tsbCloneToTemplate").Visible = False
            End If
            If VMEnvironment.NotSupportedVEFunctions.Contains(VEFunctions.Clone) AndAlso VMEnvironment.NotSupportedVEFunctions.Contains(VEFunctions.CloneToTemplate) Then
                .DropDownItems("tssNeun").Visible = False
                tsmAktionen.DropDownItems("tssNove").Visible = False
            End If

            ' Migrate
            .DropDownItems("tsbMigrate").Text = MainResources.GetString("MigrateVM")
            .DropDownItems("tsbMigrate").Image = ModuleAccess.ModuleAccessor.GetImageFromDll("vVEResources.dll", "prileno.vVEResources.migrate.ico", 16)
            tsmAktionen.DropDownItems("tsmMigrate").Image = .DropDownItems("tsbMigrate").Image
            tsmAktionen.DropDownItems("tsmMigrate").Text = .DropDownItems("tsbMigrate").Text
            ' Migrate sits alone next to its separators, so an unsupported Migrate takes tssZwei
            ' and tssOtto with it.
            If VMEnvironment.NotSupportedVEFunctions.Contains(VEFunctions.Migrate) Then
                tsmAktionen.DropDownItems("tsmMigrate").Visible = False
                .DropDownItems("tsbMigrate").Visible = False
                .DropDownItems("tssZwei").Visible = False
                tsmAktionen.DropDownItems("tssOtto").Visible = False
            End If
        End With

        ' Create VMs
        Dim tsbCreateVMs As ToolStripDropDownButton = CType(ToolStrip2Init.Items("tsbCreateVMs"), ToolStripDropDownButton)
        ' The Create VMs drop-down exists only on some toolbars, so the block is guarded by a
        ' Nothing check on the toolbar button. The context-menu twin is read the same way.
        Dim tsmCreateVMs As ToolStripMenuItem = CType(ConMenu.Items("tsmCreateVMs"), ToolStripMenuItem)
        If Not tsbCreateVMs Is Nothing Then
            With tsbCreateVMs
                ' tsmCreate
                If VMEnvironment.NotSupportedVEFunctions.Contains(VEFunctions.CreateNewVMFromScratch) Then
                    tsmCreateVMs.DropDownItems("tsmCreateDirectly").Visible = False
                    .DropDownItems("tsbCreateDirectly").Visible = False
                End If
                If VMEnvironment.NotSupportedVEFunctions.Contains(VEFunctions.CreateVMFromCfg) Then
                    tsmCreateVMs.DropDownItems("tsmCreateNewConfig").Visible = False
                    .DropDownItems("tsbCreateNewConfig").Visible = False
                End If
            End With
        End If

        ' ToolStrip1
        With ToolStrip2Init
            ' Start
            .Items("tsbStart").Image = ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.Start)
            ' Start, Stop, Pause and Reset take their text and icon from the shared standard
            ' resources and copy them to the context menu. The operator check further down may
            ' hide them again.
            .Items("tsbStart").Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Start).Replace("&", String.Empty)
            ConMenu.Items("tsmStart").Image = .Items("tsbStart").Image
            ConMenu.Items("tsmStart").Text = .Items("tsbStart").Text

            ' Stop
            .Items("tsbStop").Image = ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.Stop)
            .Items("tsbStop").Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Stop).Replace("&", String.Empty)
            ConMenu.Items("tsmStop").Image = .Items("tsbStop").Image
            ConMenu.Items("tsmStop").Text = .Items("tsbStop").Text

            ' Pause
            .Items("tsbPause").Image = ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.Pause)
            .Items("tsbPause").Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Pause).Replace("&", String.Empty)
            ConMenu.Items("tsmPause").Image = .Items("tsbPause").Image
            ConMenu.Items("tsmPause").Text = .Items("tsbPause").Text

            ' Reset
            .Items("tsbReset").Image = ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.Reset)
            .Items("tsbReset").Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Reset).Replace("&", String.Empty)
            ConMenu.Items("tsmReset").Image = .Items("tsbReset").Image
            ConMenu.Items("tsmReset").Text = .Items("tsbReset").Text

            ' preset tsbFind
            If Not IsInfrastructurePage Then
                .Items("tsbFind").Image = ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.Find)
                .Items("tsbFind").Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Find).Replace("&", String.Empty)
                ConMenu.Items("tsmFind").Image = .Items("tsbFind").Image
                ConMenu.Items("tsmFind").Text = .Items("tsbFind").Text

                ' CreateVM
                .Items("tsbCreateVM").Image = ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.Create)
                .Items("tsbCreateVM").Text = MainResources.GetString("CreateVM")
                ConMenu.Items("tsmCreateVM").Image = .Items("tsbCreateVM").Image
                ' Only the context-menu text has its ampersand removed here. The toolbar button
                ' keeps the resource string as returned.
                ConMenu.Items("tsmCreateVM").Text = .Items("tsbCreateVM").Text.Replace("&", String.Empty)
                ' This is the only place that can set items to Visible = True. It must come before
                ' the administrator check at 282, which hides the same four items again for
                ' non-administrators and so overrides a True written here.
                Dim bCreateVMSupported As Boolean = Not VMEnvironment.NotSupportedVEFunctions.Contains(VEFunctions.Create)
                .Items("tssCreateVM").Visible = bCreateVMSupported
                .Items("tsbCreateVM").Visible = bCreateVMSupported
                ConMenu.Items("tssCreateVMCM").Visible = bCreateVMSupported
                ConMenu.Items("tsmCreateVM").Visible = bCreateVMSupported
            End If

            ' Refresh
            .Items("tsbRefresh").Image = ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.Refresh)
            .Items("tsbRefresh").Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Refresh).Replace("&", String.Empty)
            ConMenu.Items("tsmRefresh").Image = .Items("tsbRefresh").Image
            ConMenu.Items("tsmRefresh").Text = .Items("tsbRefresh").Text

            ' SelectAll
            .Items("tsbSelectAll").Image = ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.SelectAll)
            ' SelectAll and SelectNone use their standard strings without removing the ampersand,
            ' unlike the entries above.
            .Items("tsbSelectAll").Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.SelectAll)
            ConMenu.Items("tsmSelectAll").Image = .Items("tsbSelectAll").Image
            ConMenu.Items("tsmSelectAll").Text = .Items("tsbSelectAll").Text

            ' SelectNone
            .Items("tsbSelectNone").Image = ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.SelectNone)
            .Items("tsbSelectNone").Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.SelectNone)
            ConMenu.Items("tsmSelectNone").Image = .Items("tsbSelectNone").Image
            ConMenu.Items("tsmSelectNone").Text = .Items("tsbSelectNone").Text

            ' The import button exists only on some toolbars. ContainsKey keeps the lookup from
            ' returning Nothing and failing on .Visible.
            If ToolStrip2Init.Items.ContainsKey("tsbImportStructure") AndAlso VMEnvironment.NotSupportedVEFunctions.Contains(VEFunctions.ImportVMStructure) Then
                ToolStrip2Init.Items("tssFour").Visible = False
                ToolStrip2Init.Items("tsbImportStructure").Visible = False
            End If

        End With

        ' View
        Dim tddView As ToolStripDropDownButton = CType(ToolStrip2Init.Items("tddView"), ToolStripDropDownButton)
        With tddView
            ' The colon is removed from the view label so the same resource string can serve as a
            ' button caption, for example "View:" becomes "View".
            .Text = MainResources.GetString("ViewLabel").Replace(":", String.Empty)
            .Image = ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.ViewMode)
            .DropDownItems("tsbLoadVMs").Text = MainResources.GetString("ShowOnlyVMs")
            .DropDownItems("tsbLoadTemplates").Text = MainResources.GetString("ShowOnlyTemplates")
            .DropDownItems("tsbLoadAll").Text = MainResources.GetString("ShowAll")
            ' Only the templates filter depends on environment support. The VMs and All filters
            ' always stay visible.
            If VMEnvironment.NotSupportedVEFunctions.Contains(VEFunctions.ListTemplate) Then
                .DropDownItems("tsbLoadTemplates").Visible = False
            End If
        End With

        ' preset texts in Bottom Toolbar
        With BottomToolStrip
            ' The message label starts with the Loading text before any data arrives.
            .Items("tslMessage").Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Loading)
            .Items("tsbCancelAsync").Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Cancel)
        End With

        ' Administrator? Operator? role?
        Dim objPrincipal As vCCPrincipal = CType(Thread.CurrentPrincipal, vCCPrincipal)
        ' Each environment type checks its own operator and administrator security function. For
        ' any other type there is no Case Else, so m_bOperator and m_bAdministrator keep whatever
        ' values they held before this call.
        Select Case VMEnvironment.MyType
            Case VirtualEnvironmentType.HyperV
                m_bOperator = objPrincipal.CurrentRole.IsAllowedForFunction(SecurityFunctionTypes.HyperVOperator.ToString)
                m_bAdministrator = objPrincipal.CurrentRole.IsAllowedForFunction(SecurityFunctionTypes.HyperVAdministrator.ToString)

            Case VirtualEnvironmentType.VMWare
                m_bOperator = objPrincipal.CurrentRole.IsAllowedForFunction(SecurityFunctionTypes.VMWareOperator.ToString)
                m_bAdministrator = objPrincipal.CurrentRole.IsAllowedForFunction(SecurityFunctionTypes.VMWareAdministrator.ToString)

            Case VirtualEnvironmentType.XenServer
                m_bOperator = objPrincipal.CurrentRole.IsAllowedForFunction(SecurityFunctionTypes.XenServerOperator.ToString)
                m_bAdministrator = objPrincipal.CurrentRole.IsAllowedForFunction(SecurityFunctionTypes.XenServerAdministrator.ToString)
        End Select

        ' Without the operator function, the power operations (Start, Stop, Pause, Reset, guest
        ' shutdown and reboot), their separators and the import button are hidden. This only hides
        ' items. Nothing already hidden by the support checks is shown again.
        If Not m_bOperator Then
            If ToolStrip2Init.Items.ContainsKey("tsbImportStructure") Then
                ToolStrip2Init.Items("tssFour").Visible = False
                ToolStrip2Init.Items("tsbImportStructure").Visible = False
            End If
            ' Unlike the import button, these toolbar and context-menu items are used without a
            ' ContainsKey check. Every toolbar and context menu passed in must contain them.
            ToolStrip2Init.Items("tsbStart").Visible = False
            ToolStrip2Init.Items("tsbStop").Visible = False
            ToolStrip2Init.Items("tsbPause").Visible = False
            ToolStrip2Init.Items("tsbReset").Visible = False
            ToolStrip2Init.Items("tssFive").Visible = False
            VEHelperClass.TrySetVisible(tsbAktionen, "tsbGuestShutdown", False)
            VEHelperClass.TrySetVisible(tsbAktionen, "tsbGuestReboot", False)

            VEHelperClass.TrySetVisible(tsbAktionen, "tssVier", False)
            ConMenu.Items("tsmStart").Visible = False
            ConMenu.Items("tsmStop").Visible = False
            ConMenu.Items("tsmPause").Visible = False
            ConMenu.Items("tsmReset").Visible = False
            ConMenu.Items("tssCinque").Visible = False
            VEHelperClass.TrySetVisible(tsmAktionen, "tsmGuestShutdown", False)
            VEHelperClass.TrySetVisible(tsmAktionen, "tsmGuestReboot", False)

            VEHelperClass.TrySetVisible(tsmAktionen, "tssTre", False)
        End If

        ' Without the administrator function, creation, assignment, conversion, deletion, repair,
        ' migration and cloning are hidden. A user who is neither operator nor administrator keeps
        ' only the view, refresh, selection, find and load-details entries.
        If Not m_bAdministrator Then
            ' tsbCreateVM may be absent, for example on an infrastructure page where it was never
            ' set up above. The guard keeps the lookups from returning Nothing.
            If ToolStrip2Init.Items.ContainsKey("tsbCreateVM") Then
                ToolStrip2Init.Items("tssCreateVM").Visible = False
                ToolStrip2Init.Items("tsbCreateVM").Visible = False
                ConMenu.Items("tssCreateVMCM").Visible = False
                ConMenu.Items("tsmCreateVM").Visible = False
            End If

            ' The Create VMs group, with Assign and RemoveAssignment, exists only where
            ' tsbCreateVMs does. All eight toolbar and context-menu entries are hidden together.
            If ToolStrip2Init.Items.ContainsKey("tsbCreateVMs") Then
                ToolStrip2Init.Items("tssCreate").Visible = False
                ToolStrip2Init.Items("tsbCreateVMs").Visible = False
                ToolStrip2Init.Items("tsbAssign").Visible = False
                ToolStrip2Init.Items("tsbRemoveAssignment").Visible = False
                ConMenu.Items("tssSei").Visible = False
                ConMenu.Items("tsmCreateVMs").Visible = False
                ConMenu.Items("tsmAssign").Visible = False
                ConMenu.Items("tsmRemoveAssignment").Visible = False
            End If

            VEHelperClass.TrySetVisible(tsbAktionen, "tsbConvertInTemplate", False)
            VEHelperClass.TrySetVisible(tsmAktionen, "tsmConvertInTemplate", False)
            VEHelperClass.TrySetVisible(tsbAktionen, "tsbConvertInVM", False)
            VEHelperClass.TrySetVisible(tsmAktionen, "tsmConvertInVM", False)
            VEHelperClass.TrySetVisible(tsmAktionen, "tssOtto", False)
            VEHelperClass.TrySetVisible(tsbAktionen, "tssZwei", False)
            VEHelperClass.TrySetVisible(tsbAktionen, "tsbDelete", False)
            VEHelperClass.TrySetVisible(tsmAktionen, "tsmDelete", False)

            ' Repair
            VEHelperClass.TrySetVisible(tsbAktionen, "tsbRepairVM", False)
            VEHelperClass.TrySetVisible(tsmAktionen, "tsmRepairVM", False)
            VEHelperClass.TrySetVisible(tsmAktionen, "tssUno", False)

            VEHelperClass.TrySetVisible(tsbAktionen, "tssDrei", False)
            VEHelperClass.TrySetVisible(tsbAktionen, "tsbMigrate", False)
            VEHelperClass.TrySetVisible(tsbAktionen, "tssNeun", False)
            VEHelperClass.TrySetVisible(tsbAktionen, "tsbClone", False)
            VEHelperClass.TrySetVisible(tsbAktionen, "tsbCloneToTemplate", False)
            VEHelperClass.TrySetVisible(tsbAktionen, "tssZehn", False)
            VEHelperClass.TrySetVisible(tsmAktionen, "tsmMigrate", False)
            VEHelperClass.TrySetVisible(tsmAktionen, "tssNove", False)
            VEHelperClass.TrySetVisible(tsmAktionen, "tsmClone", False)
            VEHelperClass.TrySetVisible(tsmAktionen, "tsmCloneToTemplate", False)
            VEHelperClass.TrySetVisible(tsmAktionen, "tssDieci", False)
        End If

        ' Handlers are attached to every matching item, whether visible or not. Hiding an item
        ' here does not remove its click wiring.
        HandleClicks()
    End Sub

    ''' <summary>
    ''' Hands the clicks of the toolbar, bottom toolbar and context menu items to the actions of
    ''' this class, by the items' names (tsb... and tsm...). Items a page doesn't have are skipped.
    ''' </summary>
    Private Sub HandleClicks()
        ' Keys are item names without their three-letter prefix. The lookup uses the Dictionary's
        ' default comparer, which is case-sensitive. A key is independent of the handler's name,
        ' for example "RepairVM" maps to Repair_Click and "LoadAll" to LoadAllChilds_Click.
        Dim actions As New Dictionary(Of String, EventHandler) From {
            {"Start", AddressOf Start_Click}, {"Stop", AddressOf Stop_Click}, {"Pause", AddressOf Pause_Click}, {"Reset", AddressOf Reset_Click},
            {"GuestShutdown", AddressOf GuestShutdown_Click}, {"GuestReboot", AddressOf GuestReboot_Click},
            {"ConvertInVM", AddressOf ConvertInVM_Click}, {"ConvertInTemplate", AddressOf ConvertInTemplate_Click},
            {"Migrate", AddressOf Migrate_Click}, {"Clone", AddressOf Clone_Click}, {"CloneToTemplate", AddressOf CloneToTemplate_Click},
            {"Delete", AddressOf Delete_Click}, {"RepairVM", AddressOf Repair_Click}, {"LoadDetails", AddressOf LoadDetails_Click},
            {"SelectAll", AddressOf SelectAll_Click}, {"SelectNone", AddressOf SelectNone_Click}, {"Refresh", AddressOf Refresh_Click},
            {"Find", AddressOf Find_Click}, {"CreateDirectly", AddressOf CreateDirectly_Click}, {"CreateNewConfig", AddressOf CreateNewConfig_Click},
            {"CreateViaClone", AddressOf CreateDirectlyByClone_Click}, {"Assign", AddressOf AssignVMsTemplates_Click},
            {"RemoveAssignment", AddressOf RemoveAssignment_Click}, {"CancelAsync", AddressOf CancelAsync_Click},
            {"LoadVMs", AddressOf LoadVMs_Click}, {"LoadTemplates", AddressOf LoadTemplates_Click}, {"LoadVMsTemplates", AddressOf LoadOnlyVEObjects_Click},
            {"LoadNoAssignments", AddressOf LoadWithoutAssignments_Click}, {"LoadAll", AddressOf LoadAllChilds_Click}}
        ' The items of the drop-downs are walked too (Find does not search them on every platform).
        Dim handle As Action(Of ToolStripItemCollection) = Nothing
        ' The lambda is declared as Nothing first and assigned afterwards so it can call itself
        ' for nested drop-downs. A lambda cannot refer to a variable within its own declaring
        ' statement.
        handle = Sub(items)
                     For Each item As ToolStripItem In items
                         Dim action As EventHandler = Nothing
                         ' Only names starting with tsb or tsm are looked up, so separators (tss),
                         ' labels (tsl) and the view button (tdd) get no handler. For example,
                         ' tsmCloneToTemplate becomes "CloneToTemplate" after Substring(3) and
                         ' receives CloneToTemplate_Click. A name whose suffix is not a key is
                         ' left unwired.
                         If (item.Name.StartsWith("tsb") OrElse item.Name.StartsWith("tsm")) AndAlso actions.TryGetValue(item.Name.Substring(3), action) Then AddHandler item.Click, action
                         ' This recursion walks the whole tree, whether or not the parent item was
                         ' wired itself. For example, tddView gets no handler, but its child
                         ' tsbLoadVMs is reached here and wired to LoadVMs_Click.
                         If TypeOf item Is ToolStripDropDownItem Then handle(DirectCast(item, ToolStripDropDownItem).DropDownItems)
                     Next
                 End Sub
        ' All three collections are walked the same way. Toolbar buttons and their context-menu
        ' twins share a suffix, so both end up on the same handler.
        For Each items As ToolStripItemCollection In New ToolStripItemCollection() {m_objToolbar.Items, m_objBottomToolbar.Items, m_objContextMenu.Items}
            handle(items)
        Next
    End Sub


End Class
End Namespace
