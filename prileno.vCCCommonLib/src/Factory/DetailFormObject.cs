/*
 * Builds and drives the detail view of one tree item. It creates one control per visible tab page
 * type, loading each by reflection from its assembly and placing it as a tab in a
 * DetailUserControl. Each page gets a TabPageData that binds it to the current item and to this
 * form, and UpdateInstance replaces these bindings when the form is reused for another item. Item
 * events (change check, save, create, copy, rename, delete, move) go out to the pages, mostly to
 * those that implement the matching interface, and their answers are combined so that one refusing
 * page refuses the step. Subtype changes and tab page removals also write the item's tab page rows
 * to the database, except in file mode.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using prileno.vCCAPI;
using prileno.vCCAPI.NewDialog;
using prileno.vCCAPI.TabPage;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Database;
using prileno.vCCCommonLib.ExceptionHandler;
using prileno.vCCCommonLib.Helper;
using prileno.vCCCommonLib.ModuleAccess;

namespace prileno.vCCCommonLib.Factory
{
    /// <summary>
    /// The detail form of the selected tree item: the tab pages the modules declare for its
    /// object type, created from their assemblies, shown in DetailUserControl and told of what
    /// happens to the item (create, copy, move, rename, delete, save).
    /// </summary>
    public class DetailFormObject : IDetailFormObject, IDisposable
    {
        #region Members

        private NodeObjectType m_NodeObjectType;
        private TreeNodeItem m_TreeNodeItem;
        private ITopicTreeView m_TreeViewControl;
        private TreeNodeHelper m_TreeNodeHelper;
        private NodeObjectTypeCollection m_NodeObjectTypes;
        /// <summary>
        /// The list the form was built from, including hidden types that got no control.
        /// </summary>
        private ArrayList m_TabPageTypes;
        /// <summary>
        /// Only the pages that were actually created. It can be shorter than m_TabPageTypes, and
        /// every fan-out method iterates this list.
        /// </summary>
        private List<ITabPageBase> m_TabPages = new List<ITabPageBase>();
        /// <summary>
        /// Starts empty and is reset to an empty table after a delete; the setter never stores
        /// null.
        /// </summary>
        private Hashtable m_DeleteOptions = new Hashtable();

        #endregion

        #region Constructor

        /// <summary>
        /// Detail form with every tab page of the item's object type, data loaded.
        /// </summary>
        public DetailFormObject(NodeObjectType nodeObjectType, TreeNodeItem treeNodeItem, ITopicTreeView treeViewControl,
            TreeNodeHelper treeNodeHelper, NodeObjectTypeCollection nodeObjectTypes)
            : this(nodeObjectType, treeNodeItem, treeViewControl, treeNodeHelper, nodeObjectTypes,
                  ModuleAccessor.GetObjectTypeTabPages(nodeObjectType.ObjectType), true)
        {
        }

        /// <summary>
        /// With tabPageTypes null, the module list is queried as in the short constructor. With
        /// loadTabPageData false, the pages are created and bound but read no data.
        /// </summary>
        public DetailFormObject(NodeObjectType nodeObjectType, TreeNodeItem treeNodeItem, ITopicTreeView treeViewControl,
            TreeNodeHelper treeNodeHelper, NodeObjectTypeCollection nodeObjectTypes, ArrayList tabPageTypes, bool loadTabPageData)
        {
            m_NodeObjectType = nodeObjectType;
            m_TreeNodeItem = treeNodeItem;
            m_TreeViewControl = treeViewControl;
            m_TreeNodeHelper = treeNodeHelper;
            m_NodeObjectTypes = nodeObjectTypes;
            m_TabPageTypes = tabPageTypes ?? ModuleAccessor.GetObjectTypeTabPages(nodeObjectType.ObjectType);
            DetailUserControl = new DetailUserControl();

            foreach (TabPageType tabPageType in m_TabPageTypes)
            {
                if (tabPageType.IsHidden)
                {
                    continue;
                }
                ITabPageBase tabPage = CreateTabPage(tabPageType);
                if (tabPage == null)
                {
                    continue;
                }
                // The binding is set before TabPageLoadData, so the page is tied to this item and
                // form when it loads.
                tabPage.TabPageData = new TabPageData(treeNodeItem, this, tabPageType);
                if (loadTabPageData)
                {
                    tabPage.TabPageLoadData();
                }
                // A page is registered and shown only after it was created; tabs follow the order
                // of m_TabPageTypes.
                m_TabPages.Add(tabPage);
                DetailUserControl.AddTabPage(tabPageType, tabPage);
            }
        }

        /// <summary>
        /// The tab page control the type names (ControlFullName in AssemblyName beside the
        /// program); null, logged, when it cannot be created.
        /// </summary>
        private static ITabPageBase CreateTabPage(TabPageType tabPageType)
        {
            try
            {
                // AssemblyName is combined with the execution path, so it names a file beside the
                // program; a missing file throws and ends in the catch below.
                Assembly assembly = Assembly.LoadFrom(Path.Combine(ModuleAccessor.CurrentExecutionPath, tabPageType.AssemblyName));
                // CreateInstance returns null when the type is not found, and the as cast gives
                // null when the type is no ITabPageBase; both cases are logged and return null.
                ITabPageBase tabPage = assembly.CreateInstance(tabPageType.ControlFullName) as ITabPageBase;
                if (tabPage == null)
                {
                    vCCException.LogError(vCCExceptionType.Error, vCCExceptionSource.vCC, "No valid tab page",
                        tabPageType.ControlFullName + " in " + tabPageType.AssemblyName + " is no tab page");
                }
                return tabPage;
            }
            catch (Exception ex)
            {
                // Load and construction errors are logged without a message box and turned into
                // null, so the constructor skips the page and goes on with the others.
                vCCException.LogError(vCCExceptionType.Error, ex, vCCExceptionSource.vCC, "Error loading tab page",
                    tabPageType.ControlFullName + " in " + tabPageType.AssemblyName);
                return null;
            }
        }

        #endregion

        #region Properties

        public ITopicTreeView TreeViewControl
        {
            get { return m_TreeViewControl; }
        }

        public TreeNodeItem TreeNodeItem
        {
            get { return m_TreeNodeItem; }
        }

        /// <summary>
        /// The explicit interface member returns the same item as the public property.
        /// </summary>
        ITreeNodeItem IDetailFormObject.TreeNodeItem
        {
            get { return m_TreeNodeItem; }
        }

        public string Description
        {
            get { return m_TreeNodeItem.Description; }
        }

        /// <summary>ArrayList of TabPageType the form was built for.</summary>
        public ArrayList TabPageTypes
        {
            get { return m_TabPageTypes; }
        }

        /// <summary>The tab page controls (ITabPageBase).</summary>
        public List<ITabPageBase> TabPages
        {
            get { return m_TabPages; }
        }

        public int TabPageCount
        {
            get { return m_TabPages.Count; }
        }

        public DetailUserControl DetailUserControl { get; private set; }

        #endregion

        #region Tab pages

        public bool HasTreeNodeItemInterface(Type interfaceType)
        {
            return GetTabPagesOfType(interfaceType).Count > 0;
        }

        /// <summary>
        /// Keeps creation order; returns an empty list, not null, when no page matches.
        /// </summary>
        public List<object> GetTabPagesOfType(Type interfaceType)
        {
            List<object> pages = new List<object>();
            foreach (ITabPageBase tabPage in m_TabPages)
            {
                if (interfaceType.IsInstanceOfType(tabPage))
                {
                    pages.Add(tabPage);
                }
            }
            return pages;
        }

        /// <summary>
        /// The cast cannot fail, since every element passed IsInstanceOfType for T.
        /// </summary>
        private List<T> PagesOf<T>()
        {
            return GetTabPagesOfType(typeof(T)).ConvertAll(p => (T)p);
        }

        public void SelectTabPage(ITabPageType tabPageType)
        {
            DetailUserControl.SelectTabPage(tabPageType.Id);
        }

        /// <summary>
        /// Shows the selected tab page once the form is docked.
        /// </summary>
        public void AfterDock()
        {
            // Nothing is shown when there is no tab, for example when every type was hidden or
            // failed to load.
            if (DetailUserControl.SelectedTabPage != null)
            {
                DetailUserControl.SelectedTabPage.TabPageShow();
            }
        }

        public void SetFocus()
        {
            // Pages without ITabPageSetFocus are left alone, so the call may do nothing.
            ITabPageSetFocus tabPage = DetailUserControl.SelectedTabPage as ITabPageSetFocus;
            if (tabPage != null)
            {
                tabPage.TabPageSetFocus();
            }
        }

        /// <summary>
        /// Hands the form another item of the same tab pages and loads its data.
        /// </summary>
        public void UpdateInstance(TreeNodeItem treeNodeItem)
        {
            UpdateInstance(treeNodeItem, true);
        }

        public void UpdateInstance(TreeNodeItem treeNodeItem, bool loadTabPageData)
        {
            // The set of pages stays the same and only the item changes. Each page keeps the
            // TabPageType from its old TabPageData, which the constructor set.
            m_TreeNodeItem = treeNodeItem;
            foreach (ITabPageBase tabPage in m_TabPages)
            {
                tabPage.TabPageData = new TabPageData(treeNodeItem, this, tabPage.TabPageData.TabPageType);
                if (loadTabPageData)
                {
                    tabPage.TabPageLoadData();
                }
            }
        }

        /// <summary>
        /// Reloads the data of every tab page (after the item's attributes or the view mode changed).
        /// </summary>
        public void NotifyTabPagesAtrributeChanged()
        {
            foreach (ITabPageBase tabPage in m_TabPages)
            {
                tabPage.TabPageLoadData();
            }
        }

        public void ExpertModeChanged()
        {
            NotifyTabPagesAtrributeChanged();
        }

        public void TreeNodeItemInitialized()
        {
            NotifyTabPagesAtrributeChanged();
        }

        public void TreeNodeItemCreateStructureComplete(object newExtension)
        {
            NotifyTabPagesAtrributeChanged();
        }

        /// <summary>
        /// Enables the tab page of the type (first flag); the second asks for its data again.
        /// </summary>
        public void SetTabPageStatus(ITabPageType tabPageType, bool enabled, bool reload)
        {
            foreach (ITabPageBase tabPage in m_TabPages)
            {
                // Matched by Id, so every page of that type changes, not only the first.
                if (tabPage.TabPageData.TabPageType.Id == tabPageType.Id)
                {
                    tabPage.TabPageUserControl.Enabled = enabled;
                    if (reload)
                    {
                        tabPage.TabPageLoadData();
                    }
                }
            }
        }

        public void SetTabPageStatusAfterImport(ITabPageType tabPageType)
        {
            SetTabPageStatus(tabPageType, true, true);
        }

        /// <summary>
        /// Lets the pages be edited only while the item may be saved (not locked by another user).
        /// </summary>
        public void SetLockStatus(bool editable, bool lockStatusChanged)
        {
            foreach (ITabPageBase tabPage in m_TabPages)
            {
                tabPage.TabPageUserControl.Enabled = editable;
            }
        }

        public bool ImportButtonEnabled()
        {
            // True as soon as one importing page allows import; false when no page offers import.
            return PagesOf<ITabPageImportExtensions>().Exists(p => p.ImportButtonEnabled());
        }

        public bool ExportButtonEnabled()
        {
            return PagesOf<ITabPageExportExtensions>().Exists(p => p.ExportButtonEnabled());
        }

        public List<ToolStripItem> GetToolStripItemsFromTabPages()
        {
            List<ToolStripItem> items = new List<ToolStripItem>();
            foreach (ITabPageExtentContextMenu tabPage in PagesOf<ITabPageExtentContextMenu>())
            {
                if (tabPage.ContextMenuItems != null)
                {
                    // Items are gathered in page order; a page with a null list adds nothing.
                    items.AddRange(tabPage.ContextMenuItems.ToArray());
                }
            }
            return items;
        }

        public void EnterHelp()
        {
            ITabPageHelpTopic tabPage = DetailUserControl.SelectedTabPage as ITabPageHelpTopic;
            if (tabPage != null)
            {
                HelpFileCaller.OpenHelpTopic(tabPage.HelpTopicId);
            }
        }

        /// <summary>
        /// Puts the focus on the selected page, where the item's name is edited.
        /// </summary>
        public void RenameOnDetailForm()
        {
            SetFocus();
        }

        /// <summary>
        /// Prints the selected tab page as it is shown.
        /// </summary>
        public void PrintTreeNode()
        {
            ITabPageBase tabPage = DetailUserControl.SelectedTabPage;
            if (tabPage == null)
            {
                return;
            }
            Control control = tabPage.TabPageUserControl;
            // Math.Max keeps the bitmap at least 1×1, because a Bitmap with width or height 0
            // throws.
            using (Bitmap bitmap = new Bitmap(Math.Max(1, control.Width), Math.Max(1, control.Height)))
            using (PrintDocument document = new PrintDocument())
            using (PrintDialog dialog = new PrintDialog { Document = document })
            {
                // The page is captured before the dialog opens, so the print shows it as it looked
                // when printing started.
                control.DrawToBitmap(bitmap, new Rectangle(Point.Empty, bitmap.Size));
                document.DocumentName = m_TreeNodeItem.Text;
                // One page is printed: the bitmap is drawn at its own size from the top-left
                // margin corner, and HasMorePages stays false.
                document.PrintPage += (s, e) => e.Graphics.DrawImage(bitmap, e.MarginBounds.Location);
                // Print runs synchronously inside the using blocks, so the bitmap is still alive
                // while the PrintPage handler draws it.
                if (dialog.ShowDialog() == DialogResult.OK)
                {
                    document.Print();
                }
            }
        }

        /// <summary>
        /// The form executes no commands itself; false tells the caller nothing was done.
        /// </summary>
        public bool ExecuteCommand(ExecuteCommands command)
        {
            return false;
        }

        #endregion

        #region Item events

        /// <summary>
        /// True when a tab page holds changes that are not saved (or do not validate).
        /// </summary>
        public bool TreeNodeItemChanged(bool checkAll)
        {
            foreach (ITabPageBase tabPage in m_TabPages)
            {
                // Save means unsaved changes and Failed means a validation error; either one
                // counts as changed and ends the loop at that page.
                SaveValidateResults result = tabPage.TreeNodeItemChanged();
                if (result == SaveValidateResults.Save || result == SaveValidateResults.Failed)
                {
                    return true;
                }
            }
            return false;
        }

        public bool TreeNodeItemSave()
        {
            // Stops at the first page that fails. Pages before it have already saved, and pages
            // after it are not asked.
            foreach (ITabPageBase tabPage in m_TabPages)
            {
                if (!tabPage.TreeNodeItemSave())
                {
                    return false;
                }
            }
            return true;
        }

        public void TreeNodeItemLeft()
        {
            foreach (ITabPageBase tabPage in m_TabPages)
            {
                tabPage.TreeNodeItemLeft();
            }
        }

        public bool TreeNodeItemCreate(TreeNodeItem newTreeNodeItem, object newExtension)
        {
            // Rebinds the pages to the new item without loading data before they create their
            // parts.
            UpdateInstance(newTreeNodeItem, false);
            // TrueForAll stops at the first false, so later pages are not called; with no
            // ITabPageDataItem page the result is true.
            return PagesOf<ITabPageDataItem>().TrueForAll(p => p.TreeNodeItemCreate(newExtension));
        }

        public bool TreeNodeItemCopy(ITreeNodeItem sourceTreeNodeItem, bool copyFromCommandLine)
        {
            return PagesOf<ITabPageCopy>().TrueForAll(p => p.TreeNodeItemCopy(sourceTreeNodeItem, copyFromCommandLine));
        }

        public bool TreeNodeItemRename(string newName)
        {
            // The name is read once before any page runs, so each page gets the same old name.
            string oldName = m_TreeNodeItem.Text;
            return PagesOf<ITabPageDataItem>().TrueForAll(p => p.TreeNodeItemRename(oldName, newName));
        }

        public bool TreeNodeItemDelete(bool firstItem)
        {
            return PagesOf<ITabPageDataItem>().TrueForAll(p => p.TreeNodeItemDelete(firstItem));
        }

        /// <summary>
        /// Options of the delete the user chose for this item (kept for the item's delete run).
        /// </summary>
        public Hashtable TreeNodeItemSetDeleteOptions()
        {
            // Returns the stored table itself, so changes made by the caller are seen here.
            return m_DeleteOptions;
        }

        public void TreeNodeItemSetDeleteOptions(Hashtable deleteOptions)
        {
            // A null argument becomes an empty table, so the getter never returns null.
            m_DeleteOptions = deleteOptions ?? new Hashtable();
        }

        public void DeleteComplete()
        {
            m_DeleteOptions = new Hashtable();
        }

        public void TreeNodeItemDoubleClick()
        {
            foreach (ITabPageDoubleClick tabPage in PagesOf<ITabPageDoubleClick>())
            {
                tabPage.DoubleClick();
            }
        }

        public bool IsCopyAllowed(TreeNodeItem newParentTreeNodeItem)
        {
            // Allowed only when every page of the kind agrees; with no such page it is allowed
            // (the same holds for move below).
            return PagesOf<ITabPageCopy>().TrueForAll(p => p.AllowCopy(newParentTreeNodeItem));
        }

        public bool IsMoveAllowed(TreeNodeItem newParentTreeNodeItem)
        {
            return PagesOf<ITabPageMove>().TrueForAll(p => p.AllowMove(newParentTreeNodeItem));
        }

        public void ItemMoved(TreeNodeItem oldParentTreeNodeItem, ArrayList currentTabPages)
        {
            foreach (ITabPageMove tabPage in PagesOf<ITabPageMove>())
            {
                tabPage.ItemMoved(oldParentTreeNodeItem);
            }
        }

        /// <summary>
        /// The item changed its subtype: the tab pages of the new subtype are assigned to it.
        /// </summary>
        public void TreeNodeItemUpdateSubType(TreeNodeItem treeNodeItem, object newExtension, List<ExtendedTabPageParameter> currentTabPages, List<ExtendedTabPageParameter> newTabPages)
        {
            // In file mode the database is not touched; a null list of new pages also does
            // nothing.
            if (GetXmlConfiguration.FileMode || newTabPages == null)
            {
                return;
            }
            foreach (ExtendedTabPageParameter tabPage in newTabPages)
            {
                // A new page is inserted only when no current one has the same TabPageType and
                // TemplateId; version and role are not compared. Example: current (A, 1) and new
                // (A, 1), (A, 2) insert only (A, 2). With currentTabPages null, every new page is
                // inserted.
                if (currentTabPages == null || !currentTabPages.Exists(p => p.TabPageType == tabPage.TabPageType && p.TemplateId == tabPage.TemplateId))
                {
                    DataItemsDb.InsertDataItemTabPage(treeNodeItem.Id, tabPage.TabPageType, tabPage.TemplateId, tabPage.VersionId, tabPage.RoleId);
                }
            }
        }

        /// <summary>
        /// Removes the tab pages from the item (the flag: also from the tree shown).
        /// </summary>
        public void TreeNodeItemDeleteTabPages(List<ExtendedTabPageParameter> tabPages, bool removeShown)
        {
            foreach (ExtendedTabPageParameter tabPage in tabPages)
            {
                if (!GetXmlConfiguration.FileMode)
                {
                    DataItemsDb.RemoveDataItemTabPage(m_TreeNodeItem.Id, tabPage.TabPageType, tabPage.TemplateId, tabPage.VersionId, tabPage.RoleId);
                }
                if (removeShown)
                {
                    // The tab and the page are both removed by this id, so later fan-out calls no
                    // longer reach the page.
                    DetailUserControl.RemoveTabPage(tabPage.TabPageType);
                    m_TabPages.RemoveAll(p => p.TabPageData.TabPageType.Id == tabPage.TabPageType);
                }
            }
        }

        #endregion

        public void Dispose()
        {
            // Disposing the user control also disposes its child controls, including the page
            // controls still shown as tabs.
            DetailUserControl.Dispose();
        }
    }

    /// <summary>
    /// What a tab page is shown for: the item, the form and its own type.
    /// </summary>
    public class TabPageData : ITabPageData
    {
        /// <summary>
        /// The properties cannot be set from outside, so the form builds a new instance whenever a
        /// page's item changes.
        /// </summary>
        public TabPageData(ITreeNodeItem treeNodeItem, IDetailFormObject detailFormObject, ITabPageType tabPageType)
        {
            TreeNodeItem = treeNodeItem;
            DetailFormObject = detailFormObject;
            TabPageType = tabPageType;
        }

        public ITreeNodeItem TreeNodeItem { get; private set; }
        public IDetailFormObject DetailFormObject { get; private set; }
        public ITabPageType TabPageType { get; private set; }
    }

    /// <summary>
    /// The control of a detail form: one tab per tab page; selecting a tab shows its page.
    /// </summary>
    public class DetailUserControl : UserControl
    {
        /// <summary>
        /// Fills the user control; all tabs share one image list.
        /// </summary>
        private TabControl m_TabControl = new TabControl { Dock = DockStyle.Fill };
        private ImageList m_Images = new ImageList();

        public DetailUserControl()
        {
            m_TabControl.ImageList = m_Images;
            // Every change of the selected tab calls TabPageShow on the page now selected.
            m_TabControl.SelectedIndexChanged += (s, e) =>
            {
                if (SelectedTabPage != null)
                {
                    SelectedTabPage.TabPageShow();
                }
            };
            Controls.Add(m_TabControl);
        }

        public ITabPageBase SelectedTabPage
        {
            // Each tab's Tag holds its page, set in AddTabPage; the result is null when no tab is
            // selected.
            get { return m_TabControl.SelectedTab == null ? null : (ITabPageBase)m_TabControl.SelectedTab.Tag; }
        }

        public void AddTabPage(TabPageType tabPageType, ITabPageBase tabPage)
        {
            System.Windows.Forms.TabPage page = new System.Windows.Forms.TabPage(tabPageType.Title) { Tag = tabPage };
            if (tabPageType.Image != null)
            {
                // Each image is added for its own tab, so the tab's index is the count minus one;
                // for example, the third image gets index 2.
                m_Images.Images.Add(tabPageType.Image);
                page.ImageIndex = m_Images.Images.Count - 1;
            }
            tabPage.TabPageUserControl.Dock = DockStyle.Fill;
            page.Controls.Add(tabPage.TabPageUserControl);
            m_TabControl.TabPages.Add(page);
        }

        /// <summary>
        /// Returns right after the first removal, so the collection is not enumerated again after
        /// it changed.
        /// </summary>
        public void RemoveTabPage(TabPageTypes id)
        {
            foreach (System.Windows.Forms.TabPage page in m_TabControl.TabPages)
            {
                if (((ITabPageBase)page.Tag).TabPageData.TabPageType.Id == id)
                {
                    m_TabControl.TabPages.Remove(page);
                    return;
                }
            }
        }

        /// <summary>
        /// Selects the tab of the type, or the first tab when there is none of it.
        /// </summary>
        public void SelectTabPage(TabPageTypes id)
        {
            foreach (System.Windows.Forms.TabPage page in m_TabControl.TabPages)
            {
                if (((ITabPageBase)page.Tag).TabPageData.TabPageType.Id == id)
                {
                    m_TabControl.SelectedTab = page;
                    // Setting SelectedTab raises SelectedIndexChanged when the selection changes,
                    // which shows the page.
                    return;
                }
            }
            if (m_TabControl.TabPages.Count > 0)
            {
                m_TabControl.SelectedIndex = 0;
            }
        }
    }
}
