/*
 * Drives the login dialog and the security-group administration dialog, reaching their private
 * controls by reflection through TestEnvironment.Field and Click, while CloseModals answers any
 * message box they open and returns the captions. Each test first opens a fresh file environment
 * with TestEnvironment.Open. It seeds users, groups or assignments through EnvironmentAccessor or
 * DataAccessor, then shows the dialog. It checks both what the controls display and what the data
 * store holds afterwards. Tree node names are edited through the tree's in-place TextBox, with key
 * presses raised on it directly.
 */
using System;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using CloudAdminAPI.Security;
using CloudAdminCommon.Access;
using CloudAdminCommon.DataObjects;
using CloudAdminCommon.Dialogs.BrowseAD;
using CloudAdminCommon.Helper;
using CloudAdminConsole.Helper;
using CloudAdminUI.Dialogs;
using DevComponents.AdvTree;
using DevComponents.DotNetBar;
using Xunit;

namespace CloudAdminPlugIns.Tests
{
    /// <summary>
    /// The login and security-group dialogs of CloudAdminUI (002).
    /// </summary>
    [Collection("Environment")]
    public class LoginAndSecurityTests
    {
        [Fact]
        public void LoginDialogTakesTheArgumentsAndStopsAtTheLicenceCheck()
        {
            TestEnvironment.Open();
            // The stored hash comes from EnvironmentLogin.GetPasswordHash("pw"), so the password
            // passed in the command-line arguments below matches this user.
            EnvironmentAccessor.CurrentEnvironment.Users.Add(new ConsoleUser
            {
                Id = Guid.NewGuid(), Username = "carol", UserType = SecurityUserTypes.Internal, PasswordHash = EnvironmentLogin.GetPasswordHash("pw")
            });
            EnvironmentAccessor.Save();
            using (var dialog = new LoginDialog(false, new CmdLineArguments { LoginMethod = "1", LoginUsername = "carol", LoginPassword = "pw" }))
            {
                dialog.Show();
                // The user box shows LoginUsername and the environment box shows the environment
                // opened above, so the arguments reached the controls before any click.
                Assert.Equal("carol", TestEnvironment.Field<TextBox>(dialog, "textBoxUser").Text);
                Assert.Equal(EnvironmentAccessor.CurrentEnvironment.EnvironmentName, TestEnvironment.Field<TextBox>(dialog, "textBoxEnvironment").Text);

                // The credentials pass and the dialog then stops at the licence check: exactly one
                // modal box opens, captioned with the program's full name, and CloseModals
                // dismisses it with Cancel.
                Assert.Equal(new[] { ProgramName.Fullname }, TestEnvironment.CloseModals(() => TestEnvironment.Click(dialog, "buttonXLogin")));
                // DialogResult stays None and no licence is loaded, yet the profile already holds
                // the user name and login type from this attempt.
                Assert.Equal(DialogResult.None, dialog.DialogResult);
                Assert.Null(ConfigDataAccessor.License);
                Assert.Equal("carol", ProfileAccessor.Profile.LastLoginUsername);
                Assert.Equal(1, ProfileAccessor.Profile.LastLoginType);

                // A login that throws (here on a broken configuration file) says why.
                string config = System.IO.Path.GetTempFileName();
                // The configuration file is cut off inside an unclosed element, so reading it
                // during the next login attempt throws.
                System.IO.File.WriteAllText(config, "<Configuration><Instance>");
                prileno.vCCCommonLib.Configuration.GetXmlConfiguration.CustomizedConfigurationFile = config;
                try
                {
                    // The thrown error is reported in exactly one message box; only the count is
                    // checked, not the caption.
                    Assert.Single(TestEnvironment.CloseModals(() => TestEnvironment.Click(dialog, "buttonXLogin")));
                }
                finally
                {
                    // Reset in finally, so a failing assertion does not leave later tests in the
                    // shared collection reading the broken file.
                    prileno.vCCCommonLib.Configuration.GetXmlConfiguration.CustomizedConfigurationFile = string.Empty;
                }
                Assert.Equal(DialogResult.None, dialog.DialogResult);
            }
        }

