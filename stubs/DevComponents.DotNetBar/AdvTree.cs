// Stand-in for DevComponents AdvTree (part of the commercial DotNetBar library that no registry serves): a tree of nodes with cells and columns over a plain TreeView.
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevComponents.DotNetBar;

namespace DevComponents.AdvTree
{
    /// <summary>A tree whose nodes hold cells shown in columns, with check boxes and cell editing.</summary>
    public class AdvTree : Control, ISupportInitialize
    {
        private readonly TreeView m_View = new TreeView { Dock = DockStyle.Fill, HideSelection = false, FullRowSelect = true };
        private readonly Panel m_Header = new Panel { Dock = DockStyle.Top, Height = 20, Visible = false };
        private TextBox m_Editor;
        private ImageList m_Images;
        private bool m_Syncing;

        public AdvTree()
        {
            Nodes = new NodeCollection(this);
            Columns = new ColumnHeaderCollection(this);
            Controls.Add(m_View);
            Controls.Add(m_Header);
            m_Header.Paint += Header_Paint;
            m_View.DrawNode += View_DrawNode;
            m_View.AfterSelect += View_AfterSelect;
            m_View.BeforeCheck += View_BeforeCheck;
            m_View.NodeMouseClick += View_NodeMouseClick;
            m_View.AfterExpand += (s, e) => { if (e.Node.Tag is Node) ((Node)e.Node.Tag).m_Expanded = true; };
            m_View.AfterCollapse += (s, e) => { if (e.Node.Tag is Node) ((Node)e.Node.Tag).m_Expanded = false; };
            m_View.KeyDown += (s, e) => OnKeyDown(e);
        }

        #region events

        public event EventHandler SelectionChanged;
        public event AdvTreeCellBeforeCheckEventHandler BeforeCheck;
        public event AdvTreeCellEventHandler AfterCheck;
        public event CellEditEventHandler BeforeCellEdit;
        public event CellEditEventHandler AfterCellEdit;
        public event CellEditEventHandler AfterCellEditComplete;

        #endregion

        #region properties

        public NodeCollection Nodes { get; }
        public ColumnHeaderCollection Columns { get; }
        /// <summary>
        /// Styles, BackgroundStyle, NodeStyle, Node.Style and Cell.StyleMouseOver are only kept
        /// here. The stub draws with the control's own Font and ForeColor, unlike AdvTree, which
        /// paints the background, nodes and cells with these element styles.
        /// </summary>
        public ArrayList Styles { get; } = new ArrayList();
        public ElementStyle BackgroundStyle { get; } = new ElementStyle();
        public ElementStyle NodeStyle { get; set; }
        public NodeConnector NodesConnector { get; set; }
        /// <summary>
        /// CellEdit is only stored. Here a cell is edited only when BeginEdit is called, whereas
        /// AdvTree with CellEdit set lets the user start editing a cell with the mouse or the
        /// keyboard.
        /// </summary>
        public bool CellEdit { get; set; }
        /// <summary>
        /// MultiSelect is only stored, and the TreeView underneath selects one node at a time,
        /// whereas AdvTree with MultiSelect set lets the user select several nodes.
        /// </summary>
        public bool MultiSelect { get; set; }
        /// <summary>
        /// DragDropEnabled and DragDropNodeCopyEnabled have no effect in this stub, so nodes can't
        /// be dragged. AdvTree, by contrast, lets the user move or copy nodes by drag and drop.
        /// </summary>
        public bool DragDropEnabled { get; set; }
        public bool DragDropNodeCopyEnabled { get; set; }
        /// <summary>
        /// AllowUserToResizeColumns is ignored because the header is only painted and its borders
        /// can't be dragged, unlike AdvTree, where the user can resize columns with the mouse.
        /// </summary>
        public bool AllowUserToResizeColumns { get; set; }
        /// <summary>
        /// NodeSpacing is stored without effect, so the row height is the TreeView's own.
        /// LicenseKey is likewise kept and never read.
        /// </summary>
        public int NodeSpacing { get; set; }
        public string LicenseKey { get; set; }
        public string PathSeparator { get { return m_View.PathSeparator; } set { m_View.PathSeparator = value; } }
        public ImageList ImageList { get { return m_View.ImageList; } set { m_View.ImageList = value; } }

        public Node SelectedNode
        {
            get { return m_View.SelectedNode?.Tag as Node; }
            set { m_View.SelectedNode = value?.View; }
        }

