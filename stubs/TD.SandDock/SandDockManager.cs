// Stand-in for TD.SandDock (a commercial docking library that no registry serves): plain Windows Forms doing the work the program relies on.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Xml.Linq;
using TD.SandDock.Rendering;

namespace TD.SandDock
{
    /// <summary>Keeps the dock windows of one form: where they are docked, which is active, and their layout.</summary>
    public class SandDockManager : Component
    {
        private readonly List<DockControl> m_Controls = new List<DockControl>();
        private readonly List<DockContainer> m_Containers = new List<DockContainer>();
        private DockControl m_Active;
        private bool m_Activating;

        /// <summary>The vendor's product activation; this stand-in has nothing to activate.</summary>
        public static void ActivateProduct(string licenseKey) { }

        public event DockControlEventHandler DockControlAdded;
        public event DockControlEventHandler DockControlActivated;
        public event ShowControlContextMenuEventHandler ShowControlContextMenu;
        public event ResolveDockControlEventHandler ResolveDockControl;

        /// <summary>The control that docked windows and new containers are placed in.</summary>
        public Control DockSystemContainer { get; set; }
        public Form OwnerForm { get; set; }
        public RendererBase Renderer { get; set; }
        public bool AllowKeyboardNavigation { get; set; }
        public bool IntegralClose { get; set; }
        public bool SelectTabsOnDrag { get; set; }

        /// <summary>The document that was activated last and is still open, else the selected one of a document container.</summary>
        public DockControl ActiveTabbedDocument
        {
            get
            {
                if (m_Active != null && m_Active.DockSituation == DockSituation.Document) return m_Active;
                return m_Containers.Find(c => c is DocumentContainer && c.Group.SelectedControl != null)?.Group.SelectedControl;
            }
        }

        public DockControl[] GetDockControls()
        {
            return m_Controls.ToArray();
        }

        #region layout

        /// <summary>The layout of the open windows as XML: one element per window with its guid, situation, place and floating bounds.</summary>
        public string GetLayout()
        {
            XElement layout = new XElement("Layout");
            foreach (DockControl control in m_Controls)
            {
                if (!control.PersistState && !control.IsOpen) continue;
                layout.Add(new XElement("Window",
                    new XAttribute("Guid", control.Guid),
                    new XAttribute("Situation", control.DockSituation),
                    new XAttribute("Location", control.DockLocation),
                    new XAttribute("Bounds", string.Format("{0},{1},{2},{3}", control.FloatingLocation.X, control.FloatingLocation.Y, control.FloatingSize.Width, control.FloatingSize.Height))));
            }
            return layout.ToString();
        }

        /// <summary>Opens each window of a layout as it was; windows this manager does not know are asked for through ResolveDockControl.</summary>
        public void SetLayout(string layout)
        {
            foreach (XElement window in XElement.Parse(layout).Elements("Window"))
            {
                Guid guid = new Guid((string)window.Attribute("Guid"));
                DockControl control = m_Controls.Find(c => c.Guid == guid);
                if (control == null)
                {
                    ResolveDockControlEventArgs args = new ResolveDockControlEventArgs(guid);
                    ResolveDockControl?.Invoke(this, args);
                    control = args.DockControl;
                }
                if (control == null) continue;
                control.Guid = guid;
                control.Manager = this;
                string[] bounds = ((string)window.Attribute("Bounds")).Split(',');
                control.FloatingLocation = new Point(int.Parse(bounds[0]), int.Parse(bounds[1]));
                control.FloatingSize = new Size(int.Parse(bounds[2]), int.Parse(bounds[3]));
                switch ((DockSituation)Enum.Parse(typeof(DockSituation), (string)window.Attribute("Situation")))
                {
                    case DockSituation.Docked:
                        control.OpenDocked((ContainerDockLocation)Enum.Parse(typeof(ContainerDockLocation), (string)window.Attribute("Location")));
                        break;
                    case DockSituation.Document:
                        control.OpenDocument(WindowOpenMethod.OnScreenActivate);
                        break;
                    case DockSituation.Floating:
                        control.OpenFloating(new Rectangle(control.FloatingLocation, control.FloatingSize), WindowOpenMethod.OnScreenActivate);
                        break;
                    default:
                        control.Close();
                        break;
                }
            }
        }

