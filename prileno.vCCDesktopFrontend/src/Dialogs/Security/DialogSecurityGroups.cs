/*
 * A Windows Forms dialog that lists security groups and their members in a two-column tree and
 * writes every add, rename, description change and removal straight to SecurityDb. Group nodes are
 * top-level and carry a SecurityGroup in Tag; member nodes are their children and carry a
 * SecurityGroupUser, and the handlers tell the two kinds apart by testing the Tag type. A new
 * group lives only in the tree with GroupId -100 until its name is first committed in the cell
 * editor, which inserts it and then stores any members added meanwhile. The selection handler
 * decides which buttons and menu items are enabled, and the cell-edit handlers guard which cells
 * may be edited.
 */
namespace prileno.vCCDesktopFrontend.Dialogs.Security
{
  using System;
  using System.Collections.Generic;
  using System.ComponentModel;
  using System.Drawing;
  using System.Windows.Forms;
  using prileno.vCCAPI.Modules;
  using prileno.vCCAPI.Resources;
  using prileno.vCCCommonLib.Configuration;
  using prileno.vCCCommonLib.Dialogs;
  using prileno.vCCCommonLib.Helper;
  using prileno.vCCCommonLib.ModuleAccess;
  using prileno.vCCCommonLib.Security;
  using prileno.vCCDesktopFrontend.Properties;
  using prileno.WinCommonLibC.Controls;

  /// <summary>
  /// DialogSecurityGroups
  /// </summary>
  public class DialogSecurityGroups : Form
  {
    #region Variables

    private System.ComponentModel.IContainer components;
    private DevComponents.AdvTree.AdvTree advTree1;
    private DevComponents.AdvTree.ColumnHeader columnHeaderName;
    private DevComponents.AdvTree.ColumnHeader columnHeaderDescription;
    private DevComponents.AdvTree.NodeConnector nodeConnector1;
    private DevComponents.DotNetBar.ElementStyle elementStyle1;
    private DevComponents.DotNetBar.ButtonX buttonXAdd;
    private DevComponents.DotNetBar.ButtonX buttonXRemove;
    private DevComponents.DotNetBar.ButtonX buttonXClose;
    private DevComponents.AdvTree.Cell cell1;
    private DevComponents.AdvTree.Cell cell2;
    private DevComponents.DotNetBar.ElementStyle elementStyle4;
    private DevComponents.DotNetBar.ElementStyle elementStyle2;
    private DevComponents.DotNetBar.ElementStyle elementStyle3;
    private ImageList imageList1;
    private DevComponents.DotNetBar.ContextMenuBar contextMenuBar1;
    private DevComponents.DotNetBar.ButtonItem buttonItem1;
    private DevComponents.DotNetBar.ButtonItem buttonItemAdd;
    private DevComponents.DotNetBar.ButtonItem buttonItemRename;
    private DevComponents.DotNetBar.ButtonItem buttonItemRemove;
    private DevComponents.DotNetBar.ButtonItem buttonItemAD;
    private DevComponents.DotNetBar.ButtonItem buttonItemLocalUser;
    private DevComponents.DotNetBar.ButtonItem buttonItemUsername;
    private DevComponents.DotNetBar.ButtonX buttonXDetails;
    private DevComponents.DotNetBar.ButtonItem buttonItemDetails;
    private DevComponents.DotNetBar.ButtonItem buttonItemAddSecurityGroup;
    /// <summary>
    /// Italic style that CreateTreeNodeGroup gives to built-in group nodes.
    /// </summary>
    private DevComponents.DotNetBar.ElementStyle elementStyle5;
    /// <summary>
    /// The items ending in 2 belong to the context menu's Add submenu and mirror the Add button's
    /// drop-down items, so text and enabled state are set on both copies.
    /// </summary>
    private DevComponents.DotNetBar.ButtonItem buttonItemAddSecurityGroup2;
    private DevComponents.DotNetBar.ButtonItem buttonItemAD2;
    private DevComponents.DotNetBar.ButtonItem buttonItemLocalUser2;
    private DevComponents.DotNetBar.ButtonItem buttonItemUsername2;

    #endregion

    #region Init, Dispose

    /// <summary>
    /// DialogSecurityGroups
    /// </summary>
    public DialogSecurityGroups()
    {
      // Handlers are attached only after the designer has built the controls. LoadResources must
      // run before LoadData because group and member nodes pick their icons by index from
      // imageList1, which LoadResources fills.
      this.InitializeComponent();

      this.advTree1.SelectionChanged += new EventHandler(this.advTree1_SelectionChanged);
      this.advTree1.AfterCellEdit += new DevComponents.AdvTree.CellEditEventHandler(this.advTree1_AfterCellEdit);
      this.advTree1.AfterCellEditComplete += new DevComponents.AdvTree.CellEditEventHandler(this.advTree1_AfterCellEditComplete);
      this.advTree1.BeforeCellEdit += new DevComponents.AdvTree.CellEditEventHandler(this.advTree1_BeforeCellEdit);

      this.HelpButtonClicked += new System.ComponentModel.CancelEventHandler(this.DialogSecurityGroups_HelpButtonClicked);
      this.HelpRequested += new HelpEventHandler(this.DialogSecurityGroups_HelpRequested);

      this.LoadResources();
      this.LoadData();
    }

    private void DialogSecurityGroups_HelpRequested(object sender, HelpEventArgs hlpevent)
    {
      // F1 is routed to the help-button handler with a null e, which is why that handler checks e
      // before setting Cancel.
      this.DialogSecurityGroups_HelpButtonClicked(null, null);
    }

    private void DialogSecurityGroups_HelpButtonClicked(object sender, System.ComponentModel.CancelEventArgs e)
    {
      // Setting Cancel afterwards keeps the form from entering its own help mode once the topic
      // has been opened.
      HelpFileCaller.OpenHelpTopic(1051);

      if (e != null)
      {
        e.Cancel = true;
      }
    }