        /// <summary>The selected nodes: the tree selects one at a time.</summary>
        public NodeCollection SelectedNodes
        {
            get
            {
                NodeCollection selected = new NodeCollection();
                if (SelectedNode != null) selected.Add(SelectedNode);
                return selected;
            }
        }

        #endregion

        public void BeginInit() { m_View.BeginUpdate(); }
        public void EndInit() { m_View.EndUpdate(); }
        public void CollapseAll() { foreach (Node node in Nodes) node.CollapseAll(); }

        internal TreeNodeCollection ViewNodes { get { return m_View.Nodes; } }

        internal void ColumnsChanged()
        {
            m_Header.Visible = Columns.Count > 0;
            m_View.DrawMode = Columns.Count > 1 ? TreeViewDrawMode.OwnerDrawText : TreeViewDrawMode.Normal;
            m_Header.Invalidate();
            m_View.Invalidate();
        }

        internal void ShowCheckBoxes()
        {
            m_View.CheckBoxes = true;
        }

        /// <summary>Shows the node's Image through an image list of the tree's own, which starts with a blank image for nodes without one.</summary>
        internal void ShowImage(Node node)
        {
            if (m_View.ImageList == null)
            {
                m_View.ImageList = m_Images = new ImageList { ColorDepth = ColorDepth.Depth32Bit };
                m_Images.Images.Add(new Bitmap(16, 16));
            }
            if (m_View.ImageList != m_Images || node.Image == null) return;
            int index = m_Images.Images.IndexOfKey(node.Image.GetHashCode().ToString());
            if (index < 0)
            {
                m_Images.Images.Add(node.Image.GetHashCode().ToString(), node.Image);
                index = m_Images.Images.Count - 1;
            }
            node.View.ImageIndex = node.View.SelectedImageIndex = index;
        }

        #region drawing of the columns

        private int ColumnLeft(int index)
        {
            int left = 0;
            for (int i = 0; i < index && i < Columns.Count; i++) left += Columns[i].Width.GetWidth(m_View.ClientSize.Width);
            return left;
        }

        private void Header_Paint(object sender, PaintEventArgs e)
        {
            for (int i = 0; i < Columns.Count; i++)
            {
                Rectangle bounds = new Rectangle(ColumnLeft(i), 0, Columns[i].Width.GetWidth(m_View.ClientSize.Width), m_Header.Height - 1);
                ControlPaint.DrawButton(e.Graphics, bounds, ButtonState.Flat);
                TextRenderer.DrawText(e.Graphics, Columns[i].Text, Font, bounds, ForeColor, TextFormatFlags.VerticalCenter | TextFormatFlags.Left);
            }
        }

        /// <summary>Draws the node's own text where the tree puts it and its other cells in their columns.</summary>
        private void View_DrawNode(object sender, DrawTreeNodeEventArgs e)
        {
            Node node = e.Node.Tag as Node;
            if (node == null || e.Bounds.IsEmpty) return;
            bool selected = (e.State & TreeNodeStates.Selected) != 0;
            Rectangle textBounds = new Rectangle(e.Bounds.Left, e.Bounds.Top, Math.Max(e.Bounds.Width, ColumnLeft(1) - e.Bounds.Left), e.Bounds.Height);
            if (selected) e.Graphics.FillRectangle(SystemBrushes.Highlight, textBounds);
            TextRenderer.DrawText(e.Graphics, node.Text, Font, textBounds, selected ? SystemColors.HighlightText : node.Enabled ? ForeColor : SystemColors.GrayText, TextFormatFlags.VerticalCenter | TextFormatFlags.Left);
            for (int i = 1; i < node.Cells.Count; i++)
            {
                Rectangle bounds = new Rectangle(ColumnLeft(i), e.Bounds.Top, Columns.Count > i ? Columns[i].Width.GetWidth(m_View.ClientSize.Width) : 200, e.Bounds.Height);
                TextRenderer.DrawText(e.Graphics, node.Cells[i].Text, Font, bounds, ForeColor, TextFormatFlags.VerticalCenter | TextFormatFlags.Left);
            }
        }

        #endregion

        #region selection and checking

        private void View_AfterSelect(object sender, TreeViewEventArgs e)
        {
            SelectionChanged?.Invoke(this, EventArgs.Empty);
        }

