/*
 * Drives the export and import features of the tab page that the tree's detail form offers for the
 * selected node. Each feature gets a file name on its file control and runs inside
 * MenuTree.Messages, which answers each message box and returns its text. Each test starts from
 * MenuTree.Open, which sets up a Servers folder holding srv1 and srv2, and afterwards reads the
 * results back through StoreManager.
 */
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using prileno.vCCAPI;
using prileno.vCCAPI.TabPage;
using prileno.vCCCommonLib.Controls.ImportExport;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.ModuleAccess;
using prileno.vCCDesktopFrontend.Controls;
using prileno.vRDCommonLib;
using prileno.vRDCommonLib.Params;
using prileno.vRDResources;
using Xunit;

namespace prileno.vRDControls.Tests
{
    /// <summary>
    /// The XML export and import features of the connection tab page, as the desktop's export and
    /// import wizards start them.
    /// </summary>
    public class MenuImportExportTests
    {
        /// <summary>
        /// Gets the tab page from the tree's private detail form template. The same object is later
        /// cast to ITabPageImport, so the tests need this one page to offer both export and import.
        /// Single throws if no page or more than one page implements ITabPageExport.
        /// </summary>
        private static object TabPage(TopicTreeViewControl tree)
        {
            // The field name must match the private field of TopicTreeViewControl. If it does not,
            // GetField returns null and the GetValue call throws.
            DetailFormObject detailForm = (DetailFormObject)typeof(TopicTreeViewControl).GetField("m_DetailFormTemplate", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(tree);
            return detailForm.GetTabPagesOfType(typeof(ITabPageExport)).Single();
        }

        [Fact]
        public void XmlExportAndImport_CopyAFolderWithItsConnections()
        {
            TopicTreeViewControl tree = MenuTree.Open();
            string file = Path.Combine(Path.GetTempPath(), "vrd-export.vre");
            // File.Delete does not throw on a missing file. Deleting it here keeps a file from an
            // earlier run from passing the File.Exists check below.
            File.Delete(file);
            // The selected node is the source of the export, so the folder is selected first.
            MenuTree.Select(tree, MenuTree.FolderId);
            ITabPageExport exportPage = (ITabPageExport)TabPage(tree);
            ImportExportData export = exportPage.ExportFeatures()[0];
            ((SelectStandardFileControl)export.FeatureUserControl).FileName = file;
            Assert.Single(MenuTree.Messages(() => exportPage.ExportStart(export.FeatureName, export.FeatureUserControl)));
            Assert.True(File.Exists(file));

            // The folder is added directly to the store, so the tree must be refreshed before the
            // folder can be selected as the import target.
            int copyId = MenuTree.AddFolder("Copy");
            tree.RefreshTree();
            MenuTree.Select(tree, copyId);
            ITabPageImport importPage = (ITabPageImport)TabPage(tree);
            ImportExportData import = importPage.ImportFeatures()[0];
            ((SelectStandardFileControl)import.FeatureUserControl).FileName = file;
            Assert.Single(MenuTree.Messages(() => importPage.ImportStart(import.FeatureName, import.FeatureUserControl)));

            // the folder's content lands in the folder imported into
            Assert.Equal(new[] { "srv1", "srv2" }, StoreManager.GetSubConnectionsSorted(copyId).Select(c => c.GeneralParams.ConnectionName).ToArray());
            // The source folder still holds its two connections, so the import copied them rather
            // than moved them.
            Assert.Equal(2, StoreManager.GetSubConnectionsSorted(MenuTree.FolderId).Count);
        }

        /// <summary>
        /// Runs the backup (export) or restore (import) feature of the tab page on the file.
        /// </summary>
        private static List<string> Feature(TopicTreeViewControl tree, bool backup, string file, int index)
        {
            object page = TabPage(tree);
            // The feature is picked by its position in the page's list, and the same index chooses
            // from the export list or the import list.
            ImportExportData feature = backup ? ((ITabPageExport)page).ExportFeatures()[index] : ((ITabPageImport)page).ImportFeatures()[index];
            ((SelectStandardFileControl)feature.FeatureUserControl).FileName = file;
            // Returns every message box text shown while the feature runs, in the order shown.
            return MenuTree.Messages(() =>
            {
                if (backup)
                    ((ITabPageExport)page).ExportStart(feature.FeatureName, feature.FeatureUserControl);
                else
                    ((ITabPageImport)page).ImportStart(feature.FeatureName, feature.FeatureUserControl);
            });
        }

        [Fact]
        public void BackupAndRestore_GiveBackEveryConnectionAlsoOfTheSameName()
        {
            TopicTreeViewControl tree = MenuTree.Open();
            // A second srv1 in the same folder gives the backup two connections with the same
            // name, and the restore must keep both.
            MenuTree.AddConnection((ModuleStructure)ModuleAccessor.GetModule(prileno.vCCAPI.Modules.ModuleTypes.RemoteDesktop).ModuleData.ModuleOriginal, "srv1");
            string file = Path.Combine(Path.GetTempPath(), "vrd-backup.vrb");
            File.Delete(file);
            Feature(tree, true, file, 3);
            // The folder is deleted directly through the store provider between opening and
            // closing its connection. The restore must therefore bring back the folder as well as
            // its connections.
            StoreManager.StoreProvider.OpenConnection();
            StoreManager.StoreProvider.DeleteFolder(MenuTree.FolderId);
            StoreManager.StoreProvider.CloseConnection();

            Feature(tree, false, file, 3);
            // Single fails unless the restore leaves exactly one connection folder under root id
            // 0.
            FolderParams servers = StoreManager.GetSubFoldersSorted(0, FolderTypes.ConnectionFolder).Single();
            Assert.Equal(new[] { "srv1", "srv1", "srv2" }, StoreManager.GetSubConnectionsSorted(servers.Id).Select(c => c.GeneralParams.ConnectionName).OrderBy(n => n).ToArray());
        }

        [Fact]
        public void RestoreAndImport_FromAMissingFileLeaveTheStoreAsItWas()
        {
            TopicTreeViewControl tree = MenuTree.Open();
            string missing = Path.Combine(Path.GetTempPath(), "vrd-missing.vrb");
            File.Delete(missing);
            // A restore from a file that does not exist shows two messages in this order, the
            // warning and then the format error.
            Assert.Equal(new[] { ConnectionMenu.Strings.GetString("MessageBox_Restore_Warning"), ConnectionMenu.Strings.GetString("MessageBox_Restore_FileFormatError") }, Feature(tree, false, missing, 3));
            MenuTree.Select(tree, MenuTree.FolderId);
            // The import, with the folder selected, shows only the format error.
            Assert.Equal(new[] { ConnectionMenu.Strings.GetString("MessageBox_Restore_FileFormatError") }, Feature(tree, false, missing, 0));
            // The folder still has its two connections, so neither failed run changed the store.
            Assert.Equal(2, StoreManager.GetSubConnectionsSorted(MenuTree.FolderId).Count);
        }
    }
}
