using System.IO;
using System.Linq;
using System.Reflection;
using prileno.vCCAPI;
using prileno.vCCAPI.TabPage;
using prileno.vCCCommonLib.Controls.ImportExport;
using prileno.vCCCommonLib.Factory;
using prileno.vCCDesktopFrontend.Controls;
using prileno.vRDCommonLib;
using prileno.vRDCommonLib.Params;
using Xunit;

namespace prileno.vRDControls.Tests
{
    /// <summary>
    /// The XML export and import features of the connection tab page, as the desktop's export and
    /// import wizards start them.
    /// </summary>
    public class MenuImportExportTests
    {
        private static object TabPage(TopicTreeViewControl tree)
        {
            DetailFormObject detailForm = (DetailFormObject)typeof(TopicTreeViewControl).GetField("m_DetailFormTemplate", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(tree);
            return detailForm.GetTabPagesOfType(typeof(ITabPageExport)).Single();
        }

        [Fact]
        public void XmlExportAndImport_CopyAFolderWithItsConnections()
        {
            TopicTreeViewControl tree = MenuTree.Open();
            string file = Path.Combine(Path.GetTempPath(), "vrd-export.vre");
            File.Delete(file);
            MenuTree.Select(tree, MenuTree.FolderId);
            ITabPageExport exportPage = (ITabPageExport)TabPage(tree);
            ImportExportData export = exportPage.ExportFeatures()[0];
            ((SelectStandardFileControl)export.FeatureUserControl).FileName = file;
            Assert.Single(MenuTree.Messages(() => exportPage.ExportStart(export.FeatureName, export.FeatureUserControl)));
            Assert.True(File.Exists(file));

            int copyId = MenuTree.AddFolder("Copy");
            tree.RefreshTree();
            MenuTree.Select(tree, copyId);
            ITabPageImport importPage = (ITabPageImport)TabPage(tree);
            ImportExportData import = importPage.ImportFeatures()[0];
            ((SelectStandardFileControl)import.FeatureUserControl).FileName = file;
            Assert.Single(MenuTree.Messages(() => importPage.ImportStart(import.FeatureName, import.FeatureUserControl)));

            // the folder's content lands in the folder imported into
            Assert.Equal(new[] { "srv1", "srv2" }, StoreManager.GetSubConnectionsSorted(copyId).Select(c => c.GeneralParams.ConnectionName).ToArray());
            Assert.Equal(2, StoreManager.GetSubConnectionsSorted(MenuTree.FolderId).Count);
        }
    }
}