        /// <summary>The tree's context menu is the menu of the view inside it.</summary>
        protected override void OnContextMenuStripChanged(EventArgs e)
        {
            base.OnContextMenuStripChanged(e);
            m_View.ContextMenuStrip = ContextMenuStrip;
        }

        private void View_NodeMouseClick(object sender, TreeNodeMouseClickEventArgs e)
        {
            if (e.Button == MouseButtons.Right) m_View.SelectedNode = e.Node;
            Node node = e.Node.Tag as Node;
            if (node != null)
            {
                node.SelectedCell = node.Cells[0];
                for (int i = 1; i < node.Cells.Count; i++)
                    if (e.X >= ColumnLeft(i)) node.SelectedCell = node.Cells[i];
            }
        }

        /// <summary>A click on a check box: the tree keeps the state itself, so the view's own toggle is replaced.</summary>
        private void View_BeforeCheck(object sender, TreeViewCancelEventArgs e)
        {
            if (m_Syncing) return;
            e.Cancel = true;
            Node node = e.Node.Tag as Node;
            if (node == null || !node.CheckBoxVisible || !node.Enabled) return;
            CheckState next = node.CheckState == CheckState.Unchecked ? CheckState.Checked
                : node.CheckState == CheckState.Checked && node.CheckBoxThreeState ? CheckState.Indeterminate : CheckState.Unchecked;
            SetCheckState(node.Cells[0], next, eTreeAction.Mouse);
        }

        /// <summary>Changes the check state of a cell, raising BeforeCheck (which may cancel) and AfterCheck.</summary>
        internal void SetCheckState(Cell cell, CheckState state, eTreeAction action)
        {
            AdvTreeCellBeforeCheckEventArgs before = new AdvTreeCellBeforeCheckEventArgs(cell, state, action);
            BeforeCheck?.Invoke(this, before);
            if (before.Cancel) return;
            cell.m_CheckState = state;
            UpdateCheck(cell.Parent);
            AfterCheck?.Invoke(this, new AdvTreeCellEventArgs(action, cell));
        }

        internal void UpdateCheck(Node node)
        {
            if (node?.View == null) return;
            m_Syncing = true;
            // An Indeterminate state shows as an empty box, because the TreeView check box has
            // only two states. AdvTree, unlike this stub, draws a distinct three-state check box.
            node.View.Checked = node.CheckState == CheckState.Checked;
            m_Syncing = false;
        }

        #endregion

        #region cell editing

        /// <summary>Opens an editor over the cell; Enter or leaving it ends the edit, Esc cancels it.</summary>
        internal void BeginCellEdit(Node node, int cellIndex)
        {
            if (node.View == null || !node.Enabled || cellIndex >= node.Cells.Count) return;
            EndCellEdit(false);
            Cell cell = node.Cells[cellIndex];
            CellEditEventArgs before = new CellEditEventArgs(cell, eTreeAction.Code, cell.Text);
            BeforeCellEdit?.Invoke(this, before);
            if (before.Cancel) return;
            node.View.EnsureVisible();
            Rectangle bounds = node.View.Bounds;
            int left = cellIndex == 0 ? bounds.Left : ColumnLeft(cellIndex);
            int width = Math.Max(80, (Columns.Count > cellIndex ? Columns[cellIndex].Width.GetWidth(m_View.ClientSize.Width) : m_View.ClientSize.Width) - (cellIndex == 0 ? bounds.Left - ColumnLeft(0) : 0));
            m_Editor = new TextBox { Text = cell.Text, Bounds = new Rectangle(left, bounds.Top, width, bounds.Height + 4), Tag = cell };
            m_Editor.KeyDown += (s, e) =>
            {
                if (e.KeyCode == Keys.Enter) { e.SuppressKeyPress = true; EndCellEdit(true); }
                else if (e.KeyCode == Keys.Escape) { e.SuppressKeyPress = true; EndCellEdit(false); }
            };
            m_Editor.Leave += (s, e) => EndCellEdit(true);
            m_View.Controls.Add(m_Editor);
            m_Editor.Focus();
            m_Editor.SelectAll();
        }

        private void EndCellEdit(bool commit)
        {
            TextBox editor = m_Editor;
            if (editor == null) return;
            m_Editor = null;
            Cell cell = (Cell)editor.Tag;
            CellEditEventArgs args = new CellEditEventArgs(cell, eTreeAction.Keyboard, editor.Text);
            if (commit)
            {
                AfterCellEdit?.Invoke(this, args);
                if (!args.Cancel) cell.Text = args.NewText;
            }
            m_View.Controls.Remove(editor);
            editor.Dispose();
            m_View.Focus();
            AfterCellEditComplete?.Invoke(this, args);
        }

