/*
 * Wizard page that creates connections from the computers of a directory. FindComputers searches
 * the directory under the typed domain for computer objects and lists each one's name, DNS host
 * name and description, all checked. ValidateDetails lets the wizard go on only when at least one
 * row is checked. CreateItems then builds a connection from a clone of the given settings for each
 * checked row, adds it under the tree item the wizard was started on, and refreshes the tree.
 */
using System;
using System.Windows.Forms;
using prileno.CommonLib.Provider.Directory;
using prileno.vCCAPI.Wizard;
using prileno.vRDCommonLib;
using prileno.vRDCommonLib.Params;
using prileno.vRDControls.Properties;
using static prileno.vCCAPI.Common.DesktopAccessor;

namespace prileno.vRDControls.Dialogs
{
    /// <summary>
    /// Page of the connection wizard that lists the computers of a directory; the checked ones
    /// become connections.
    /// </summary>
    public class ConnectionWizardPage4 : UserControl, IWizardUserControl, IWizardUserControlAccessParent
    {
        private readonly ConnectionWizard m_ConnectionWizard;
        private readonly TextBox m_Domain = new TextBox { Dock = DockStyle.Fill };
        /// <summary>
        /// The column order (name, DNS host name, description) matches the SubItems indexes 0, 1
        /// and 2 used in CreateItems.
        /// </summary>
        private readonly ListView m_Computers = new ListView { Dock = DockStyle.Fill, View = View.Details, CheckBoxes = true, FullRowSelect = true };

        public ConnectionWizardPage4(ConnectionWizard connectionWizard)
        {
            m_ConnectionWizard = connectionWizard;
            m_Computers.Columns.Add(Resources.ConnectionWizardPage4_ColTitleName, 150);
            m_Computers.Columns.Add(Resources.ConnectionWizardPage4_ColTitleDomain, 200);
            m_Computers.Columns.Add(Resources.ConnectionWizardPage4_ColTitleDescription, 200);
            TableLayoutPanel search = new TableLayoutPanel { Dock = DockStyle.Top, ColumnCount = 2, Height = 30 };
            Button find = new Button { Text = "...", Width = 30 };
            find.Click += delegate { FindComputers(); };
            search.Controls.Add(m_Domain, 0, 0);
            search.Controls.Add(find, 1, 0);
            Controls.Add(m_Computers);
            Controls.Add(search);
        }

        public string HeaderTitle
        {
            get { return Resources.ConnectionWizardPage4_HeaderTitle; }
        }

        public string HeaderDescription
        {
            get { return Resources.ConnectionWizardPage4_HeaderDescription; }
        }

        public bool WelcomePage
        {
            get { return false; }
        }

        public IDialogWizardTemplate WizardTemplate { get; set; }

        /// <summary>
        /// Lists the computers of the domain (for example example.local), all checked.
        /// </summary>
        private void FindComputers()
        {
            // Cleared first so that a new search replaces the earlier results.
            m_Computers.Items.Clear();
            DirProvider dirProvider = GetDirProvider.GetProvider(m_Domain.Text);
            // The domain becomes a search base with one DC part per label, so "example.local"
            // gives "DC=example,DC=local". The count must be positive before the loop, because the
            // do-while reads the current result before it advances.
            if (dirProvider.SearchDirObject("objectCategory=computer", "DC=" + string.Join(",DC=", m_Domain.Text.Split('.')), DirSearchType.SubTree, new[] { "Name", "dNSHostName", "Description" }, false) > 0)
            {
                do
                {
                    // The attributes are read in the same order as the columns.
                    ListViewItem item = new ListViewItem(new string[] { dirProvider.GetStringForSearchObject("Name"), dirProvider.GetStringForSearchObject("dNSHostName"), dirProvider.GetStringForSearchObject("Description") });
                    item.Checked = true;
                    m_Computers.Items.Add(item);
                }
                while (dirProvider.SetNextSearchObject());
            }
        }

        public bool ValidateDetails()
        {
            // With nothing checked, the page can't be left.
            return m_Computers.CheckedItems.Count > 0;
        }

        /// <summary>
        /// Creates a connection with the given settings for each checked computer, in the folder
        /// the wizard was started on.
        /// </summary>
        public bool CreateItems(ConnectionParams sourceParams)
        {
            // The store connection is opened once for all the additions.
            StoreManager.StoreProvider.OpenConnection();
            foreach (ListViewItem item in m_Computers.CheckedItems)
            {
                // Each row starts from its own clone of sourceParams before its fields are
                // overwritten.
                ConnectionParams connParams = (ConnectionParams)sourceParams.Clone();
                connParams.GeneralParams.ConnectionName = item.SubItems[0].Text;
                // Falls back to the name when the DNS host name is empty: name "PC1" with no DNS
                // name gives the server "PC1".
                connParams.GeneralParams.ServerName = item.SubItems[1].Text != string.Empty ? item.SubItems[1].Text : item.SubItems[0].Text;
                connParams.GeneralParams.Description = item.SubItems[2].Text;
                // Each connection gets its own creation time.
                connParams.LastUpdate = DateTime.Now;
                StoreManager.StoreProvider.AddNewConnection(m_ConnectionWizard.CurrentTreeNodeItem.Id, connParams);
            }
            StoreManager.StoreProvider.CloseConnection();
            // The tree is refreshed only after all the connections are stored.
            DesktopInterface.RefreshTreeView(prileno.vCCAPI.TopicTypes.vRDClient);
            return true;
        }
    }
}
