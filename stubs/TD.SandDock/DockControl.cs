// Stand-in for TD.SandDock (a commercial docking library that no registry serves): a window that opens docked at a side, as a tabbed document or floating as a form.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace TD.SandDock
{
    /// <summary>A window of the dock system; its content is its child controls.</summary>
    public class DockControl : UserControl
    {
        private SandDockManager m_Manager;
        private DockSituation m_Situation;
        private DockSituation m_LastSituation;
        private Form m_FloatingForm;
        private Image m_TabImage;

        public DockControl()
        {
            Guid = Guid.NewGuid();
        }

        public event EventHandler DockSituationChanged;

        public Guid Guid { get; set; }
        public DockingRules DockingRules { get; set; } = new DockingRules();
        public DockControlCloseAction CloseAction { get; set; }
        public Size FloatingSize { get; set; } = new Size(250, 400);
        public Point FloatingLocation { get; set; }
        public bool PersistState { get; set; }
        public bool AllowClose { get; set; } = true;
        public bool ShowOptions { get; set; }
        public new Rendering.BorderStyle BorderStyle { get; set; }
        public DockSituation DockSituation { get { return m_Situation; } }
        public bool IsOpen { get { return m_Situation != DockSituation.None; } }

        /// <summary>The side it was docked at last.</summary>
        internal ContainerDockLocation DockLocation { get; set; } = ContainerDockLocation.Right;

        /// <summary>The image of its tab.</summary>
        public Image TabImage
        {
            get { return m_TabImage; }
            set { m_TabImage = value; DockParent?.UpdateTabs(); }
        }

        public override string Text
        {
            get { return base.Text; }
            set { base.Text = value; DockParent?.UpdateTabs(); if (m_FloatingForm != null) m_FloatingForm.Text = value; }
        }

        public SandDockManager Manager
        {
            get { return m_Manager; }
            set { m_Manager = value; value?.Register(this); }
        }

        /// <summary>The tab group it is shown in, or null while it floats or is closed.</summary>
        public ControlLayoutSystem LayoutSystem { get { return DockParent?.Group; } }

        internal DockContainer DockParent { get { return Parent as DockContainer; } }

        #region open and close

        /// <summary>Opens it where it was last: docked, as a document or floating.</summary>
        public void Open() { Open(WindowOpenMethod.OnScreenActivate); }

        public void Open(WindowOpenMethod method)
        {
            DockSituation last = m_Situation != DockSituation.None ? m_Situation : m_LastSituation != DockSituation.None ? m_LastSituation
                : this is TabbedDocument ? DockSituation.Document : DockSituation.Docked;
            if (last == DockSituation.Floating) OpenFloating(method);
            else if (last == DockSituation.Document) OpenDocument(method);
            else OpenDocked(DockLocation, method);
        }

        public void OpenDocked(ContainerDockLocation location) { OpenDocked(location, WindowOpenMethod.OnScreenActivate); }

        /// <summary>Opens it docked at a side; Center opens it as a document.</summary>
        public void OpenDocked(ContainerDockLocation location, WindowOpenMethod method)
        {
            if (location != ContainerDockLocation.Center) DockLocation = location;
            OpenIn(RequireManager().GetContainer(location), location == ContainerDockLocation.Center ? DockSituation.Document : DockSituation.Docked);
        }

        public void OpenDocument(WindowOpenMethod method)
        {
            OpenIn(RequireManager().GetContainer(ContainerDockLocation.Center), DockSituation.Document);
        }

        public void OpenFloating(WindowOpenMethod method)
        {
            OpenFloating(new Rectangle(FloatingLocation, FloatingSize), method);
        }

        /// <summary>Opens it in a form of its own at the given bounds.</summary>
        public void OpenFloating(Rectangle bounds, WindowOpenMethod method)
        {
            if (m_FloatingForm == null)
            {
                Detach();
                m_FloatingForm = new Form { Text = Text, StartPosition = bounds.Location.IsEmpty ? FormStartPosition.WindowsDefaultLocation : FormStartPosition.Manual, ShowInTaskbar = false, FormBorderStyle = FormBorderStyle.SizableToolWindow };
                m_FloatingForm.ClientSize = bounds.Size.IsEmpty ? FloatingSize : bounds.Size;
                if (!bounds.Location.IsEmpty) m_FloatingForm.Location = bounds.Location;
                Dock = DockStyle.Fill;
                Visible = true;
                m_FloatingForm.Controls.Add(this);
                m_FloatingForm.Activated += (s, e) => m_Manager?.OnActivated(this);
                m_FloatingForm.FormClosing += FloatingForm_FormClosing;
                m_FloatingForm.Move += (s, e) => FloatingLocation = ((Form)s).Location;
                m_FloatingForm.Show(m_Manager?.OwnerForm ?? m_Manager?.DockSystemContainer?.FindForm());
            }
            SetSituation(DockSituation.Floating);
            Activate();
        }

        /// <summary>The form it floats in, or null.</summary>
        public Form GetFloatingForm()
        {
            return m_FloatingForm;
        }

        /// <summary>Closes it; with CloseAction Dispose it is gone for good (and its content with it), else it can be opened again.</summary>
        public void Close()
        {
            Detach();
            SetSituation(DockSituation.None);
            if (CloseAction == DockControlCloseAction.Dispose)
            {
                m_Manager?.Unregister(this);
                Dispose();
            }
        }

        /// <summary>Shows and focuses it.</summary>
        public void Activate()
        {
            if (m_FloatingForm != null) m_FloatingForm.Activate();
            DockParent?.Select(this);
            Focus();
            m_Manager?.OnActivated(this);
        }

        /// <summary>Focus coming into the window makes it the active one.</summary>
        protected override void OnEnter(EventArgs e)
        {
            base.OnEnter(e);
            m_Manager?.OnActivated(this);
        }

        private SandDockManager RequireManager()
        {
            if (m_Manager == null) throw new InvalidOperationException("The dock control has no manager.");
            return m_Manager;
        }

        private void OpenIn(DockContainer container, DockSituation situation)
        {
            if (DockParent != container)
            {
                Detach();
                container.Add(this);
            }
            SetSituation(situation);
            Activate();
        }

        /// <summary>Takes it out of its container or its floating form.</summary>
        private void Detach()
        {
            DockParent?.Remove(this);
            if (m_FloatingForm != null)
            {
                Form form = m_FloatingForm;
                m_FloatingForm = null;
                form.Controls.Remove(this);
                form.FormClosing -= FloatingForm_FormClosing;
                form.Close();
                form.Dispose();
            }
        }

        private void FloatingForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            // the user closed the floating form: the window closes the way its CloseAction says
            e.Cancel = true;
            if (AllowClose) BeginInvoke(new MethodInvoker(Close));
        }

        internal void SetSituation(DockSituation situation)
        {
            if (m_Situation == situation) return;
            if (situation != DockSituation.None) m_LastSituation = situation;
            m_Situation = situation;
            DockSituationChanged?.Invoke(this, EventArgs.Empty);
        }

        #endregion
    }

    /// <summary>A tool window, docked at a side by default.</summary>
    public class DockableWindow : DockControl
    {
    }

    /// <summary>A document window, shown as a tab of the document container.</summary>
    public class TabbedDocument : DockControl
    {
    }

    /// <summary>Where a window may go.</summary>
    public class DockingRules
    {
        public bool AllowDockBottom { get; set; } = true;
        public bool AllowDockLeft { get; set; } = true;
        public bool AllowDockRight { get; set; } = true;
        public bool AllowDockTop { get; set; } = true;
        public bool AllowFloat { get; set; } = true;
        public bool AllowTab { get; set; } = true;
    }
}
