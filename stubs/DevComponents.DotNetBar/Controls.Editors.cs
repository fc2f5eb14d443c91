// Stand-in for DevComponents DotNetBar (a commercial control library that no registry serves): its check boxes, combo boxes, text boxes, lists and grids as the plain Windows Forms controls they extend.
using System;
using System.Drawing;
using System.Windows.Forms;
using DevComponents.AdvTree;
using DevComponents.Editors;

namespace DevComponents.DotNetBar.Controls
{
    /// <summary>A check box.</summary>
    public class CheckBoxX : CheckBox
    {
        private bool m_TextVisible = true;
        private string m_Text = "";

        public ElementStyle BackgroundStyle { get; } = new ElementStyle();
        public eDotNetBarStyle Style { get; set; }

        public override string Text
        {
            get { return m_Text; }
            set { m_Text = value ?? ""; base.Text = m_TextVisible ? m_Text : ""; }
        }

        public bool TextVisible
        {
            get { return m_TextVisible; }
            set { m_TextVisible = value; base.Text = value ? m_Text : ""; }
        }
    }

    /// <summary>A combo box that draws its items with their images.</summary>
    public class ComboBoxEx : ComboBox
    {
        public eDotNetBarStyle Style { get; set; }

        protected override void OnDrawItem(DrawItemEventArgs e)
        {
            e.DrawBackground();
            if (e.Index >= 0)
            {
                object item = Items[e.Index];
                Image image = (item as ComboItem)?.Image;
                int left = e.Bounds.Left + 2;
                if (image != null)
                {
                    e.Graphics.DrawImage(image, left, e.Bounds.Top + (e.Bounds.Height - 16) / 2, 16, 16);
                    left += 20;
                }
                TextRenderer.DrawText(e.Graphics, GetItemText(item), e.Font, new Rectangle(left, e.Bounds.Top, e.Bounds.Right - left, e.Bounds.Height), e.ForeColor, TextFormatFlags.VerticalCenter | TextFormatFlags.Left);
            }
            e.DrawFocusRectangle();
            base.OnDrawItem(e);
        }
    }

    /// <summary>A combo box whose list is a tree of nodes, shown indented.</summary>
    public class ComboTree : ComboBox
    {
        private int m_LastIndex = -1;
        private bool m_Reverting;

        public ComboTree()
        {
            DropDownStyle = ComboBoxStyle.DropDownList;
            DrawMode = DrawMode.OwnerDrawFixed;
            Nodes = new NodeCollection((AdvTree.AdvTree)null) { Changed = FillItems };
        }

        /// <summary>Raised before another node is selected; Cancel keeps the old one.</summary>
        public event AdvTreeNodeCancelEventHandler SelectionChanging;
        public event AdvTreeNodeEventHandler SelectionChanged;

        public NodeCollection Nodes { get; }
        public ElementStyle BackgroundStyle { get; } = new ElementStyle();
        public Control ButtonDropDown { get; } = new Control();
        public ImageList ImageList { get; set; }
        public string LicenseKey { get; set; }
        public eDotNetBarStyle Style { get; set; }

        public Node SelectedNode
        {
            get { return SelectedItem as Node; }
            set { SelectedItem = value; }
        }

        /// <summary>Lists the visible nodes depth first.</summary>
        private void FillItems()
        {
            Items.Clear();
            Add(Nodes);
            m_LastIndex = -1;
        }

        private void Add(NodeCollection nodes)
        {
            foreach (Node node in nodes)
            {
                if (!node.Visible) continue;
                Items.Add(node);
                Add(node.Nodes);
            }
        }

        protected override void OnSelectedIndexChanged(EventArgs e)
        {
            if (m_Reverting) return;
            AdvTreeNodeCancelEventArgs args = new AdvTreeNodeCancelEventArgs(eTreeAction.Code, SelectedNode);
            SelectionChanging?.Invoke(this, args);
            if (args.Cancel)
            {
                m_Reverting = true;
                SelectedIndex = m_LastIndex;
                m_Reverting = false;
                return;
            }
            m_LastIndex = SelectedIndex;
            base.OnSelectedIndexChanged(e);
            SelectionChanged?.Invoke(this, new AdvTreeNodeEventArgs(eTreeAction.Code, SelectedNode));
        }

        protected override void OnDrawItem(DrawItemEventArgs e)
        {
            e.DrawBackground();
            Node node = e.Index >= 0 ? (Node)Items[e.Index] : null;
            if (node != null)
            {
                int left = e.Bounds.Left + 2 + ((e.State & DrawItemState.ComboBoxEdit) != 0 ? 0 : node.Level * 12);
                if (ImageList != null && node.ImageIndex >= 0 && node.ImageIndex < ImageList.Images.Count)
                {
                    e.Graphics.DrawImage(ImageList.Images[node.ImageIndex], left, e.Bounds.Top + (e.Bounds.Height - 16) / 2, 16, 16);
                    left += 20;
                }
                TextRenderer.DrawText(e.Graphics, node.Text, e.Font, new Rectangle(left, e.Bounds.Top, e.Bounds.Right - left, e.Bounds.Height), e.ForeColor, TextFormatFlags.VerticalCenter | TextFormatFlags.Left);
            }
            e.DrawFocusRectangle();
            base.OnDrawItem(e);
        }
    }

    /// <summary>A text box.</summary>
    public class TextBoxX : TextBox
    {
        public ElementStyle Border { get; } = new ElementStyle();
        /// <summary>
        /// The stub only stores this text and never draws it, while DotNetBar's TextBoxX shows the
        /// watermark text inside the box while the box is empty.
        /// </summary>
        public string WatermarkText { get; set; }
    }

    /// <summary>A list view.</summary>
    public class ListViewEx : ListView
    {
        public ElementStyle Border { get; } = new ElementStyle();
    }

    /// <summary>A data grid view.</summary>
    public class DataGridViewX : DataGridView
    {
        public bool HighlightSelectedColumnHeaders { get; set; }
        public bool SelectAllSignVisible { get; set; }
    }

    /// <summary>A picture box.</summary>
    public class ReflectionImage : PictureBox
    {
        /// <summary>
        /// The stub shows the image centred with no reflection, while DotNetBar's ReflectionImage
        /// draws a mirrored reflection of the image below it.
        /// </summary>
        public ReflectionImage() { SizeMode = PictureBoxSizeMode.CenterImage; }
        public ElementStyle BackgroundStyle { get; } = new ElementStyle();
    }

    /// <summary>A text column of a data grid view.</summary>
    public class DataGridViewLabelXColumn : DataGridViewTextBoxColumn
    {
        public StringAlignment TextLineAlignment { get; set; }
    }
}

namespace DevComponents.Editors
{
    /// <summary>An entry of a combo box: a text with an image.</summary>
    public class ComboItem
    {
        public ComboItem() { }
        public ComboItem(string text) { Text = text; }
        public ComboItem(string text, Image image) { Text = text; Image = image; }

        public string Text { get; set; }
        public Image Image { get; set; }
        public object Tag { get; set; }
        public override string ToString() { return Text; }
    }
}
