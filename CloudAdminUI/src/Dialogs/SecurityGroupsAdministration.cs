/*
 * Shows every stored security group as a top-level node of a tree, with its members as child
 * nodes, and writes each change back through DataAccessor as soon as it is made. Group names and
 * descriptions are edited in place. The cell-edit handlers save them, and a new or copied group
 * gets its id only when its name is first committed. Members come from three pickers (directory,
 * local account, internal username), which all go through CreateTreeNodeUser.
 * m_CopySecurityGroupId links the Copy action to the later name commit, which copies the source
 * group's assignments. advTree1_SelectionChanged enables or disables the commands for whatever is
 * selected.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using DevComponents.AdvTree;
using DevComponents.DotNetBar;
using CloudAdminResources;
using CloudAdminCommon.Access;
using CloudAdminAPI.Security;
using CloudAdminCommon.Dialogs.BrowseAD;
using CloudAdminCommon.DataObjects;
using System.Windows.Forms.VisualStyles;

namespace CloudAdminUI.Dialogs
{
    public partial class SecurityGroupsAdministration : DevComponents.DotNetBar.Office2007Form
    {      
        /// <summary>
        /// InitializeComponent must run before the handlers are attached, because it creates
        /// advTree1. LoadResources must run before LoadData, because it fills the image list whose
        /// indexes the new nodes use.
        /// </summary>
        public SecurityGroupsAdministration()
        {
            InitializeComponent();
            advTree1.SelectionChanged += new EventHandler(advTree1_SelectionChanged);
            advTree1.AfterCellEdit += new CellEditEventHandler(advTree1_AfterCellEdit);
            advTree1.AfterCellEditComplete += new CellEditEventHandler(advTree1_AfterCellEditComplete);
            advTree1.BeforeCellEdit += new CellEditEventHandler(advTree1_BeforeCellEdit);
            HelpButtonClicked += new CancelEventHandler(DialogSecurityGroups_HelpButtonClicked);
            HelpRequested += new HelpEventHandler(DialogSecurityGroups_HelpRequested);
            LoadResources();
            LoadData();
        }

        /// <summary>
        /// F1 goes to the same help topic as the title-bar help button. The null args tell that
        /// handler there is no event to cancel.
        /// </summary>
        void DialogSecurityGroups_HelpRequested(object sender, HelpEventArgs hlpevent)
        {
            DialogSecurityGroups_HelpButtonClicked(null, null);
        }

        /// <summary>
        /// Setting Cancel stops the form from switching to the standard "?" help cursor after the
        /// topic has been opened.
        /// </summary>
        void DialogSecurityGroups_HelpButtonClicked(object sender, CancelEventArgs e)
        {
            CloudAdminCommon.Helper.HelpFileCaller.OpenHelpTopic(CloudAdminCommon.Helper.HelpTopicIds.DialogSecurityGroups);
            if (e != null)
            {
                e.Cancel = true;
            }
        }

        /// <summary>
        /// Id of the group being copied while a copied group waits for its name to be committed.
        /// Guid.Empty means the pending group is a plain new one. buttonXCopy_Click sets it;
        /// buttonItemAddSecurityGroup_Click and the end of advTree1_AfterCellEdit clear it.
        /// </summary>
        private Guid m_CopySecurityGroupId = Guid.Empty;

        /// <summary>
        /// Member nodes and the admin group cannot be edited in place. For any other edit, the
        /// form's Enter and Escape buttons and the Del shortcut are removed, so those keys reach
        /// the cell editor instead of running Details, Close or Remove.
        /// advTree1_AfterCellEditComplete puts them back. The check uses SelectedNode, not the node
        /// that owns the edited cell.
        /// </summary>
        void advTree1_BeforeCellEdit(object sender, CellEditEventArgs e)
        {
            if (advTree1.SelectedNode != null && advTree1.SelectedNode.Tag != null)
            {
                if (advTree1.SelectedNode.Tag is SecurityGroupUsers)
                {
                    e.Cancel = true;
                    return;
                }
                else if (advTree1.SelectedNode.Tag is SecurityGroup)
                {
                    SecurityGroup group = (SecurityGroup)advTree1.SelectedNode.Tag;
                    if (group.GroupId == SecurityGroup.AdminGroupId)
                    {
                        e.Cancel = true;
                        return;
                    }
                }
            }

            this.AcceptButton = null;
            this.CancelButton = null;
            buttonItemRemove.Shortcuts.Clear();
        }

        /// <summary>
        /// Restores the Enter, Escape and Del bindings that advTree1_BeforeCellEdit removed when
        /// the edit started.
        /// </summary>
        void advTree1_AfterCellEditComplete(object sender, CellEditEventArgs e)
        {
            this.AcceptButton = buttonXDetails;
            this.CancelButton = buttonXClose;
            buttonItemRemove.Shortcuts.Add(eShortcut.Del);
        }

        /// <summary>
        /// Commits an in-place edit of a group node. A Name edit is checked, saved, and for a group
        /// without an id yet, turned into a stored group. A Description edit is saved directly.
        /// Setting e.Cancel keeps the cell's previous text.
        /// </summary>
        void advTree1_AfterCellEdit(object sender, CellEditEventArgs e)
        {
            if (advTree1.SelectedNode != null && advTree1.SelectedNode.Tag is SecurityGroup)
            {
                if (e.Cell.Name == "Name")
                {
                    // An empty name is never stored. A group that had no name before (a new group
                    // left blank) is dropped from the tree. A named group keeps its old name.
                    if (string.IsNullOrEmpty(e.NewText))
                    {
                        if (string.IsNullOrEmpty(e.Cell.Text))
                        {
                            advTree1.SelectedNode.Remove();
                            return;
                        }
                        else
                        {
                            e.Cancel = true;
                            return;
                        }
                    }
                    else
                    {
                        SecurityGroup group = (SecurityGroup)advTree1.SelectedNode.Tag;
                        // The group object is changed before the duplicate check, so the name
                        // clash branch below has to put the old name back.
                        group.Groupname = e.NewText;

                        // Names are compared with ==, which is exact and case-sensitive: "Sales"
                        // and "sales" count as different. The group itself is skipped by its id.
                        List<SecurityGroup> allGroups = DataAccessor.SecurityGroupGetAll();
                        foreach (SecurityGroup check in allGroups)
                        {
                            if (check.GroupId != group.GroupId && check.Groupname == group.Groupname)
                            {
                                MessageBox.Show(this, Properties.Resources.DialogSecurityGroups_GroupNameAlreadyExists, Resources.Warning, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                group.Groupname = e.Cell.Text;
                                e.Cancel = true;
                                return;
                            }
                        }

                        // Whether the group is new is read before it gets an id. Both the member
                        // re-save and the assignment copy below depend on this value.
                        bool isNewGroup = group.GroupId == Guid.Empty;
                        if (isNewGroup)
                        {
                            group.GroupId = Guid.NewGuid();
                        }
                        DataAccessor.SecurityGroupSet(group);

                        // Members added while the group had no id yet are stored under its new id.
                        if (isNewGroup)
                        {
                            // Members added while the group had no id were saved with an empty
                            // GroupId by CreateTreeNodeUser. Here each one is given the new id and
                            // added again.
                            foreach (Node userNode in advTree1.SelectedNode.Nodes)
                            {
                                ((SecurityGroupUsers)userNode.Tag).GroupId = group.GroupId;
                                DataAccessor.SecurityGroupUsersAdd((SecurityGroupUsers)userNode.Tag);
                            }
                        }

                        // In case that this group is a "copy", we will copy all items for this group, too
                        if (isNewGroup && !m_CopySecurityGroupId.Equals(Guid.Empty))
                        {
                            // Assignments are copied for two item ids: Guid.Empty and
                            // ConfigDataAccessor.SettingsId. Each call reads the source group's
                            // identifiers for that item and stores them under the new group id and
                            // name.
                            DataAccessor.SecurityIdentsOfGroupSet(new SecurityGroupAssignments()
                            {
                                GroupId = group.GroupId,
                                SecurityIdents = DataAccessor.SecurityAssignmentsGroupItemGet(m_CopySecurityGroupId, Guid.Empty),
                                ItemId = Guid.Empty,
                                GroupName = group.Groupname
                            });
                            DataAccessor.SecurityIdentsOfGroupSet(new SecurityGroupAssignments()
                            {
                                GroupId = group.GroupId,
                                SecurityIdents = DataAccessor.SecurityAssignmentsGroupItemGet(m_CopySecurityGroupId, ConfigDataAccessor.SettingsId),
                                ItemId = ConfigDataAccessor.SettingsId,
                                GroupName = group.Groupname
                            });
                        }

                    }
                }
                else if (e.Cell.Name == "Description")
                {
                    // Description edits have no checks. They are saved at once, whatever the text,
                    // including empty.
                    SecurityGroup group = (SecurityGroup)advTree1.SelectedNode.Tag;
                    group.Description = e.NewText;

                    DataAccessor.SecurityGroupSet(group);
                }
            }

            // The early returns above (empty name, duplicate name) skip this reset. So after a
            // rejected name, a pending copy still copies its assignments when a valid name is
            // committed later.
            m_CopySecurityGroupId = Guid.Empty;
        }

        /// <summary>
        /// Images are added in a fixed order. Index 0 is a built-in group, 1 any other group and 2
        /// a member. CreateTreeNodeGroup and CreateTreeNodeUser use these indexes.
        /// </summary>
        void LoadResources()
        {
            this.Text = Properties.Resources.DialogSecurityGroups_Title;
            this.Icon = Icons.users2;
        
            this.columnHeaderName.Text = Properties.Resources.DialogSecurityGroups_ColumnName;
            this.columnHeaderDescription.Text = Properties.Resources.DialogSecurityGroups_ColumnDescription;

            this.imageList1.Images.Add(Images.businesspeople16);
            this.imageList1.Images.Add(Images.businesspeople2_16);
            this.imageList1.Images.Add(Images.user_monitor16);

            this.buttonXClose.Text = Resources.ButtonClose;
            this.buttonXAdd.Text = Resources.ButtonAddWithDots;
            this.buttonItemAdd.Text = Resources.ButtonAddWithDots;
            this.buttonXRemove.Text = Resources.ButtonRemove;
            this.buttonItemRemove.Text = Resources.ButtonRemove;

            this.buttonXDetails.Text = Properties.Resources.DialogSecurityGroups_ButtonDetails;
            this.buttonItemDetails.Text = Properties.Resources.DialogSecurityGroups_ButtonDetails;

            this.buttonItemRename.Text = Properties.Resources.DialogSecurityGroups_ButtonRename;
            this.buttonXCopy.Text = Properties.Resources.DialogSecurityGroups_ButtonCopy;
            this.buttonItemCopy.Text = Properties.Resources.DialogSecurityGroups_ButtonCopy;
            this.buttonItemAddSecurityGroup.Text = Properties.Resources.DialogSecurityGroups_ButtonAddSecurityGroup;
            this.buttonItemAddSecurityGroup2.Text = Properties.Resources.DialogSecurityGroups_ButtonAddSecurityGroup;
            this.buttonItemLocalUser.Text = Properties.Resources.DialogSecurityGroups_ButtonAddLocalAccount;
            this.buttonItemLocalUser2.Text = Properties.Resources.DialogSecurityGroups_ButtonAddLocalAccount;
            this.buttonItemUsername.Text = Properties.Resources.DialogSecurityGroups_ButtonAddInternalUsername;
            this.buttonItemUsername2.Text = Properties.Resources.DialogSecurityGroups_ButtonAddInternalUsername;
            this.buttonItemAD.Text = Properties.Resources.DialogSecurityGroups_ButtonAddADUser;
            this.buttonItemAD2.Text = Properties.Resources.DialogSecurityGroups_ButtonAddADUser;

        }

        /// <summary>
        /// List.Sort() uses the default comparer of SecurityGroup. The closing call runs the
        /// selection handler with nothing selected, so every command that needs a selection starts
        /// disabled.
        /// </summary>
        void LoadData()
        {
            List<SecurityGroup> groups = CloudAdminCommon.Access.DataAccessor.SecurityGroupGetAll();
            groups.Sort();
            foreach (SecurityGroup group in groups)
            {
                CreateTreeNodeGroup(group);
            }
            this.advTree1_SelectionChanged(null, null);
        }

        /// <summary>
        /// The cell names "Name" and "Description" are the keys that the edit, rename and copy
        /// handlers check. Built-in groups also get the italic elementStyle5. Existing members are
        /// added only to the tree, not stored again. A new group with null GroupUsers gets no child
        /// nodes.
        /// </summary>
        Node CreateTreeNodeGroup(SecurityGroup group)
        {
            Node groupNode = new Node();
            if (group.BuiltInGroup)
            {
                groupNode.ImageIndex = 0;
                groupNode.Style = this.elementStyle5;
            }
            else
            {
                groupNode.ImageIndex = 1;
            }
            groupNode.Tag = group;
            groupNode.Text = group.Groupname;           
            groupNode.Cells.Add(new Cell(group.Description));
            groupNode.Cells[0].Name = "Name";
            groupNode.Cells[1].Name = "Description";
            advTree1.Nodes.Add(groupNode);
            if (group.GroupUsers != null)
            {
                foreach (SecurityGroupUsers user in group.GroupUsers)
                {
                    CreateTreeNodeUser(groupNode, user, false);
                }
            }

            return groupNode;
        }

        /// <summary>
        /// Adds a member under a group node and returns false, adding nothing, if an equal member
        /// (by SecurityGroupUsers.Equals) is already there. user.GroupId is overwritten with the
        /// parent's id, which is Guid.Empty for a group not yet saved. The node text is
        /// "DOMAIN\name", or just the name when Domain is null or empty. Only when addToDatabase is
        /// true is the member stored right away.
        /// </summary>
        private bool CreateTreeNodeUser(Node parentNode, SecurityGroupUsers user, bool addToDatabase)
        {
            user.GroupId = ((SecurityGroup)parentNode.Tag).GroupId;
            foreach (Node check in parentNode.Nodes)
            {
                SecurityGroupUsers checkUser = (SecurityGroupUsers)check.Tag;
                if (checkUser.Equals(user))
                {
                    return false;
                }
            }
            Node userNode = new Node();
            userNode.ImageIndex = 2;
            userNode.Tag = user;
            if (string.IsNullOrEmpty(user.Domain))
            {
                userNode.Text = user.Username;
            }
            else
            {
                userNode.Text = user.Domain + "\\" + user.Username;
            }
            parentNode.Nodes.Add(userNode);
            if (addToDatabase)
            {
                CloudAdminCommon.Access.DataAccessor.SecurityGroupUsersAdd(user);
            }
            return true;
        }

        /// <summary>
        /// Three cases, decided by the first selected node. One group: every command is enabled.
        /// Several nodes starting with a group: everything is disabled. A member first: Remove is
        /// enabled and the add, rename, details and copy commands are disabled. Nothing selected,
        /// or another tag type, falls into the disabled block. The add-security-group items and the
        /// Add button are never touched here, so a new group can always be created.
        /// </summary>
        void advTree1_SelectionChanged(object sender, EventArgs e)
        {
            bool itemEnabled = false;
            if (advTree1.SelectedNodes != null && advTree1.SelectedNodes.Count > 0)
            {
                if (advTree1.SelectedNodes[0].Tag is SecurityGroup)
                {
                    if (advTree1.SelectedNodes.Count > 1)
                    {
                        itemEnabled = false;
                    }
                    else
                    {
                        this.buttonItemAD.Enabled = true;
                        this.buttonItemAD2.Enabled = true;
                        this.buttonItemLocalUser.Enabled = true;
                        this.buttonItemLocalUser2.Enabled = true;
                        this.buttonItemUsername.Enabled = true;
                        this.buttonItemUsername2.Enabled = true;
                        this.buttonItemRename.Enabled = true;
                        this.buttonItemRemove.Enabled = true;
                        this.buttonXRemove.Enabled = true;
                        this.buttonItemDetails.Enabled = true;
                        this.buttonXDetails.Enabled = true;
                        this.buttonXCopy.Enabled = true;
                        this.buttonItemCopy.Enabled = true;

                        itemEnabled = true;
                    }
                }
                else if (advTree1.SelectedNodes[0].Tag is SecurityGroupUsers)
                {
                    this.buttonItemAD.Enabled = false;
                    this.buttonItemAD2.Enabled = false;
                    this.buttonItemLocalUser.Enabled = false;
                    this.buttonItemLocalUser2.Enabled = false;
                    this.buttonItemUsername.Enabled = false;
                    this.buttonItemUsername2.Enabled = false;

                    this.buttonXRemove.Enabled = true;
                    this.buttonItemRemove.Enabled = true;

                    this.buttonXDetails.Enabled = false;
                    this.buttonItemRename.Enabled = false;
                    this.buttonItemDetails.Enabled = false;
                    this.buttonXCopy.Enabled = false;
                    this.buttonItemCopy.Enabled = false;
                    
                    itemEnabled = true;
                }
            }
            if (!itemEnabled)
            {
                this.buttonXDetails.Enabled = false;
                this.buttonXRemove.Enabled = false;
                this.buttonItemRemove.Enabled = false;
                this.buttonItemRename.Enabled = false;
                this.buttonItemDetails.Enabled = false;
                this.buttonItemAD.Enabled = false;
                this.buttonItemAD2.Enabled = false;
                this.buttonItemLocalUser.Enabled = false;
                this.buttonItemLocalUser2.Enabled = false;
                this.buttonItemUsername.Enabled = false;
                this.buttonItemUsername2.Enabled = false;
                this.buttonXCopy.Enabled = false;
                this.buttonItemCopy.Enabled = false;
            }

            // Do not delete built-in groups
            if (advTree1.SelectedNodes != null && advTree1.SelectedNodes.Count > 0 && advTree1.SelectedNodes[0].Tag is SecurityGroup)
            {
                // Checked after the general rules, so it overrides them. Built-in groups and the
                // admin group can be neither removed nor copied, even when they are the only
                // selection.
                if (((SecurityGroup)advTree1.SelectedNodes[0].Tag).BuiltInGroup || ((SecurityGroup)advTree1.SelectedNodes[0].Tag).GroupId == SecurityGroup.AdminGroupId)
                {
                    this.buttonXRemove.Enabled = false;
                    this.buttonItemRemove.Enabled = false;
                    this.buttonXCopy.Enabled = false;
                    this.buttonItemCopy.Enabled = false;
                }
            }
        }

        /// <summary>
        /// F2 starts editing the column of the cell currently selected in the node (0 for Name, 1
        /// for Description). Any other cell starts no edit.
        /// </summary>
        void buttonItemRename_Click(object sender, EventArgs e)
        {
            if (advTree1.SelectedNode.SelectedCell.Name == "Name")
            {
                advTree1.SelectedNode.BeginEdit(0);
            }
            else if (advTree1.SelectedNode.SelectedCell.Name == "Description")
            {
                advTree1.SelectedNode.BeginEdit(1);
            }
        }

        void buttonItemRemove_Click(object sender, EventArgs e)
        {
            buttonXRemove_Click(null, null);
        }

        /// <summary>
        /// A group is removed alone, after a Yes, from both the store and the tree. For members,
        /// the dialog refuses to remove the last member of a group that has not been saved yet
        /// (Guid.Empty id). Otherwise every selected member node is removed after one confirmation,
        /// and selected group nodes are skipped.
        /// </summary>
        void buttonXRemove_Click(object sender, EventArgs e)
        {
            if (advTree1.SelectedNode.Tag is SecurityGroup)
            {
                SecurityGroup group = (SecurityGroup)advTree1.SelectedNode.Tag;
                if (TaskDialog.Show(this, new TaskDialogInfo("JALVOTRO-RemoteDesktop 2016", eTaskDialogIcon.SecurityShieldQuestion, Properties.Resources.DialogSecurityGroups_Title, string.Format(Properties.Resources.DialogSecurityGroups_DeleteGroup, group.Groupname), eTaskDialogButton.Yes | eTaskDialogButton.No)) == eTaskDialogResult.Yes)
                {
                    CloudAdminCommon.Access.DataAccessor.SecurityGroupRemove(group.GroupId);
                    advTree1.SelectedNode.Remove();
                }
            }
            else if (advTree1.SelectedNode.Tag is SecurityGroupUsers)
            {
                if (((SecurityGroup)advTree1.SelectedNode.Parent.Tag).GroupId == Guid.Empty && advTree1.SelectedNode.Parent.Nodes.Count == 1)
                {
                    TaskDialog.Show(this, new TaskDialogInfo("JALVOTRO-RemoteDesktop 2016", eTaskDialogIcon.SecurityShieldQuestion, Properties.Resources.DialogSecurityGroups_Title, Properties.Resources.DialogSecurityGroups_DeleteLastGroupUser, eTaskDialogButton.OK));
                }
                else
                {
                    if (TaskDialog.Show(this, new TaskDialogInfo("JALVOTRO-RemoteDesktop 2016", eTaskDialogIcon.SecurityShieldQuestion, Properties.Resources.DialogSecurityGroups_Title, Properties.Resources.DialogSecurityGroups_DeleteGroupUser, eTaskDialogButton.Yes | eTaskDialogButton.No)) == eTaskDialogResult.Yes)
                    {
                        // Nodes are collected first and removed afterwards, because removing them
                        // inside the loop would change SelectedNodes while it is being enumerated.
                        List<Node> nodesToRemove = new List<Node>();
                        foreach (Node node in advTree1.SelectedNodes)
                        {
                            SecurityGroupUsers user = node.Tag as SecurityGroupUsers;
                            if (user == null)
                            {
                                continue;
                            }
                            CloudAdminCommon.Access.DataAccessor.SecurityGroupUsersRemove(user);

                            nodesToRemove.Add(node);
                        }

                        foreach (Node node in nodesToRemove)
                        {
                            node.Remove();
                        }
                    }
                }
            }
        }

        /// <summary>
        /// The wait cursor covers only the picker's construction. The finally block resets the
        /// cursor even if the constructor throws. Each chosen entry becomes an AD member of the
        /// selected group and is stored immediately. Entries already in the group are skipped
        /// silently.
        /// </summary>
        void buttonItemAD_Click(object sender, EventArgs e)
        {
            DialogUsersAndGroups dialog;
            try
            {
                this.Cursor = Cursors.WaitCursor;
                dialog = new DialogUsersAndGroups(ADBrowseType.Users, true, 
                    SecurityObjectDisplayType.Default
                );
            }
            finally
            {
                this.Cursor = Cursors.Default;
            }

            if (dialog.ShowDialog(this) == DialogResult.OK)
            {
                if (dialog.ListViewSelectedItems.Items.Count > 0)
                {
                    foreach (SecurityListViewItem item in dialog.ListViewSelectedItems.Items)
                    {
                        SecurityGroupUsers user = new SecurityGroupUsers();
                        user.UserType = SecurityGroupUserTypes.AD;
                        user.Username = item.DisplayName;
                        user.Domain = item.Domain;
                        user.SID = item.Sid;

                        CreateTreeNodeUser(advTree1.SelectedNode, user, true);
                    }
                }
            }
        }

        /// <summary>
        /// The true argument and the null check on AccountInfo decide between an error message and
        /// a stored local-account member with domain and SID.
        /// </summary>
        void buttonItemLocalUser_Click(object sender, EventArgs e)
        {
            DialogLocalAccountInfo dialog = new DialogLocalAccountInfo(true);
            if (dialog.ShowDialog() == DialogResult.OK)
            {

                AccountInfo info = dialog.AccountInfo;
                if (info == null)
                {
                    MessageBox.Show(this, Properties.Resources.DialogAuthorization_LocalAccountInfo_WrongFormat, Resources.Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    return;
                }

                SecurityGroupUsers user = new SecurityGroupUsers();
                user.UserType = SecurityGroupUserTypes.Local;
                user.Username = info.DisplayName;
                user.Domain = info.Domain;
                user.SID = info.Sid;

                CreateTreeNodeUser(advTree1.SelectedNode, user, true);
            }
        }

        /// <summary>
        /// An internal username gets no Domain or SID, so its node shows the bare username.
        /// </summary>
        void buttonItemUsername_Click(object sender, EventArgs e)
        {
            DialogLocalAccountInfo dialog = new DialogLocalAccountInfo(false);
            if (dialog.ShowDialog() == DialogResult.OK)
            {

                SecurityGroupUsers user = new SecurityGroupUsers();
                user.UserType = SecurityGroupUserTypes.Internal;
                user.Username = dialog.Username;

                CreateTreeNodeUser(advTree1.SelectedNode, user, true);
            }
        }

        /// <summary>
        /// Only a group node opens the assignments dialog, using the group's id and name. For a
        /// member node nothing happens. This is also the form's Enter button outside of cell
        /// editing.
        /// </summary>
        void buttonXDetails_Click(object sender, EventArgs e)
        {
            if (advTree1.SelectedNode.Tag is SecurityGroup)
            {
                SecurityGroup group = (SecurityGroup)advTree1.SelectedNode.Tag;
                SecurityGlobalAssignments dialog = new SecurityGlobalAssignments(group.GroupId, group.Groupname);
                dialog.ShowDialog();
            }
        }

        void buttonItemDetails_Click(object sender, EventArgs e)
        {
            buttonXDetails_Click(null, null);
        }

        /// <summary>
        /// Clearing the copy id first keeps an earlier, uncommitted copy from attaching its
        /// assignments to this group. The group starts with an empty id and name and goes straight
        /// into name editing. Committing an empty name removes it again, and committing a valid one
        /// stores it.
        /// </summary>
        void buttonItemAddSecurityGroup_Click(object sender, EventArgs e)
        {
            m_CopySecurityGroupId = Guid.Empty;
            SecurityGroup group = new SecurityGroup();
            group.GroupId = Guid.Empty;
            group.Groupname = string.Empty;
            group.Description = string.Empty;

            Node node = CreateTreeNodeGroup(group);
            advTree1.SelectedNode = node;
            node.BeginEdit();
        }

        /// <summary>
        /// Clicking the Add button only opens its drop-down; the actual add commands are its
        /// sub-items.
        /// </summary>
        void buttonXAdd_Click(object sender, EventArgs e)
        {
            this.buttonXAdd.Expanded = true;
        }

        /// <summary>
        /// The context-menu items only forward to the matching button handlers, with null sender
        /// and args.
        /// </summary>
        void buttonItemAddSecurityGroup2_Click(object sender, EventArgs e)
        {
            buttonItemAddSecurityGroup_Click(null, null);
        }

        void buttonItemAD2_Click(object sender, EventArgs e)
        {
            buttonItemAD_Click(null, null);
        }

        void buttonItemLocalUser2_Click(object sender, EventArgs e)
        {
            buttonItemLocalUser_Click(null, null);
        }

        void buttonItemUsername2_Click(object sender, EventArgs e)
        {
            buttonItemUsername_Click(null, null);
        }

        /// <summary>
        /// The copy is named from the node text plus "(Copy)": for example "Sales" becomes
        /// "Sales(Copy)". The description is copied too. No members are set on the new group here.
        /// The source id is only remembered; the assignments are copied in advTree1_AfterCellEdit
        /// when the name is committed. If the name editor closes without a name, the node is
        /// removed and nothing is copied.
        /// </summary>
        void buttonXCopy_Click(object sender, EventArgs e)
        {
            SecurityGroup group = new SecurityGroup();
            group.GroupId = Guid.Empty;
            group.Groupname = advTree1.SelectedNode.Text + "(Copy)";
            group.Description = advTree1.SelectedNode.Cells["Description"].Text;

            if (advTree1.SelectedNode.Tag is SecurityGroup)
            {
                SecurityGroup orgGroup = (SecurityGroup)advTree1.SelectedNode.Tag;
                m_CopySecurityGroupId = orgGroup.GroupId;
            }

            Node node = CreateTreeNodeGroup(group);
            advTree1.SelectedNode = node;
            node.BeginEdit();
        }

    }
}