    private void advTree1_BeforeCellEdit(object sender, DevComponents.AdvTree.CellEditEventArgs e)
    {
      // Member nodes and the group with GroupId -1 cannot be edited at all, so the edit is
      // cancelled before any form state is changed.
      if (this.advTree1.SelectedNode != null && this.advTree1.SelectedNode.Tag != null)
      {
        if (this.advTree1.SelectedNode.Tag is SecurityGroupUser)
        {
          e.Cancel = true;
          return;
        }
        else if (this.advTree1.SelectedNode.Tag is SecurityGroup)
        {
          SecurityGroup group = (SecurityGroup)this.advTree1.SelectedNode.Tag;
          if (group.GroupId == -1)
          {
            e.Cancel = true;
            return;
          }
        }
      }

      // While a cell is in edit mode, Enter, Escape and Del should act on the editor rather than
      // open details, close the dialog or remove the node. AfterCellEditComplete puts these back.
      this.AcceptButton = null;
      this.CancelButton = null;
      this.buttonItemRemove.Shortcuts.Clear();
    }

    private void advTree1_AfterCellEditComplete(object sender, DevComponents.AdvTree.CellEditEventArgs e)
    {
      // Restores the same accept button, cancel button and Del shortcut that InitializeComponent
      // set and BeforeCellEdit cleared.
      this.AcceptButton = this.buttonXDetails;
      this.CancelButton = this.buttonXClose;
      this.buttonItemRemove.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.Del);
    }

