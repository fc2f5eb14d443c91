// Stand-in for DevComponents DotNetBar (a commercial control library that no registry serves): a navigation pane of panels, one shown at a time, picked by the buttons below them.
using System;
using System.ComponentModel;
using System.Text;
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
    /// <summary>Shows one of its panels; the buttons of its items switch between them.</summary>
    public class NavigationPane : Panel, IItemHost
    {
        private readonly Label m_Title = new Label { Dock = DockStyle.Top, Height = 24, TextAlign = System.Drawing.ContentAlignment.MiddleLeft };
        private readonly ToolStrip m_Buttons = new ToolStrip { Dock = DockStyle.Bottom, GripStyle = ToolStripGripStyle.Hidden, LayoutStyle = ToolStripLayoutStyle.VerticalStackWithOverflow, AutoSize = false };
        private bool m_Switching;

        public NavigationPane()
        {
            Items = BaseItem.CreateRoot(this).SubItems;
            m_Buttons.Height = 120;
            Controls.Add(m_Title);
            Controls.Add(m_Buttons);
        }

        public event EventHandler ItemClick;
        public event PanelChangingEventHandler PanelChanging;

        public SubItemsCollection Items { get; }
        public NavigationPanePanel SelectedPanel { get; private set; }

        public int NavigationBarHeight
        {
            get { return m_Buttons.Height; }
            set { m_Buttons.Height = value; }
        }

        /// <summary>The order and visibility of the items: one line "name=visible" per item.</summary>
        public string LayoutDefinition
        {
            get
            {
                StringBuilder layout = new StringBuilder();
                foreach (BaseItem item in Items)
                    layout.Append(item.Name).Append('=').Append(item.Visible).Append('\n');
                return layout.ToString();
            }
            set
            {
                int index = 0;
                foreach (string line in (value ?? "").Split('\n'))
                {
                    string[] parts = line.Split('=');
                    BaseItem item = parts.Length == 2 ? Items[parts[0]] : null;
                    if (item == null) continue;
                    item.Visible = bool.Parse(parts[1]);
                    Items.Remove(item);
                    Items.Insert(Math.Min(index++, Items.Count), item);
                }
            }
        }

        public void RecalcLayout()
        {
            m_Buttons.Items.Clear();
            foreach (BaseItem item in Items)
            {
                m_Buttons.Items.Add(item.GetView(false));
                ButtonItem button = item as ButtonItem;
                if (button != null)
                {
                    button.CheckedChanged -= Item_CheckedChanged;
                    button.CheckedChanged += Item_CheckedChanged;
                }
            }
        }

        protected override void OnControlAdded(ControlEventArgs e)
        {
            base.OnControlAdded(e);
            // panels stand before the title and the buttons, so they fill what those leave
            if (e.Control is NavigationPanePanel)
            {
                int panels = 0;
                foreach (Control c in Controls) if (c is NavigationPanePanel && c != e.Control) panels++;
                Controls.SetChildIndex(e.Control, panels);
                e.Control.Dock = DockStyle.Fill;
                e.Control.Visible = e.Control == SelectedPanel;
            }
        }

        protected override void OnControlRemoved(ControlEventArgs e)
        {
            base.OnControlRemoved(e);
            if (e.Control == SelectedPanel) SelectedPanel = null;
        }

        void IItemHost.OnItemClick(BaseItem item, EventArgs e)
        {
            if (item is ButtonItem) ((ButtonItem)item).Checked = true;
            ItemClick?.Invoke(item, e);
        }

        /// <summary>Checking an item shows its panel, unless PanelChanging cancels.</summary>
        private void Item_CheckedChanged(object sender, EventArgs e)
        {
            ButtonItem item = (ButtonItem)sender;
            if (m_Switching || !item.Checked) return;
            NavigationPanePanel panel = null;
            foreach (Control c in Controls)
                if (c is NavigationPanePanel && ((NavigationPanePanel)c).ParentItem == item) panel = (NavigationPanePanel)c;
            if (panel == null || panel == SelectedPanel) return;
            PanelChangingEventArgs args = new PanelChangingEventArgs(panel);
            PanelChanging?.Invoke(this, args);
            m_Switching = true;
            if (args.Cancel)
                item.Checked = false;
            else
            {
                foreach (BaseItem other in Items)
                    if (other != item && other is ButtonItem) ((ButtonItem)other).Checked = false;
                SelectedPanel = panel;
                foreach (Control c in Controls)
                    if (c is NavigationPanePanel) c.Visible = c == panel;
                m_Title.Text = item.Text;
            }
            m_Switching = false;
        }
    }

    /// <summary>One panel of a navigation pane, shown by its parent item.</summary>
    public class NavigationPanePanel : Panel
    {
        public ButtonItem ParentItem { get; set; }
    }

    public delegate void PanelChangingEventHandler(object sender, PanelChangingEventArgs e);

    /// <summary>Tells which panel a navigation pane is about to show; Cancel keeps the one it shows.</summary>
    public class PanelChangingEventArgs : CancelEventArgs
    {
        public PanelChangingEventArgs(NavigationPanePanel newPanel)
        {
            NewPanel = newPanel;
        }

        public NavigationPanePanel NewPanel { get; }
    }
}
