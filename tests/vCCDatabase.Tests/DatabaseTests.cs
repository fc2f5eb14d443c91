/*
 * Tests the program's database layer against a live MariaDB database that the "Database" xUnit
 * collection shares. The areas covered are install scripts, configuration values, security groups
 * and assignments, data items with their tab pages, locks, logs and user settings. Every call goes
 * through the static Db classes, which act for the user named in ConfigDb.CurrentUserName. The
 * constructor resets that user to alice and clears the security cache, so each test starts from
 * the same identity. Tests that switch to bob partway through do so to check per-user behaviour.
 * Before security reads, the cache is cleared so that results come from the database.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Security.Principal;
using prileno.vCCAPI;
using prileno.vCCAPI.Helper;
using prileno.vCCAPI.Modules;
using prileno.vCCAPI.TabPage;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Database;
using prileno.vCCCommonLib.ExceptionHandler;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.Factory.Preferences;
using prileno.vCCCommonLib.Helper;
using prileno.vCCCommonLib.Security;
using Xunit;

namespace prileno.vCCDatabase.Tests
{
    /// <summary>
    /// The jobs of database mode, through the program's own database classes against MariaDB.
    /// </summary>
    [Collection("Database")]
    public class DatabaseTests
    {
        /// <summary>
        /// Every item the tests create is stored under this type. Assignment and lock lookups
        /// filter by type, so a read under another type, such as the vRDConnection read in the
        /// security test, is expected to find nothing.
        /// </summary>
        private const ObjectTypes ItemType = ObjectTypes.vCC_TimeFrame;
        /// <summary>
        /// Supplies the connection string and the list of core install scripts.
        /// </summary>
        private readonly DatabaseFixture m_Database;

        public DatabaseTests(DatabaseFixture database)
        {
            m_Database = database;
            // Db calls stamp this name into LastUpdateBy and lock owners, and configuration
            // lookups pick user-specific values by it. xUnit builds a new instance per test, so
            // this undoes any switch to bob left by an earlier test.
            ConfigDb.CurrentUserName = "DOMAIN\\alice";
            // The security cache is static and outlives a test. Clearing it keeps one test's
            // cached groups from answering another test's reads.
            SecurityCacheProvider.DataProvider.ClearCache();
        }

        /// <summary>
        /// Inserts an item of ItemType under parentId, where 0 means top level. Callers then use
        /// item.Id, so InsertDataItem is expected to write the new id back into the object.
        /// </summary>
        private static TreeNodeItem NewItem(string name, int parentId)
        {
            TreeNodeItem item = new TreeNodeItem { Text = name, ParentId = parentId, ObjectType = ItemType };
            DataItemsDb.InsertDataItem(item);
            return item;
        }

        [Fact]
        public void InstallRunsAgainAndStopsAtAMissingScript()
        {
            // Builds the install helper over the scripts under the prileno.vCCCommonLib.sql.
            // resource prefix of vCCCommonLib.dll, pointed at the fixture's database.
            InstallDb helper = InstallDb.GetStandardInstallHelper("vCCCommonLib.dll", "prileno.vCCCommonLib.sql.", true, string.Empty, m_Database.ConnectionString);
            // Runs the core script list; the test passes only if this run does not throw.
            helper.ExecuteDbScripts(DatabaseFixture.CoreScripts, true);
            ModulesDb.RegisterModuleVersion(ModuleTypes.Core, "7.0", m_Database.ConnectionString);

            Assert.True(GetDbProvider.CheckConnectionString());
            // Only the date part is compared, so the time of day of the install does not matter.
            Assert.Equal(DateTime.Today, ConfigDb.GetConfigTableDate().Date);
            // A script name that has no resource is expected to make the helper throw vCCException
            // rather than skip it.
            Assert.Throws<vCCException>(() => helper.ExecuteDbScripts(new[] { "Missing.sql" }, true));
        }

        [Fact]
        public void StartLoadsTheConfigurationWithTheUsersOwnValues()
        {
            // Stores two values under one key: a plain one, and one written by UpdateLicense for
            // the current user, alice. The loads below expect each user to see the most specific
            // value.
            ConfigDb.SaveConfigurationValue(PreferencesTypes.CoreLicense, "global licence");
            ConfigDb.UpdateLicense("alice's licence", true);

            // Bob has no value of his own, so loading is expected to fall back to the plain one.
            ConfigDb.CurrentUserName = "DOMAIN\\bob";
            Assert.True(GetPreferences.LoadConfigurationFromDatabase());
            Assert.Equal("global licence", GetPreferences.GetValueAsString(PreferencesTypes.CoreLicense));

            // As alice again, her own value is expected to win over the plain one.
            ConfigDb.CurrentUserName = "DOMAIN\\alice";
            Assert.True(GetPreferences.LoadConfigurationFromDatabase());
            Assert.Equal("alice's licence", GetPreferences.GetValueAsString(PreferencesTypes.CoreLicense));
            // UpdateConfigValue takes the key as the enum member's name. The overload with true is
            // expected to still give alice's stored licence after this update.
            GetPreferences.UpdateConfigValue("CoreLicense", string.Empty);
            Assert.Equal("alice's licence", GetPreferences.GetValueAsString(PreferencesTypes.CoreLicense, true));
            // An unknown key is expected to yield an empty string, not null or an exception.
            Assert.Equal(string.Empty, ConfigDb.LoadConfigurationValue("NoSuchKey", "DOMAIN\\alice"));
            // Allows up to five minutes of clock difference between the test host and the database
            // server.
            Assert.True(Math.Abs((ConfigDb.GetCurrentDBDate() - DateTime.Now).TotalMinutes) < 5);
        }

        [Fact]
        public void SecurityGroupsUsersAndAssignments()
        {
            SecurityGroup group = new SecurityGroup { Groupname = "Operators", Description = "run the servers" };
            // A new group is expected to get a positive id. The call for the empty group ignores
            // the return, yet later code reads empty.GroupId, so the id is also written into the
            // object.
            int groupId = SecurityDb.AddSecurityGroup(group);
            Assert.True(groupId > 0);
            SecurityGroup empty = new SecurityGroup { Groupname = "Empty" };
            SecurityDb.AddSecurityGroup(empty);
            // Alice is an Active Directory user with a SID and a domain, while carol is an
            // internal user with only a name. This difference decides which of the lookups below
            // find each of them.
            SecurityGroupUser user = new SecurityGroupUser { GroupId = groupId, SID = "S-1-5-21-1-2-3-1001", Domain = "DOMAIN", Username = "alice", UserType = SecurityGroupUserTypes.ActiveDirectory };
            SecurityDb.AddSecurityGroupUser(user);
            SecurityDb.AddSecurityGroupUser(new SecurityGroupUser { GroupId = groupId, Username = "carol", UserType = SecurityGroupUserTypes.InternalUsername });
            group.Description = "runs the servers";
            SecurityDb.UpdateSecurityGroup(group);

            // Reads the changes from the database instead of the cache.
            SecurityCacheProvider.DataProvider.ClearCache();
            List<SecurityGroup> groups = SecurityDb.GetAllSecurityGroups();
            SecurityGroup read = groups.Find(g => g.GroupId == groupId);
            // The first entry is expected to have id -1 ahead of the real groups, so groups are
            // found by id, not by position.
            Assert.Equal(-1, groups[0].GroupId);
            Assert.Equal("runs the servers", read.Description);
            // Members are expected in the order they were added.
            Assert.Equal(new[] { "alice", "carol" }, read.GroupUsers.ConvertAll(u => u.Username));
            // A group without members is expected to carry an empty list, not null.
            Assert.Empty(groups.Find(g => g.GroupId == empty.GroupId).GroupUsers);

            // Directory users match only as DOMAIN\name, so the bare "alice" finds nothing. The
            // internal user carol matches by her bare name.
            Assert.Equal(new List<int> { groupId }, SecurityDb.GetAllAssignedGroupsForUsername("DOMAIN\\alice"));
            Assert.Equal(new List<int> { groupId }, SecurityDb.GetAllAssignedGroupsForUsername("carol"));
            Assert.Empty(SecurityDb.GetAllAssignedGroupsForUsername("alice"));
            // Only the second SID belongs to alice. The first matches nothing, so the result is
            // expected to hold the one group once.
            IdentityReferenceCollection sids = new IdentityReferenceCollection();
            sids.Add(new SecurityIdentifier("S-1-5-21-1-2-3-1000"));
            sids.Add(new SecurityIdentifier("S-1-5-21-1-2-3-1001"));
            Assert.Equal(new List<int> { groupId }, SecurityDb.GetAllAssignedGroupsForSids(sids));
            // The single-user name list holds internal users such as carol but not directory users
            // such as alice.
            Assert.Contains("carol", SecurityDb.GetAuthSingleUsernames());
            Assert.DoesNotContain("alice", SecurityDb.GetAuthSingleUsernames());

            TreeNodeItem item = NewItem("secured", 0);
            // The empty group is given an assignment with no idents. It still counts as an
            // assignment: two are read back, and that one has an empty ident list.
            SecurityDb.UpdateSecurityAssignmentsOfItem(item.Id, ItemType, new List<SecurityGroupAssignments>
            {
                new SecurityGroupAssignments { GroupId = groupId, SecurityIdents = new List<string> { "Read", "Edit" } },
                new SecurityGroupAssignments { GroupId = empty.GroupId, SecurityIdents = new List<string>() }
            });
            // Idents come back in the order they were given.
            Assert.Equal(new List<string> { "Read", "Edit" }, SecurityDb.GetSecurityAssignmentsForGroup(groupId, item.Id));

            SecurityCacheProvider.DataProvider.ClearCache();
            List<SecurityGroupAssignments> assignments = SecurityDb.GetSecurityAssignmentsForItem(item.Id, ItemType);
            Assert.Equal(2, assignments.Count);
            // The assignment read fills GroupName from the group's record.
            Assert.Equal("Operators", assignments.Find(a => a.GroupId == groupId).GroupName);
            Assert.Empty(assignments.Find(a => a.GroupId == empty.GroupId).SecurityIdents);

            // Removes the empty group's assignment, alice's membership and the empty group itself.
            // After the cache is cleared, only the Operators assignment is expected to remain.
            SecurityDb.DeleteSecurityGroupForItem(item.Id, ItemType, empty.GroupId);
            SecurityDb.DeleteSecurityGroupUser(user);
            SecurityDb.DeleteSecurityGroup(empty.GroupId);
            SecurityCacheProvider.DataProvider.ClearCache();
            Assert.Single(SecurityDb.GetSecurityAssignmentsForItem(item.Id, ItemType));
            // Assignments are keyed by item id and type together, so the same id under another
            // type has none.
            Assert.Empty(SecurityDb.GetSecurityAssignmentsForItem(item.Id, ObjectTypes.vRDConnection));
            Assert.Null(SecurityDb.GetAllSecurityGroups().Find(g => g.GroupId == empty.GroupId));
            Assert.Empty(SecurityDb.GetAllAssignedGroupsForUsername("DOMAIN\\alice"));
        }

        [Fact]
        public void FailedUpdateOfPermissionsIsRolledBack()
        {
            TreeNodeItem item = NewItem("rolled back", 0);
            // This test never creates group 7. An assignment is stored for that id all the same.
            SecurityGroupAssignments assignment = new SecurityGroupAssignments { GroupId = 7, SecurityIdents = new List<string> { "Read" } };
            SecurityDb.UpdateSecurityIdentsOfGroup(item.Id, ItemType, assignment);

            // A 101-character ident is expected to make the update fail. The check afterwards
            // expects the earlier ["Read"] to be intact, so a failed replace must leave no partial
            // change, not even the valid "Edit".
            assignment.SecurityIdents = new List<string> { "Edit", new string('x', 101) };
            Assert.ThrowsAny<Exception>(() => SecurityDb.UpdateSecurityIdentsOfGroup(item.Id, ItemType, assignment));
            Assert.Equal(new List<string> { "Read" }, SecurityDb.GetSecurityAssignmentsForGroup(7, item.Id));
        }

        [Fact]
        public void DataItemsAndTheirTabPages()
        {
            TreeNodeItem parent = NewItem("parent", 0);
            TreeNodeItem child = NewItem("child", parent.Id);
            child.Description = "first child";
            DataItemsDb.UpdateDataItem(child);
            // The image id is read back as ExtendedImageId.
            DataItemsDb.UpdateDataItemImageId(child.Id, 5);

            TreeNodeItem read = DataItemsDb.GetDataItemById(child.Id);
            Assert.Equal("first child", read.Description);
            Assert.Equal(5, read.ExtendedImageId);
            // LastUpdateBy is taken from ConfigDb.CurrentUserName, which the constructor set.
            Assert.Equal("DOMAIN\\alice", read.LastUpdateBy);
            Assert.Equal(child.Id, Assert.Single(DataItemsDb.GetDataItems(ItemType, parent.Id)).Id);
            Assert.Equal(child.Id, DataItemsDb.GetDataItemByName(ItemType, "child").Id);

            // The first insert of a tab page returns true; the same page inserted again for the
            // same item returns false.
            Assert.True(DataItemsDb.InsertDataItemTabPage(child.Id, TabPageTypes.Clone));
            Assert.False(DataItemsDb.InsertDataItemTabPage(child.Id, TabPageTypes.Clone));
            // Finds the items of the type that carry the given tab page.
            Assert.Equal(child.Id, Assert.Single(DataItemsDb.GetDataItemsByType(ItemType, TabPageTypes.Clone)).Id);
            DataItemsDb.InsertDynamicHideObjectTypes(child.Id, ObjectTypes.vICM_Site);
            Assert.Equal(new List<ObjectTypes> { ObjectTypes.vICM_Site }, DataItemsDb.GetDynamicHideObjectTypes(child.Id));
            // Gives the item extension rows, so the delete below runs with extensions present.
            new ExtensionDb().SetDataItemExtensions(child.Id, 1, new[] { "a", "b" });

            // The delete is expected to remove the item's tab pages and hidden object types as
            // well.
            DataItemsDb.DeleteDataItem(child.Id);
            Assert.Null(DataItemsDb.GetDataItemById(child.Id));
            Assert.False(DataItemsDb.DataItemExist(child.Id));
            Assert.Empty(DataItemsDb.SelectAllDataItemTabPages(child.Id));
            Assert.Empty(DataItemsDb.GetDynamicHideObjectTypes(child.Id));
            // stale is the same object as child. Reloading a deleted item is expected to leave it
            // as it was.
            TreeNodeItem stale = child;
            DataItemsDb.ReloadDataItem(ref stale);
            Assert.Equal("first child", stale.Description);
        }

        [Fact]
        public void LocksHeldByAnotherUserAreRefused()
        {
            NodeObjectType type = new NodeObjectType { LockObjectType = ItemType };
            TreeNodeItem parent = NewItem("locked parent", 0);
            // The chain is parent → middle → item, so the lookup by parent below is expected to
            // reach locks more than one level down.
            TreeNodeItem item = NewItem("locked", NewItem("middle", parent.Id).Id);
            item.Locked = true;
            Assert.True(LockDb.UpdateItemLockStatus(item, type));

            ConfigDb.CurrentUserName = "DOMAIN\\bob";
            TreeNodeItem seen = DataItemsDb.GetDataItemById(item.Id);
            LockDb.LoadItemLockStatus(ref seen, type);
            Assert.True(seen.Locked);
            Assert.Equal("DOMAIN\\alice", seen.LockedBy);
            Assert.False(seen.LockedByCurrentUser);
            seen.Locked = false;
            // Bob cannot clear alice's lock, so the update returns false.
            Assert.False(LockDb.UpdateItemLockStatus(seen, type));
            List<int> own = new List<int>();
            // Returns true while the list stays empty, and false once the user's own lock was
            // added, as alice's call shows with its single id.
            Assert.True(LockDb.GetLockItemsForParent(own, parent.Id, ItemType, "DOMAIN\\bob"));
            Assert.Empty(own);

            ConfigDb.CurrentUserName = "DOMAIN\\alice";
            Assert.False(LockDb.GetLockItemsForParent(own, parent.Id, ItemType, "DOMAIN\\alice"));
            Assert.Single(own);
            item.Locked = false;
            Assert.True(LockDb.UpdateItemLockStatus(item, type));
            LockDb.LoadItemLockStatus(ref item, type);
            Assert.False(item.Locked);
        }

        [Fact]
        public void ChangeErrorAndSecurityLogsAreKeptApart()
        {
            // Empties the common log so the order and count checks below see only this test's
            // rows.
            LogsDb.DeleteHistoryLogs(LogsDb.LogTypes.common, 0, 0, string.Empty);
            new ChangeLogHelper().InsertChangeLog(3, "item", (int)ItemType, string.Empty, TopicTypes.Infrastructure, ModuleTypes.Core, ChangeLogActions.Add, "Log.Add", "added");
            new ChangeLogHelper().InsertChangeLog("second", TopicTypes.Infrastructure, ModuleTypes.Core, ChangeLogActions.Add, "Log.Add", "added");
            LogsDb.InsertSecurityLog("DOMAIN\\alice", SecurityLogActions.Logon, false);

            DataTable changes = LogsDb.GetLogs(LogsDb.LogTypes.common);
            // Expected newest first: "second" was inserted after "item".
            Assert.Equal(new[] { "second", "item" }, new[] { changes.Rows[0]["ItemName"], changes.Rows[1]["ItemName"] });
            // Filters by name because the security log may hold rows from elsewhere.
            DataRow security = Assert.Single(LogsDb.GetLogs(LogsDb.LogTypes.security).Select("Username = 'DOMAIN\\alice'"));
            Assert.Equal((int)SecurityLogActions.Logon, Convert.ToInt32(security["Action"]));
            Assert.False(Convert.ToBoolean(security["Successful"]));
            // Details of 5000 characters are expected to be cut to 4000 on insert.
            LogsDb.InsertErrorLog(vCCExceptionSource.Database.ToString(), "Error reading", new string('x', 5000));
            DataRow error = Assert.Single(LogsDb.GetLogs(LogsDb.LogTypes.error).Rows.Cast<DataRow>());
            Assert.Equal("Error reading", error["Message"]);
            Assert.Equal(4000, error["Details"].ToString().Length);

            // These calls are expected to drop the older "item" row and keep only "second". The
            // next call is expected to keep that one row.
            LogsDb.DeleteHistoryLogs(LogsDb.LogTypes.common, 0, 1, string.Empty);
            Assert.Equal("second", Assert.Single(LogsDb.GetLogs(LogsDb.LogTypes.common).Rows.Cast<DataRow>())["ItemName"]);
            LogsDb.DeleteHistoryLogs(LogsDb.LogTypes.common, 1, 0, string.Empty);
            Assert.Single(LogsDb.GetLogs(LogsDb.LogTypes.common).Rows);
        }

        [Fact]
        public void UserSettingsAndTreeState()
        {
            Assert.False(UserSettingsDb.GetUserSettings("DOMAIN\\alice", UserSettingTypes.TreeView).UserSettingExists);
            UserSettingsDb.SaveUserSettings("DOMAIN\\alice", UserSettingTypes.TreeView, new UserSetting { UserSetting1 = 1, UserSetting4 = "wide", UserSetting5 = new DateTime(2020, 1, 2) });
            // A second save for the same user and type replaces the first; the read gives 2 and
            // "narrow".
            UserSettingsDb.SaveUserSettings("DOMAIN\\alice", UserSettingTypes.TreeView, new UserSetting { UserSetting1 = 2, UserSetting4 = "narrow", UserSetting5 = new DateTime(2020, 1, 2) });

            UserSetting read = UserSettingsDb.GetUserSettings("DOMAIN\\alice", UserSettingTypes.TreeView);
            Assert.True(read.UserSettingExists);
            Assert.Equal(2, read.UserSetting1);
            Assert.Equal("narrow", read.UserSetting4);
            Assert.Equal(new DateTime(2020, 1, 2), read.UserSetting5);
            // Settings are per user, so bob has none.
            Assert.False(UserSettingsDb.GetUserSettings("DOMAIN\\bob", UserSettingTypes.TreeView).UserSettingExists);

            // Tree state is stored per topic, so the Workspace topic stays empty.
            UserSettingsDb.SaveUserTreeState("DOMAIN\\alice", TopicTypes.Infrastructure, new List<TreeStateItem> { new TreeStateItem() });
            Assert.Single(UserSettingsDb.GetUserTreeStateItems("DOMAIN\\alice", TopicTypes.Infrastructure));
            Assert.Empty(UserSettingsDb.GetUserTreeStateItems("DOMAIN\\alice", TopicTypes.Workspace));
        }
    }
}