        #endregion

        #region used by the windows and containers

        internal void Register(DockControl control)
        {
            if (m_Controls.Contains(control)) return;
            m_Controls.Add(control);
            DockControlAdded?.Invoke(this, new DockControlEventArgs(control));
        }

        internal void Unregister(DockControl control)
        {
            m_Controls.Remove(control);
            if (m_Active == control) m_Active = null;
        }

        internal void Register(DockContainer container)
        {
            if (!m_Containers.Contains(container)) m_Containers.Add(container);
        }

        internal void OnActivated(DockControl control)
        {
            // a handler that selects the window's content enters the window again: that is no new activation
            if (m_Activating || (m_Active == control && control.ContainsFocus)) return;
            m_Active = control;
            m_Activating = true;
            try
            {
                DockControlActivated?.Invoke(this, new DockControlEventArgs(control));
            }
            finally
            {
                m_Activating = false;
            }
        }

        internal void OnShowContextMenu(ShowControlContextMenuEventArgs e)
        {
            ShowControlContextMenu?.Invoke(this, e);
        }

        /// <summary>The container at a side, or the document container for Center; made in DockSystemContainer when there is none.</summary>
        internal DockContainer GetContainer(ContainerDockLocation location)
        {
            DockStyle dock = location == ContainerDockLocation.Right ? DockStyle.Right : DockStyle.Fill;
            DockContainer container = m_Containers.Find(c => !c.IsDisposed && (location == ContainerDockLocation.Center ? c is DocumentContainer : !(c is DocumentContainer) && c.Dock == dock));
            if (container != null) return container;
            Control host = DockSystemContainer ?? OwnerForm;
            container = location == ContainerDockLocation.Center ? new DocumentContainer() : new DockContainer();
            container.Dock = dock;
            container.Manager = this;
            if (host == null) return container;
            if (dock == DockStyle.Fill)
            {
                host.Controls.Add(container);
                host.Controls.SetChildIndex(container, 0);
            }
            else
            {
                host.Controls.Add(new Splitter { Dock = dock });
                host.Controls.Add(container);
            }
            return container;
        }

        #endregion
    }

    public delegate void DockControlEventHandler(object sender, DockControlEventArgs e);
    public delegate void ShowControlContextMenuEventHandler(object sender, ShowControlContextMenuEventArgs e);
    public delegate void ResolveDockControlEventHandler(object sender, ResolveDockControlEventArgs e);

    public class DockControlEventArgs : EventArgs
    {
        public DockControlEventArgs(DockControl dockControl) { DockControl = dockControl; }
        public DockControl DockControl { get; }
    }

    /// <summary>Asks for the window of a guid found in a layout.</summary>
    public class ResolveDockControlEventArgs : EventArgs
    {
        public ResolveDockControlEventArgs(Guid guid) { Guid = guid; }
        public Guid Guid { get; }
        public DockControl DockControl { get; set; }
    }

    /// <summary>Tells that a context menu is asked for on a window or on its tab.</summary>
    public class ShowControlContextMenuEventArgs : EventArgs
    {
        public ShowControlContextMenuEventArgs(DockControl dockControl, Point position, ContextMenuContext context)
        {
            DockControl = dockControl;
            Position = position;
            Context = context;
        }

        public DockControl DockControl { get; }
        public Point Position { get; }
        public ContextMenuContext Context { get; }
    }

    public enum ContextMenuContext { Tabs }
    public enum DockSituation { None, Docked, Document, Floating }
    public enum ContainerDockLocation { Right, Center }
    public enum WindowOpenMethod { OnScreenActivate, ForceClose }
    public enum DockControlCloseAction { HideOnly, Dispose }
}

namespace TD.SandDock.Rendering
{
    /// <summary>Draws the tabs and captions of the dock windows; the stand-in keeps the Windows Forms look.</summary>
    public class RendererBase
    {
    }

    public enum BorderStyle { None, Raised }
}
