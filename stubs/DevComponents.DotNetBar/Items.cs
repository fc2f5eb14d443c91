// Stand-in for DevComponents DotNetBar (a commercial control library that no registry serves): the items that bars, menus and panels show, drawn as plain ToolStrip items.
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
    /// <summary>An item of a bar, menu or panel. Its view is a ToolStrip item that its container shows.</summary>
    public class BaseItem : Component
    {
        private string m_Text = "";
        private bool m_Visible = true;
        private bool m_Enabled = true;
        private ToolStripItem m_View;

        public BaseItem()
        {
            SubItems = new SubItemsCollection(this);
        }

        public BaseItem(string name, string text) : this()
        {
            Name = name;
            m_Text = text ?? "";
        }

        public event EventHandler Click;

        public string Name { get; set; }
        public object Tag { get; set; }
        public bool BeginGroup { get; set; }
        public bool CanCustomize { get; set; } = true;
        private string m_Tooltip;

        public string Tooltip
        {
            get { return m_Tooltip; }
            set { m_Tooltip = value; if (m_View != null) m_View.ToolTipText = value; }
        }
        public BaseItem Parent { get; internal set; }
        public SubItemsCollection SubItems { get; }

        /// <summary>The control that shows this item: for the hidden root item of a container, the container itself.</summary>
        public Control ContainerControl { get { return m_Container ?? Parent?.ContainerControl; } }

        internal Control m_Container;

        /// <summary>The hidden item whose sub items a container shows.</summary>
        internal static BaseItem CreateRoot(Control container)
        {
            return new BaseItem { m_Container = container };
        }

        public virtual string Text
        {
            get { return m_Text; }
            set { m_Text = value ?? ""; if (m_View != null) m_View.Text = m_Text; }
        }

        public bool Visible
        {
            get { return m_Visible; }
            set { m_Visible = value; if (m_View != null) m_View.Available = value; }
        }

        public bool Enabled
        {
            get { return m_Enabled; }
            set { m_Enabled = value; if (m_View != null) m_View.Enabled = value; }
        }

        /// <summary>Raises Click as a click of the user does.</summary>
        internal void RaiseClick()
        {
            OnClick(EventArgs.Empty);
        }

        protected virtual void OnClick(EventArgs e)
        {
            Click?.Invoke(this, e);
            (ContainerControl as IItemHost)?.OnItemClick(this, e);
        }

        /// <summary>The ToolStrip item that shows this item in a menu or on a bar, made again when the kind it needs changes.</summary>
        internal ToolStripItem GetView(bool inMenu)
        {
            Type kind = ViewType(inMenu);
            if (m_View == null || m_View.GetType() != kind)
            {
                m_View?.Owner?.Items.Remove(m_View);
                m_View = (ToolStripItem)Activator.CreateInstance(kind);
                m_View.Name = Name;
                m_View.Text = m_Text;
                m_View.Available = m_Visible;
                m_View.Enabled = m_Enabled;
                m_View.ToolTipText = m_Tooltip;
                m_View.Click += (s, e) => OnViewClick();
                UpdateView(m_View);
            }
            return m_View;
        }

        /// <summary>The view made last.</summary>
        internal ToolStripItem View { get { return m_View; } }

        internal bool HasView { get { return m_View != null; } }

        /// <summary>A menu entry in a menu; on a bar a button, or a drop-down button while it has sub items.</summary>
        protected virtual Type ViewType(bool inMenu)
        {
            return inMenu ? typeof(ToolStripMenuItem) : SubItems.Count > 0 ? typeof(ToolStripDropDownButton) : typeof(ToolStripButton);
        }

        /// <summary>Copies the item's own state onto its view.</summary>
        protected virtual void UpdateView(ToolStripItem view)
        {
            ToolStripDropDownItem dropDown = view as ToolStripDropDownItem;
            if (dropDown != null)
            {
                dropDown.DropDownItems.Clear();
                ItemViews.Fill(dropDown.DropDownItems, SubItems, true);
            }
        }

        internal virtual void OnViewClick()
        {
            if (SubItems.Count == 0) RaiseClick();
        }

        internal void Refresh()
        {
            if (m_View != null) UpdateView(m_View);
            if (Parent != null) Parent.Refresh();
            else (m_Container as IItemHost)?.RecalcLayout();
        }
    }

    /// <summary>An item that can open a popup of its sub items.</summary>
    public class PopupItem : BaseItem
    {
        public PopupItem() { }
        public PopupItem(string name, string text) : base(name, text) { }
    }

    /// <summary>A button or menu entry.</summary>
    public class ButtonItem : PopupItem
    {
        private bool m_Checked;
        private Image m_Image;

        public ButtonItem() { Shortcuts = new ShortcutsCollection(this); }
        public ButtonItem(string name) : this(name, "") { }
        public ButtonItem(string name, string text) : base(name, text) { Shortcuts = new ShortcutsCollection(this); }

        public event EventHandler CheckedChanged;

        public bool AutoCheckOnClick { get; set; }
        public bool AutoExpandOnClick { get; set; }
        public eButtonStyle ButtonStyle { get; set; }
        public ShortcutsCollection Shortcuts { get; }

        public bool Checked
        {
            get { return m_Checked; }
            set
            {
                if (m_Checked == value) return;
                m_Checked = value;
                if (View is ToolStripMenuItem) ((ToolStripMenuItem)View).Checked = value;
                if (View is ToolStripButton) ((ToolStripButton)View).Checked = value;
                CheckedChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        public Image Image
        {
            get { return m_Image; }
            set { m_Image = value; if (HasView) View.Image = value; }
        }

        protected override void UpdateView(ToolStripItem view)
        {
            base.UpdateView(view);
            view.Image = m_Image;
            if (view is ToolStripButton) ((ToolStripButton)view).Checked = m_Checked;
            ToolStripMenuItem menu = view as ToolStripMenuItem;
            if (menu != null)
            {
                menu.Checked = m_Checked;
                // shown only: ShortcutFilter hands the keys to the item
                menu.ShortcutKeyDisplayString = Shortcuts.Count > 0 ? new KeysConverter().ConvertToString(Shortcuts.Keys) : null;
            }
        }

        internal override void OnViewClick()
        {
            if (SubItems.Count > 0) return;
            if (AutoCheckOnClick) Checked = !Checked;
            RaiseClick();
        }
    }

    /// <summary>A line of text in a bar.</summary>
    public class LabelItem : BaseItem
    {
        protected override Type ViewType(bool inMenu)
        {
            return typeof(ToolStripLabel);
        }
    }

    /// <summary>A progress bar in a bar.</summary>
    public class ProgressBarItem : BaseItem
    {
        private int m_Value;

        /// <summary>The percentage shown, 0 to 100.</summary>
        public int Value
        {
            get { return m_Value; }
            set
            {
                m_Value = Math.Max(0, Math.Min(100, value));
                if (HasView) ((ToolStripProgressBar)View).Value = m_Value;
            }
        }

        protected override Type ViewType(bool inMenu)
        {
            return typeof(ToolStripProgressBar);
        }

        protected override void UpdateView(ToolStripItem view)
        {
            ((ToolStripProgressBar)view).Value = m_Value;
        }
    }

    /// <summary>The items of a container or of a parent item.</summary>
    public class SubItemsCollection : CollectionBase
    {
        private readonly BaseItem m_Parent;

        internal SubItemsCollection(BaseItem parent) { m_Parent = parent; }

        public BaseItem this[int index] { get { return (BaseItem)List[index]; } }

        public BaseItem this[string name]
        {
            get
            {
                foreach (BaseItem item in List)
                    if (item.Name == name) return item;
                return null;
            }
        }

        public int Add(BaseItem item) { return List.Add(item); }
        public void AddRange(BaseItem[] items) { foreach (BaseItem item in items) List.Add(item); }
        public void Insert(int index, BaseItem item) { List.Insert(index, item); }
        public void Remove(BaseItem item) { List.Remove(item); }
        public bool Contains(BaseItem item) { return List.Contains(item); }
        public int IndexOf(BaseItem item) { return List.IndexOf(item); }

        protected override void OnInsertComplete(int index, object value)
        {
            ((BaseItem)value).Parent = m_Parent;
            m_Parent.Refresh();
        }

        protected override void OnRemoveComplete(int index, object value)
        {
            ((BaseItem)value).Parent = null;
            m_Parent.Refresh();
        }

        protected override void OnClear()
        {
            foreach (BaseItem item in List) item.Parent = null;
        }

        protected override void OnClearComplete() { m_Parent.Refresh(); }
    }

    /// <summary>The keyboard shortcuts of an item.</summary>
    public class ShortcutsCollection : CollectionBase
    {
        private readonly ButtonItem m_Item;

        internal ShortcutsCollection(ButtonItem item) { m_Item = item; }

        public eShortcut this[int index] { get { return (eShortcut)List[index]; } }

        public int Add(eShortcut shortcut) { return List.Add(shortcut); }
        public bool Contains(eShortcut shortcut) { return List.Contains(shortcut); }

        protected override void OnInsertComplete(int index, object value) { m_Item.Refresh(); }
        protected override void OnClearComplete() { m_Item.Refresh(); }

        /// <summary>The first shortcut as WinForms keys.</summary>
        internal Keys Keys { get { return (Keys)this[0]; } }
    }

    /// <summary>
    /// Hands a key pressed in a form to the enabled item of the form's bars that has it as a shortcut, as the library
    /// does for its items. The key is used up, except in a text box, which keeps its editing keys.
    /// </summary>
    internal class ShortcutFilter : IMessageFilter
    {
        public bool PreFilterMessage(ref Message m)
        {
            // WM_KEYDOWN, WM_SYSKEYDOWN
            if (m.Msg != 0x100 && m.Msg != 0x104) return false;
            Control target = Control.FromChildHandle(m.HWnd);
            if (target == null || target.TopLevelControl == null) return false;
            ButtonItem item = Find(target.TopLevelControl.Controls, (eShortcut)((Keys)(int)m.WParam | Control.ModifierKeys));
            if (item == null) return false;
            item.OnViewClick();
            return !(target is TextBoxBase);
        }

        private static ButtonItem Find(Control.ControlCollection controls, eShortcut shortcut)
        {
            foreach (Control control in controls)
            {
                ButtonItem item = control is ItemContainerControl ? Find(((ItemContainerControl)control).Items, shortcut) : Find(control.Controls, shortcut);
                if (item != null) return item;
            }
            return null;
        }

        private static ButtonItem Find(SubItemsCollection items, eShortcut shortcut)
        {
            foreach (BaseItem item in items)
            {
                ButtonItem button = item as ButtonItem;
                if (button != null && button.Enabled && button.Visible && button.Shortcuts.Contains(shortcut)) return button;
                button = Find(item.SubItems, shortcut);
                if (button != null) return button;
            }
            return null;
        }
    }

    /// <summary>A control that shows items and hears their clicks.</summary>
    internal interface IItemHost
    {
        void OnItemClick(BaseItem item, EventArgs e);
        void RecalcLayout();
    }

    internal static class ItemViews
    {
        /// <summary>Fills a ToolStrip item list with the views of the items, a separator before each BeginGroup item.</summary>
        public static void Fill(ToolStripItemCollection target, SubItemsCollection items, bool inMenu)
        {
            foreach (BaseItem item in items)
            {
                if (item.BeginGroup && target.Count > 0) target.Add(new ToolStripSeparator());
                target.Add(item.GetView(inMenu));
            }
        }
    }

    /// <summary>Keyboard shortcuts; the values are the WinForms key codes.</summary>
    public enum eShortcut
    {
        None = 0,
        Del = Keys.Delete,
        F2 = Keys.F2,
        AltEnter = Keys.Alt | Keys.Enter,
    }

    public enum eButtonStyle { Default, ImageAndText }
}