        #endregion
    }

    /// <summary>A node of the tree: its cells, its child nodes and its check box.</summary>
    public class Node
    {
        private bool m_Visible = true;
        private int m_ImageIndex = -1;
        private bool m_Enabled = true;
        private Image m_Image;
        internal bool m_Expanded;

        public Node()
        {
            Nodes = new NodeCollection(this);
            Cells = new CellCollection(this);
            Cells.Add(new Cell());
        }

        public Node(string text) : this()
        {
            Text = text;
        }

        public string Name { get; set; }
        public object Tag { get; set; }
        public NodeCollection Nodes { get; }
        public CellCollection Cells { get; }
        public Node Parent { get; internal set; }
        public Cell SelectedCell { get; internal set; }
        public ElementStyle Style { get; set; }
        public bool CheckBoxThreeState { get; set; }

        /// <summary>The collection that holds this node.</summary>
        internal NodeCollection Collection { get; set; }

        /// <summary>The TreeView node that shows this node while it is in a tree and visible.</summary>
        internal TreeNode View { get; private set; }

        public string Text
        {
            get { return Cells[0].Text; }
            set { Cells[0].Text = value; }
        }

        public int ImageIndex
        {
            get { return m_ImageIndex; }
            set { m_ImageIndex = value; if (View != null) View.ImageIndex = View.SelectedImageIndex = value; }
        }

        /// <summary>An image shown instead of the one at ImageIndex.</summary>
        public Image Image
        {
            get { return m_Image; }
            set { m_Image = value; if (View != null) TreeControl?.ShowImage(this); }
        }

        /// <summary>A disabled node is grey and its check box and cells can't be changed by the user.</summary>
        public bool Enabled
        {
            get { return m_Enabled; }
            set { m_Enabled = value; if (View != null) View.ForeColor = value ? Color.Empty : SystemColors.GrayText; }
        }

        public bool CheckBoxVisible
        {
            get { return Cells[0].CheckBoxVisible; }
            set { Cells[0].CheckBoxVisible = value; if (value) TreeControl?.ShowCheckBoxes(); }
        }

        public CheckState CheckState
        {
            get { return Cells[0].CheckState; }
            set { Cells[0].CheckState = value; }
        }

        public bool Checked
        {
            get { return Cells[0].Checked; }
            set { Cells[0].Checked = value; }
        }

        public bool Expanded
        {
            get { return m_Expanded; }
            set { if (value) Expand(); else Collapse(); }
        }

        public bool Visible
        {
            get { return m_Visible; }
            set
            {
                if (m_Visible == value) return;
                m_Visible = value;
                if (!value) Detach();
                else Collection?.Attach(this);
            }
        }

        public int Level { get { return Parent == null ? 0 : Parent.Level + 1; } }

        /// <summary>True when the node and all its parents are visible.</summary>
        public bool IsVisible { get { return m_Visible && (Parent == null || Parent.IsVisible); } }

        /// <summary>The tree that shows this node, or null.</summary>
        internal AdvTree TreeControl
        {
            get
            {
                Node root = this;
                while (root.Parent != null) root = root.Parent;
                return root.Collection?.Tree;
            }
        }

        public void Expand() { m_Expanded = true; View?.Expand(); }
        public void Collapse() { m_Expanded = false; View?.Collapse(); }
        public void ExpandAll() { Expand(); foreach (Node child in Nodes) child.ExpandAll(); }
        public void CollapseAll() { foreach (Node child in Nodes) child.CollapseAll(); Collapse(); }
        public void EnsureVisible() { View?.EnsureVisible(); }
        public void Remove() { Collection?.Remove(this); }
        public void BeginEdit() { BeginEdit(0); }
        public void BeginEdit(int cellIndex) { TreeControl?.BeginCellEdit(this, cellIndex); }
        public override string ToString() { return Text; }

        /// <summary>Makes the TreeView node of this node and its visible children.</summary>
        internal TreeNode CreateView()
        {
            View = new TreeNode(Text) { Tag = this, ImageIndex = m_ImageIndex, SelectedImageIndex = m_ImageIndex, Checked = CheckState == CheckState.Checked };
            if (!m_Enabled) View.ForeColor = SystemColors.GrayText;
            if (CheckBoxVisible) TreeControl?.ShowCheckBoxes();
            if (m_Image != null) TreeControl?.ShowImage(this);
            foreach (Node child in Nodes)
                if (child.Visible) View.Nodes.Add(child.CreateView());
            if (m_Expanded) View.Expand();
            return View;
        }

