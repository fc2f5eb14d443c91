/*
 * Filters a navigation tree from a search box and adds expand and collapse buttons for the
 * selected nodes. A tree handed in through the AdvTree setter is docked into panelTree and kept in
 * m_NavTree. Each edit of the search text restarts m_Timer, so the filter runs once typing pauses.
 * The tick then sets each top-level node's visibility from TreeHelper and scrolls a visible node
 * into view. Focus on the search box turns the desktop's delete shortcut off until focus leaves.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevComponents.AdvTree;
using static CloudAdminAPI.Access.DesktopAccessor;
using CloudAdminCommon.Helper;
using CloudAdminCommon.Access;

namespace CloudAdminUI.DockControls
{
    /// <summary>
    /// Navigation control. Displays advanced tree.
    /// </summary>
    public partial class LayoutsViewsControl : UserControl, IFloatExtension
    {
        private Icon m_Icon;

        #region Members

        /// <summary>
        /// Navigation tree.
        /// </summary>
        private AdvTree m_NavTree;
        /// <summary>
        /// Timer.
        /// </summary>
        private Timer m_Timer;

        #endregion Members

        #region Constructor, initialisation, disposing

        /// <summary>
        /// Default constructor.
        /// </summary>
        public LayoutsViewsControl()
        {
            // The designer setup must run first, because LocalizeControls and the handler wiring
            // below use the controls it creates.
            InitializeComponent();
            LocalizeControls();

            HelpRequested += new HelpEventHandler(LayoutsViewsControl_HelpRequested);
            textBoxXSearch.GotFocus += new EventHandler(textBoxXSearch_GotFocus);
            textBoxXSearch.Enter += new EventHandler(textBoxXSearch_Enter);
            textBoxXSearch.Leave += new EventHandler(textBoxXSearch_Leave);

            m_Timer = new Timer();
            // The interval is only set for a positive setting; zero or a negative value leaves the
            // timer's existing interval in place.
            int searchBufferExpireTimeout = ConfigDataAccessor.QuickSearchSettings.SearchBufferExpireTimeout;
            if (searchBufferExpireTimeout > 0)
            {
                m_Timer.Interval = searchBufferExpireTimeout;
            }
            m_Timer.Tick += new EventHandler(m_Timer_Tick);
        }

        /// <summary>
        /// Re-runs the current filter at once, without waiting for the timer, for a caller that has
        /// just rebuilt the tree's nodes. An empty search box skips it.
        /// </summary>
        public void CheckFilterAfterRefresh()
        {
            if (textBoxXSearch.Text.Length > 0)
            {
                m_Timer_Tick(null, null);
            }
        }

        /// <summary>
        /// Selects all existing text on entry, so the next keystroke replaces the old query instead
        /// of adding to it.
        /// </summary>
        void textBoxXSearch_Enter(object sender, EventArgs e)
        {
            if (!string.IsNullOrEmpty(textBoxXSearch.Text))
            {
                textBoxXSearch.Select(0, textBoxXSearch.Text.Length);
            }
        }

        /// <summary>
        /// Runs one filter pass, by timer or directly from CheckFilterAfterRefresh. Stopping the
        /// timer first makes it fire once per pause in typing, not repeatedly.
        /// </summary>
        void m_Timer_Tick(object sender, EventArgs e)
        {
            if (m_Timer.Enabled)
            {
                m_Timer.Stop();
            }

            // Only the top-level nodes get a Visible value here; the search text and the two
            // settings decide each node's value.
            foreach (Node node in m_NavTree.Nodes)
            {
                node.Visible = TreeHelper.CheckNodeVisibleBySearch(node, textBoxXSearch.Text,
                    ConfigDataAccessor.QuickSearchSettings.ExtendNavigationSearch,
                    ConfigDataAccessor.QuickSearchSettings.UseRegEx);
            }

            // With no selected node, nothing is scrolled. A selected node hidden by the filter
            // gives way to the first visible top-level node.
            if (m_NavTree.SelectedNode != null)
            {
                if (m_NavTree.SelectedNode.Visible)
                {
                    m_NavTree.SelectedNode.EnsureVisible();
                }
                else
                {
                    EnsureFirstVisibe(m_NavTree.Nodes);
                }
            }

            m_NavTree.Refresh();
        }

        /// <summary>
        /// Walks only the collection it is given, in order, and stops at the first visible node. If
        /// none is visible, nothing scrolls.
        /// </summary>
        private void EnsureFirstVisibe(NodeCollection nodes)
        {
            foreach (Node node in nodes)
            {
                if (node.Visible)
                {
                    node.EnsureVisible();

                    break;
                }
            }
        }

        void textBoxXSearch_Leave(object sender, EventArgs e)
        {
            // Turns the delete shortcut back on when focus leaves the box, undoing what the
            // GotFocus handler did.
            DesktopInterface.SetDelShortcut(true);
        }

        void textBoxXSearch_GotFocus(object sender, EventArgs e)
        {
            DesktopInterface.SetDelShortcut(false);
        }

        /// <summary>
        /// Write-only. Hiding the bar also clears the query, which raises TextChanged and schedules
        /// a pass with empty text once a tree is set.
        /// </summary>
        public bool HideLiveSearch
        {
            set
            {
                panelSearch.Visible = !value;
                if (value)
                {
                    textBoxXSearch.Text = String.Empty;
                }
            }
        }

        private void LayoutsViewsControl_HelpRequested(object sender, HelpEventArgs hlpevent)
        {
            HelpFileCaller.OpenHelpTopic(HelpTopicIds.WhatsThisNavigationPanel);
        }

        /// <summary>
        /// Sets navigation tree.
        /// </summary>
        [Browsable(false)]
        public AdvTree AdvTree
        {
            set
            {
                // Only the first tree is taken. Later values are ignored while panelTree already
                // holds a control, so m_NavTree keeps pointing at that first tree.
                if (panelTree.Controls.Count == 0)
                {
                    panelTree.Controls.Add(value);
                    m_NavTree = value;
                }
            }
        }

        /// <summary>
        /// Localises all controls. after all settings are loaded. Can be run in different time from initialise method.
        /// </summary>
        private void LocalizeControls()
        {
            // Replaces the watermark text set in the designer with the resource string.
            this.textBoxXSearch.WatermarkText = CloudAdminUI.Properties.Resources.Navigation_Watermark_Search;
            this.buttonXCollapse.Tooltip = CloudAdminUI.Properties.Resources.Navigation_CollapseAll;
            this.buttonXExpand.Tooltip = CloudAdminUI.Properties.Resources.Navigation_ExpandAll;
        }

        #endregion Constructor, initialisation, disposing

        #region IFloatExtension Members

        public Icon FloatWindowIcon
        {
            get
            {
                return m_Icon;
            }
            set
            {
                m_Icon = value;
            }
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Event handler of textboxSearch.TextChanged event.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void textBoxXSearch_TextChanged(object sender, EventArgs e)
        {
            // Edits made before a tree is set are ignored, since the tick reads m_NavTree.
            if (m_NavTree == null)
            {
                return;
            }

            if (m_Timer.Enabled)
            {
                m_Timer.Stop();
            }
            // Stop and restart is the debounce. With a 500 ms setting and keys 200 ms apart,
            // typing "abc" restarts the countdown at each key, and the tick fires 500 ms after
            // "c". Setting Enabled starts the timer even when the setting is not positive.
            m_Timer.Enabled = true;

            int searchBufferExpireTimeout = ConfigDataAccessor.QuickSearchSettings.SearchBufferExpireTimeout;
            if (searchBufferExpireTimeout > 0)
            {
                m_Timer.Interval = searchBufferExpireTimeout;
                m_Timer.Start();
            }
        }

        #endregion Private Methods

        /// <summary>
        /// Collapses selected visible nodes.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void buttonXCollapse_Click(object sender, EventArgs e)
        {
            // Only selected nodes that are currently visible are collapsed, together with all of
            // their descendants.
            if (m_NavTree.SelectedNodes != null)
            {
                foreach (Node n in m_NavTree.SelectedNodes)
                {
                    if (n.IsVisible)
                    {
                        n.CollapseAll();
                    }
                }
            }
        }

        /// <summary>
        /// Expands selected nodes.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void buttonXExpand_Click(object sender, EventArgs e)
        {
            if (m_NavTree.SelectedNodes != null)
            {
                foreach (Node n in m_NavTree.SelectedNodes)
                {
                    // Every selected node is expanded along with its whole subtree, whether or not
                    // it is visible.
                    n.Expand();
                    n.ExpandAll();
                }
            }
        }
    }
}
