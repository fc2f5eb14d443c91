namespace prileno.vCCDesktopFrontend.Dialogs
{
    using System;
    using System.Windows.Forms;
    using vCCCommonLib;
    using prileno.vCCAPI.Resources;
    using prileno.vCCCommonLib.Factory;
    using prileno.vCCCommonLib.Factory.Security;
    using prileno.vCCCommonLib.Security;
    using prileno.vCCCommonLib.ModuleAccess;
    using prileno.WinCommonLibC.Controls;
    public class DialogSecurityDataItem : System.Windows.Forms.Form
    {
        #region Felddeklarationen

        private Button buttonOK;
        private Button buttonCancel;
        private TriStateTreeView m_treeView;
        private System.Collections.ArrayList m_ItemArray;
        private Label labelSelectItems;
        private Panel panelSelectParent;
        private ComboBox comboBoxParentItems;
        private Label labelSelectParent;
        private Panel panelSelectItems;
        private Panel panelTreeView;

        #endregion


        #region Sonstige Deklarationen

        private System.ComponentModel.IContainer components;
        private NodeObjectTypeCollection nodeTypeColl;
        private NodeObjectType parentNodeObjectType;
        private NodeObjectType currentNodeObjectType;
        private System.Collections.ArrayList m_CurrentItems;
        private SecurityObjectType m_SecurityObjectType;
        private prileno.vCCAPI.ObjectTypes m_SinglePermissionByParentObject;
        private prileno.vCCAPI.ObjectTypes m_CurrentNodeType;
        private string m_LastExternalId = string.Empty;
        private TriStateTreeView m_OutTreeView;
        private bool m_DoNotRefresh = false;
        private int m_LastSelectedIndex = -1;

        #endregion

        #region Konstruktor

        // Single DataItems Version
        public DialogSecurityDataItem(System.Collections.ArrayList itemArray, 
            TriStateTreeView outTreeView, 
            SecurityObjectType securityObjectType,
            prileno.vCCAPI.ObjectTypes singlePermissionByParentObject,
            prileno.vCCAPI.ObjectTypes currentNodeType)
        {
            InitializeComponent();

            // Set Icon from Module...
            this.Icon = ModuleAccessor.GetIconFromModule(prileno.vCCAPI.Modules.ModuleTypes.VCC, "prileno.vCCResources.Icons.shield_red.ico");

            this.nodeTypeColl = (NodeObjectTypeCollection)outTreeView.Tag;

            HelpButtonClicked += new System.ComponentModel.CancelEventHandler(DialogSecurityDataItem_HelpButtonClicked);
            this.HelpRequested += new HelpEventHandler(DialogSecurityDataItem_HelpRequested);

            this.m_ItemArray = itemArray;
            this.m_treeView = outTreeView;
            this.m_SecurityObjectType = securityObjectType;
            this.m_CurrentItems = securityObjectType.SecurityForDataItems;
            this.m_CurrentNodeType = currentNodeType;
            this.m_SinglePermissionByParentObject = singlePermissionByParentObject;
            this.m_OutTreeView = outTreeView;

            this.panelTreeView.Controls.Add(m_treeView);

            if (this.m_SinglePermissionByParentObject == prileno.vCCAPI.ObjectTypes.None)
            {
                this.LoadItems();
            }
            else
            {
                this.parentNodeObjectType = this.nodeTypeColl.GetItem(this.m_SinglePermissionByParentObject);
                this.currentNodeObjectType = this.nodeTypeColl.GetItem(this.m_CurrentNodeType);
                this.panelSelectParent.Visible = true;
                this.LoadParentItems();
                comboBoxParentItems_SelectedIndexChanged(null, null);
            }

            this.LocalizeForm();

            this.Load += new EventHandler(DialogSecurityDataItem_Load);
        }

        void DialogSecurityDataItem_HelpRequested(object sender, HelpEventArgs hlpevent)
        {
            DialogSecurityDataItem_HelpButtonClicked(null, null);
        }

        void DialogSecurityDataItem_HelpButtonClicked(object sender, System.ComponentModel.CancelEventArgs e)
        {
            prileno.vCCCommonLib.Helper.HelpFileCaller.OpenHelpTopic(1016);

            if (e != null)
                e.Cancel = true;
        }

        private void LoadParentItems()
        {
            System.Collections.Generic.List<prileno.vCCAPI.ITreeNodeItem> childs = prileno.vCCCommonLib.Database.DataItemsDb.GetDataItemsByType(m_SinglePermissionByParentObject);

            this.comboBoxParentItems.DataSource = childs;
            this.comboBoxParentItems.DisplayMember = "Text";
            this.comboBoxParentItems.ValueMember = "Id";
        }

        private void LoadItems()
        {
            System.Data.DataTable dataTable;
            dataTable = new System.Data.DataTable();
            System.Data.DataColumnCollection dataTableCols = dataTable.Columns;
            dataTableCols.Add(new System.Data.DataColumn("ItemId", typeof(System.Int32)));
            dataTableCols.Add(new System.Data.DataColumn("ObjectType", typeof(prileno.vCCAPI.ObjectTypes)));
            dataTableCols.Add(new System.Data.DataColumn("Name", typeof(System.String)));
            dataTableCols.Add(new System.Data.DataColumn("ImageIndex", typeof(System.Int32)));

            foreach (System.Object[] item in m_ItemArray)
            {
                prileno.vCCCommonLib.Factory.TreeNodeItem tni = (prileno.vCCCommonLib.Factory.TreeNodeItem)item[0];

                System.Data.DataRowCollection dataTableRows = dataTable.Rows;
                System.Object[] objectArray = new System.Object[4];
                objectArray[0] = tni.Id;
                objectArray[1] = tni.ObjectType;
                objectArray[2] = tni.Text;
                objectArray[3] = (int)item[1];
                dataTableRows.Add(objectArray);
            }

            NodeObjectTypeCollection types;
            System.Data.DataView view = new System.Data.DataView(dataTable);
            view.Sort = "Name";
            System.Windows.Forms.TreeNode node;
            foreach (System.Data.DataRowView drv in view)
            {
                types = nodeTypeColl;
                types.GetItem((prileno.vCCAPI.ObjectTypes)drv["ObjectType"]);
                node = new System.Windows.Forms.TreeNode((string)drv["Name"], 1, 1);
                node.Tag = drv;
                this.m_treeView.Nodes.Add(node);

                if (m_CurrentItems.Contains((int)drv["ItemId"]))
                {
                    this.m_OutTreeView.SetChecked(node, prileno.WinCommonLibC.Controls.TriCheckState.Checked);
                }
            }

            if (this.m_treeView.Nodes.Count > 0)
            {
                this.m_treeView.Nodes[0].EnsureVisible();
            }
        }
        #endregion


        #region Dispose-Methode

        /// <summary>
        /// Verwendete Ressourcen bereinigen.
        /// </summary>
        /// <param name="disposing">True, wenn verwaltete Ressourcen gelöscht werden sollen; andernfalls False.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        #endregion
        #region Vom Windows Form-Designer generierter Code

        private void LocalizeForm()
        {
            this.Text = prileno.vCCCommonLib.Configuration.GetResources.Res("DialogSecurityDataItem.Text");
            this.labelSelectItems.Text = prileno.vCCCommonLib.Configuration.GetResources.Res("DialogSecurityDataItem.labelSelectItems.Text");
            this.labelSelectParent.Text = prileno.vCCCommonLib.Configuration.GetResources.Res("DialogSecurityDataItem.labelSelectParent.Text");
            this.buttonOK.Text = ResourcesAccessor.StandardStrings.GetString(prileno.vCCAPI.Resources.StandardStringTypes.OK);
            this.buttonCancel.Text = ResourcesAccessor.StandardStrings.GetString(prileno.vCCAPI.Resources.StandardStringTypes.Cancel);
        }

        /// <summary>
        /// Erforderliche Methode für die Designerunterstützung.
        /// Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
        /// </summary>
        private void InitializeComponent()
        {
            this.buttonOK = new System.Windows.Forms.Button();
            this.buttonCancel = new System.Windows.Forms.Button();
            this.labelSelectItems = new System.Windows.Forms.Label();
            this.panelSelectParent = new System.Windows.Forms.Panel();
            this.comboBoxParentItems = new System.Windows.Forms.ComboBox();
            this.labelSelectParent = new System.Windows.Forms.Label();
            this.panelSelectItems = new System.Windows.Forms.Panel();
            this.panelTreeView = new System.Windows.Forms.Panel();
            this.panelSelectParent.SuspendLayout();
            this.panelSelectItems.SuspendLayout();
            this.SuspendLayout();
            // 
            // buttonOK
            // 
            this.buttonOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.buttonOK.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.buttonOK.Location = new System.Drawing.Point(182, 264);
            this.buttonOK.Name = "buttonOK";
            this.buttonOK.Size = new System.Drawing.Size(75, 23);
            this.buttonOK.TabIndex = 0;
            this.buttonOK.Text = "OK";
            this.buttonOK.Click += new System.EventHandler(this.buttonOK_Click);
            // 
            // buttonCancel
            // 
            this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.buttonCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.buttonCancel.Location = new System.Drawing.Point(263, 264);
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.Size = new System.Drawing.Size(75, 23);
            this.buttonCancel.TabIndex = 1;
            this.buttonCancel.Text = "Cancel";
            this.buttonCancel.Click += new System.EventHandler(this.buttonCancel_Click);
            // 
            // labelSelectItems
            // 
            this.labelSelectItems.Dock = System.Windows.Forms.DockStyle.Top;
            this.labelSelectItems.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.labelSelectItems.Location = new System.Drawing.Point(0, 0);
            this.labelSelectItems.Name = "labelSelectItems";
            this.labelSelectItems.Size = new System.Drawing.Size(338, 34);
            this.labelSelectItems.TabIndex = 2;
            this.labelSelectItems.Text = "Select Allowed Items:";
            // 
            // panelSelectParent
            // 
            this.panelSelectParent.Controls.Add(this.comboBoxParentItems);
            this.panelSelectParent.Controls.Add(this.labelSelectParent);
            this.panelSelectParent.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelSelectParent.Location = new System.Drawing.Point(8, 5);
            this.panelSelectParent.Name = "panelSelectParent";
            this.panelSelectParent.Size = new System.Drawing.Size(338, 53);
            this.panelSelectParent.TabIndex = 5;
            this.panelSelectParent.Visible = false;
            // 
            // comboBoxParentItems
            // 
            this.comboBoxParentItems.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxParentItems.FormattingEnabled = true;
            this.comboBoxParentItems.Location = new System.Drawing.Point(3, 23);
            this.comboBoxParentItems.Name = "comboBoxParentItems";
            this.comboBoxParentItems.Size = new System.Drawing.Size(245, 21);
            this.comboBoxParentItems.TabIndex = 1;
            this.comboBoxParentItems.SelectedIndexChanged += new System.EventHandler(this.comboBoxParentItems_SelectedIndexChanged);
            // 
            // labelSelectParent
            // 
            this.labelSelectParent.AutoSize = true;
            this.labelSelectParent.Location = new System.Drawing.Point(0, 4);
            this.labelSelectParent.Name = "labelSelectParent";
            this.labelSelectParent.Size = new System.Drawing.Size(95, 13);
            this.labelSelectParent.TabIndex = 0;
            this.labelSelectParent.Text = "Select parent item:";
            // 
            // panelSelectItems
            // 
            this.panelSelectItems.Controls.Add(this.panelTreeView);
            this.panelSelectItems.Controls.Add(this.labelSelectItems);
            this.panelSelectItems.Controls.Add(this.buttonCancel);
            this.panelSelectItems.Controls.Add(this.buttonOK);
            this.panelSelectItems.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelSelectItems.Location = new System.Drawing.Point(8, 58);
            this.panelSelectItems.Name = "panelSelectItems";
            this.panelSelectItems.Size = new System.Drawing.Size(338, 286);
            this.panelSelectItems.TabIndex = 6;
            // 
            // panelTreeView
            // 
            this.panelTreeView.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelTreeView.Location = new System.Drawing.Point(0, 34);
            this.panelTreeView.Name = "panelTreeView";
            this.panelTreeView.Size = new System.Drawing.Size(338, 224);
            this.panelTreeView.TabIndex = 4;
            // 
            // DialogSecurityDataItem
            // 
            this.AcceptButton = this.buttonOK;
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.AutoSize = true;
            this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.CancelButton = this.buttonCancel;
            this.ClientSize = new System.Drawing.Size(354, 352);
            this.Controls.Add(this.panelSelectItems);
            this.Controls.Add(this.panelSelectParent);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.HelpButton = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.MinimumSize = new System.Drawing.Size(360, 335);
            this.Name = "DialogSecurityDataItem";
            this.Padding = new System.Windows.Forms.Padding(8, 5, 8, 8);
            this.ShowInTaskbar = false;
            this.Text = "Allow specific Dataitems";
            this.panelSelectParent.ResumeLayout(false);
            this.panelSelectParent.PerformLayout();
            this.panelSelectItems.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        #region Click-Ereignisbehandlungsroutinen

        private void buttonCancel_Click(object sender, System.EventArgs e)
        {
            this.Close();
        }

        private void buttonOK_Click(object sender, System.EventArgs e)
        {
            SaveLastSelected();
            this.Close();
        }

        private void DialogSecurityDataItem_Load(object sender, System.EventArgs e)
        {
            // place the dialog offset from its owner
            this.Location = new System.Drawing.Point(this.Owner.Location.X + 24, this.Owner.Location.Y + 24);
        }


        private void SaveLastSelected()
        {
            if (this.m_SinglePermissionByParentObject == prileno.vCCAPI.ObjectTypes.None)
            {
                this.m_SecurityObjectType.SecurityForDataItemsAll.Clear();
                foreach (System.Windows.Forms.TreeNode node in this.m_OutTreeView.Nodes)
                {
                    if (prileno.WinCommonLibC.Controls.TriStateTreeView.GetChecked(node) == prileno.WinCommonLibC.Controls.TriCheckState.Checked)
                    {
                        this.m_SecurityObjectType.SecurityForDataItemsAll.Add(new SecurityDataItem((int)((System.Data.DataRowView)node.Tag)["ItemId"], string.Empty));
                    }
                }
            }
            else
            {
                // Remove all Entries with this external Id
                for (int i = m_SecurityObjectType.SecurityForDataItemsAll.Count - 1; i >= 0; i--)
                {
                    if (m_SecurityObjectType.SecurityForDataItemsAll[i].ExternalId == this.m_LastExternalId)
                    {
                        this.m_SecurityObjectType.SecurityForDataItemsAll.RemoveAt(i);
                    }
                }

                foreach (System.Windows.Forms.TreeNode node in this.m_treeView.Nodes)
                {
                    if (prileno.WinCommonLibC.Controls.TriStateTreeView.GetChecked(node) == prileno.WinCommonLibC.Controls.TriCheckState.Checked)
                    {
                        m_SecurityObjectType.SecurityForDataItemsAll.Add(new SecurityDataItem((int)((System.Data.DataRowView)node.Tag)["ItemId"], this.m_LastExternalId));
                    }
                }
            }
        }

        private void comboBoxParentItems_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            if (m_DoNotRefresh)
                return;

            if (this.comboBoxParentItems.Items.Count == 0)
                return;

            if (this.comboBoxParentItems.SelectedIndex < 0)
                return;

            prileno.vCCAPI.ITreeNodeItem selectedParent = (prileno.vCCAPI.ITreeNodeItem)this.comboBoxParentItems.SelectedItem;

            if (this.currentNodeObjectType.DynamicDataItems)
            {
                if (this.parentNodeObjectType.LoadChildsOnSelect)
                {
                    int oldIndex = this.m_LastSelectedIndex;
                    if (!ModuleAccessor.InitializeTreeNodeItem(this.parentNodeObjectType, selectedParent))
                    {
                        this.m_DoNotRefresh = true;
                        this.comboBoxParentItems.SelectedIndex = oldIndex;
                        this.m_DoNotRefresh = false;

                        return;
                    }
                }

                SaveLastSelected();

                System.Collections.Generic.List<prileno.vCCAPI.ITreeNodeItem> dynamicItems = ModuleAccessor.GetDynamicDataItems(currentNodeObjectType, selectedParent);

                if (dynamicItems == null || dynamicItems.Count == 0)
                {
                    System.Windows.Forms.MessageBox.Show("Environment is not initialized");
                    return;
                }

                m_LastExternalId = dynamicItems[0].ExternalIdentifier;
                this.m_LastSelectedIndex = this.comboBoxParentItems.SelectedIndex;
                this.m_treeView.Nodes.Clear();

                System.Data.DataTable dataTable;
                dataTable = new System.Data.DataTable();
                System.Data.DataColumnCollection dataTableCols = dataTable.Columns;
                dataTableCols.Add(new System.Data.DataColumn("ItemId", typeof(System.Int32)));
                dataTableCols.Add(new System.Data.DataColumn("ObjectType", typeof(prileno.vCCAPI.ObjectTypes)));
                dataTableCols.Add(new System.Data.DataColumn("Name", typeof(System.String)));
                dataTableCols.Add(new System.Data.DataColumn("ImageIndex", typeof(System.Int32)));

                foreach (prileno.vCCAPI.ITreeNodeItem item in dynamicItems)
                {
                    System.Data.DataRowCollection dataTableRows = dataTable.Rows;
                    System.Object[] objectArray = new System.Object[4];
                    objectArray[0] = item.Id;
                    objectArray[1] = item.ObjectType;
                    objectArray[2] = item.Text;
                    objectArray[3] = 0;
                    dataTableRows.Add(objectArray);
                }

                System.Data.DataView view = new System.Data.DataView(dataTable);
                view.Sort = "Name";
                System.Windows.Forms.TreeNode node;
                foreach (System.Data.DataRowView drv in view)
                {
                    node = new System.Windows.Forms.TreeNode((string)drv["Name"], 1, 1);
                    node.Tag = drv;
                    this.m_treeView.Nodes.Add(node);

                    if (this.m_SecurityObjectType.SecurityForDataItemsAll.Contains(new SecurityDataItem((int)drv["ItemId"], m_LastExternalId)))
                    {
                        this.m_OutTreeView.SetChecked(node, prileno.WinCommonLibC.Controls.TriCheckState.Checked);
                    }
                }

                if (this.m_treeView.Nodes.Count > 0)
                {
                    this.m_treeView.Nodes[0].EnsureVisible();
                }
            }
        }
        #endregion
    }
}