        [Fact]
        public void SecurityGroupsAdministrationListsGroupsAndRemovesMembersAndGroups()
        {
            TestEnvironment.Open();
            var ops = new SecurityGroup { GroupId = Guid.NewGuid(), Groupname = "Ops" };
            DataAccessor.SecurityGroupSet(ops);
            // Administrators uses SecurityGroup.AdminGroupId and is marked built-in; it is the
            // group that survives the removals below.
            DataAccessor.SecurityGroupSet(new SecurityGroup { GroupId = SecurityGroup.AdminGroupId, Groupname = "Administrators", BuiltInGroup = true });
            DataAccessor.SecurityGroupUsersAdd(new SecurityGroupUsers { GroupId = ops.GroupId, UserType = SecurityGroupUserTypes.AD, Username = "alice", Domain = "LAB" });
            DataAccessor.SecurityGroupUsersAdd(new SecurityGroupUsers { GroupId = ops.GroupId, UserType = SecurityGroupUserTypes.Internal, Username = "carol" });
            using (var dialog = new SecurityGroupsAdministration())
            {
                dialog.Show();
                AdvTree tree = TestEnvironment.Field<AdvTree>(dialog, "advTree1");
                // Group nodes are the top level, Administrators before Ops, so Nodes[1] below is
                // the Ops group.
                Assert.Equal(new[] { "Administrators", "Ops" }, tree.Nodes.Cast<Node>().Select(n => n.Text));
                Node opsNode = tree.Nodes[1];
                Assert.Equal(new[] { "LAB\\alice", "carol" }, opsNode.Nodes.Cast<Node>().Select(n => n.Text));

                tree.SelectedNode = opsNode.Nodes[0];
                // With a member node selected, Remove asks a question answered Yes and deletes
                // only that member; the internal member remains in the stored group.
                TestEnvironment.CloseModals(() => TestEnvironment.Click(dialog, "buttonXRemove"), DialogResult.Yes);
                Assert.Equal("carol", DataAccessor.SecurityGroupGetAll().Single(g => g.Groupname == "Ops").GroupUsers.Single().Username);

                tree.SelectedNode = opsNode;
                // With the group node itself selected, Remove deletes the whole group, leaving the
                // built-in group as the only stored one.
                TestEnvironment.CloseModals(() => TestEnvironment.Click(dialog, "buttonXRemove"), DialogResult.Yes);
                Assert.Equal("Administrators", DataAccessor.SecurityGroupGetAll().Single().Groupname);

                // A new group left unnamed (Esc) gets a member, then its name: the member is stored with it.
                MethodInfo click = typeof(DevComponents.DotNetBar.BaseItem).GetMethod("RaiseClick", BindingFlags.Instance | BindingFlags.NonPublic);
                MethodInfo keyDown = typeof(Control).GetMethod("OnKeyDown", BindingFlags.Instance | BindingFlags.NonPublic);
                click.Invoke(TestEnvironment.Field<ButtonItem>(dialog, "buttonItemAddSecurityGroup"), null);
                keyDown.Invoke(tree.Controls[0].Controls.OfType<TextBox>().Single(), new object[] { new KeyEventArgs(Keys.Escape) });
                // The username menu item opens DialogLocalAccountInfo modally. This separate timer
                // fills in a user name and closes it with OK, where CloseModals would only answer
                // Cancel.
                using (var timer = new Timer { Interval = 300 })
                {
                    timer.Tick += (s, e) => Application.OpenForms.OfType<DialogLocalAccountInfo>().ToList().ForEach(d => { d.Username = "dave"; d.DialogResult = DialogResult.OK; });
                    timer.Start();
                    click.Invoke(TestEnvironment.Field<ButtonItem>(dialog, "buttonItemUsername"), null);
                }
                tree.SelectedNode.BeginEdit(0);
                TextBox editor = tree.Controls[0].Controls.OfType<TextBox>().Single();
                editor.Text = "Support";
                keyDown.Invoke(editor, new object[] { new KeyEventArgs(Keys.Enter) });
                Assert.Equal("dave", DataAccessor.SecurityGroupGetAll().Single(g => g.Groupname == "Support").GroupUsers.Single().Username);
            }
        }

        [Fact]
        public void SecurityGroupsAdministrationRejectedNamesLeaveTheStoredGroupsAlone()
        {
            TestEnvironment.Open();
            var ops = new SecurityGroup { GroupId = Guid.NewGuid(), Groupname = "Ops" };
            var dev = new SecurityGroup { GroupId = Guid.NewGuid(), Groupname = "Dev" };
            DataAccessor.SecurityGroupSet(ops);
            DataAccessor.SecurityGroupSet(dev);
            DataAccessor.SecurityIdentsOfGroupSet(new SecurityGroupAssignments { GroupId = ops.GroupId, ItemId = Guid.Empty, SecurityIdents = new System.Collections.Generic.List<string> { "Connect" } });
            using (var dialog = new SecurityGroupsAdministration())
            {
                dialog.Show();
                AdvTree tree = TestEnvironment.Field<AdvTree>(dialog, "advTree1");
                // Types into whichever in-place editor is open and commits with Enter, the same
                // way the previous test does.
                Action<string> type = text =>
                {
                    TextBox editor = tree.Controls[0].Controls.OfType<TextBox>().Single();
                    editor.Text = text;
                    typeof(Control).GetMethod("OnKeyDown", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(editor, new object[] { new KeyEventArgs(Keys.Enter) });
                };
                tree.SelectedNode = tree.Nodes[1];
                TestEnvironment.CloseModals(() => { TestEnvironment.Click(dialog, "buttonXCopy"); type("Dev"); });
                tree.SelectedNode = tree.Nodes[0];
                tree.Nodes[0].BeginEdit(0);
                // Nodes[0] is Dev, sorted before Ops; it is renamed to "Devs" and still has no
                // assignments from Ops.
                type("Devs");
                Assert.Empty(DataAccessor.SecurityAssignmentsGroupItemGet(dev.GroupId, Guid.Empty));

                tree.Nodes[0].BeginEdit(0);
                // Renaming Devs to the existing "Ops" is rejected with a message box, and the
                // stored name stays Devs.
                TestEnvironment.CloseModals(() => type("Ops"));
                tree.Nodes[0].BeginEdit(1);
                type("developers");
                Assert.Equal(new[] { "Devs", "Ops" }, DataAccessor.SecurityGroupGetAll().Select(g => g.Groupname).OrderBy(n => n));
            }
        }
    }
}
