/*
 * Tests the user administration dialog and the quick search of two dock panels. The dialog test
 * adds a domain user and an internal user to the shared environment. It then checks that the
 * dialog groups the users by kind and resets and deletes through its buttons, with each
 * confirmation answered Yes through TestEnvironment.CloseModals. The panel test needs no
 * environment: it gives each panel a two-node tree, types into the search box and checks which
 * nodes stay visible. Tests in the xUnit collection Environment run one after another.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using CloudAdminAPI.Security;
using CloudAdminCommon.Access;
using CloudAdminCommon.DataObjects;
using CloudAdminUI.Dialogs;
using CloudAdminUI.DockControls;
using DevComponents.AdvTree;
using Xunit;

namespace CloudAdminPlugIns.Tests
{
    /// <summary>
    /// The administration dialogs and dock panels of CloudAdminUI (002).
    /// </summary>
    [Collection("Environment")]
    public class DialogTests
    {
        [Fact]
        public void UsersAdministrationListsTheUsersByKindAndDeletesTheSelectedOne()
        {
            TestEnvironment.Open();
            var internalUser = new ConsoleUser { Id = Guid.NewGuid(), Username = "carol", UserType = SecurityUserTypes.Internal, PasswordHash = "x" };
            EnvironmentAccessor.CurrentEnvironment.Users.Add(new ConsoleUser { Id = Guid.NewGuid(), Username = "alice", Domain = "LAB", UserType = SecurityUserTypes.Domain });
            EnvironmentAccessor.CurrentEnvironment.Users.Add(internalUser);
            using (var dialog = new UsersAdministrationDialog())
            {
                dialog.Show();
                ListView list = TestEnvironment.Field<ListView>(dialog, "listViewExUsers");
                // Group 0 holds the domain user, shown as name@domain, and group 1 holds the
                // internal user.
                Assert.Equal("alice@LAB", list.Groups[0].Items.Cast<ListViewItem>().Single().Text);
                ListViewItem carol = list.Groups[1].Items.Cast<ListViewItem>().Single();
                carol.Selected = true;
                // The reset button is enabled once the internal user is selected.
                Assert.True(TestEnvironment.Field<Button>(dialog, "buttonXResetPassword").Enabled);

                TestEnvironment.CloseModals(() => TestEnvironment.Click(dialog, "buttonXResetPassword"), DialogResult.Yes);
                // Answering Yes clears the stored hash to an empty string.
                Assert.Equal(string.Empty, internalUser.PasswordHash);
                list.Groups[1].Items[0].Selected = true;
                TestEnvironment.CloseModals(() => TestEnvironment.Click(dialog, "buttonXDelete"), DialogResult.Yes);
                Assert.DoesNotContain(DataAccessor.ConsoleUserGetAll(), u => u.Username == "carol");
                // After the delete, only the domain user is left in the list.
                Assert.Single(list.Items);
            }
        }

        [Theory]
        [InlineData(typeof(NavigationControl))]
        [InlineData(typeof(LayoutsViewsControl))]
        public void DockPanelHidesTheNodesTheQuickSearchDoesNotMatch(Type panelType)
        {
            var tree = new AdvTree();
            tree.Nodes.Add(new Node("Servers"));
            tree.Nodes.Add(new Node("Clients"));
            // dynamic lets both panel types be driven through the same AdvTree property and
            // CheckFilterAfterRefresh call.
            dynamic panel = Activator.CreateInstance(panelType);
            panel.AdvTree = tree;
            using (var host = new Form())
            {
                host.Controls.Add((Control)panel);
                // The panel sits in a shown form so that it and its search box exist on screen
                // before the search text is set.
                host.Show();
                TestEnvironment.Field<TextBox>((object)panel, "textBoxXSearch").Text = "serv";
                panel.CheckFilterAfterRefresh();
                // "serv" matches Servers, so that node stays visible while Clients is hidden.
                Assert.True(tree.Nodes[0].Visible);
                Assert.False(tree.Nodes[1].Visible);
            }
        }
    }
}
