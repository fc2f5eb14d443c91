using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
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
        private readonly DatabaseFixture m_Database;

        public AdminDialogsTests(DatabaseFixture database)
        {
            m_Database = database;
            ConfigDb.CurrentUserName = "DOMAIN\\alice";
            SecurityCacheProvider.DataProvider.ClearCache();
            ResourcesAccessor.StandardStrings = new StandardResources();
            ResourcesAccessor.StandardImages = new StandardImages();
            // the core module, loaded as the program loads it once the licence is verified
            List<IModuleComplete> modules = new List<IModuleComplete>();
            typeof(ModuleAccessor).GetField("m_Modules", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, modules);
            typeof(ModuleAccessor).GetField("m_AllModules", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, new List<IModuleComplete>());
            ModuleAccessor.ClearCache();
            ArrayList licensed = new ArrayList();
            licensed.Add(new LicenseModule(Path.Combine(Path.GetDirectoryName(typeof(AdminDialogsTests).Assembly.Location), "vCCResources.dll"), "Core", "7.0", string.Empty, null, int.MaxValue, int.MaxValue, false, ProductType.Enterprise));
            Assert.True((bool)typeof(ModuleAccessor).GetMethod("LoadModulesByList", BindingFlags.NonPublic | BindingFlags.Static)
                .Invoke(null, new object[] { licensed, true, modules, new List<IModuleComplete>() }));
        }

        private static T Show<T>(T dialog) where T : Form
        {
            dialog.Show();
            Application.DoEvents();
            return dialog;
        }

        private static object[] Column(Form dialog, string column)
        {
            return dialog.Controls.OfType<DataGridView>().Single().Rows.Cast<DataGridViewRow>().Select(row => row.Cells[column].Value).ToArray();
        }

        [Fact]
        public void LogViewers_ShowEachTheirOwnLog()
        {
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
                    Assert.DoesNotContain("failed in the dialog", Column(security, "Username"));
                }
            }
            finally
            {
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
            Assert.True(LockDb.UpdateItemLockStatus(item, type));

            using (DialogLockAdministration dialog = Show(new DialogLockAdministration()))
            {
                DataGridView locks = dialog.Controls.OfType<DataGridView>().Single();
                locks.ClearSelection();
                locks.Rows.Cast<DataGridViewRow>().Single(row => "locked for the dialog".Equals(row.Cells["Name"].Value)).Selected = true;
                dialog.Controls.OfType<Button>().Single().PerformClick();
                Assert.DoesNotContain("locked for the dialog", Column(dialog, "Name"));
            }
            LockDb.LoadItemLockStatus(ref item, type);
            Assert.False(item.Locked);
        }

        [Fact]
        public void SecurityGroupsCustomModulesAndHints()
        {
            int groupId = SecurityDb.AddSecurityGroup(new SecurityGroup { Groupname = "Auditors", Description = "read the logs" });
            SecurityDb.AddSecurityGroupUser(new SecurityGroupUser { GroupId = groupId, Username = "frank", UserType = SecurityGroupUserTypes.InternalUsername });
            using (MySqlConnection connection = new MySqlConnection(m_Database.ConnectionString))
            {
                connection.Open();
                MySqlCommand insert = new MySqlCommand("INSERT INTO vConsoleModules (ModuleName, DllName, IsCustom) VALUES (@Name, @DllName, TRUE)", connection);
                insert.Parameters.AddWithValue("@Name", "Reports");
                insert.Parameters.AddWithValue("@DllName", "Reports.dll");
                insert.ExecuteNonQuery();
            }
            Thread.CurrentPrincipal = new vCCPrincipal(new vCCIdentity(vCCAuthType.StandaloneUsernamePassword, true, "erin", string.Empty, string.Empty));
            try
            {
                using (DialogSecurityGroups dialog = Show(new DialogSecurityGroups()))
                {
                    DevComponents.AdvTree.AdvTree groups = dialog.Controls.Find("advTree1", true).OfType<DevComponents.AdvTree.AdvTree>().Single();
                    DevComponents.AdvTree.Node auditors = groups.Nodes.Cast<DevComponents.AdvTree.Node>().Single(node => node.Text == "Auditors");
                    Assert.Equal("read the logs", auditors.Cells[1].Text);
                    Assert.Equal("frank", auditors.Nodes.Cast<DevComponents.AdvTree.Node>().Single().Text);
                }
                using (DialogCustomModules dialog = Show(new DialogCustomModules()))
                    Assert.Equal(new object[] { "Reports.dll" }, dialog.Controls.OfType<ListBox>().Single().Items.Cast<object>().ToArray());

                // the hints, closed with "don't show again", stay away at the next start
                using (DialogHints dialog = Show(new DialogHints()))
                {
                    dialog.Controls.OfType<CheckBox>().Single().Checked = true;
                    dialog.Controls.OfType<Button>().Single().PerformClick();
                }
                Assert.Equal(1, UserSettingsDb.GetUserSettings(vCCUser.GetUserIdentity().FullName, UserSettingTypes.HideHints).UserSetting1);
            }
            finally
            {
                SecurityDb.DeleteSecurityGroup(groupId);
                using (MySqlConnection connection = new MySqlConnection(m_Database.ConnectionString))
                {
                    connection.Open();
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
            MySqlConnectionStringBuilder builder = new MySqlConnectionStringBuilder(m_Database.ConnectionString) { Database = "vcc_modules" };
            using (MySqlConnection connection = new MySqlConnection(m_Database.ConnectionString))
            {
                connection.Open();
                new MySqlCommand("DROP DATABASE IF EXISTS vcc_modules", connection).ExecuteNonQuery();
            }
            InstallDb.GetStandardInstallHelper("vCCCommonLib.dll", "prileno.vCCCommonLib.sql.", true, string.Empty, builder.ConnectionString)
                .ExecuteDbScripts(DatabaseFixture.CoreScripts, true);
            // the vVE module, loaded beside the core module from the program's folder, as the program runs there
            string bin = Path.GetDirectoryName(typeof(AdminDialogsTests).Assembly.Location);
            Directory.SetCurrentDirectory(bin);
            LicenseHandler.WebAppFolder = bin;
            ArrayList licensed = new ArrayList();
            licensed.Add(new LicenseModule(Path.Combine(bin, "vVE.dll"), "VE", "7.0", string.Empty, null, int.MaxValue, int.MaxValue, false, ProductType.Enterprise));
            Assert.True((bool)typeof(ModuleAccessor).GetMethod("LoadModulesByList", BindingFlags.NonPublic | BindingFlags.Static)
                .Invoke(null, new object[] { licensed, true, ModuleAccessor.Modules, new List<IModuleComplete>() }));
            GetXmlConfiguration.LoadConfiguration(builder.ConnectionString, "Database");
            try
            {
                using (DialogDatabaseManager dialog = new DialogDatabaseManager(false))
                {
                    Assert.True(dialog.CheckModuleVersions());
                    string version = ModulesDb.GetModuleVersion(ModuleTypes.VE, builder.ConnectionString);
                    Assert.NotEqual(string.Empty, version);
                    string vVETable = "SELECT COUNT(*) FROM information_schema.tables WHERE table_schema = 'vcc_modules' AND table_name = 'vVESettings'";
                    using (MySqlConnection connection = new MySqlConnection(builder.ConnectionString))
                    {
                        connection.Open();
                        Assert.Equal(1L, Convert.ToInt64(new MySqlCommand(vVETable, connection).ExecuteScalar()));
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
    }
}
