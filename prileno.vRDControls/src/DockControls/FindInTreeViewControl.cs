/*
 * Lists the items of the remote desktop topic tree view that match a search text, a category (all,
 * connections, external applications, credentials) and a field (name, description or both), and
 * acts on the chosen rows. Any edit of the text box or change of either combo box calls
 * StartSearch, which finds the category roots among the tree's root nodes, passes each item below
 * them through CheckMatchingCriteria and binds the hits to the grid as FindItem rows. Changing the
 * grid selection rebuilds the context menu and shows or hides the Goto, Connect and Start buttons
 * from the object types of the selected rows. The tree view and the Connection object are set
 * through the two setter properties and are used without null checks, so both must be set before a
 * search runs or a row is selected.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Resources;
using prileno.vCCAPI;
using static prileno.vCCAPI.Common.DesktopAccessor;
using prileno.vCCAPI.Resources;
using Modules = prileno.vCCAPI.Modules;
using prileno.vCCCommonLib.ModuleAccess;
using prileno.vCCCommonLib.Factory;
using prileno.vRDControls.TabPages;
using static prileno.vRDControls.TabPages.MenuHandler;
using prileno.vCCCommonLib.Helper;
using System.Reflection;
using prileno.CommonLib.Helper;
using System.Drawing;

namespace prileno.vRDControls.DockControls
{
    public partial class FindInTreeViewControl : UserControl, IFloatExtension
    {
        /// <summary>
        /// Tree view that StartSearch reads its root nodes from and that Goto selects items in; set
        /// only through TopicTreeViewControl.
        /// </summary>
        private ITopicTreeView m_TopicTreeViewControl;
        /// <summary>
        /// Supplies the context menu entries for connections and external applications and the
        /// Properties entry; set only through ConnectionObject.
        /// </summary>
        private Connection m_Connection;
        /// <summary>
        /// Node type catalog of the remote desktop topic; TreeViewItemInFindItem takes each row's
        /// type text and image from it by object type.
        /// </summary>
        private NodeObjectTypeCollection m_NodeTypes;
        private Icon m_Icon;
        /// <summary>
        /// Set by the Clear button while it resets the controls, so that the change events it
        /// raises do not each run StartSearch.
        /// </summary>
        private bool m_DoNotRefresh;
        /// <summary>
        /// Goto entry built in code and kept for the control's lifetime; the single-row selection
        /// branch adds it back after every menu clear.
        /// </summary>
        private ToolStripMenuItem toolStripMenuItemGoto;
        private ObjectTypes m_LastSelectedObjectType;

        public FindInTreeViewControl()
        {
            // LoadResources runs before the combo box and text box handlers are attached, so
            // filling the combo boxes and setting their SelectedIndex does not start a search
            // before the tree view has been assigned.
            InitializeComponent();

            toolStripMenuItemGoto = new ToolStripMenuItem();
            toolStripMenuItemGoto.Click += new EventHandler(toolStripMenuItemGoto_Click);

            m_NodeTypes = ModuleAccessor.GetNodeObjectTypeCollection(TopicTypes.RemoteDesktop);

            LoadResources();

            dataGridViewX1.SelectionChanged += new EventHandler(dataGridViewX1_SelectionChanged);
            dataGridViewX1.MouseDown += new MouseEventHandler(dataGridViewX1_MouseDown);

            textBoxItemFindWhat.TextChanged += new EventHandler(textBoxFindWhat_TextChanged);

            // With no rows bound yet this disables Goto and hides Connect and Start, giving the
            // button bar its empty state.
            dataGridViewX1_SelectionChanged(null, null);

            comboBoxType.SelectedIndexChanged += new EventHandler(comboBoxType_SelectedIndexChanged);
            comboBoxAttribute.SelectedIndexChanged += new EventHandler(comboBoxAttribute_SelectedIndexChanged);

            // Pressing F1 while the control has focus opens the find-connection help topic.
            HelpRequested += new HelpEventHandler(FindInTreeViewControl_HelpRequested);
        }

        /// <summary>
        /// Focus to the search field
        /// </summary>
        public void FocusSearchField()
        {
            textBoxItemFindWhat.Focus();
        }

        private void toolStripMenuItemGoto_Click(object sender, EventArgs e)
        {
            buttonXGoto_Click(null, null);
        }

        /// <summary>
        /// With one row selected, a right-click on another row moves the selection there, so the
        /// context menu acts on the row under the pointer; with several rows selected the selection
        /// is kept as it is.
        /// </summary>
        private void dataGridViewX1_MouseDown(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Right)
            {
                if (dataGridViewX1.SelectedRows.Count != 1)
                {
                    return;
                }

                DataGridView.HitTestInfo hittestInfo = dataGridViewX1.HitTest(e.X, e.Y);

                // HitTest gives a RowIndex of -1 over headers or empty grid space, and such clicks
                // leave the selection unchanged.
                if (dataGridViewX1.SelectedRows[0].Index != hittestInfo.RowIndex && hittestInfo.RowIndex > -1)
                {
                    // select the row under the mouse instead
                    dataGridViewX1.Rows[dataGridViewX1.SelectedRows[0].Index].Selected = false;
                    dataGridViewX1.Rows[hittestInfo.RowIndex].Selected = true;
                }
            }
        }

        private void FindInTreeViewControl_HelpRequested(object sender, HelpEventArgs hlpevent)
        {
            vCCCommonLib.Helper.HelpFileCaller.OpenHelpTopic((uint)HelpTopics.RemoteDesktopConnections_FindConnection);
        }

        /// <summary>
        /// Each filter change rebuilds the whole result list from the tree.
        /// </summary>
        private void comboBoxType_SelectedIndexChanged(object sender, EventArgs e)
        {
            StartSearch();
        }

        private void comboBoxAttribute_SelectedIndexChanged(object sender, EventArgs e)
        {
            StartSearch();
        }

        /// <summary>
        /// Keeps the buttons and the context menu in line with the selection: no rows disables
        /// Goto, one row builds a menu for that item, several rows build a menu only when all share
        /// a type.
        /// </summary>
        private void dataGridViewX1_SelectionChanged(object sender, EventArgs e)
        {
            if (dataGridViewX1.SelectedRows.Count == 0)
            {
                buttonXGoto.Enabled = false;
                buttonXConnect.Visible = false;
                buttonXStart.Visible = false;
            }
            else
            {
                buttonXGoto.Enabled = true;
                if (dataGridViewX1.SelectedRows.Count == 1)
                {
                    DataGridViewRow row = dataGridViewX1.SelectedRows[0];
                    // Rows are bound to FindItem objects from StartSearch, so DataBoundItem casts
                    // straight to the row's item.
                    FindItem findItem = (FindItem)row.DataBoundItem;

                    if (findItem.TreeNodeItem.ObjectType == m_LastSelectedObjectType)
                    {
                        // already loaded
                        return;
                    }

                    // The menu is cleared before it is rebuilt, so entries from the previous
                    // selection do not remain.
                    contextMenuStrip1.Items.Clear();
                    buttonXGoto.Visible = true;


                    List<ToolStripMenuItem> items = null;
                    // The connection test reads TreeNodeItem.ObjectType and the external
                    // application test reads FindItem.ObjectType; TreeViewItemInFindItem copies
                    // the same value into both.
                    if ((int)findItem.TreeNodeItem.ObjectType == (int)ObjectTypes.Connection)
                    {
                        // load connection toolstrip items
                        items = m_Connection.GetToolStripItemsForConnection(findItem.TreeNodeItem);
                        // When no items come back, StartSearch rebinds the grid from the current
                        // tree instead.
                        if (items == null)
                        {
                            // menu was disabled, so load items new
                            StartSearch();
                        }
                    }
                    else if ((int)findItem.ObjectType == (int)ObjectTypes.ExtApp)
                    {
                        // load external application toolstrip items
                        items = m_Connection.GetToolStripItemsForExtApp(findItem.TreeNodeItem);
                        if (items == null)
                        {
                            // menu was disabled, so load items new
                            StartSearch();
                        }
                    }
                
                    if (items != null)
                    {
                        foreach (ToolStripMenuItem item in items)
                        {
                            contextMenuStrip1.Items.Add(item);
                        }
                    }
                    // Goto and Properties are offered for every type except credential sets, the
                    // external applications root and the credential sets root; a separator goes in
                    // only when type-specific entries are already in the menu.
                    if ((int)findItem.TreeNodeItem.ObjectType != (int)ObjectTypes.CredentialSet && (int)findItem.TreeNodeItem.ObjectType != (int)ObjectTypes.ExtAppNode && (int)findItem.TreeNodeItem.ObjectType != (int)ObjectTypes.CredentialSetsNode )
                    {
                        if (contextMenuStrip1.Items.Count>0)
                        {
                            contextMenuStrip1.Items.Add(new ToolStripSeparator());
                        }
                        contextMenuStrip1.Items.Add(toolStripMenuItemGoto);
                        contextMenuStrip1.Items.Add(m_Connection.GetToolStripItemForProperties());
                    }

                    // Start is shown only for an external application and Connect only for a
                    // connection, so at most one of the two is visible for a single row.
                    if ((int)findItem.ObjectType == (int)ObjectTypes.ExtApp)
                    {
                        buttonXStart.Visible = true;
                    }
                    else
                    {
                        buttonXStart.Visible = false;
                    }
                    if ((int)findItem.ObjectType == (int)ObjectTypes.Connection)
                    {
                        buttonXConnect.Visible = true;
                    }
                    else
                    {
                        buttonXConnect.Visible = false;
                    }
                }
                else if (dataGridViewX1.SelectedRows.Count > 1)
                {
                    // Both flags start true and any selected row of another type clears its flag,
                    // so with two or more rows at most one flag can stay true; Goto is hidden
                    // because it acts on one item.
                    bool allServer = true;
                    bool allExtApp = true;
                    buttonXGoto.Visible = false;

                    foreach (DataGridViewRow selectedRow in dataGridViewX1.SelectedRows)
                    {
                        FindItem currentItem = (FindItem)selectedRow.DataBoundItem;
                        if ((int)currentItem.ObjectType != (int)ObjectTypes.ExtApp)
                        {
                            allExtApp = false;
                        }
                        if ((int)currentItem.ObjectType != (int)ObjectTypes.Connection)
                        {
                            allServer = false;
                        }
                    }

                    contextMenuStrip1.Items.Clear();

                    List<ToolStripMenuItem> items = null;
                    if (allServer)
                    {
                        // load connection toolstrip items
                        items = m_Connection.GetToolStripItemsForConnection(((FindItem)dataGridViewX1.SelectedRows[0].DataBoundItem).TreeNodeItem);
                    }
                    else if (allExtApp)
                    {
                        // load external application toolstrip items
                        items = m_Connection.GetToolStripItemsForExtApp(((FindItem)dataGridViewX1.SelectedRows[0].DataBoundItem).TreeNodeItem);
                    }
                    else
                    {
                        // this is multiselect and not all items are applications
                    }

                    // A mixed selection leaves items null, so the context menu stays empty.
                    if (items != null)
                    {
                        foreach (ToolStripMenuItem item in items)
                        {
                            contextMenuStrip1.Items.Add(item);
                        }
                    }

                    if (allExtApp)
                    {
                        buttonXStart.Visible = true;
                    }
                    else
                    {
                        buttonXStart.Visible = false;
                    }
                    if (allServer)
                    {
                        buttonXConnect.Visible = true;
                    }
                    else
                    {
                        buttonXConnect.Visible = false;
                    }
                }
            }
        }

        private void LoadResources()
        {
            // Button images come from the resource modules; the Clear image comes from the
            // standard image set.
            buttonXGoto.Image = vCCCommonLib.ModuleAccess.ModuleAccessor.GetImage16FromModule(Modules.ModuleTypes.vCCResources, "prileno.vCCResources.Icons.arrow_right_blue.png");
            buttonXConnect.Image = vCCCommonLib.ModuleAccess.ModuleAccessor.GetImage16FromModule(Modules.ModuleTypes.vRDResources, "prileno.vRDResources.Icons.server_to_client.ico");
            buttonXStart.Image = vCCCommonLib.ModuleAccess.ModuleAccessor.GetImage16FromModule(Modules.ModuleTypes.vRDResources, "prileno.vRDResources.Icons.application_run.ico");
            buttonXClear.Image = ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.Remove);

            buttonXGoto.Text = Properties.Resources.HistoryDialog_Goto_Text;
            buttonXConnect.Text = Properties.Resources.HistoryDialog_Connect_Text;
            buttonXStart.Text = Properties.Resources.HistoryDialog_Start_Text;
            buttonXClear.Text = Properties.Resources.HistoryDialog_Clear_Text;

            // The access key marker ampersand is removed from the shared Goto text before it is
            // used for the menu entry.
            toolStripMenuItemGoto.Text = Properties.Resources.HistoryDialog_Goto_Text.Replace("&", string.Empty);

            // The category names are read from the vRDResources assembly, loaded by name, with its
            // module resource table.
            ResourceManager rm = new ResourceManager("prileno.vRDResources.ModulResources", Assembly.Load("vRDResources"));

            comboBoxType.DisplayMember = "Text";

            List<ListOfValues> connectionTypes = new List<ListOfValues>();
            // ObjectTypes.None is the id of the "all" entry, and StartSearch reads None as all
            // three categories; the other ids are the types of the root nodes StartSearch looks
            // for.
            connectionTypes.Add(new ListOfValues((int)ObjectTypes.None, Properties.Resources.DialogFind_Type_All));
            connectionTypes.Add(new ListOfValues((int)ObjectTypes.RDP_Node, rm.GetString("RemoteDesktop.Connections.Text")));
            connectionTypes.Add(new ListOfValues((int)ObjectTypes.ExtAppNode, rm.GetString("RemoteDesktop.ExternalApps.Text")));
            connectionTypes.Add(new ListOfValues((int)ObjectTypes.CredentialSetsNode, rm.GetString("RemoteDesktop.Credentials.Text")));
            connectionTypes.Sort();
            comboBoxType.Items.AddRange(connectionTypes.ToArray());
            // The list is sorted before index 0 is selected, so the first entry after sorting
            // becomes the starting category.
            comboBoxType.SelectedIndex = 0;


            comboBoxAttribute.DisplayMember = "Text";
            List<ListOfValues> fieldTypes = new List<ListOfValues>();
            // Ids 0, 1 and 2 are the values CheckMatchingCriteria tests for name only, description
            // only, and name or description.
            fieldTypes.Add(new ListOfValues(0, Properties.Resources.FindInTreeView_OnlyName));
            fieldTypes.Add(new ListOfValues(1, Properties.Resources.FindInTreeView_OnlyDescription));
            fieldTypes.Add(new ListOfValues(2, Properties.Resources.FindInTreeView_NameAndDescription));
            fieldTypes.Sort();
            comboBoxAttribute.Items.AddRange(fieldTypes.ToArray());
            comboBoxAttribute.SelectedIndex = 2;

            labelFind.Text = Properties.Resources.Find_Label_FindWhat;
            labelType.Text = Properties.Resources.Find_Label_Type;
            labelAttribute.Text = Properties.Resources.FindInTreeView_Field;

            // Columns are looked up by the names given in the designer, not by header text.
            dataGridViewX1.Columns["ItemText"].HeaderText = Properties.Resources.Find_DataGridColumn_Name;
            dataGridViewX1.Columns["TypeText"].HeaderText = Properties.Resources.Find_DataGridColumn_Type;
            dataGridViewX1.Columns["ItemDescription"].HeaderText = Properties.Resources.Find_DataGridColumn_Description;
            dataGridViewX1.Columns["ItemPath"].HeaderText = Properties.Resources.Find_DataGridColumn_Path;
        }

        /// <summary>
        /// Set the object to the topic treeview
        /// </summary>
        public ITopicTreeView TopicTreeViewControl
        {
            set
            {
                m_TopicTreeViewControl = value;
            }
        }

        /// <summary>
        /// Set the connection objecto
        /// </summary>
        public Connection ConnectionObject
        {
            set
            {
                m_Connection = value;
            }
        }

        /// <summary>
        /// Every keystroke runs a full search of all selected categories.
        /// </summary>
        private void textBoxFindWhat_TextChanged(object sender, EventArgs e)
        {
            StartSearch();
        }

        /// <summary>
        /// Create a findinitem entry for an TopicTreeView item
        /// </summary>
        /// <param name="item">TopicTreeView item</param>
        /// <returns></returns>
        private FindItem TreeViewItemInFindItem(vCCAPI.ITreeNodeItem item)
        {
            // Property names match the DataPropertyName of the grid columns, so these values fill
            // the Name, Description, Type, Path and image columns; the hidden Id, ObjectType and
            // TreeNodeItem columns keep what the action handlers and the context menu code need.
            return new FindItem()
            {
                DisplayName = item.Text,
                Description = item.Description,
                DisplayPath = vCCCommonLib.Helper.TreeNodeHelper.GetPathOfTreeNodeItem(ObjectTypes.None, item, true, false),
                TypeText = m_NodeTypes.GetItem(item.ObjectType).TextForNewItem,
                TypeImage = m_NodeTypes.Images.Images[m_NodeTypes.GetItem(item.ObjectType).ImageIndex],
                Id = item.Id,
                ObjectType = item.ObjectType,
                TreeNodeItem = item

            };
        }
        #region IFloatExtension Members

        /// <summary>
        /// Set the icon for the floating window
        /// </summary>
        public Icon FloatWindowIcon
        {
            get
            {
                // The icon is only stored and returned here for the floating window.
                return m_Icon;
            }
            set
            {
                m_Icon = value;
            }
        }

        #endregion

        /// <summary>
        /// Add the item to the result list if it matches the search criteria
        /// </summary>
        /// <param name="findItems">Result list</param>
        /// <param name="item">TopicTreeView item</param>
        private void CheckMatchingCriteria(List<FindItem> findItems, vCCAPI.ITreeNodeItem item)
        {
            // Empty search text matches every item, so each category the Type filter allows lists
            // all of its items.
            if (textBoxItemFindWhat.Text.Length==0)
            {
                findItems.Add(TreeViewItemInFindItem(item));
                return;
            }

            // Matching is a substring test on lower-cased text, so the search is case-insensitive:
            // for example "srv" matches a name "WebSRV01" because "websrv01" contains "srv".
            if (((ListOfValues)comboBoxAttribute.SelectedItem).Id == 0)
            {
                if (item.Text.ToLowerInvariant().IndexOf(textBoxItemFindWhat.Text.ToLowerInvariant()) > -1)
                {
                    findItems.Add(TreeViewItemInFindItem(item));
                    return;
                }
            }
            else if (((ListOfValues)comboBoxAttribute.SelectedItem).Id == 1)
            {
                if (item.Description.ToLowerInvariant().IndexOf(textBoxItemFindWhat.Text.ToLowerInvariant()) > -1)
                {
                    findItems.Add(TreeViewItemInFindItem(item));
                    return;
                }
            }
            else if (((ListOfValues)comboBoxAttribute.SelectedItem).Id == 2)
            {
                // An item whose name and description both match is still added only once; a field
                // id other than 0, 1 or 2 adds nothing.
                if ((item.Text.ToLowerInvariant().IndexOf(textBoxItemFindWhat.Text.ToLowerInvariant()) > -1) || (item.Description.ToLowerInvariant().IndexOf(textBoxItemFindWhat.Text.ToLowerInvariant()) > -1))
                {
                    findItems.Add(TreeViewItemInFindItem(item));
                }
            }
        }

        /// <summary>
        /// Rebuild the datagrid with new data
        /// </summary>
        private void StartSearch()
        {
            // True only while the Clear button resets the filters.
            if (m_DoNotRefresh)
            {
                return;
            }

            TreeNodeItem connectionsParent = null;
            TreeNodeItem credentialsParent = null;
            TreeNodeItem servicesParent = null;

            // Only roots tagged with a TreeNodeItem count; if two roots share a type, the later
            // one is used.
            foreach (TreeNode root in m_TopicTreeViewControl.RootItems)
            {
                if (root.Tag is TreeNodeItem)
                {
                    TreeNodeItem treeNodeItem = (TreeNodeItem)root.Tag;
                    if ((int)treeNodeItem.ObjectType == (int)ObjectTypes.RDP_Node)
                    {
                        connectionsParent = (TreeNodeItem)treeNodeItem;
                    }
                    else if ((int)treeNodeItem.ObjectType == (int)ObjectTypes.CredentialSetsNode)
                    {
                        credentialsParent = (TreeNodeItem)treeNodeItem;
                    }
                    else if ((int)treeNodeItem.ObjectType == (int)ObjectTypes.ExtAppNode)
                    {
                        servicesParent = (TreeNodeItem)treeNodeItem;
                    }
                }
            }

            List<FindItem> findItems  = new List<FindItem>();

            // The category blocks run in the order credentials, connections, external
            // applications, which is the row order until the user sorts a column.
            if (((ListOfValues)comboBoxType.SelectedItem).Id == (int)ObjectTypes.CredentialSetsNode || ((ListOfValues)comboBoxType.SelectedItem).Id == (int)ObjectTypes.None)
            {
                if (credentialsParent != null)
                {
                    // Only the items the helper returns below the root are checked, not the root
                    // node itself.
                    List<ITreeNodeItem> subItems = TreeNodeHelper.GetTreeNodeChildsByType(null, ObjectTypes.None, credentialsParent);
                    if (subItems != null)
                    {
                        foreach (ITreeNodeItem subItem in subItems)
                        {
                            CheckMatchingCriteria(findItems, subItem);
                        }
                        subItems.Clear();
                    }
                }
            }

            if (((ListOfValues)comboBoxType.SelectedItem).Id == (int)ObjectTypes.RDP_Node || ((ListOfValues)comboBoxType.SelectedItem).Id == (int)ObjectTypes.None)
            {
                if (connectionsParent != null)
                {
                    List<ITreeNodeItem> subItems = TreeNodeHelper.GetTreeNodeChildsByType(null, ObjectTypes.None, connectionsParent);
                    if (subItems != null)
                    {
                        foreach (ITreeNodeItem subItem in subItems)
                        {
                            CheckMatchingCriteria(findItems, subItem);
                        }
                        subItems.Clear();
                    }
                }
            }

            if (((ListOfValues)comboBoxType.SelectedItem).Id == (int)ObjectTypes.ExtAppNode || ((ListOfValues)comboBoxType.SelectedItem).Id == (int)ObjectTypes.None)
            {
                if (servicesParent != null)
                {
                    List<ITreeNodeItem> subItems = TreeNodeHelper.GetTreeNodeChildsByType(null, ObjectTypes.None, servicesParent);
                    if (subItems != null)
                    {
                        foreach (ITreeNodeItem subItem in subItems)
                        {
                            CheckMatchingCriteria(findItems, subItem);
                        }
                        subItems.Clear();
                    }
                }
            }

            // A new list is bound on every search, replacing all rows and the current selection in
            // the grid.
            dataGridViewX1.SuspendLayout();
            if (findItems != null)
            {
                SortableBindingList<FindItem> source = new SortableBindingList<FindItem>(findItems);
                dataGridViewX1.DataSource = source;
            }
            else
            {
                dataGridViewX1.DataSource = null;
            }
            dataGridViewX1.ResumeLayout();

        }

        private void connectToolStripMenuItem_Click(object sender, EventArgs e)
        {
            buttonXConnect_Click(null, null);
        }

        private void startToolStripMenuItem_Click(object sender, EventArgs e)
        {
            buttonXStart_Click(null, null);
        }

        /// <summary>
        /// Acts on the first selected row only: an external application is started, a connection is
        /// connected, and any other item is selected in the tree view, which then gets focus.
        /// </summary>
        private void ExecuteDefaultItemAction()
        {
            if (dataGridViewX1.SelectedRows.Count == 0)
            {
                return;
            }

            FindItem findItem = (FindItem)dataGridViewX1.SelectedRows[0].DataBoundItem;

            if (findItem != null)
            {
                if ((int)findItem.ObjectType == (int)ObjectTypes.ExtApp)
                {
                    ExtAppManager.Start(findItem.Id, -1, false);
                }
                else if ((int)findItem.ObjectType == (int)ObjectTypes.Connection)
                {
                    // connect
                    ConnectionManager.Connect(findItem.Id);
                }
                else
                {
                    // do a goto
                    m_TopicTreeViewControl.SelectTreeNodeItem(findItem.Id);
                    ((Control)m_TopicTreeViewControl).Focus();
                }
            }
        }
        /// <summary>
        /// Double-clicking any cell runs the default action for the selected row.
        /// </summary>
        private void dataGridViewX1_CellDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
            ExecuteDefaultItemAction();
        }
        /// <summary>
        /// Resets the category and the text with the refresh guard set, so neither change starts a
        /// search, then binds an empty list; the field combo keeps its choice.
        /// </summary>
        private void buttonXClear_Click(object sender, EventArgs e)
        {
            m_DoNotRefresh = true;
            comboBoxType.SelectedIndex = 0;
            textBoxItemFindWhat.Text = "";

            SortableBindingList<FindItem> source = new SortableBindingList<FindItem>(new List<FindItem>());
            dataGridViewX1.DataSource = source;

            // Cleared again at the end so later filter changes search again.
            m_DoNotRefresh = false;
        }

        /// <summary>
        /// Uses only the first selected row, selects it in the tree view, asks the desktop to show
        /// the tree view and moves focus to it.
        /// </summary>
        private void buttonXGoto_Click(object sender, EventArgs e)
        {
            if (dataGridViewX1.SelectedRows.Count == 0)
            {
                return;
            }

            // get first item
            FindItem findItem = (FindItem)dataGridViewX1.SelectedRows[0].DataBoundItem;

            m_TopicTreeViewControl.SelectTreeNodeItem(findItem.Id);

            DesktopInterface.ShowTreeviewControl(false);
            ((Control)m_TopicTreeViewControl).Focus();
        }

        /// <summary>
        /// Connects every selected row in selection order; the button is shown only when every
        /// selected row is a connection.
        /// </summary>
        private void buttonXConnect_Click(object sender, EventArgs e)
        {
            foreach (DataGridViewRow row in dataGridViewX1.SelectedRows)
            {
                FindItem findItem = (FindItem)row.DataBoundItem;
                ConnectionManager.Connect(findItem.Id);
            }
        }

        /// <summary>
        /// Starts every selected row in selection order; the button is shown only when every
        /// selected row is an external application.
        /// </summary>
        private void buttonXStart_Click(object sender, EventArgs e)
        {
            foreach (DataGridViewRow row in dataGridViewX1.SelectedRows)
            {
                FindItem findItem = (FindItem)row.DataBoundItem;
                ExtAppManager.Start(findItem.Id, -1, false);
            }
        }
    }
}
