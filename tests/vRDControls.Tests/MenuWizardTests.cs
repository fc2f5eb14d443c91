/*
 * Drives the connection wizard and MenuHandler's CSV import and export through their real dialogs.
 * MenuTree.Answer waits for the modal DialogWizardTemplate, runs the given steps on it from a
 * timer and then closes it. MenuTree.Messages records the message boxes. Each test opens the tree,
 * selects the Servers folder and checks the store through StoreManager. Work that the dialogs
 * leave running in the background is awaited with WaitFor or WaitForWorker before anything is
 * asserted.
 */
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using prileno.vCCAPI;
using prileno.vCCCommonLib.Dialogs;
using prileno.vCCCommonLib.ModuleAccess;
using prileno.vCCDesktopFrontend.Controls;
using prileno.vRDCommonLib;
using prileno.vRDCommonLib.Params;
using prileno.vRDControls.Dialogs;
using prileno.vRDControls.TabPages;
using prileno.vRDResources;
using Xunit;

namespace prileno.vRDControls.Tests
{
    /// <summary>
    /// New connections through the connection wizard, and the CSV export and import of a folder.
    /// </summary>
    public class MenuWizardTests
    {
        private static void Type(Control parent, string name, string text)
        {
            // Searches nested children too and takes the first visible match, so a hidden control
            // of the same name is skipped. First throws if no visible one exists.
            TextBoxBase box = (TextBoxBase)parent.Controls.Find(name, true).First(c => c.Visible);
            box.Focus();
            box.Text = text;
        }

        [Fact]
        public void ConnectionWizard_CreatesTheNewConnectionInTheSelectedFolder()
        {
            TopicTreeViewControl tree = MenuTree.Open();
            MenuTree.Select(tree, MenuTree.FolderId);
            // NewTreeNode opens the wizard modally, and the steps below run from Answer's timer
            // while it is open.
            MenuTree.Answer<DialogWizardTemplate>(() => tree.NewTreeNode("Connection"), wizard =>
            {
                wizard.buttonNext.PerformClick();
                // Lets the next page show before Type looks for its text boxes, because Type
                // accepts only visible controls.
                Application.DoEvents();
                Type(wizard, "txtName", "web01");
                Type(wizard, "txtComputerName", "web01.lan");
                wizard.buttonNext.PerformClick();
                Assert.Equal(DialogResult.OK, wizard.DialogResult);
            });
            // the tree creates the item in the background and selects it
            MenuTree.WaitFor(() => tree.TreeViewDataItems.SelectedNode != null && tree.TreeViewDataItems.SelectedNode.Text == "web01");
            // Single also checks that exactly one connection named web01 was created.
            ConnectionParams created = StoreManager.GetSubConnectionsSorted(MenuTree.FolderId).Single(c => c.GeneralParams.ConnectionName == "web01");
            Assert.Equal("web01.lan", created.GeneralParams.ServerName);
        }

        [Fact]
        public void CSVImport_CreatesTheConnectionsAndFoldersOfTheFile()
        {
            TopicTreeViewControl tree = MenuTree.Open();
            MenuTree.Select(tree, MenuTree.FolderId);
            string file = Path.Combine(Path.GetTempPath(), "vrd-import.csv");
            // Each line has seven quoted fields separated by semicolons. The test checks that the
            // first, second, fifth and last fields become the connection name, server, protocol
            // and subfolder.
            File.WriteAllLines(file, new[] { "\"db01\";\"db01.lan\";\"\";\"\";\"RDP\";\"3389\";\"Databases\"", "\"db02\";\"db02.lan\";\"\";\"\";\"SSH\";\"22\";\"Databases\"" });
            MenuTree.Answer<DialogWizardTemplate>(() => MenuHandler.OnCSVImport(file), wizard =>
            {
                // Next stays disabled until the wizard is ready, so the test waits for it.
                MenuTree.WaitFor(() => wizard.buttonNext.Enabled);
                wizard.buttonNext.PerformClick();
                Application.DoEvents();
                wizard.buttonNext.PerformClick();
                Assert.Equal(DialogResult.OK, wizard.DialogResult);
                // The wizard has already closed with OK while the third page's worker may still be
                // writing connections, so the test waits for that worker before reading the store.
                MenuTree.WaitForWorker(DialogTests.All(wizard).OfType<ConnectionWizardPage3>().Single(), "backgroundWorkerCreateCsv");
            });
            FolderParams folder = StoreManager.GetSubFoldersSorted(MenuTree.FolderId, FolderTypes.Connections).Single();
            Assert.Equal("Databases", folder.Name);
            Assert.Equal(new[] { "db01|db01.lan|RDP", "db02|db02.lan|SSH" }, StoreManager.GetSubConnectionsSorted(folder.Id)
                .Select(c => c.GeneralParams.ConnectionName + "|" + c.GeneralParams.ServerName + "|" + c.GeneralParams.DefaultProtocol).ToArray());
        }

        /// <summary>
        /// The free licence exports no more than 15 connections and says so.
        /// </summary>
        [Fact]
        public void CSVExport_WritesTheFolderAndStopsAtTheFreeLicenceCap()
        {
            TopicTreeViewControl tree = MenuTree.Open();
            ModuleStructure module = (ModuleStructure)ModuleAccessor.GetModule(prileno.vCCAPI.Modules.ModuleTypes.RemoteDesktop).ModuleData.ModuleOriginal;
            // Adds srv3 to srv16, which brings the folder to 16 connections.
            for (int i = 3; i <= 16; i++)
                MenuTree.AddConnection(module, "srv" + i);
            MenuTree.Select(tree, MenuTree.FolderId);
            string file = Path.Combine(Path.GetTempPath(), "vrd-export.csv");

            // Under the Enterprise licence set by Open, the export shows one message and writes
            // one line for each of the 16 connections.
            Assert.Single(MenuTree.Messages(() => MenuHandler.OnCSVExport(file)));
            Assert.Equal(16, File.ReadAllLines(file).Length);
            Assert.Equal("\"srv1\";\"srv1.lan\";\"\";\"\";\"RDP\";\"3389\";\"\"", File.ReadAllLines(file)[0]);

            MenuTree.SetLicense("vRDFree");
            Assert.Equal(2, MenuTree.Messages(() => MenuHandler.OnCSVExport(file)).Count);
            // Under the free licence the export shows a second message, and the rewritten file has
            // 15 lines instead of 16.
            Assert.Equal(15, File.ReadAllLines(file).Length);
        }
    }
}