        internal void Detach()
        {
            if (View == null) return;
            View.Remove();
            ClearView();
        }

        private void ClearView()
        {
            View = null;
            foreach (Node child in Nodes) child.ClearView();
        }

        internal void UpdateText()
        {
            if (View != null) { View.Text = Text; View.TreeView?.Invalidate(); }
        }
    }

    /// <summary>The nodes of a tree, of a combo tree or of a parent node; or, made with new, a list of nodes that does not own them.</summary>
    public class NodeCollection : CollectionBase
    {
        private readonly Node m_Parent;
        private readonly bool m_Owns;

        public NodeCollection() { }
        internal NodeCollection(AdvTree tree) { Tree = tree; m_Owns = true; }
        internal NodeCollection(Node parent) { m_Parent = parent; m_Owns = true; }

        /// <summary>Called after these nodes or nodes below them changed (used by the combo tree).</summary>
        internal Action Changed;

        /// <summary>The tree whose root nodes these are.</summary>
        internal AdvTree Tree { get; }

        public Node this[int index] { get { return (Node)List[index]; } }
        public int Add(Node node) { return List.Add(node); }
        public void AddRange(Node[] nodes) { foreach (Node node in nodes) List.Add(node); }
        public void Insert(int index, Node node) { List.Insert(index, node); }
        public void Remove(Node node) { List.Remove(node); }
        public bool Contains(Node node) { return List.Contains(node); }
        public int IndexOf(Node node) { return List.IndexOf(node); }


        /// <summary>The TreeView nodes these nodes show in, or null while they are not shown.</summary>
        private TreeNodeCollection ViewNodes
        {
            get { return Tree != null ? Tree.ViewNodes : m_Parent?.View?.Nodes; }
        }

        /// <summary>Shows the node in the view, after the visible nodes before it.</summary>
        internal void Attach(Node node)
        {
            TreeNodeCollection view = ViewNodes;
            if (view == null || !node.Visible || node.View != null) return;
            int index = 0;
            foreach (Node before in List)
            {
                if (before == node) break;
                if (before.View != null) index++;
            }
            view.Insert(index, node.CreateView());
        }

        protected override void OnInsertComplete(int index, object value)
        {
            Node node = (Node)value;
            if (!m_Owns) return;
            if (node.Collection != null && node.Collection != this) node.Collection.Remove(node);
            node.Parent = m_Parent;
            node.Collection = this;
            Attach(node);
            NotifyChanged();
        }

        protected override void OnRemoveComplete(int index, object value)
        {
            Node node = (Node)value;
            if (!m_Owns) return;
            node.Detach();
            node.Parent = null;
            node.Collection = null;
            NotifyChanged();
        }

        protected override void OnClear()
        {
            if (!m_Owns) return;
            foreach (Node node in List)
            {
                node.Detach();
                node.Parent = null;
                node.Collection = null;
            }
        }

        protected override void OnClearComplete() { NotifyChanged(); }

        /// <summary>Tells the combo tree that shows these nodes, through the collections above, that they changed.</summary>
        private void NotifyChanged()
        {
            Changed?.Invoke();
            m_Parent?.Collection?.NotifyChanged();
        }
    }

    /// <summary>One cell of a node; the first cell holds the node's own text and check box.</summary>
    public class Cell
    {
        private string m_Text = "";
        internal CheckState m_CheckState;

        public Cell() { }
        public Cell(string text) { m_Text = text ?? ""; }

        public string Name { get; set; }
        /// <summary>
        /// This flag on its own shows nothing. Only Node.CheckBoxVisible turns on the view's check
        /// boxes, and then just for the node's first cell, unlike AdvTree, which can show a check
        /// box in any cell.
        /// </summary>
        public bool CheckBoxVisible { get; set; }
        public ElementStyle StyleMouseOver { get; set; }
        public Node Parent { get; internal set; }

        public string Text
        {
            get { return m_Text; }
            set { m_Text = value ?? ""; Parent?.UpdateText(); }
        }

