using System.Collections.Generic;
using System.Windows.Forms;

namespace prileno.vCCAPI.TabPage
{
    /// <summary>
    /// Gives the type of a tab page.
    /// </summary>
    public interface ITabPageType
    {
        TabPageTypes Id { get; }
    }

    /// <summary>
    /// The data the desktop hands to a tab page.
    /// </summary>
    public interface ITabPageData
    {
        ITreeNodeItem TreeNodeItem { get; }

        IDetailFormObject DetailFormObject { get; }

        ITabPageType TabPageType { get; }
    }

    /// <summary>
    /// A tab page of the detail panel.
    /// </summary>
    public interface ITabPageBase
    {
        ITabPageData TabPageData { get; set; }

        UserControl TabPageUserControl { get; }

        void TabPageLoadData();

        void TabPageShow();

        void TreeNodeItemLeft();

        bool TreeNodeItemSave();

        SaveValidateResults TreeNodeItemChanged();
    }

    /// <summary>
    /// A tab page that creates, deletes and renames the data of its item.
    /// </summary>
    public interface ITabPageDataItem
    {
        bool TreeNodeItemCreate(object newExtension);

        bool TreeNodeItemDelete(bool firstItem);

        bool TreeNodeItemRename(string oldName, string newName);
    }

    /// <summary>
    /// A tab page that exports data.
    /// </summary>
    public interface ITabPageExport
    {
        List<ImportExportData> ExportFeatures();

        void ExportStart(string featureName, UserControl featureControl);
    }

    /// <summary>
    /// A tab page that enables its export button itself.
    /// </summary>
    public interface ITabPageExportExtensions
    {
        bool ExportButtonEnabled();
    }

    /// <summary>
    /// A tab page that imports data.
    /// </summary>
    public interface ITabPageImport
    {
        List<ImportExportData> ImportFeatures();

        void ImportStart(string featureName, UserControl featureControl);
    }

    /// <summary>
    /// A tab page that enables its import button itself.
    /// </summary>
    public interface ITabPageImportExtensions
    {
        bool ImportButtonEnabled();
    }

    /// <summary>
    /// A tab page that copies the data of its item.
    /// </summary>
    public interface ITabPageCopy
    {
        bool AllowCopy(ITreeNodeItem newParentTreeNodeItem);

        bool TreeNodeItemCopy(ITreeNodeItem oldTreeNodeItem, bool copyFromCommandLine);
    }

    /// <summary>
    /// A tab page that is asked before its item moves.
    /// </summary>
    public interface ITabPageMove
    {
        bool AllowMove(ITreeNodeItem newParentTreeNodeItem);

        void ItemMoved(ITreeNodeItem oldParentTreeNodeItem);
    }

    /// <summary>
    /// A tab page that adds items to the context menu of the tree.
    /// </summary>
    public interface ITabPageExtentContextMenu
    {
        List<ToolStripMenuItem> ContextMenuItems { get; }
    }

    /// <summary>
    /// A tab page that handles a double click on its item.
    /// </summary>
    public interface ITabPageDoubleClick
    {
        void DoubleClick();
    }

    /// <summary>
    /// A tab page with its own help topic.
    /// </summary>
    public interface ITabPageHelpTopic
    {
        int HelpTopicId { get; }
    }

    /// <summary>
    /// A tab page that sets the focus itself.
    /// </summary>
    public interface ITabPageSetFocus
    {
        void TabPageSetFocus();
    }

    /// <summary>
    /// A tab page that can be printed.
    /// </summary>
    public interface ITabPagePrintable
    {
    }
}