    private void advTree1_AfterCellEdit(object sender, DevComponents.AdvTree.CellEditEventArgs e)
    {
      if (this.advTree1.SelectedNode != null && this.advTree1.SelectedNode.Tag is SecurityGroup)
      {
        if (e.Cell.Name == "Name")
        {
          // An empty new name is never saved. If the cell was empty too, the node is a group
          // created by buttonItemAddSecurityGroup_Click that was never named, so it is dropped
          // from the tree without touching the database. Otherwise the edit is cancelled and the
          // old name stays.
          if (String.IsNullOrEmpty(e.NewText))
          {
            if (String.IsNullOrEmpty(e.Cell.Text))
            {
              // a new group that has never been named
              this.advTree1.SelectedNode.Remove();
            }
            else
            {
              e.Cancel = true;
            }
          }
          else
          {
            SecurityGroup group = (SecurityGroup)this.advTree1.SelectedNode.Tag;
            // Uniqueness is checked against the database and not the tree, with an ordinary string
            // comparison. Renaming group 5 to a name held by group 7 shows the warning and
            // cancels. Re-entering group 5's own name passes because the ids match.
            foreach (SecurityGroup existingGroup in SecurityDb.GetAllSecurityGroups())
            {
              if (existingGroup.GroupId != group.GroupId && existingGroup.Groupname == e.NewText)
              {
                MessageBox.Show(this, Properties.Resources.DialogSecurityGroups_GroupNameAlreadyExists, ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Warning), MessageBoxButtons.OK, MessageBoxIcon.Warning);
                e.Cancel = true;
                return;
              }
            }
            group.Groupname = e.NewText;

            // -100 marks a group that exists only in the tree. AddSecurityGroup's return value
            // becomes the group's id, so later edits of this node take the update branch.
            if (group.GroupId == -100)
            {
              group.GroupId = SecurityDb.AddSecurityGroup(group);
              // Members added while the group was unsaved are stored under its new id.
              foreach (DevComponents.AdvTree.Node userNode in this.advTree1.SelectedNode.Nodes)
              {
                ((SecurityGroupUser)userNode.Tag).GroupId = group.GroupId;
                SecurityDb.AddSecurityGroupUser((SecurityGroupUser)userNode.Tag);
              }
            }
            else
            {
              SecurityDb.UpdateSecurityGroup(group);
            }
          }
        }
        else if (e.Cell.Name == "Description")
        {
          // A description may be set to any text, including empty, and is written at once.
          SecurityGroup group = (SecurityGroup)this.advTree1.SelectedNode.Tag;
          group.Description = e.NewText;
          SecurityDb.UpdateSecurityGroup(group);
        }
      }
    }

    #endregion
    #region Load Resources, Data


    private void LoadResources()
    {
      #region General and Buttons

      this.Text = Resources.DialogSecurityGroups_Title;
      // Sets the dialog's title and icon, the column headers and the captions of every button and
      // menu item.
      this.Icon = ModuleAccessor.GetIconFromModule(ModuleTypes.DesktopFrontend, "prileno.vCCResources.Icons.users2.ico");

      this.columnHeaderName.Text = Resources.DialogSecurityGroups_ColumnName;
      this.columnHeaderDescription.Text = Resources.DialogSecurityGroups_ColumnDescription;

      // The order these images are added fixes the indexes used later: 0 for built-in groups, 1
      // for other groups and 2 for members.
      this.imageList1.Images.Add(ModuleAccessor.GetImage16FromModule(ModuleTypes.DesktopFrontend, "prileno.vCCResources.Icons.businesspeople.ico"));
      this.imageList1.Images.Add(ModuleAccessor.GetImage16FromModule(ModuleTypes.DesktopFrontend, "prileno.vCCResources.Icons.businesspeople2.ico"));
      this.imageList1.Images.Add(ModuleAccessor.GetImage16FromModule(ModuleTypes.DesktopFrontend, "prileno.vCCResources.Icons.user_monitor.ico"));

      this.buttonXClose.Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.ButtonClose);
      this.buttonXAdd.Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.ButtonAdd);
      this.buttonItemAdd.Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.ButtonAdd);
      this.buttonXRemove.Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.ButtonRemove);
      this.buttonItemRemove.Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.ButtonRemove);
      this.buttonXDetails.Text = Resources.DialogSecurityGroups_ButtonDetails;
      this.buttonItemDetails.Text = Resources.DialogSecurityGroups_ButtonDetails;
      this.buttonItemRename.Text = Resources.DialogSecurityGroups_ButtonRename;
      this.buttonItemAddSecurityGroup.Text = Resources.DialogSecurityGroups_ButtonAddSecurityGroup;
      this.buttonItemAddSecurityGroup2.Text = Resources.DialogSecurityGroups_ButtonAddSecurityGroup;
      this.buttonItemLocalUser.Text = Resources.DialogSecurityGroups_ButtonAddLocalAccount;
      this.buttonItemLocalUser2.Text = Resources.DialogSecurityGroups_ButtonAddLocalAccount;
      this.buttonItemUsername.Text = Resources.DialogSecurityGroups_ButtonAddInternalUsername;
      this.buttonItemUsername2.Text = Resources.DialogSecurityGroups_ButtonAddInternalUsername;
      this.buttonItemAD.Text = Resources.DialogSecurityGroups_ButtonAddADUser;
      this.buttonItemAD2.Text = Resources.DialogSecurityGroups_ButtonAddADUser;

      #endregion

    }
    private void LoadData()
    {
      // Members are built from the GroupUsers loaded with each group, so nothing is written back
      // while the tree is filled.
      List<SecurityGroup> groups = SecurityDb.GetAllSecurityGroups();

      foreach (SecurityGroup group in groups)
      {
        this.CreateTreeNodeGroup(group);
      }

      // Runs the selection logic once with nothing selected, which disables every
      // selection-dependent action until the user picks a node.
      this.advTree1_SelectionChanged(null, null);
    }

    /// <summary>
    /// Adds a new Node of type Group TO the tree
    /// </summary>
    /// <param name="group"></param>
    /// <returns>The created node</returns>
    private DevComponents.AdvTree.Node CreateTreeNodeGroup(SecurityGroup group)
    {
      // create node
      DevComponents.AdvTree.Node groupNode = new DevComponents.AdvTree.Node();

      if (group.BuiltInGroup)
      {
        // builtin groups are marked with a different icon
        groupNode.ImageIndex = 0;

        // builtin groups are shown with a different style
        groupNode.Style = this.elementStyle5;
      }
      else
      {
        // all other groups (standard and user defined)
        groupNode.ImageIndex = 1;
      }

      // store the group to the node
      groupNode.Tag = group;

      // add node to tree
      groupNode.Text = group.Groupname;
      // Node.Text already fills cell 0, so the description becomes cell 1. The cell names are what
      // AfterCellEdit and buttonItemRename_Click test to tell the two columns apart.
      groupNode.Cells.Add(new DevComponents.AdvTree.Cell(group.Description));
      groupNode.Cells[0].Name = "Name";
      groupNode.Cells[1].Name = "Description";
      // The group node is attached to the tree before its members are created under it.
      this.advTree1.Nodes.Add(groupNode);

      // create all the child nodes
      if (group.GroupUsers != null)
      {
        foreach (SecurityGroupUser user in group.GroupUsers)
        {
          this.CreateTreeNodeUser(groupNode, user, false);
        }
      }

      return groupNode;
    }

    /// <summary>
    /// Adds a new node of type user AT parentNode
    /// </summary>
    /// <param name="parentNode">Node of type group where the user will be added to. node.Tag is group.</param>
    /// <param name="user">the user to be added</param>
    /// <param name="addToDatabase">If true, user gets added to the database</param>
    /// <returns>True if the node was created, false if the user already exists in the group</returns>
    private Boolean CreateTreeNodeUser(DevComponents.AdvTree.Node parentNode, SecurityGroupUser user, Boolean addToDatabase)
    {
      // set the groupid directly on the object, so it gets added correctly if 'addToDatabase' equals 'true'
      user.GroupId = ((SecurityGroup)parentNode.Tag).GroupId;

      // check whether this user has already been added
      foreach (DevComponents.AdvTree.Node childNode in parentNode.Nodes)
      {
        // Every child of a group node is assumed to hold a SecurityGroupUser. Whether two members
        // count as the same is decided by SecurityGroupUser.Equals.
        SecurityGroupUser addedUser = (SecurityGroupUser)childNode.Tag;

        if (addedUser.Equals(user))
        {
          return false;
        }
      }

      // create node
      DevComponents.AdvTree.Node userNode = new DevComponents.AdvTree.Node();
      // Index 2 is the member icon that LoadResources added third.
      userNode.ImageIndex = 2;
      userNode.Tag = user;

      // add node to tree
      if (String.IsNullOrEmpty(user.Domain))
      {
        userNode.Text = user.Username;
      }
      else
      {
        // Domain members are shown qualified. Domain "CORP" with username "jdoe" is shown as
        // CORP\jdoe, and a member with no domain is shown by name only.
        userNode.Text = user.Domain + @"\" + user.Username;
      }
      parentNode.Nodes.Add(userNode);

      // add user to the database (usually used for additions after creating the tree)
      if (addToDatabase && user.GroupId != -100)
      {
        // The node is added before the database write. LoadData passes false because those members
        // already come from the database. Members of an unsaved group (-100) are written when
        // the group is stored.
        SecurityDb.AddSecurityGroupUser(user);
      }

      return true;
    }
    #endregion
    #region Toolbar

    private void advTree1_SelectionChanged(object sender, System.EventArgs e)
    {
      // Only three cases enable anything: one group selected, or a selection whose first node is a
      // member. Nothing selected, several groups, or any other first Tag all end in the block that
      // disables every action.
      Boolean handled = false;
      if (this.advTree1.SelectedNodes != null && this.advTree1.SelectedNodes.Count > 0)
      {
        // see whether the first node is a group, so we can assume they are of the same type (and add appies to the first selected node only) 
        if (this.advTree1.SelectedNodes[0].Tag is SecurityGroup)
        {
          if (this.advTree1.SelectedNodes.Count > 1)
          {
            // if user selected more than one group, than we can skip here, because it cant be determined which operation the user wants
            // to perform, and all actions are NOT availabel anyway when choosing several groups ...
            handled = false;
          }
          else
          {
            // assume group selected
            this.buttonItemAD.Enabled = true;
            // The add items under both the Add button and the context menu are enabled only here,
            // so members can be added only when exactly one group is selected.
            this.buttonItemAD2.Enabled = true;
            this.buttonItemLocalUser.Enabled = true;
            this.buttonItemLocalUser2.Enabled = true;
            this.buttonItemUsername.Enabled = true;
            this.buttonItemUsername2.Enabled = true;

            // when a builtin group is selected, deletion of group should not be allowed
            if (((SecurityGroup)this.advTree1.SelectedNodes[0].Tag).BuiltInGroup)
            {
              // Built-in groups cannot be removed. The context-menu Remove item copies this state
              // a few lines below.
              this.buttonXRemove.Enabled = false;
            }
            else
            {
              this.buttonXRemove.Enabled = true;
            }

            this.buttonXDetails.Enabled = true;
            this.buttonItemRename.Enabled = true;
            this.buttonItemRemove.Enabled = this.buttonXRemove.Enabled;
            this.buttonItemDetails.Enabled = true;
            handled = true;
          }
        }
        else if (this.advTree1.SelectedNodes[0].Tag is SecurityGroupUser)
        {
          // assume user selected
          this.buttonItemAD.Enabled = false;
          // With a member first in the selection, the selection is treated as members even if
          // groups are also selected. Only removal stays available.
          this.buttonItemAD2.Enabled = false;
          this.buttonItemLocalUser.Enabled = false;
          this.buttonItemLocalUser2.Enabled = false;
          this.buttonItemUsername.Enabled = false;
          this.buttonItemUsername2.Enabled = false;

          this.buttonXRemove.Enabled = true;

          this.buttonXDetails.Enabled = false;
          this.buttonItemRemove.Enabled = true;
          this.buttonItemRename.Enabled = false;
          this.buttonItemDetails.Enabled = false;
          handled = true;
        }
      }

      if (!handled)
      {
        // The "Security Group" add items are never switched off, so a new group can be created
        // with any selection.
        this.buttonXRemove.Enabled = false;
        this.buttonXDetails.Enabled = false;
        this.buttonItemRemove.Enabled = false;
        this.buttonItemRename.Enabled = false;
        this.buttonItemDetails.Enabled = false;
        this.buttonItemAD.Enabled = false;
        this.buttonItemAD2.Enabled = false;
        this.buttonItemLocalUser.Enabled = false;
        this.buttonItemLocalUser2.Enabled = false;
        this.buttonItemUsername.Enabled = false;
        this.buttonItemUsername2.Enabled = false;
      }
    }

    private void buttonItemRename_Click(object sender, System.EventArgs e)
    {
      // F2 edits whichever column the selected cell belongs to: 0 for the name, 1 for the
      // description. BeforeCellEdit can still refuse the edit.
      if (this.advTree1.SelectedNode.SelectedCell.Name == "Name")
      {
        this.advTree1.SelectedNode.BeginEdit(0);
      }
      else if (this.advTree1.SelectedNode.SelectedCell.Name == "Description")
      {
        this.advTree1.SelectedNode.BeginEdit(1);
      }
    }

    private void buttonItemRemove_Click(object sender, System.EventArgs e)
    {
      this.buttonXRemove_Click(null, null);
    }

    private void buttonXRemove_Click(object sender, System.EventArgs e)
    {
      // Only the first selected node decides between deleting a group and deleting members. A
      // group is deleted on its own after a Yes to a question that contains its name.
      if (this.advTree1.SelectedNode.Tag is SecurityGroup)
      {
        SecurityGroup group = (SecurityGroup)this.advTree1.SelectedNode.Tag;

        if (MessageBox.Show(String.Format(GetResources.Res("DialogSecurityGroups.DeleteGroup.Question"), group.Groupname), ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Warning), MessageBoxButtons.YesNo, MessageBoxIcon.Warning) == DialogResult.Yes)
        {
          SecurityDb.DeleteSecurityGroup(group.GroupId);
          this.advTree1.SelectedNode.Remove();
        }
      }
      else if (this.advTree1.SelectedNode.Tag is SecurityGroupUser)
      {
        // The group with GroupId -1 must keep at least one member. The check refuses when the
        // selection covers every member left in that group.
        int selectedMembers = 0;
        // Counts the selected members that share a parent with the first selected node. Example:
        // group -1 has 2 members and both are selected, so 2 <= 2 and the removal is refused. With
        // only one selected, 2 <= 1 is false and the removal goes ahead.
        foreach (DevComponents.AdvTree.Node selected in this.advTree1.SelectedNodes)
        {
          if (selected.Parent == this.advTree1.SelectedNode.Parent)
          {
            selectedMembers++;
          }
        }
        if (((SecurityGroup)this.advTree1.SelectedNode.Parent.Tag).GroupId == -1
            && this.advTree1.SelectedNode.Parent.Nodes.Count <= selectedMembers)
        {
          MessageBox.Show(GetResources.Res("DialogSecurityGroups.DeleteLastGroupUser.Text"), ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Warning), MessageBoxButtons.OK, MessageBoxIcon.Warning);
        }
        else
        {
          if (MessageBox.Show(GetResources.Res("DialogSecurityGroups.DeleteGroupUser.Question"), ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Warning), MessageBoxButtons.YesNo, MessageBoxIcon.Warning) == DialogResult.Yes)
          {
            // Nodes are first collected and then detached, so the SelectedNodes collection is not
            // changed while it is being enumerated. Selected group nodes are skipped.
            List<DevComponents.AdvTree.Node> nodesToDelete = new List<DevComponents.AdvTree.Node>();
            foreach (DevComponents.AdvTree.Node node in this.advTree1.SelectedNodes)
            {
              SecurityGroupUser user = node.Tag as SecurityGroupUser;
              if (user == null)
              {
                continue;
              }
              SecurityDb.DeleteSecurityGroupUser(user);
              nodesToDelete.Add(node);
            }

            foreach (DevComponents.AdvTree.Node node in nodesToDelete)
            {
              node.Remove();
            }
          }
        }
      }
    }
    private void buttonItemAD_Click(object sender, System.EventArgs e)
    {
      DialogUsersAndGroups receiverForm;
      try
      {
        // The wait cursor covers only the construction of the picker. The finally block restores
        // it even if the constructor throws, in which case the exception propagates and no picker
        // is shown.
        this.Cursor = Cursors.WaitCursor;

        receiverForm = new prileno.vCCCommonLib.Dialogs.DialogUsersAndGroups(ADBrowseType.SearchMultipleObjects, true, SecurityObjectDisplayType.Both);
      }
      finally
      {
        this.Cursor = Cursors.Default;
      }
      if (receiverForm.ShowDialog(this) == DialogResult.OK)
      {
        if (receiverForm.ListViewSelectedItems.Items.Count > 0)
        {
          // Each chosen entry becomes a domain member of the selected group and is written at once
          // unless the group is still unsaved. Duplicates are skipped quietly by
          // CreateTreeNodeUser.
          foreach (SecurityListViewItem item in receiverForm.ListViewSelectedItems.Items)
          {
            SecurityGroupUser user = new SecurityGroupUser();
            user.UserType = SecurityGroupUserTypes.DomainUser;
            user.Username = item.DisplayName;
            user.Domain = item.Domain;
            user.SID = item.Sid;
            this.CreateTreeNodeUser(this.advTree1.SelectedNode, user, true);
          }
        }
      }
    }

    private void buttonItemLocalUser_Click(object sender, System.EventArgs e)
    {
      DialogLocalAccountInfo dialog = new DialogLocalAccountInfo(true);
      if (dialog.ShowDialog() == DialogResult.OK)
      {
        prileno.vCCCommonLib.Factory.AccountInfo userInfo = dialog.AccountInfo;
        // A dialog that returns OK but no AccountInfo leads to an error message, and nothing is
        // added.
        if (userInfo == null)
        {
          MessageBox.Show(this, GetResources.Res("DialogAuthorization.WrongFormat.LocalAccountInfo.Text"), ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Error), MessageBoxButtons.OK, MessageBoxIcon.Error);
          return;
        }
        SecurityGroupUser user = new SecurityGroupUser();
        user.UserType = SecurityGroupUserTypes.LocalUser;
        user.Username = userInfo.DisplayName;
        user.Domain = userInfo.Domain;
        user.SID = userInfo.Sid;
        this.CreateTreeNodeUser(this.advTree1.SelectedNode, user, true);
      }
    }

    private void buttonItemUsername_Click(object sender, System.EventArgs e)
    {
      DialogLocalAccountInfo dialog = new DialogLocalAccountInfo(false);
      if (dialog.ShowDialog() == DialogResult.OK)
      {
        SecurityGroupUser user = new SecurityGroupUser();
        user.UserType = SecurityGroupUserTypes.Username;
        // An internal username has no domain or SID, so its node shows the bare name.
        user.Username = dialog.Username;
        this.CreateTreeNodeUser(this.advTree1.SelectedNode, user, true);
      }
    }

    private void buttonXDetails_Click(object sender, System.EventArgs e)
    {
      if (this.advTree1.SelectedNode.Tag is SecurityGroup)
      {
        SecurityGroup group = (SecurityGroup)this.advTree1.SelectedNode.Tag;

        // Opens the assignments dialog modally for the selected group only, passing its id and
        // name. A member selection does nothing.
        DialogSecurityGlobalAssignments dialog = new DialogSecurityGlobalAssignments(group.GroupId, group.Groupname);
        dialog.ShowDialog();
      }
    }

    private void buttonItemDetails_Click(object sender, System.EventArgs e)
    {
      this.buttonXDetails_Click(null, null);
    }

    #endregion
    #region Menu

    private void buttonItemAddSecurityGroup_Click(object sender, System.EventArgs e)
    {
      // The empty name and GroupId -100 put the node into the states that AfterCellEdit checks
      // for. Committing a name inserts the group, and leaving the name empty removes the node.
      SecurityGroup group = new SecurityGroup();
      group.GroupId = -100;
      group.Groupname = String.Empty;
      group.Description = String.Empty;
      DevComponents.AdvTree.Node newNode = CreateTreeNodeGroup(group);

      this.advTree1.SelectedNode = newNode;
      // The new node is selected first, so the edit handlers act on it through SelectedNode.
      newNode.BeginEdit();
    }

    private void buttonXAdd_Click(object sender, System.EventArgs e)
    {
      // The Add button only opens its drop-down. The actual adding is done by its sub-items.
      this.buttonXAdd.Expanded = true;
    }

    private void buttonItemAddSecurityGroup2_Click(object sender, System.EventArgs e)
    {
      // The context-menu copies forward to the button handlers, so both paths share one
      // implementation.
      this.buttonItemAddSecurityGroup_Click(null, null);
    }

    private void buttonItemAD2_Click(object sender, System.EventArgs e)
    {
      this.buttonItemAD_Click(null, null);
    }

    private void buttonItemLocalUser2_Click(object sender, System.EventArgs e)
    {
      this.buttonItemLocalUser_Click(null, null);
    }

    private void buttonItemUsername2_Click(object sender, System.EventArgs e)
    {
      this.buttonItemUsername_Click(null, null);
    }

    #endregion

    #region Designer code

    /// <summary>Clean up any resources being used.</summary>
    protected override void Dispose(bool disposing)
    {
      // Disposes the designer's component container, which owns imageList1, before the base form
      // releases the rest.
      if (disposing && (this.components != null))
      {
        this.components.Dispose();
      }
      base.Dispose(disposing);
    }

    #region Windows Form Designer generated code

    /// <summary>
    /// Builds the controls. MultiSelect lets the tree hold the several selected members removed in
    /// one go, and CellEdit enables the editing handlers. The Add button and the context menu's Add
    /// item each get their own four add items, and the context menu is attached to the tree.
    /// AcceptButton and CancelButton start as Details and Close, the values AfterCellEditComplete
    /// restores.
    /// </summary>
    private void InitializeComponent()
    {
      this.components = new System.ComponentModel.Container();
      this.advTree1 = new DevComponents.AdvTree.AdvTree();
      this.columnHeaderName = new DevComponents.AdvTree.ColumnHeader();
      this.columnHeaderDescription = new DevComponents.AdvTree.ColumnHeader();
      this.imageList1 = new System.Windows.Forms.ImageList(this.components);
      this.nodeConnector1 = new DevComponents.AdvTree.NodeConnector();
      this.elementStyle1 = new DevComponents.DotNetBar.ElementStyle();
      this.elementStyle2 = new DevComponents.DotNetBar.ElementStyle();
      this.elementStyle3 = new DevComponents.DotNetBar.ElementStyle();
      this.elementStyle4 = new DevComponents.DotNetBar.ElementStyle();
      this.elementStyle5 = new DevComponents.DotNetBar.ElementStyle();
      this.cell1 = new DevComponents.AdvTree.Cell();
      this.cell2 = new DevComponents.AdvTree.Cell();
      this.buttonXAdd = new DevComponents.DotNetBar.ButtonX();
      this.buttonItemAddSecurityGroup = new DevComponents.DotNetBar.ButtonItem();
      this.buttonItemAD = new DevComponents.DotNetBar.ButtonItem();
      this.buttonItemLocalUser = new DevComponents.DotNetBar.ButtonItem();
      this.buttonItemUsername = new DevComponents.DotNetBar.ButtonItem();
      this.buttonXRemove = new DevComponents.DotNetBar.ButtonX();
      this.buttonXClose = new DevComponents.DotNetBar.ButtonX();
      this.contextMenuBar1 = new DevComponents.DotNetBar.ContextMenuBar();
      this.buttonItem1 = new DevComponents.DotNetBar.ButtonItem();
      this.buttonItemAdd = new DevComponents.DotNetBar.ButtonItem();
      this.buttonItemAddSecurityGroup2 = new DevComponents.DotNetBar.ButtonItem();
      this.buttonItemAD2 = new DevComponents.DotNetBar.ButtonItem();
      this.buttonItemLocalUser2 = new DevComponents.DotNetBar.ButtonItem();
      this.buttonItemUsername2 = new DevComponents.DotNetBar.ButtonItem();
      this.buttonItemRename = new DevComponents.DotNetBar.ButtonItem();
      this.buttonItemRemove = new DevComponents.DotNetBar.ButtonItem();
      this.buttonItemDetails = new DevComponents.DotNetBar.ButtonItem();
      this.buttonXDetails = new DevComponents.DotNetBar.ButtonX();
      ((System.ComponentModel.ISupportInitialize)(this.advTree1)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.contextMenuBar1)).BeginInit();
      this.SuspendLayout();
      // 
      // advTree1
      // 
      this.advTree1.AccessibleRole = System.Windows.Forms.AccessibleRole.Outline;
      this.advTree1.AllowDrop = true;
      this.advTree1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
      this.advTree1.BackColor = System.Drawing.SystemColors.Window;
      // 
      // 
      // 
      this.advTree1.BackgroundStyle.Class = "TreeBorderKey";
      this.advTree1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
      this.advTree1.CellEdit = true;
      this.advTree1.Columns.Add(this.columnHeaderName);
      this.advTree1.Columns.Add(this.columnHeaderDescription);
      this.contextMenuBar1.SetContextMenuEx(this.advTree1, this.buttonItem1);
      this.advTree1.DragDropEnabled = false;
      this.advTree1.ImageList = this.imageList1;
      this.advTree1.LicenseKey = "00000000-0000-0000-0000-000000000000";
      this.advTree1.Location = new System.Drawing.Point(10, 10);
      this.advTree1.MultiSelect = true;
      this.advTree1.Name = "advTree1";
      this.advTree1.NodesConnector = this.nodeConnector1;
      this.advTree1.NodeStyle = this.elementStyle1;
      this.advTree1.PathSeparator = ";";
      this.advTree1.Size = new System.Drawing.Size(611, 255);
      this.advTree1.Styles.Add(this.elementStyle1);
      this.advTree1.Styles.Add(this.elementStyle2);
      this.advTree1.Styles.Add(this.elementStyle3);
      this.advTree1.Styles.Add(this.elementStyle4);
      this.advTree1.Styles.Add(this.elementStyle5);
      this.advTree1.TabIndex = 2;
      this.advTree1.Text = "advTree1";
      // 
      // columnHeaderName
      // 
      this.columnHeaderName.Name = "columnHeaderName";
      this.columnHeaderName.Text = "Name";
      this.columnHeaderName.Width.Absolute = 250;
      this.columnHeaderName.Width.Relative = 50;
      // 
      // columnHeaderDescription
      // 
      this.columnHeaderDescription.Name = "columnHeaderDescription";
      this.columnHeaderDescription.Text = "Description";
      this.columnHeaderDescription.Width.Absolute = 300;
      this.columnHeaderDescription.Width.Relative = 50;
      // 
      // imageList1
      // 
      this.imageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit;
      this.imageList1.ImageSize = new System.Drawing.Size(16, 16);
      this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
      // 
      // nodeConnector1
      // 
      this.nodeConnector1.LineColor = System.Drawing.SystemColors.ControlText;
      // 
      // elementStyle1
      // 
      this.elementStyle1.Class = "";
      this.elementStyle1.CornerType = DevComponents.DotNetBar.eCornerType.Square;
      this.elementStyle1.Name = "elementStyle1";
      this.elementStyle1.TextColor = System.Drawing.SystemColors.ControlText;
      // 
      // elementStyle2
      // 
      this.elementStyle2.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(221)))), ((int)(((byte)(230)))), ((int)(((byte)(247)))));
      this.elementStyle2.BackColor2 = System.Drawing.Color.FromArgb(((int)(((byte)(138)))), ((int)(((byte)(168)))), ((int)(((byte)(228)))));
      this.elementStyle2.BackColorGradientAngle = 90;
      this.elementStyle2.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid;
      this.elementStyle2.BorderBottomWidth = 1;
      this.elementStyle2.BorderColor = System.Drawing.Color.DarkGray;
      this.elementStyle2.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid;
      this.elementStyle2.BorderLeftWidth = 1;
      this.elementStyle2.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid;
      this.elementStyle2.BorderRightWidth = 1;
      this.elementStyle2.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid;
      this.elementStyle2.BorderTopWidth = 1;
      this.elementStyle2.Class = "";
      this.elementStyle2.CornerDiameter = 4;
      this.elementStyle2.CornerType = DevComponents.DotNetBar.eCornerType.Square;
      this.elementStyle2.Description = "Blue";
      this.elementStyle2.Name = "elementStyle2";
      this.elementStyle2.PaddingBottom = 1;
      this.elementStyle2.PaddingLeft = 1;
      this.elementStyle2.PaddingRight = 1;
      this.elementStyle2.PaddingTop = 1;
      this.elementStyle2.TextColor = System.Drawing.Color.Black;
      // 
      // elementStyle3
      // 
      this.elementStyle3.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(77)))), ((int)(((byte)(108)))), ((int)(((byte)(152)))));
      this.elementStyle3.BackColor2 = System.Drawing.Color.Navy;
      this.elementStyle3.BackColorGradientAngle = 90;
      this.elementStyle3.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid;
      this.elementStyle3.BorderBottomWidth = 1;
      this.elementStyle3.BorderColor = System.Drawing.Color.Navy;
      this.elementStyle3.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid;
      this.elementStyle3.BorderLeftWidth = 1;
      this.elementStyle3.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid;
      this.elementStyle3.BorderRightWidth = 1;
      this.elementStyle3.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid;
      this.elementStyle3.BorderTopWidth = 1;
      this.elementStyle3.Class = "";
      this.elementStyle3.CornerDiameter = 4;
      this.elementStyle3.CornerType = DevComponents.DotNetBar.eCornerType.Square;
      this.elementStyle3.Description = "BlueNight";
      this.elementStyle3.Name = "elementStyle3";
      this.elementStyle3.PaddingBottom = 1;
      this.elementStyle3.PaddingLeft = 1;
      this.elementStyle3.PaddingRight = 1;
      this.elementStyle3.PaddingTop = 1;
      this.elementStyle3.TextColor = System.Drawing.Color.White;
      // 
      // elementStyle4
      // 
      this.elementStyle4.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(244)))), ((int)(((byte)(213)))));
      this.elementStyle4.BackColor2 = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(216)))), ((int)(((byte)(105)))));
      this.elementStyle4.BackColorGradientAngle = 90;
      this.elementStyle4.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid;
      this.elementStyle4.BorderBottomWidth = 1;
      this.elementStyle4.BorderColor = System.Drawing.Color.DarkGray;
      this.elementStyle4.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid;
      this.elementStyle4.BorderLeftWidth = 1;
      this.elementStyle4.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid;
      this.elementStyle4.BorderRightWidth = 1;
      this.elementStyle4.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid;
      this.elementStyle4.BorderTopWidth = 1;
      this.elementStyle4.Class = "";
      this.elementStyle4.CornerDiameter = 4;
      this.elementStyle4.CornerType = DevComponents.DotNetBar.eCornerType.Square;
      this.elementStyle4.Description = "Yellow";
      this.elementStyle4.Name = "elementStyle4";
      this.elementStyle4.PaddingBottom = 1;
      this.elementStyle4.PaddingLeft = 1;
      this.elementStyle4.PaddingRight = 1;
      this.elementStyle4.PaddingTop = 1;
      this.elementStyle4.TextColor = System.Drawing.Color.Black;
      // 
      // elementStyle5
      // 
      this.elementStyle5.Class = "";
      this.elementStyle5.CornerType = DevComponents.DotNetBar.eCornerType.Square;
      this.elementStyle5.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this.elementStyle5.Name = "elementStyle5";
      // 
      // cell1
      // 
      this.cell1.Name = "cell1";
      this.cell1.StyleMouseOver = null;
      this.cell1.Text = "Allow everything on all computers";
      // 
      // cell2
      // 
      this.cell2.Name = "cell2";
      this.cell2.StyleMouseOver = null;
      this.cell2.Text = "Allow to connect to all machines without any changes";
      // 
      // buttonXAdd
      // 
      this.buttonXAdd.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
      this.buttonXAdd.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
      this.buttonXAdd.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
      this.buttonXAdd.Location = new System.Drawing.Point(10, 273);
      this.buttonXAdd.Name = "buttonXAdd";
      this.buttonXAdd.Size = new System.Drawing.Size(90, 23);
      this.buttonXAdd.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
      this.buttonXAdd.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.buttonItemAddSecurityGroup,
            this.buttonItemAD,
            this.buttonItemLocalUser,
            this.buttonItemUsername});
      this.buttonXAdd.TabIndex = 3;
      this.buttonXAdd.Text = "Add...";
      this.buttonXAdd.Click += new System.EventHandler(this.buttonXAdd_Click);
      // 
      // buttonItemAddSecurityGroup
      // 
      this.buttonItemAddSecurityGroup.Name = "buttonItemAddSecurityGroup";
      this.buttonItemAddSecurityGroup.Text = "Security Group";
      this.buttonItemAddSecurityGroup.Click += new System.EventHandler(this.buttonItemAddSecurityGroup_Click);
      // 
      // buttonItemAD
      // 
      this.buttonItemAD.BeginGroup = true;
      this.buttonItemAD.Name = "buttonItemAD";
      this.buttonItemAD.Text = "Active Directory User/Group";
      this.buttonItemAD.Click += new System.EventHandler(this.buttonItemAD_Click);
      // 
      // buttonItemLocalUser
      // 
      this.buttonItemLocalUser.Name = "buttonItemLocalUser";
      this.buttonItemLocalUser.Text = "Local User Account";
      this.buttonItemLocalUser.Click += new System.EventHandler(this.buttonItemLocalUser_Click);
      // 
      // buttonItemUsername
      // 
      this.buttonItemUsername.Name = "buttonItemUsername";
      this.buttonItemUsername.Text = "Internal Username";
      this.buttonItemUsername.Click += new System.EventHandler(this.buttonItemUsername_Click);
      // 
      // buttonXRemove
      // 
      this.buttonXRemove.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
      this.buttonXRemove.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
      this.buttonXRemove.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
      this.buttonXRemove.Location = new System.Drawing.Point(106, 273);
      this.buttonXRemove.Name = "buttonXRemove";
      this.buttonXRemove.Size = new System.Drawing.Size(80, 23);
      this.buttonXRemove.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
      this.buttonXRemove.TabIndex = 4;
      this.buttonXRemove.Text = "Remove";
      this.buttonXRemove.Click += new System.EventHandler(this.buttonXRemove_Click);
      // 
      // buttonXClose
      // 
      this.buttonXClose.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
      this.buttonXClose.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
      this.buttonXClose.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
      this.buttonXClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
      this.buttonXClose.Location = new System.Drawing.Point(541, 273);
      this.buttonXClose.Name = "buttonXClose";
      this.buttonXClose.Size = new System.Drawing.Size(80, 23);
      this.buttonXClose.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
      this.buttonXClose.TabIndex = 5;
      this.buttonXClose.Text = "Close";
      // 
      // contextMenuBar1
      // 
      this.contextMenuBar1.AntiAlias = true;
      this.contextMenuBar1.Items.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.buttonItem1});
      this.contextMenuBar1.Location = new System.Drawing.Point(325, 264);
      this.contextMenuBar1.Name = "contextMenuBar1";
      this.contextMenuBar1.Size = new System.Drawing.Size(75, 25);
      this.contextMenuBar1.Stretch = true;
      this.contextMenuBar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
      this.contextMenuBar1.TabIndex = 6;
      this.contextMenuBar1.TabStop = false;
      this.contextMenuBar1.Text = "contextMenuBar1";
      // 
      // buttonItem1
      // 
      this.buttonItem1.AutoExpandOnClick = true;
      this.buttonItem1.Name = "buttonItem1";
      this.buttonItem1.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.buttonItemAdd,
            this.buttonItemRename,
            this.buttonItemRemove,
            this.buttonItemDetails});
      this.buttonItem1.Text = "buttonItem1";
      // 
      // buttonItemAdd
      // 
      this.buttonItemAdd.Name = "buttonItemAdd";
      this.buttonItemAdd.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.buttonItemAddSecurityGroup2,
            this.buttonItemAD2,
            this.buttonItemLocalUser2,
            this.buttonItemUsername2});
      this.buttonItemAdd.Text = "Add";
      // 
      // buttonItemAddSecurityGroup2
      // 
      this.buttonItemAddSecurityGroup2.Name = "buttonItemAddSecurityGroup2";
      this.buttonItemAddSecurityGroup2.Text = "SecurityGroup";
      this.buttonItemAddSecurityGroup2.Click += new System.EventHandler(this.buttonItemAddSecurityGroup2_Click);
      // 
      // buttonItemAD2
      // 
      this.buttonItemAD2.BeginGroup = true;
      this.buttonItemAD2.Name = "buttonItemAD2";
      this.buttonItemAD2.Text = "Active Dir";
      this.buttonItemAD2.Click += new System.EventHandler(this.buttonItemAD2_Click);
      // 
      // buttonItemLocalUser2
      // 
      this.buttonItemLocalUser2.Name = "buttonItemLocalUser2";
      this.buttonItemLocalUser2.Text = "Local User Account";
      this.buttonItemLocalUser2.Click += new System.EventHandler(this.buttonItemLocalUser2_Click);
      // 
      // buttonItemUsername2
      // 
      this.buttonItemUsername2.Name = "buttonItemUsername2";
      this.buttonItemUsername2.Text = "Internal Username";
      this.buttonItemUsername2.Click += new System.EventHandler(this.buttonItemUsername2_Click);
      // 
      // buttonItemRename
      // 
      this.buttonItemRename.Name = "buttonItemRename";
      this.buttonItemRename.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F2);
      this.buttonItemRename.Text = "Rename";
      this.buttonItemRename.Click += new System.EventHandler(this.buttonItemRename_Click);
      // 
      // buttonItemRemove
      // 
      this.buttonItemRemove.Name = "buttonItemRemove";
      this.buttonItemRemove.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.Del);
      this.buttonItemRemove.Text = "Remove";
      this.buttonItemRemove.Click += new System.EventHandler(this.buttonItemRemove_Click);
      // 
      // buttonItemDetails
      // 
      this.buttonItemDetails.Name = "buttonItemDetails";
      this.buttonItemDetails.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.AltEnter);
      this.buttonItemDetails.Text = "Details";
      this.buttonItemDetails.Click += new System.EventHandler(this.buttonItemDetails_Click);
      // 
      // buttonXDetails
      // 
      this.buttonXDetails.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
      this.buttonXDetails.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
      this.buttonXDetails.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
      this.buttonXDetails.Location = new System.Drawing.Point(192, 273);
      this.buttonXDetails.Name = "buttonXDetails";
      this.buttonXDetails.Size = new System.Drawing.Size(80, 23);
      this.buttonXDetails.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled;
      this.buttonXDetails.TabIndex = 7;
      this.buttonXDetails.Text = "Details...";
      this.buttonXDetails.Click += new System.EventHandler(this.buttonXDetails_Click);
      // 
      // DialogSecurityGroups
      // 
      this.AcceptButton = this.buttonXDetails;
      this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.CancelButton = this.buttonXClose;
      this.ClientSize = new System.Drawing.Size(631, 304);
      this.Controls.Add(this.buttonXDetails);
      this.Controls.Add(this.contextMenuBar1);
      this.Controls.Add(this.buttonXClose);
      this.Controls.Add(this.buttonXRemove);
      this.Controls.Add(this.buttonXAdd);
      this.Controls.Add(this.advTree1);
      this.HelpButton = true;
      this.MaximizeBox = false;
      this.MinimizeBox = false;
      this.Name = "DialogSecurityGroups";
      this.Padding = new System.Windows.Forms.Padding(10);
      this.ShowInTaskbar = false;
      this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
      this.Text = "DialogSecurityGroups";
      ((System.ComponentModel.ISupportInitialize)(this.advTree1)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.contextMenuBar1)).EndInit();
      this.ResumeLayout(false);
    }
    #endregion

    #endregion
  }
}
