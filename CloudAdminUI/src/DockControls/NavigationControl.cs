/*
 * Shows a navigation tree under a live search bar that hides tree nodes not matching the typed
 * text, plus buttons that expand or collapse the selected nodes. The tree arrives once through the
 * AdvTree setter and is kept in m_NavTree for all later handlers. Typing restarts m_Timer, and
 * only its tick, or a direct call from CheckFilterAfterRefresh, applies the filter. Entering the
 * search box turns off the desktop delete shortcut, and leaving it turns the shortcut back on.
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
    public partial class NavigationControl : UserControl, IFloatExtension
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
        public NavigationControl()
        {
            // Controls must exist before they are localized or have handlers attached.
            InitializeComponent();
            LocalizeControls();

            HelpRequested += new HelpEventHandler(NavigationControl_HelpRequested);
            this.textBoxXSearch.GotFocus += new EventHandler(textBoxXSearch_GotFocus);
            this.textBoxXSearch.Enter += new EventHandler(textBoxXSearch_Enter);
            this.textBoxXSearch.Leave += new EventHandler(textBoxXSearch_Leave);

            m_Timer = new Timer();
            // Only a positive configured timeout changes the interval. Otherwise the timer keeps
            // the interval it already had.
            int searchBufferExpireTimeout = ConfigDataAccessor.QuickSearchSettings.SearchBufferExpireTimeout;
            if (searchBufferExpireTimeout > 0)
            {
                m_Timer.Interval = searchBufferExpireTimeout;
            }
            m_Timer.Tick += new EventHandler(m_Timer_Tick);
        }

        /// <summary>
        /// Lets a caller that has reloaded the tree apply the current query right away, without
        /// waiting for the timer. Nothing happens when the query is empty.
        /// </summary>
        public void CheckFilterAfterRefresh()
        {
            if (textBoxXSearch.Text.Length > 0)
            {
                m_Timer_Tick(null, null);
            }
        }

        /// <summary>
        /// Highlighting the whole query on entry means typing starts a new search rather than
        /// extending the old one.
        /// </summary>
        void textBoxXSearch_Enter(object sender, EventArgs e)
        {
            if (!string.IsNullOrEmpty(textBoxXSearch.Text))
            {
                this.textBoxXSearch.Select(0, this.textBoxXSearch.Text.Length);
            }
        }   

        /// <summary>
        /// Stops the timer so one pause in typing gives exactly one filter pass, then decides each
        /// top-level node's visibility.
        /// </summary>
        void m_Timer_Tick(object sender, EventArgs e)
        {
            if (m_Timer.Enabled)
            {
                m_Timer.Stop();
            }

            // Child nodes are not assigned here; only the root collection is walked, and the query
            // plus the two settings decide each root's value.
            foreach (Node node in m_NavTree.Nodes)
            {
                node.Visible = TreeHelper.CheckNodeVisibleBySearch(node, textBoxXSearch.Text,
                    ConfigDataAccessor.QuickSearchSettings.ExtendNavigationSearch,
                    ConfigDataAccessor.QuickSearchSettings.UseRegEx); 
            }                

            // If the selection survived the filter, it is scrolled into view. If it was hidden,
            // the first visible root is scrolled to instead. No selection means no scrolling.
            if (m_NavTree.SelectedNode != null)
            {
                if (m_NavTree.SelectedNode.Visible)
                {
                    m_NavTree.SelectedNode.EnsureVisible();
                }
                else
                {
                    this.EnsureFirstVisibe(m_NavTree.Nodes);
                }
            }

            m_NavTree.Refresh();
        }

        /// <summary>
        /// Scans the given collection in order and scrolls to the first visible node, then stops.
        /// An all-hidden collection leaves the view unchanged.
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

        /// <summary>
        /// Turns the delete shortcut back on when focus leaves, undoing the GotFocus handler.
        /// </summary>
        void textBoxXSearch_Leave(object sender, EventArgs e)
        {
            DesktopInterface.SetDelShortcut(true);
        }

        void textBoxXSearch_GotFocus(object sender, EventArgs e)
        {
            DesktopInterface.SetDelShortcut(false);
        }

        /// <summary>
        /// Has a setter only. Hiding the bar empties the query, which raises TextChanged and, once
        /// a tree is set, schedules an unfiltered pass.
        /// </summary>
        public bool HideLiveSearch
        {
            set
            {
                panelSearch.Visible = !value;
                if (value)
                {
                    this.textBoxXSearch.Text = String.Empty;
                }
            }
        }

        private void NavigationControl_HelpRequested(object sender, HelpEventArgs hlpevent)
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
                // Accepts a tree only while panelTree is empty. Any later assignment is silently
                // ignored and m_NavTree keeps the first tree.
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
            // Replaces the designer's watermark with the localized resource text.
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
            // Text changes before a tree is set are dropped, because the tick works on m_NavTree.
            if (m_NavTree == null)
            {
                return;
            }

            if (m_Timer.Enabled)
            {
                m_Timer.Stop(); 
            }
            // Restarting here debounces typing. With a 300 ms setting, keys 100 ms apart keep
            // resetting the countdown, and filtering happens 300 ms after the last key. Setting
            // Enabled starts the timer even if the setting is zero or negative.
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
            // Collapses each visible selected node and its entire subtree; selected nodes that are
            // hidden are skipped.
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
                    // Opens each selected node and then its whole subtree, with no check on
                    // visibility.
                    n.Expand();
                    n.ExpandAll();
                }
            }
        }       
    }
}
