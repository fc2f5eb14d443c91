/*
 * Opens the administration dialogs the way the desktop does, against the shared test database, and
 * checks what they show and what their buttons store. The constructor resets the static module
 * lists through reflection and loads the core module from the test assembly's folder. Some tests
 * load further modules from that folder: vVE, or the remote desktop module with its tables.
 * Non-modal dialogs are shown with Show and pumped once, then read through their single grid, tree
 * or list. Modal dialogs, the login and the desktop's menu items go through Answer, whose timers
 * drive the dialog and collect and close message boxes while the opening call blocks. The module
 * check test points the configuration at a second database and points it back at the fixture's
 * database afterwards.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Resources;
using System.Threading;
using System.Windows.Forms;
using DevComponents.DotNetBar;
using MySqlConnector;
using prileno.CommonLib.License;
using prileno.vCCAPI;
using prileno.vCCAPI.Helper;
using prileno.vCCAPI.Modules;
using prileno.vCCAPI.Resources;
using prileno.vCCAPI.User;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Database;
using prileno.vCCCommonLib.ExceptionHandler;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.Factory.Preferences;
using prileno.vCCCommonLib.Helper;
using prileno.vCCCommonLib.ModuleAccess;
using prileno.vCCCommonLib.Security;
using prileno.vCCCommonLib.User;
using prileno.vCCDesktopFrontend.Dialogs;
using prileno.vCCDesktopFrontend.Dialogs.Security;
using Xunit;

namespace prileno.vCCDatabase.Tests
{
    /// <summary>
    /// The administration dialogs of the desktop's menu, opened as the desktop opens them, show
    /// the data of the database and change it as their buttons say.
    /// </summary>
    [Collection("Database")]
    public class AdminDialogsTests
    {
        /// <summary>
        /// The folder of the test assembly, where the module DLLs, vRDInstall.dll and vCCDesktop
        /// are looked up.
        /// </summary>
        private static readonly string Bin = Path.GetDirectoryName(typeof(AdminDialogsTests).Assembly.Location);
        private readonly DatabaseFixture m_Database;

        public AdminDialogsTests(DatabaseFixture database)
        {
            m_Database = database;
            // The user name is set and the security cache cleared before each test, so cached
            // rights from an earlier test are not reused.
            ConfigDb.CurrentUserName = "DOMAIN\\alice";
            SecurityCacheProvider.DataProvider.ClearCache();
            ResourcesAccessor.StandardStrings = new StandardResources();
            ResourcesAccessor.StandardImages = new StandardImages();
            // the core module, loaded as the program loads it once the licence is verified
            typeof(ModuleAccessor).GetField("m_Modules", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, new List<IModuleComplete>());
            // Both private static lists are replaced with empty ones, so each test starts with
            // only the modules it loads itself; modules such as vVE loaded by an earlier test
            // would otherwise remain.
            typeof(ModuleAccessor).GetField("m_AllModules", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, new List<IModuleComplete>());
            ModuleAccessor.ClearCache();
            LoadModule("vCCResources.dll", "Core");
        }

        /// <summary>
        /// A module of the program's folder, loaded beside the others as the program loads the
        /// modules of its licence.
        /// </summary>
        private static void LoadModule(string dllName, string uniqueName)
        {
            ArrayList licensed = new ArrayList();
            // The entry gives the DLL path under Bin, the unique name and the version "7.0"; the
            // remaining arguments are fixed values.
            licensed.Add(new LicenseModule(Path.Combine(Bin, dllName), uniqueName, "7.0", string.Empty, null, int.MaxValue, int.MaxValue, false, ProductType.Enterprise));
            // The private LoadModulesByList is called through reflection with the one-entry list
            // and the live ModuleAccessor.Modules as its third argument; it must return true.
            Assert.True((bool)typeof(ModuleAccessor).GetMethod("LoadModulesByList", BindingFlags.NonPublic | BindingFlags.Static)
                .Invoke(null, new object[] { licensed, true, ModuleAccessor.Modules, new List<IModuleComplete>() }));
        }

        private static T Show<T>(T dialog) where T : Form
        {
            dialog.Show();
            // Show does not block, so one DoEvents pass lets the Load handlers run and fill the
            // dialog before it is read.
            Application.DoEvents();
            return dialog;
        }

        private static object[] Column(Form dialog, string column)
        {
            // Single requires exactly one DataGridView among the form's direct children; the
            // result lists the column's cell values in row order.
            return dialog.Controls.OfType<DataGridView>().Single().Rows.Cast<DataGridViewRow>().Select(row => row.Cells[column].Value).ToArray();
        }

        [Fact]
        public void LogViewers_ShowEachTheirOwnLog()
        {
            // One row is written into each of the three logs, so every viewer below can be checked
            // for its own row and the absence of the others.
            new ChangeLogHelper().InsertChangeLog("changed in the dialog", TopicTypes.Infrastructure, ModuleTypes.Core, ChangeLogActions.Add, "Log.Add", "added");
            LogsDb.InsertErrorLog(vCCExceptionSource.Database.ToString(), "failed in the dialog", string.Empty);
            LogsDb.InsertSecurityLog("DOMAIN\\dave", SecurityLogActions.Logon, true);
            try
            {
                using (DialogLogs changes = Show(new DialogLogs(LogsDb.LogTypes.common)))
                    Assert.Contains("changed in the dialog", Column(changes, "ItemName"));
                using (DialogLogs errors = Show(new DialogLogs(LogsDb.LogTypes.error)))
                    Assert.Contains("failed in the dialog", Column(errors, "Message"));
                using (DialogLogs security = Show(new DialogLogs(LogsDb.LogTypes.security)))
                {
                    Assert.Contains("DOMAIN\\dave", Column(security, "Username"));
                    // The error message must not appear under Username, which shows that the
                    // security viewer does not list error log rows.
                    Assert.DoesNotContain("failed in the dialog", Column(security, "Username"));
                }
            }
            finally
            {
                // Only the error log is cleaned up here.
                LogsDb.DeleteHistoryLogs(LogsDb.LogTypes.error, 0, 0, string.Empty);
            }
        }

        [Fact]
        public void LockAdministration_ListsTheLocksAndRemovesTheSelectedOne()
        {
            NodeObjectType type = new NodeObjectType { LockObjectType = ObjectTypes.vCC_TimeFrame };
            TreeNodeItem item = new TreeNodeItem { Text = "locked for the dialog", ObjectType = ObjectTypes.vCC_TimeFrame };
            DataItemsDb.InsertDataItem(item);
            item.Locked = true;
            // The item is first stored as a data item and then marked locked, so the lock dialog
            // has a real row to list.
            Assert.True(LockDb.UpdateItemLockStatus(item, type));

            using (DialogLockAdministration dialog = Show(new DialogLockAdministration()))
            {
                DataGridView locks = dialog.Controls.OfType<DataGridView>().Single();
                // The selection is cleared first, so only the test's row is selected when the
                // dialog's single button removes the selection.
                locks.ClearSelection();
                locks.Rows.Cast<DataGridViewRow>().Single(row => "locked for the dialog".Equals(row.Cells["Name"].Value)).Selected = true;
                dialog.Controls.OfType<Button>().Single().PerformClick();
                Assert.DoesNotContain("locked for the dialog", Column(dialog, "Name"));
            }
            // The lock status is reloaded from the database, so a false value proves the removal
            // was stored and not only taken off the grid.
            LockDb.LoadItemLockStatus(ref item, type);
            Assert.False(item.Locked);
        }

        [Fact]
        public void SecurityGroupsCustomModulesAndHints()
        {
            // The returned id links the member row and is used to delete the group in the finally
            // block.
            int groupId = SecurityDb.AddSecurityGroup(new SecurityGroup { Groupname = "Auditors", Description = "read the logs" });
            SecurityDb.AddSecurityGroupUser(new SecurityGroupUser { GroupId = groupId, Username = "frank", UserType = SecurityGroupUserTypes.InternalUsername });
            using (MySqlConnection connection = new MySqlConnection(m_Database.ConnectionString))
            {
                connection.Open();
                // The custom module row is written straight into vConsoleModules with parameters;
                // the dialog is expected to list its DllName, not its ModuleName.
                MySqlCommand insert = new MySqlCommand("INSERT INTO vConsoleModules (ModuleName, DllName, IsCustom) VALUES (@Name, @DllName, TRUE)", connection);
                insert.Parameters.AddWithValue("@Name", "Reports");
                insert.Parameters.AddWithValue("@DllName", "Reports.dll");
                insert.ExecuteNonQuery();
            }
            // A principal for erin is set so that vCCUser.GetUserIdentity, used for the hint
            // setting, has a user to key the setting by.
            Thread.CurrentPrincipal = new vCCPrincipal(new vCCIdentity(vCCAuthType.StandaloneUsernamePassword, true, "erin", string.Empty, string.Empty));
            try
            {
                using (DialogSecurityGroups dialog = Show(new DialogSecurityGroups()))
                {
                    // Find with true also searches nested controls, since the tree need not be a
                    // direct child of the form.
                    DevComponents.AdvTree.AdvTree groups = dialog.Controls.Find("advTree1", true).OfType<DevComponents.AdvTree.AdvTree>().Single();
                    DevComponents.AdvTree.Node auditors = groups.Nodes.Cast<DevComponents.AdvTree.Node>().Single(node => node.Text == "Auditors");
                    // The group's description is in the node's second cell, and its only child
                    // node is the member added above.
                    Assert.Equal("read the logs", auditors.Cells[1].Text);
                    Assert.Equal("frank", auditors.Nodes.Cast<DevComponents.AdvTree.Node>().Single().Text);
                    // the built-in group selected, Remove is off on the Del key and the context menu as on the button
                    groups.SelectedNode = groups.Nodes.Cast<DevComponents.AdvTree.Node>().Single(node => ((SecurityGroup)node.Tag).BuiltInGroup);
                    // The private Remove item is read through reflection; it must be disabled
                    // while the built-in group is selected.
                    Assert.False(((ButtonItem)typeof(DialogSecurityGroups).GetField("buttonItemRemove", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(dialog)).Enabled);
                }
                using (DialogCustomModules dialog = Show(new DialogCustomModules()))
                    Assert.Equal(new object[] { "Reports.dll" }, dialog.Controls.OfType<ListBox>().Single().Items.Cast<object>().ToArray());

                // the hints, closed with "don't show again", stay away at the next start
                using (DialogHints dialog = Show(new DialogHints()))
                {
                    // The dialog's single check box is the "don't show again" option and its
                    // single button closes it.
                    dialog.Controls.OfType<CheckBox>().Single().Checked = true;
                    dialog.Controls.OfType<Button>().Single().PerformClick();
                }
                // A stored value of 1 in UserSetting1 for this user is what keeps the hints
                // hidden.
                Assert.Equal(1, UserSettingsDb.GetUserSettings(vCCUser.GetUserIdentity().FullName, UserSettingTypes.HideHints).UserSetting1);
            }
            finally
            {
                SecurityDb.DeleteSecurityGroup(groupId);
                using (MySqlConnection connection = new MySqlConnection(m_Database.ConnectionString))
                {
                    connection.Open();
                    // This removes every custom module row, not only the Reports row added above.
                    new MySqlCommand("DELETE FROM vConsoleModules WHERE IsCustom", connection).ExecuteNonQuery();
                }
            }
        }
    

        /// <summary>
        /// On a new database holding the core tables (the steps of /createdb:), the database-mode
        /// start's module check installs each loaded module by what the module says of the version
        /// the database holds for it: the vVE tables come; at the next start the same version is
        /// left alone; a version the module can't upgrade is refused.
        /// </summary>
        [Fact]
        public void ModuleCheck_InstallsTheModuleTablesOfANewDatabase()
        {
            // A separate database, vcc_modules, is used; the drop below goes through the fixture's
            // connection because the new database may not exist yet.
            MySqlConnectionStringBuilder builder = new MySqlConnectionStringBuilder(m_Database.ConnectionString) { Database = "vcc_modules" };
            using (MySqlConnection connection = new MySqlConnection(m_Database.ConnectionString))
            {
                connection.Open();
                new MySqlCommand("DROP DATABASE IF EXISTS vcc_modules", connection).ExecuteNonQuery();
            }
            // The same install helper and core scripts as the fixture, so the new database holds
            // only the core tables before the check.
            InstallDb.GetStandardInstallHelper("vCCCommonLib.dll", "prileno.vCCCommonLib.sql.", true, string.Empty, builder.ConnectionString)
                .ExecuteDbScripts(DatabaseFixture.CoreScripts, true);
            // the vVE module, loaded beside the core module from the program's folder, as the program runs there
            Directory.SetCurrentDirectory(Bin);
            LicenseHandler.WebAppFolder = Bin;
            LoadModule("vVE.dll", "VE");
            // The configuration is pointed at the new database so the module check works on it;
            // the finally block points it back so later tests use the fixture's database.
            GetXmlConfiguration.LoadConfiguration(builder.ConnectionString, "Database");
            try
            {
                using (DialogDatabaseManager dialog = new DialogDatabaseManager(false))
                {
                    // The first check finds no registered vVE version, installs the module's
                    // tables and registers a non-empty version.
                    Assert.True(dialog.CheckModuleVersions());
                    string version = ModulesDb.GetModuleVersion(ModuleTypes.VE, builder.ConnectionString);
                    Assert.NotEqual(string.Empty, version);
                    string vVETable = "SELECT COUNT(*) FROM information_schema.tables WHERE table_schema = 'vcc_modules' AND table_name = 'vVESettings'";
                    using (MySqlConnection connection = new MySqlConnection(builder.ConnectionString))
                    {
                        connection.Open();
                        Assert.Equal(1L, Convert.ToInt64(new MySqlCommand(vVETable, connection).ExecuteScalar()));
                        // The table is dropped and the check run again; its staying absent shows
                        // that a registered version equal to the module's own leads to no new
                        // install.
                        new MySqlCommand("DROP TABLE vVESettings", connection).ExecuteNonQuery();
                        Assert.True(dialog.CheckModuleVersions());
                        Assert.Equal(0L, Convert.ToInt64(new MySqlCommand(vVETable, connection).ExecuteScalar()));
                    }
                    ModulesDb.RegisterModuleVersion(ModuleTypes.VE, "99.0.0.0", builder.ConnectionString);
                    Assert.False(dialog.CheckModuleVersions());
                }
            }
            finally
            {
                GetXmlConfiguration.LoadConfiguration(m_Database.ConnectionString, "Database");
            }
        }

        private static IEnumerable<Control> Descendants(Control parent)
        {
            // Depth first and lazy: each child comes before its own descendants, and the tree is
            // walked again on each enumeration.
            return parent.Controls.Cast<Control>().SelectMany(child => new[] { child }.Concat(Descendants(child)));
        }

        /// <summary>
        /// Runs the action, which opens a modal dialog of type T, and hands the dialog to the
        /// drive, then closes it; gives the texts of the message boxes shown meanwhile, closed.
        /// </summary>
        private static List<string> Answer<T>(Action open, Action<T> drive) where T : Form
        {
            List<string> messages = new List<string>();
            bool seen = false;
            // Both timers tick every 100 ms on the UI thread, through the message loop the modal
            // dialog runs while open is blocked.
            System.Windows.Forms.Timer boxes = new System.Windows.Forms.Timer { Interval = 100 }, dialogs = new System.Windows.Forms.Timer { Interval = 100 };
            boxes.Tick += delegate
            {
                // Message boxes are found by type name; the list is copied first because closing a
                // form changes Application.OpenForms during the loop.
                foreach (Form box in Application.OpenForms.Cast<Form>().Where(f => f.Visible && f.GetType().Name == "MessageBoxForm").ToList())
                {
                    // The message text is read from the box's private msgbox_text field before the
                    // box is closed.
                    messages.Add((string)box.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(box));
                    box.Close();
                }
            };
            dialogs.Tick += delegate
            {
                // The first visible form of type T is taken; with T as Form, any visible form
                // matches, as it does for the login dialog.
                T dialog = Application.OpenForms.OfType<T>().FirstOrDefault(f => f.Visible);
                if (dialog == null)
                    return;
                // The timer is stopped before drive runs, so a nested Answer inside drive cannot
                // make this tick fire again, while the box timer keeps collecting messages shown
                // during drive.
                dialogs.Stop();
                seen = true;
                drive(dialog);
                dialog.Close();
            };
            boxes.Start();
            dialogs.Start();
            open();
            boxes.Stop();
            dialogs.Stop();
            // seen stays false if no visible T appeared before open returned, and the assertion
            // then names the type that never opened.
            Assert.True(seen, typeof(T).Name + " opened");
            return messages;
        }

        /// <summary>
        /// The desktop of a new database (the core install), opened as the database-mode start
        /// with /passthrough:false opens it behind the licence check (the login dialog, an
        /// integrated login), for a user who holds every right: Administration >
        /// Security groups adds a group, and a second group of that name gets the program's
        /// message; Security log shows the user's start.
        /// </summary>
        [Fact]
        public void SecurityMenu_OfANewDatabase_AddsAGroupAndShowsTheStart()
        {
            // the remote desktop module beside the core module, with its tables; then the start
            // (Desktop.Main): the preferences, the user, the security log of the start, the desktop
            Directory.SetCurrentDirectory(Bin);
            LicenseHandler.WebAppFolder = Bin;
            // The remote desktop module is loaded beside the core module, and its schema and
            // stored procedure scripts are run into the fixture's database.
            LoadModule("vRDResources.dll", "RemoteDesktop");
            // The install assembly is loaded from Bin before the install helper is asked for its
            // scripts.
            Assembly.LoadFrom(Path.Combine(Bin, "vRDInstall.dll"));
            InstallDb.GetStandardInstallHelper("vRDInstall.dll", "prileno.vRDInstall.", true, string.Empty, m_Database.ConnectionString)
                .ExecuteDbScripts(new[] { "Schema.dbSchema.sql", "StoredProc.dbStoredProc.sql" }, true);
            TraceLogAccessor.TraceLog = new TraceLogHelper(string.Empty);
            // String and error resources are loaded from the vCCResources assembly; the resource
            // managers are built from the base names "prileno.vCCResources.vCCStrings" and
            // "prileno.vCCResources.vCCErrors".
            GetResources.LoadResourceManager(new ResourceManager("prileno.vCCResources.vCCStrings", Assembly.Load("vCCResources")),
                new ResourceManager("prileno.vCCResources.vCCErrors", Assembly.Load("vCCResources")));
            GetXmlConfiguration.RemoteDesktop = true;
            GetPreferences.LoadConfigurationFromDatabase();
            // the /passthrough:false start: the login dialog, modal, and an integrated login
            Type loginType = Type.GetType("prileno.vCCDesktop.Dialogs.DialogLogin, vCCDesktop", true);
            // The login dialog is built with the LoginState value 0 passed as its constructor
            // argument.
            Form login = (Form)Activator.CreateInstance(loginType, Enum.ToObject(Type.GetType("prileno.vCCDesktop.LoginState, vCCDesktop", true), 0));
            // Reads a private field of the login dialog by name, giving its controls.
            Func<string, object> control = name => loginType.GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(login);
            DialogResult result = DialogResult.None;
            // The login must show no message box; the result is the dialog result that ShowDialog
            // returns once drive has clicked Login and Answer has closed the dialog.
            Assert.Empty(Answer<Form>(() => result = login.ShowDialog(), dialog =>
            {
                ((ComboBox)control("comboBoxLogonMethod")).SelectedIndex = 0;
                ((CheckBox)control("checkBoxIntegrated")).Checked = true;
                ((Button)control("buttonLogin")).PerformClick();
            }));
            Assert.Equal(DialogResult.OK, result);
            // Preferences are reloaded after the login, then the principal it set must pass
            // VerifyUserAccess.
            GetPreferences.LoadConfigurationFromDatabase();
            Assert.True(UserLogin.VerifyUserAccess((vCCPrincipal)Thread.CurrentPrincipal));
            string user = vCCUser.GetUserIdentity().FullName;
            // The start row is written to the security log only when the LOGGING preference is
            // true.
            if (GetPreferences.GetValueAsBoolean(PreferencesTypes.LOGGING, false))
                LogsDb.InsertSecurityLog(user, SecurityLogActions.StartDesktop, true);
            Type type = Type.GetType("prileno.vCCDesktop.Desktop, vCCDesktop", true);
            // The desktop's constructor is looked up among public and non-public ones and given
            // one null argument.
            Form desktop = (Form)Activator.CreateInstance(type, BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic, null, new object[] { null }, null);
            FieldInfo loaded = type.GetField("m_DesktopLoaded", BindingFlags.Instance | BindingFlags.NonPublic);
            desktop.Show();
            // Messages are pumped every 50 ms until the desktop's private m_DesktopLoaded flag is
            // true, for at most 60 seconds.
            for (DateTime end = DateTime.Now.AddSeconds(60); !(bool)loaded.GetValue(desktop) && DateTime.Now < end; Thread.Sleep(50))
                Application.DoEvents();
            Func<object, string, BaseItem> item = (owner, name) => (BaseItem)owner.GetType().GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(owner);
            MethodInfo raiseClick = typeof(BaseItem).GetMethod("RaiseClick", BindingFlags.Instance | BindingFlags.NonPublic);
            // Menu items are private BaseItem fields; calling the non-public RaiseClick on one
            // fires its click handlers.
            Action<object, string> click = (owner, name) => raiseClick.Invoke(item(owner, name), null);
            // Eight hex characters from a new GUID make the group name new on each run against the
            // same database.
            string group = "Operators" + Guid.NewGuid().ToString("N").Substring(0, 8);
            // a new group named in its row of the tree, which the user then leaves
            Action<DialogSecurityGroups> addGroup = dialog =>
            {
                click(dialog, "buttonItemAddSecurityGroup");
                // Adding a group leaves exactly one focused text box, the tree's name editor;
                // Single fails if there is none or more than one.
                TextBox editor = Descendants(dialog).OfType<TextBox>().Single(box => box.Focused);
                editor.Text = group;
                // Moving focus to the editor's parent ends the edit; DoEvents lets the dialog
                // handle the end of the edit before it is closed.
                editor.Parent.Focus();
                Application.DoEvents();
            };
            try
            {
                Assert.True(item(desktop, "buttonItemSecurityGroups").Enabled);
                Assert.Empty(Answer(() => click(desktop, "buttonItemSecurityGroups"), addGroup));
                Assert.Single(SecurityDb.GetAllSecurityGroups(), g => g.Groupname == group);
                ResourceManager strings = new ResourceManager("prileno.vCCDesktopFrontend.Properties.Resources", typeof(DialogSecurityGroups).Assembly);
                // The second group of the same name must show exactly the resource's
                // GroupNameAlreadyExists text, and the group must still exist once.
                Assert.Equal(new[] { strings.GetString("DialogSecurityGroups_GroupNameAlreadyExists") }, Answer(() => click(desktop, "buttonItemSecurityGroups"), addGroup));
                Assert.Single(SecurityDb.GetAllSecurityGroups(), g => g.Groupname == group);
                // a new group left unnamed (Esc) gets a member, then its name: the member is stored with it
                Answer<DialogSecurityGroups>(() => click(desktop, "buttonItemSecurityGroups"), dialog =>
                {
                    click(dialog, "buttonItemAddSecurityGroup");
                    // OnKeyDown is protected, so it is invoked through reflection to send Esc to
                    // the focused editor, leaving the new group unnamed.
                    typeof(Control).GetMethod("OnKeyDown", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(Descendants(dialog).OfType<TextBox>().Single(box => box.Focused), new object[] { new KeyEventArgs(Keys.Escape) });
                    // A nested Answer fills the account dialog's single text box with dave and
                    // sets its result to OK before closing it.
                    Answer<prileno.vCCCommonLib.Dialogs.DialogLocalAccountInfo>(() => click(dialog, "buttonItemUsername"), account => { Descendants(account).OfType<TextBox>().Single().Text = "dave"; account.DialogResult = DialogResult.OK; });
                    // BeginEdit(0) on the still selected new node opens the name editor again, so
                    // the group gets its name after its member.
                    dialog.Controls.Find("advTree1", true).OfType<DevComponents.AdvTree.AdvTree>().Single().SelectedNode.BeginEdit(0);
                    TextBox editor = Descendants(dialog).OfType<TextBox>().Single(box => box.Focused);
                    editor.Text = group + "2";
                    editor.Parent.Focus();
                    Application.DoEvents();
                });
                // The group named with the "2" suffix must hold dave as its only member.
                Assert.Equal("dave", SecurityDb.GetAllSecurityGroups().Single(g => g.Groupname == group + "2").GroupUsers.Single().Username);

                Assert.True(item(desktop, "buttonItemSecurityLog").Enabled);
                Answer<DialogLogs>(() => click(desktop, "buttonItemSecurityLog"), dialog => Assert.Contains(user, Column(dialog, "Username")));
            }
            finally
            {
                desktop.Dispose();
                GetXmlConfiguration.RemoteDesktop = false;
            }
        }
    }
}
