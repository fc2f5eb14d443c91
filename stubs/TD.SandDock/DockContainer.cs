// Stand-in for TD.SandDock (a commercial docking library that no registry serves): plain Windows Forms doing the work the program relies on.
using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;

namespace TD.SandDock
{
    /// <summary>A panel holding docked windows as tabs: one window shows, a strip of tabs picks it.</summary>
    public class DockContainer : ContainerControl
    {
        protected readonly ToolStrip m_Tabs = new ToolStrip { GripStyle = ToolStripGripStyle.Hidden, Dock = DockStyle.Bottom, RenderMode = ToolStripRenderMode.System };
        private SandDockManager m_Manager;

        public DockContainer()
        {
            Group = new ControlLayoutSystem(new SizeF(250, 400), new DockControl[0], null);
            Controls.Add(m_Tabs);
            Size = new Size(250, 400);
        }

        public SandDockManager Manager
        {
            get { return m_Manager; }
            set { m_Manager = value; value?.Register(this); foreach (DockControl control in Group.Controls) control.Manager = value; }
        }

        /// <summary>The width or height of the docked area.</summary>
        public int ContentSize
        {
            get { return Dock == DockStyle.Left || Dock == DockStyle.Right ? Width : Height; }
            set { if (Dock == DockStyle.Top || Dock == DockStyle.Bottom) Height = value; else Width = value; }
        }

        /// <summary>The layout the designer gives: its windows become the tabs of this container.</summary>
        public LayoutSystemBase LayoutSystem
        {
            get { return Group; }
            set
            {
                foreach (ControlLayoutSystem group in value.AllGroups())
                {
                    foreach (DockControl control in group.Controls) Add(control);
                    if (group.SelectedControl != null) Select(group.SelectedControl);
                }
            }
        }

        /// <summary>The tabs of this container.</summary>
        internal ControlLayoutSystem Group { get; }

        internal void Add(DockControl control)
        {
            if (!Group.Controls.Contains(control)) Group.Controls.Add(control);
            if (control.Parent != this) Controls.Add(control);
            control.Dock = DockStyle.Fill;
            Visible = true;
            if (m_Manager != null && control.Manager == null) control.Manager = m_Manager;
            control.SetSituation(this is DocumentContainer ? DockSituation.Document : DockSituation.Docked);
            Select(control);
        }

        internal void Remove(DockControl control)
        {
            Group.Controls.Remove(control);
            Controls.Remove(control);
            if (Group.SelectedControl == control) Group.SelectedControl = Group.Controls.Count > 0 ? Group.Controls[0] : null;
            if (Group.SelectedControl != null) Group.SelectedControl.Visible = true;
            // an empty side container gives its room back; the document container stays
            if (Group.Controls.Count == 0 && !(this is DocumentContainer)) Visible = false;
            UpdateTabs();
        }

        protected override void OnControlAdded(ControlEventArgs e)
        {
            base.OnControlAdded(e);
            // a window the designer adds directly becomes a tab
            if (e.Control is DockControl && !Group.Controls.Contains((DockControl)e.Control)) Add((DockControl)e.Control);
        }

        /// <summary>Shows one window and hides the others.</summary>
        internal void Select(DockControl control)
        {
            Group.SelectedControl = control;
            foreach (DockControl other in Group.Controls) other.Visible = other == control;
            control.BringToFront();
            UpdateTabs();
        }

        internal void UpdateTabs()
        {
            m_Tabs.Items.Clear();
            foreach (DockControl control in Group.Controls)
            {
                DockControl tabControl = control;
                ToolStripButton tab = new ToolStripButton(control.Text, control.TabImage) { Checked = control == Group.SelectedControl, Tag = control };
                tab.MouseUp += (s, e) =>
                {
                    if (e.Button == MouseButtons.Left) tabControl.Activate();
                    else if (e.Button == MouseButtons.Right) ShowTabMenu(tabControl, e.Location);
                };
                m_Tabs.Items.Add(tab);
            }
        }

        /// <summary>The menu of a tab: the manager is told first, then Close is offered.</summary>
        private void ShowTabMenu(DockControl control, Point location)
        {
            m_Manager?.OnShowContextMenu(new ShowControlContextMenuEventArgs(control, location, ContextMenuContext.Tabs));
            if (!control.AllowClose) return;
            ContextMenuStrip menu = new ContextMenuStrip();
            menu.Items.Add("Close", null, (s, e) => control.Close());
            menu.Show(m_Tabs, location);
        }
    }

    /// <summary>The container of the tabbed documents; it fills the space the docked windows leave.</summary>
    public class DocumentContainer : DockContainer
    {
        public DocumentContainer()
        {
            Dock = DockStyle.Fill;
            m_Tabs.Dock = DockStyle.Top;
        }
    }

    /// <summary>A part of a layout.</summary>
    public abstract class LayoutSystemBase
    {
        protected LayoutSystemBase(SizeF workingSize) { }

        /// <summary>The tab groups in this part.</summary>
        internal abstract IEnumerable AllGroups();
    }

    /// <summary>Parts of a layout side by side.</summary>
    public class SplitLayoutSystem : LayoutSystemBase
    {
        public SplitLayoutSystem(SizeF workingSize, Orientation splitMode, LayoutSystemBase[] layoutSystems) : base(workingSize)
        {
            LayoutSystems = layoutSystems;
        }

        private LayoutSystemBase[] LayoutSystems { get; }

        internal override IEnumerable AllGroups()
        {
            foreach (LayoutSystemBase part in LayoutSystems)
                foreach (object group in part.AllGroups()) yield return group;
        }
    }

    /// <summary>A group of windows shown as tabs, one selected.</summary>
    public class ControlLayoutSystem : LayoutSystemBase
    {
        public ControlLayoutSystem(SizeF workingSize, DockControl[] controls, DockControl selectedControl) : base(workingSize)
        {
            Controls = new DockControlCollection();
            foreach (DockControl control in controls) Controls.Add(control);
            SelectedControl = selectedControl;
        }

        public DockControlCollection Controls { get; }
        public DockControl SelectedControl { get; set; }

        internal override IEnumerable AllGroups()
        {
            yield return this;
        }
    }

    /// <summary>A group of tabbed documents.</summary>
    public class DocumentLayoutSystem : ControlLayoutSystem
    {
        public DocumentLayoutSystem(SizeF workingSize, DockControl[] controls, DockControl selectedControl) : base(workingSize, controls, selectedControl) { }
    }

    /// <summary>The windows of a tab group.</summary>
    public class DockControlCollection : CollectionBase
    {
        public DockControl this[int index] { get { return (DockControl)List[index]; } }
        public int Add(DockControl control) { return List.Add(control); }
        public void Remove(DockControl control) { List.Remove(control); }
        public bool Contains(DockControl control) { return List.Contains(control); }
    }
}
