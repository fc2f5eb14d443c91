/*
 * Hosts two property pages for a connection folder, General and Synch, each on its own tab, and
 * passes each setting to the page that owns it. ReadOnly and FolderParams go to both pages. The
 * credential delegates, the parent id and the display-name event go only to General, and
 * CreateItem and the tree node go only to Synch. Setting RootFolder to true removes the
 * synchronisation tab, after which SynchTabSelected can no longer be true.
 */
using System;
using System.Windows.Forms;
using prileno.vCCAPI;
using prileno.vCCCommonLib.Configuration;
using prileno.vRDCommonLib.Controls.FolderProperties;
using prileno.vRDCommonLib.Params;
using prileno.vRDCommonLib.Properties;

namespace prileno.vRDCommonLib.Controls
{
    /// <summary>
    /// The properties of a connection folder on two tabs: the folder itself and its
    /// synchronisation.
    /// </summary>
    public class FolderPropertiesControl : UserControl
    {
        private TabControl tabControl;
        private TabPage tabPageGeneral;
        private TabPage tabPageSynch;
        private General m_pageGeneral;
        private Synch m_pageSynch;

        /// <summary>
        /// Handlers are attached to the General page itself, so subscribing works only after the
        /// constructor has created that page.
        /// </summary>
        public event General.DisplayNameEventHandler DisplayNameChanged
        {
            add { m_pageGeneral.DisplayNameChanged += value; }
            remove { m_pageGeneral.DisplayNameChanged -= value; }
        }

        public FolderPropertiesControl()
        {
            InitializeComponent();
        }

        private void InitializeComponent()
        {
            this.m_pageGeneral = new General { Dock = DockStyle.Fill };
            this.m_pageSynch = new Synch { Dock = DockStyle.Fill };
            this.tabPageGeneral = new TabPage(Resources.FolderProperties_TabPageFolder_Text);
            this.tabPageSynch = new TabPage(Resources.FolderProperties_TabPageSyncGeneral_Text);
            this.tabPageGeneral.Controls.Add(this.m_pageGeneral);
            this.tabPageSynch.Controls.Add(this.m_pageSynch);
            this.tabControl = new TabControl { Dock = DockStyle.Fill };
            this.tabControl.TabPages.Add(this.tabPageGeneral);
            this.tabControl.TabPages.Add(this.tabPageSynch);
            this.Controls.Add(this.tabControl);
            this.Name = "FolderPropertiesControl";
            this.Size = new System.Drawing.Size(660, 420);
        }

        /// <summary>
        /// Shows the folder tab again before another folder is loaded.
        /// </summary>
        public void InitializeData()
        {
            // This also works after RootFolder has removed the synch tab, because the general tab
            // is never removed.
            tabControl.SelectedTab = tabPageGeneral;
        }

        public bool SynchTabSelected
        {
            get { return tabControl.SelectedTab == tabPageSynch; }
        }

        public bool CreateItem
        {
            set { m_pageSynch.CreateItem = value; }
        }

        public ITreeNodeItem CurrentTreeNodeItem
        {
            set { m_pageSynch.CurrentTreeNodeItem = value; }
        }

        /// <summary>
        /// The root folder is not synchronised.
        /// </summary>
        public bool RootFolder
        {
            set
            {
                m_pageGeneral.RootFolder = value;
                // Only true changes the tabs; setting false afterwards does not put the removed
                // synch tab back.
                if (value)
                    tabControl.TabPages.Remove(tabPageSynch);
            }
        }

        public int ParentFolderId
        {
            set { m_pageGeneral.ParentFolderId = value; }
        }

        public bool ReadOnly
        {
            set
            {
                m_pageGeneral.ReadOnly = value;
                m_pageSynch.ReadOnly = value;
            }
        }

        public FolderControlNew_CredentialDelegate New_Credential
        {
            get { return m_pageGeneral.New_Credential; }
            set { m_pageGeneral.New_Credential = value; }
        }

        public FolderControlEdit_CredentialDelegate Edit_Credential
        {
            get { return m_pageGeneral.Edit_Credential; }
            set { m_pageGeneral.Edit_Credential = value; }
        }

        /// <summary>
        /// Both tabs edit the same FolderParams; reading it takes the state of both.
        /// </summary>
        public FolderParams FolderParams
        {
            get
            {
                FolderParams general = m_pageGeneral.FolderParams;
                return m_pageSynch.FolderParams;
            }
            set
            {
                // Both pages are given the same reference, while the getter returns the value the
                // Synch page reports.
                m_pageGeneral.FolderParams = value;
                m_pageSynch.FolderParams = value;
            }
        }
    }
}
