/*
 * A preferences tab page that keeps an ordered list of DomainInfo entries, each a domain with a
 * username, in memory, shows them in a details list view and writes them back to the configuration
 * database. The constructor hooks the list events, loads localized texts and images, then loads
 * the stored list. Add, edit, delete and the up/down buttons change myList directly, set the
 * change flag and rebuild the whole view from the list. Because of this, each row's index equals
 * its entry's index in myList, and its Tag holds that entry. Nothing is stored until
 * SavePreferences is called.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using prileno.vCCAPI.Preferences;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Database;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.Factory.Preferences;
using prileno.vCCDesktopFrontend.Dialogs;


namespace prileno.vCCDesktopFrontend.Controls
{
    public class NonTrustedDomains : System.Windows.Forms.UserControl, IPreferencesTabPage, IPreferencesTabPageHelpTopic
    {
        private System.ComponentModel.IContainer components;
        private DevComponents.DotNetBar.Bar bar1;
        private DevComponents.DotNetBar.ButtonItem buttonItemAdd;
        private DevComponents.DotNetBar.ButtonItem buttonItemDelete;
        private DevComponents.DotNetBar.ButtonItem buttonItemEdit;
        private Panel panel2;
        private DevComponents.DotNetBar.Controls.ListViewEx listViewEx1;
        private ColumnHeader columnHeaderUsername;
        private ColumnHeader columnHeaderDomain;
        private DevComponents.DotNetBar.ButtonItem buttonItemUp;
        private DevComponents.DotNetBar.ButtonItem buttonItemDown;
        /// <summary>
        /// Set to true by add, edit, delete and move, and reported by HasChanged so the host can
        /// tell whether this page needs saving.
        /// </summary>
        private bool m_HasChanges;

        #region Constructor/Destructor

        public NonTrustedDomains()
        {


            // This call is required by the Windows.Forms Designer.
            InitializeComponent();


            // LoadPreferences below ends in ShowDomainList, which calls the selection handler to
            // set the button states, so ReadResources and the hooks come first.
            listViewEx1.SelectedIndexChanged += new EventHandler(listViewEx1_SelectedIndexChanged);
            listViewEx1.DoubleClick += new EventHandler(listViewEx1_DoubleClick);

            ReadResources();
            LoadPreferences();
        }



        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #endregion

        #region IPreferencesTabPage Members

        public string Title
        {
            get { return GetResources.Res("NonTrustedDomains.TabPage.Title"); }
        }

        #endregion

        #region IPreferencesTabPageHelpTopic Members

        public int HelpTopicId
        {
            get { return (int)prileno.vCCCommonLib.Helper.HelpTopics.VCC_PREFERENCES_TABPAGE_NONTRUSTEDDOMAINS; }
        }

        #endregion

        #region Form Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.Windows.Forms.ListViewGroup listViewGroup1 = new System.Windows.Forms.ListViewGroup("Connections", System.Windows.Forms.HorizontalAlignment.Left);
            System.Windows.Forms.ListViewGroup listViewGroup2 = new System.Windows.Forms.ListViewGroup("Folder", System.Windows.Forms.HorizontalAlignment.Left);
            this.bar1 = new DevComponents.DotNetBar.Bar();
            this.buttonItemAdd = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemDelete = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemEdit = new DevComponents.DotNetBar.ButtonItem();
            this.panel2 = new System.Windows.Forms.Panel();
            this.listViewEx1 = new DevComponents.DotNetBar.Controls.ListViewEx();
            this.columnHeaderUsername = new System.Windows.Forms.ColumnHeader();
            this.buttonItemUp = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemDown = new DevComponents.DotNetBar.ButtonItem();
            this.columnHeaderDomain = new System.Windows.Forms.ColumnHeader();
            ((System.ComponentModel.ISupportInitialize)(this.bar1)).BeginInit();
            this.SuspendLayout();
            // 
            // columnHeaderDomain
            // 
            this.columnHeaderDomain.Text = "Domain";
            this.columnHeaderDomain.Width = 230;
            // 
            // bar1
            // 
            this.bar1.Dock = System.Windows.Forms.DockStyle.Top;
            this.bar1.Items.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.buttonItemAdd,
            this.buttonItemDelete,
            this.buttonItemEdit,
            this.buttonItemUp,
            this.buttonItemDown});
            this.bar1.Location = new System.Drawing.Point(0, 0);
            this.bar1.Name = "bar1";
            this.bar1.Size = new System.Drawing.Size(463, 25);
            this.bar1.Stretch = true;
            this.bar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003;
            this.bar1.TabIndex = 26;
            this.bar1.TabStop = false;
            this.bar1.Text = "bar1";
            // 
            // buttonItemAdd
            // 
            this.buttonItemAdd.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText;
            this.buttonItemAdd.Name = "buttonItemAdd";
            this.buttonItemAdd.Text = "Add";
            this.buttonItemAdd.Click += new System.EventHandler(this.buttonItemAdd_Click);
            // 
            // buttonItemDelete
            // 
            this.buttonItemDelete.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText;
            this.buttonItemDelete.Name = "buttonItemDelete";
            this.buttonItemDelete.Text = "Delete";
            this.buttonItemDelete.Click += new System.EventHandler(this.buttonItemDelete_Click);
            // 
            // buttonItemEdit
            // 
            this.buttonItemEdit.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText;
            this.buttonItemEdit.Name = "buttonItemEdit";
            this.buttonItemEdit.Text = "Edit";
            this.buttonItemEdit.Click += new System.EventHandler(this.buttonItemEdit_Click);
            // 
            // panel2
            // 
            this.panel2.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel2.Location = new System.Drawing.Point(0, 25);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(463, 3);
            this.panel2.TabIndex = 29;
            // 
            // listViewEx1
            // 
            this.listViewEx1.Alignment = System.Windows.Forms.ListViewAlignment.Left;
            // 
            // 
            // 
            this.listViewEx1.Border.Class = "ListViewBorder";
            this.listViewEx1.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.listViewEx1.Border.MarginLeft = 8;
            this.listViewEx1.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeaderDomain,
            this.columnHeaderUsername});
            this.listViewEx1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.listViewEx1.FullRowSelect = true;
            listViewGroup1.Header = "Connections";
            listViewGroup1.Name = "listViewGroupConnections";
            listViewGroup2.Header = "Folder";
            listViewGroup2.Name = "listViewGroupFolder";
            this.listViewEx1.Groups.AddRange(new System.Windows.Forms.ListViewGroup[] {
            listViewGroup1,
            listViewGroup2});
            this.listViewEx1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
            this.listViewEx1.LabelWrap = false;
            this.listViewEx1.Location = new System.Drawing.Point(0, 28);
            this.listViewEx1.MultiSelect = false;
            this.listViewEx1.Name = "listViewEx1";
            this.listViewEx1.ShowGroups = false;
            this.listViewEx1.Size = new System.Drawing.Size(463, 253);
            this.listViewEx1.TabIndex = 30;
            this.listViewEx1.UseCompatibleStateImageBehavior = false;
            this.listViewEx1.View = System.Windows.Forms.View.Details;
            // 
            // columnHeaderUsername
            // 
            this.columnHeaderUsername.Text = "Username";
            this.columnHeaderUsername.Width = 230;
            // 
            // buttonItemUp
            // 
            this.buttonItemUp.BeginGroup = true;
            this.buttonItemUp.Name = "buttonItemUp";
            this.buttonItemUp.Text = "Up";
            this.buttonItemUp.Click += new System.EventHandler(this.buttonItemUp_Click);
            // 
            // buttonItemDown
            // 
            this.buttonItemDown.Name = "buttonItemDown";
            this.buttonItemDown.Text = "Down";
            this.buttonItemDown.Click += new System.EventHandler(this.buttonItemDown_Click);
            // 
            // NonTrustedDomains
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.listViewEx1);
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.bar1);
            this.Name = "NonTrustedDomains";
            this.Size = new System.Drawing.Size(463, 281);
            ((System.ComponentModel.ISupportInitialize)(this.bar1)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion

        #region Member Variables

        /// <summary>
        /// Replaced wholesale by LoadPreferences; view row indices are used directly as indices
        /// into this list.
        /// </summary>
        private List<DomainInfo> myList = new List<DomainInfo>();
        

        #endregion


        #region ResourcesDll

        private void ReadResources()
        {
            buttonItemAdd.Text = prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(prileno.vCCAPI.Resources.StandardStringTypes.Add);
            buttonItemEdit.Text = prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(prileno.vCCAPI.Resources.StandardStringTypes.Edit);
            buttonItemDelete.Text = prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(prileno.vCCAPI.Resources.StandardStringTypes.Delete);
            // Up and Down take page-specific resource keys, while Add, Edit and Delete use the
            // shared standard strings.
            buttonItemUp.Text = GetResources.Res("DialogNonTrustedDomains_Button_Up");
            buttonItemDown.Text = GetResources.Res("DialogNonTrustedDomains_Button_Down");



            buttonItemAdd.Image = prileno.vCCAPI.Resources.ResourcesAccessor.StandardImages.GetStandardImage16(prileno.vCCAPI.Resources.StandardImageTypes.ToolbarNew);
            buttonItemEdit.Image = prileno.vCCAPI.Resources.ResourcesAccessor.StandardImages.GetStandardImage16(prileno.vCCAPI.Resources.StandardImageTypes.ToolbarEdit);
            buttonItemDelete.Image = prileno.vCCAPI.Resources.ResourcesAccessor.StandardImages.GetStandardImage16(prileno.vCCAPI.Resources.StandardImageTypes.ToolbarDelete);
            buttonItemUp.Image = prileno.vCCAPI.Resources.ResourcesAccessor.StandardImages.GetStandardImage16(prileno.vCCAPI.Resources.StandardImageTypes.MoveUp);
            buttonItemDown.Image = prileno.vCCAPI.Resources.ResourcesAccessor.StandardImages.GetStandardImage16(prileno.vCCAPI.Resources.StandardImageTypes.MoveDown);


            columnHeaderUsername.Text = GetResources.Res("DialogNonTrustedDomains_ListViewColumn_Username");
            columnHeaderDomain.Text = GetResources.Res("DialogNonTrustedDomains_ListViewColumn_Domain");
        }

        #endregion

        #region IPreferencesTabPage Members

        public bool HasChanged()
        {
            return m_HasChanges;
        }

        /// <summary>
        /// Writes the whole list under the non-trusted-domains key for the client connections page
        /// and returns true unconditionally; m_HasChanges is left as it is.
        /// </summary>
        public bool SavePreferences()
        {

            ConfigDb.SaveConfigurationValue
                (PreferencesTypes.DesktopClient_NonTrustedDomains,
                myList,
                typeof(List<DomainInfo>),
                PreferencesPageTypes.ClientConnections);

            return true;
        }

        public bool LoadPreferences()
        {

            // A null result is tolerated here because ShowDomainList replaces a null list with an
            // empty one.
            myList = (List<DomainInfo>)GetPreferences.GetValueAsObject(
                                             PreferencesTypes.DesktopClient_NonTrustedDomains,
                                             typeof(List<DomainInfo>),
                                             true);
			
            ShowDomainList();

            return true;
        }

        
        #endregion

        #region Private Methods

        /// <summary>
        /// Rebuilds every row from myList in list order, so any selection is lost; callers that
        /// need a row selected afterwards must reselect it by index.
        /// </summary>
        private void ShowDomainList()
        {

            if (myList == null)
            {
                myList = new List<DomainInfo>();
            }

            listViewEx1.Items.Clear();

            ListViewItem lvi;
            foreach (DomainInfo item in myList)
            {
                // The domain fills the first column and the username the sub-item, matching the
                // Domain-then-Username column order set in InitializeComponent.
                lvi = new ListViewItem(item.Domain);
                lvi.Tag = item;
                lvi.SubItems.Add(item.Username);
                listViewEx1.Items.Add(lvi);
            }

            // Called directly with null arguments so the buttons are re-evaluated for the emptied
            // selection after the rebuild.
            listViewEx1_SelectedIndexChanged(null, null);
        }

        #endregion

        private void buttonItemAdd_Click(object sender, EventArgs e)
        {
            DialogNonTrustedDomain dlg = new DialogNonTrustedDomain();

            if (dlg.ShowDialog() == DialogResult.OK)
            {
                // New entries go to the end of the list, so they appear as the last row.
                myList.Add(dlg.DomainInfoData);
                m_HasChanges = true;
                ShowDomainList();
            }
        }

        private void buttonItemDelete_Click(object sender, EventArgs e)
        {
            // Relies on Delete being enabled only while a row is selected; SelectedItems[0] would
            // throw otherwise. Removes the first list entry equal to that row's Tag.
            myList.Remove((DomainInfo)listViewEx1.SelectedItems[0].Tag);
            m_HasChanges = true;
            ShowDomainList();
        }

        private void buttonItemEdit_Click(object sender, EventArgs e)
        {
            DialogNonTrustedDomain dlg = new DialogNonTrustedDomain();
            
            dlg.DomainInfoData = (DomainInfo)listViewEx1.SelectedItems[0].Tag;
            // The dialog receives the same DomainInfo instance that sits in myList and in the
            // item's Tag. The selected index is captured before ShowDialog so the edited entry is
            // found even if the dialog changes the domain.
            int intIndex = listViewEx1.SelectedIndices[0];

            if (dlg.ShowDialog() == DialogResult.OK)
            {


                //find record at the selected index
                for (int i = 0; i < myList.Count; i++)
                {
                    // The loop's effect is to replace myList[intIndex]; for example, editing row 2
                    // of four entries overwrites myList[2] with the dialog's data.
                    if (i == intIndex)
                    {
                        myList[i] = dlg.DomainInfoData;
                        break;
                    }
                }



                m_HasChanges = true;
                ShowDomainList();
            }

        }

        void listViewEx1_DoubleClick(object sender, EventArgs e)
        {
            // Guarding on the Edit button keeps a double-click with no selected row from reaching
            // SelectedItems[0].
            if (buttonItemEdit.Enabled)
            {
                buttonItemEdit_Click(null, null);
            }
        }

        void listViewEx1_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Delete and Edit need at least one selected row.
            if (listViewEx1.Items.Count > 0 && listViewEx1.SelectedItems.Count > 0)
            {
                buttonItemDelete.Enabled = true;
                buttonItemEdit.Enabled = true;
            }
            else
            {
                buttonItemDelete.Enabled = false;
                buttonItemEdit.Enabled = false;
            }

            // Moving needs at least two rows; Up is off for the first row and Down for the last.
            // With three rows and row 2 selected, Up is enabled and Down is disabled.
            if (listViewEx1.Items.Count > 1 && listViewEx1.SelectedItems.Count > 0)
            {
                buttonItemUp.Enabled = listViewEx1.SelectedIndices[0] == 0 ? false : true;
                buttonItemDown.Enabled = listViewEx1.SelectedIndices[0] == listViewEx1.Items.Count - 1 ? false : true;
            }
            else
            {
                buttonItemUp.Enabled = false;
                buttonItemDown.Enabled = false;
            }
        }

        /// <summary>
        /// Swaps the selected entry with the one before it; the Up button is disabled for row 0, so
        /// index minus one stays in range.
        /// </summary>
        private void buttonItemUp_Click(object sender, EventArgs e)
        {
            int intIndex = 0;


            DomainInfo info1 = myList[listViewEx1.SelectedIndices[0]];
            DomainInfo info2 = myList[listViewEx1.SelectedIndices[0] - 1];

            myList[listViewEx1.SelectedIndices[0]] = info2;
            myList[listViewEx1.SelectedIndices[0] - 1] = info1;

            // The target index is computed before ShowDomainList, because the rebuild clears the
            // selection and SelectedIndices would then be empty. For example, with row 3 selected,
            // entries 2 and 3 swap and row 2 is reselected, which also fires the selection handler
            // to update the buttons.
            intIndex = listViewEx1.SelectedIndices[0] - 1;

            ShowDomainList();

            listViewEx1.Items[intIndex].Selected = true;
            m_HasChanges = true;
        }

        private void buttonItemDown_Click(object sender, EventArgs e)
        {
            int intIndex = 0;


            // Mirror of the Up handler: the Down button is disabled for the last row, so index
            // plus one stays in range.
            DomainInfo info1 = myList[listViewEx1.SelectedIndices[0]];
            DomainInfo info2 = myList[listViewEx1.SelectedIndices[0] + 1];

            myList[listViewEx1.SelectedIndices[0]] = info2;
            myList[listViewEx1.SelectedIndices[0] + 1] = info1;

            // Captured before the rebuild for the same reason as in the Up handler; with row 1
            // selected, entries 1 and 2 swap and row 2 is reselected.
            intIndex = listViewEx1.SelectedIndices[0] + 1;

            ShowDomainList();

            listViewEx1.Items[intIndex].Selected = true;
            m_HasChanges = true;
        }
    }
}
