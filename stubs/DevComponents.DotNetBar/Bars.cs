// Stand-in for DevComponents DotNetBar (a commercial control library that no registry serves): bars, item panels and context menus over a plain ToolStrip.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
    /// <summary>A control that shows its items on a ToolStrip.</summary>
    public abstract class ItemContainerControl : Control, IItemHost
    {
        protected readonly ToolStrip m_Strip;

        static ItemContainerControl()
        {
            Application.AddMessageFilter(new ShortcutFilter());
        }

        protected ItemContainerControl(ToolStrip strip)
        {
            m_Strip = strip;
            m_Strip.Dock = DockStyle.Fill;
            m_Strip.AutoSize = false;
            m_Strip.GripStyle = ToolStripGripStyle.Hidden;
            Controls.Add(m_Strip);
            Items = BaseItem.CreateRoot(this).SubItems;
        }

        /// <summary>Raised with the clicked item as sender.</summary>
        public event EventHandler ItemClick;

        public SubItemsCollection Items { get; }
        public eDotNetBarStyle Style { get; set; }
        public string LicenseKey { get; set; }

        public virtual void RecalcLayout()
        {
            m_Strip.Items.Clear();
            ItemViews.Fill(m_Strip.Items, Items, false);
        }

        void IItemHost.OnItemClick(BaseItem item, EventArgs e)
        {
            ItemClick?.Invoke(item, e);
        }
    }

    /// <summary>A tool bar, menu bar or status bar.</summary>
    public class Bar : ItemContainerControl, System.ComponentModel.ISupportInitialize
    {
        public Bar() : base(new ToolStrip()) { }

        /// <summary>Designer bracket only.</summary>
        public void BeginInit() { }

        /// <summary>Designer bracket only.</summary>
        public void EndInit() { }

        public bool Stretch { get; set; }
        protected override Size DefaultSize { get { return new Size(200, 25); } }
    }

    /// <summary>A panel that lists its items one below the other.</summary>
    public class ItemPanel : ItemContainerControl
    {
        public ItemPanel() : base(new ToolStrip { LayoutStyle = ToolStripLayoutStyle.VerticalStackWithOverflow }) { }

        public ElementStyle BackgroundStyle { get; } = new ElementStyle();
        public bool ContainerControlProcessDialogKey { get; set; }
        public eOrientation LayoutOrientation { get; set; }
    }

    /// <summary>Holds popup items that other controls show as their context menus.</summary>
    public class ContextMenuBar : Bar
    {
        public ContextMenuBar() { Visible = false; }

        public bool AntiAlias { get; set; }

        /// <summary>Its items show only as the menus of other controls.</summary>
        public override void RecalcLayout() { }

        /// <summary>Shows the sub items of <paramref name="item"/> as the context menu of <paramref name="control"/>.</summary>
        public void SetContextMenuEx(Control control, BaseItem item)
        {
            ContextMenuStrip menu = new ContextMenuStrip();
            menu.Opening += (s, e) =>
            {
                menu.Items.Clear();
                ItemViews.Fill(menu.Items, item.SubItems, true);
            };
            // filled now for the shortcuts of the items, and again on opening for the items added since
            ItemViews.Fill(menu.Items, item.SubItems, true);
            control.ContextMenuStrip = menu;
        }
    }
}