        public CheckState CheckState
        {
            get { return m_CheckState; }
            set
            {
                if (m_CheckState == value) return;
                AdvTree tree = Parent?.TreeControl;
                if (tree != null) tree.SetCheckState(this, value, eTreeAction.Code);
                else m_CheckState = value;
            }
        }

        public bool Checked
        {
            get { return m_CheckState == CheckState.Checked; }
            set { CheckState = value ? CheckState.Checked : CheckState.Unchecked; }
        }
    }

    /// <summary>The cells of a node.</summary>
    public class CellCollection : CollectionBase
    {
        private readonly Node m_Node;

        internal CellCollection(Node node) { m_Node = node; }

        public Cell this[int index] { get { return (Cell)List[index]; } }

        /// <summary>The cell of that name, or null.</summary>
        public Cell this[string name]
        {
            get
            {
                foreach (Cell cell in List)
                    if (cell.Name == name) return cell;
                return null;
            }
        }

        public int Add(Cell cell) { return List.Add(cell); }

        protected override void OnInsertComplete(int index, object value)
        {
            ((Cell)value).Parent = m_Node;
            m_Node.UpdateText();
        }
    }

    /// <summary>A column of the tree.</summary>
    public class ColumnHeader
    {
        public string Name { get; set; }
        public string Text { get; set; }
        public ColumnWidth Width { get; } = new ColumnWidth();
    }

    /// <summary>The width of a column: in pixels, or in percent of the tree's width when Relative is set.</summary>
    public class ColumnWidth
    {
        public int Absolute { get; set; } = 100;
        public int Relative { get; set; }

        internal int GetWidth(int total)
        {
            return Relative > 0 ? total * Relative / 100 : Absolute;
        }
    }

    /// <summary>The columns of a tree.</summary>
    public class ColumnHeaderCollection : CollectionBase
    {
        private readonly AdvTree m_Tree;

        internal ColumnHeaderCollection(AdvTree tree) { m_Tree = tree; }

        public ColumnHeader this[int index] { get { return (ColumnHeader)List[index]; } }
        public int Add(ColumnHeader column) { return List.Add(column); }
        protected override void OnInsertComplete(int index, object value) { m_Tree.ColumnsChanged(); }
        protected override void OnRemoveComplete(int index, object value) { m_Tree.ColumnsChanged(); }
    }

    /// <summary>The lines between nodes; kept, not drawn.</summary>
    public class NodeConnector
    {
        public Color LineColor { get; set; }
    }

    public enum eTreeAction { Code, Mouse, Keyboard }

        public delegate void AdvTreeNodeEventHandler(object sender, AdvTreeNodeEventArgs e);
    public delegate void AdvTreeNodeCancelEventHandler(object sender, AdvTreeNodeCancelEventArgs e);
    public delegate void AdvTreeCellEventHandler(object sender, AdvTreeCellEventArgs e);
    public delegate void AdvTreeCellBeforeCheckEventHandler(object sender, AdvTreeCellBeforeCheckEventArgs e);
    public delegate void CellEditEventHandler(object sender, CellEditEventArgs e);

    public class AdvTreeNodeEventArgs : EventArgs
    {
        public AdvTreeNodeEventArgs(eTreeAction action, Node node) { Action = action; Node = node; }
        public eTreeAction Action { get; }
        public Node Node { get; }
    }

    public class AdvTreeNodeCancelEventArgs : AdvTreeNodeEventArgs
    {
        public AdvTreeNodeCancelEventArgs(eTreeAction action, Node node) : base(action, node) { }
        public bool Cancel { get; set; }
    }

    public class AdvTreeCellEventArgs : EventArgs
    {
        public AdvTreeCellEventArgs(eTreeAction action, Cell cell) { Action = action; Cell = cell; }
        public eTreeAction Action { get; }
        public Cell Cell { get; }
    }

    public class AdvTreeCellBeforeCheckEventArgs : CancelEventArgs
    {
        public AdvTreeCellBeforeCheckEventArgs(Cell cell, CheckState newCheckState, eTreeAction action) { Cell = cell; NewCheckState = newCheckState; Action = action; }
        public Cell Cell { get; }
        public CheckState NewCheckState { get; }
        public eTreeAction Action { get; }
    }

    public class CellEditEventArgs : CancelEventArgs
    {
        public CellEditEventArgs(Cell cell, eTreeAction action, string newText) { Cell = cell; Action = action; NewText = newText; }
        public Cell Cell { get; }
        public eTreeAction Action { get; }
        public string NewText { get; set; }
    }
}
