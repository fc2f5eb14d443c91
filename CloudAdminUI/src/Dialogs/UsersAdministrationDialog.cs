/*
 * Shows the console users in a list grouped by account type and lets a user with the admin
 * permission delete accounts or reset an internal user's password. The constructor builds the
 * controls, replaces the designer texts with resources, then LoadData fetches the users through
 * DataAccessor and fills the list view. The selection handler sets each button's enabled state
 * from the cached permission flag, the selected item's group and the offline state. Delete and
 * reset ask for a Yes/No confirmation in a task dialog and then pass the selected item's Guid to
 * DataAccessor. After a delete the list is reloaded.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using CloudAdminAPI.Security;
using CloudAdminCommon.Access;
using CloudAdminCommon.Helper;
using CloudAdminCommon.Security;
using CloudAdminCommon.DataObjects;
using DevComponents.DotNetBar;

namespace CloudAdminUI.Dialogs
{
    /// <summary>
    /// Form for administration of users (remove users, reset passwords) 
    /// </summary>
    public class UsersAdministrationDialog : Office2007Form
    {
        /// <summary>
        /// Read again on every LoadData call. It decides whether Delete and Reset Password can be
        /// enabled.
        /// </summary>
        private bool m_UserAdmin;

        #region controls

        private System.ComponentModel.IContainer components;
        private ButtonX buttonXClose;
        /// <summary>
        /// The three groups in this view double as the account-type marker: the selection handler
        /// tells internal users apart only by comparing an item's Group with Groups[1].
        /// </summary>
        private DevComponents.DotNetBar.Controls.ListViewEx listViewExUsers;
        private System.Windows.Forms.ColumnHeader columnHeaderUsername;
        private ButtonX buttonXDelete;
        private ButtonX buttonXResetPassword;
        private Label labelInfo;

        #endregion
        
        
        /// <summary>
        /// Initializes a new instance of the <see cref="UsersAdministrationDialog"/> class.
        /// </summary>
        public UsersAdministrationDialog()
        {
            // Must run first: LocalizeControls and LoadData index Groups[0..2], which
            // InitializeComponent creates.
            InitializeComponent();

            // The designer's placeholder texts are replaced here, before the data load fills the
            // list.
            LocalizeControls();
            // LoadData ends by running the selection handler, so both buttons start disabled
            // because nothing is selected yet.
            LoadData();

            // The designer sets HelpButton with the maximize and minimize boxes turned off, which
            // WinForms requires before it shows the title-bar help button that raises this event.
            HelpButtonClicked += UsersAdministrationDialog_HelpButtonClicked;
            HelpRequested += UsersAdministrationDialog_HelpRequested;
        }

        /// <summary>
        /// Raised when F1 is pressed while the form or one of its controls has focus.
        /// </summary>
        private void UsersAdministrationDialog_HelpRequested(object sender, HelpEventArgs hlpevent)
        {
            // F1 goes to the same help topic. Null arguments are passed on, which the handler
            // allows for.
            UsersAdministrationDialog_HelpButtonClicked(null, null);
        }

        private void UsersAdministrationDialog_HelpButtonClicked(object sender, CancelEventArgs e)
        {
            // Cancelling keeps the form from entering the "What's This?" cursor mode after the
            // title-bar help button is clicked.
            if (e != null)
                e.Cancel = true;

            // The help topic is fixed, so both the button and F1 open the same page.
            HelpFileCaller.OpenHelpTopic(HelpTopicIds.JALVOTRO_UserAccountsAdmin);
        }

        #region private helper

        private void LocalizeControls()
        {
            // The window icon comes from the shared resource assembly, while the dialog texts come
            // from this project's resources.
            Icon = CloudAdminResources.Icons.users2;
            
            // form labels
            Text = CloudAdminUI.Properties.Resources.UserAdministration_Title;
            // The column header and button texts set in InitializeComponent are placeholders that
            // these lines overwrite.
            columnHeaderUsername.Text = CloudAdminUI.Properties.Resources.UserAdministration_Column_Username;
            buttonXClose.Text = CloudAdminResources.Resources.ButtonClose;
            // The group order is 0 domain, 1 internal, 2 local. The designer's AddRange, LoadData
            // and the selection check all depend on this order.
            listViewExUsers.Groups[0].Header = CloudAdminUI.Properties.Resources.UserAdministration_Group_WindowsAccount;
            listViewExUsers.Groups[1].Header = CloudAdminUI.Properties.Resources.UserAdministration_Group_InternalUser;
            listViewExUsers.Groups[2].Header = CloudAdminUI.Properties.Resources.UserAdministration_Group_LocalAccount;
            buttonXDelete.Text = CloudAdminUI.Properties.Resources.UserAdministration_Delete;
            buttonXResetPassword.Text = CloudAdminUI.Properties.Resources.UserAdministration_ResetPassword;
            labelInfo.Text = CloudAdminUI.Properties.Resources.UserAdministration_Info;
        }


        /// <summary>
        /// loads specific user data
        /// </summary>
        private void LoadData()
        {
            // Because the permission is checked on each reload, it is current again after every
            // delete.
            m_UserAdmin = DataAccessor.SecurityItemIsAllowedForIdent(SecurityIdents.UserAccountsAdmin);
            
            // The permission flag above is read before the list is rebuilt, so the buttons enabled
            // at the end of this method use the current permission.
            List<ConsoleUser> users = DataAccessor.ConsoleUserGetAll();   
            // Clearing first keeps a reload after a delete from listing the same users twice.
            listViewExUsers.Items.Clear();

            // When no list comes back, the view stays empty and both action buttons end up
            // disabled.
            if (users == null)
            {
                listViewExUsers_SelectedIndexChanged(null, null);
                return;
            }

            // Within each group, items appear in the order the list was returned.
            foreach (ConsoleUser user in users)
            {
                ListViewItem newItem = new ListViewItem();
                newItem.Text = user.Username;
                // For example, user "jdoe" in domain "corp" is shown as "jdoe@corp". A user with
                // no domain shows the bare name.
                if (!string.IsNullOrEmpty(user.Domain))
                    newItem.Text += "@" + user.Domain;

                newItem.Tag = user;

                // A user type outside these three is still listed, but in no group.
                if (user.UserType == SecurityUserTypes.Domain)
                    newItem.Group = listViewExUsers.Groups[0];
                else if (user.UserType == SecurityUserTypes.Internal)
                    newItem.Group = listViewExUsers.Groups[1];
                else if (user.UserType == SecurityUserTypes.Local)
                    newItem.Group = listViewExUsers.Groups[2];

                // Tag ends up holding the user's Id. The delete and reset handlers cast it to
                // Guid.
                newItem.Tag = user.Id;

                // An item counts as selectable for reset only if its Group was set to Groups[1]
                // above.
                listViewExUsers.Items.Add(newItem);
            }

            listViewExUsers_SelectedIndexChanged(null, null);
        }

        /// <summary>
        /// This is also called directly with null arguments by LoadData and the delete handler. It
        /// reads only control state and the flags, so the missing sender and event args are never
        /// used.
        /// </summary>
        private void listViewExUsers_SelectedIndexChanged(object sender, EventArgs e)
        {
            // With nothing selected, neither action is possible.
            if (listViewExUsers.SelectedItems.Count < 1)
            {
                // Both buttons are turned off here so that an empty list or a cleared selection
                // leaves no action available.
                buttonXResetPassword.Enabled = false;
                buttonXDelete.Enabled = false;
                return;
            }

            // A password reset applies only to internal users, and it also needs the permission
            // and an online connection.
            if (listViewExUsers.SelectedItems[0].Group == listViewExUsers.Groups[1])
                buttonXResetPassword.Enabled = m_UserAdmin && !DataAccessor.Offline;
            else
                buttonXResetPassword.Enabled = false;

            // Delete applies to every group, given the permission.
            buttonXDelete.Enabled = m_UserAdmin;
        }

        private void buttonXDelete_Click(object sender, EventArgs e)
        {
            // The button is disabled without a selection, but the handler still returns quietly
            // when nothing is selected.
            if (listViewExUsers.SelectedItems == null || listViewExUsers.SelectedItems.Count == 0)
                return;

            // ListView allows multiple selection by default, but only the first selected item is
            // acted on.
            ListViewItem selectedItem = listViewExUsers.SelectedItems[0];

            // shows MessageBox
            eTaskDialogResult result = TaskDialog.Show(this,
                                                       new TaskDialogInfo(
                                                           "JALVOTRO-RemoteDesktop 2016",
                                                           eTaskDialogIcon.Exclamation,
                                                           CloudAdminUI.Properties.Resources.UserAdministration_DeleteTitle,
                                                           string.Format(CloudAdminUI.Properties.Resources.UserAdministration_DeleteDetails,
                                                           selectedItem.Text),
                                                           eTaskDialogButton.Yes | eTaskDialogButton.No));

            // Only an explicit Yes deletes. The list is reloaded in either case.
            if (result == eTaskDialogResult.Yes)
            {
                // The result of the delete is not checked here. The reload that follows shows
                // whether the user is gone.
                CloudAdminCommon.Access.DataAccessor.UserDelete((Guid)selectedItem.Tag);
            }

            // Reloading clears the items and with them the selection, so the buttons go back to
            // disabled.
            LoadData();

            listViewExUsers_SelectedIndexChanged(null, null);
        }

        /// <summary>
        /// The designer gives this button DialogResult.Cancel, so a modal dialog closes after this
        /// handler runs.
        /// </summary>
        private void buttonXResetPassword_Click(object sender, EventArgs e)
        {
            // Expects a selection. The button is enabled only while an item is selected.
            ListViewItem selectedItem = listViewExUsers.SelectedItems[0];

            // The name in the message is the item's displayed text, for example "jdoe@corp" for a
            // domain user, or the bare name when there is no domain.
            eTaskDialogResult result = TaskDialog.Show(this,
                                                       new TaskDialogInfo(
                                                           "JALVOTRO-RemoteDesktop 2016",
                                                           eTaskDialogIcon.Exclamation,
                                                           CloudAdminUI.Properties.Resources.UserAdministration_ResetPasswordTitle,
                                                           string.Format(CloudAdminUI.Properties.Resources.UserAdministration_ResetPasswordDetails,
                                                           listViewExUsers.SelectedItems[0].SubItems[0].Text),
                                                           eTaskDialogButton.Yes | eTaskDialogButton.No));
            // Only Yes triggers the reset. No reload follows, so the list and the button state
            // stay as they are.
            if (result == eTaskDialogResult.Yes)
                DataAccessor.UserResetPwd((Guid) (selectedItem.Tag));
        }
        #endregion


        /// <summary>
        /// Designer components are disposed only on an explicit Dispose, not during finalization.
        /// The null check covers a form whose designer code created no container.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            // The base call releases the form's own window and child controls, so it must run even
            // when there is no components container.
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.Windows.Forms.ListViewGroup listViewGroup27 = new System.Windows.Forms.ListViewGroup("DomainAccount", System.Windows.Forms.HorizontalAlignment.Left);
            System.Windows.Forms.ListViewGroup listViewGroup28 = new System.Windows.Forms.ListViewGroup("Internal User", System.Windows.Forms.HorizontalAlignment.Left);
            System.Windows.Forms.ListViewGroup listViewGroup29 = new System.Windows.Forms.ListViewGroup("Local Account", System.Windows.Forms.HorizontalAlignment.Left);
            this.buttonXClose = new DevComponents.DotNetBar.ButtonX();
            this.listViewExUsers = new DevComponents.DotNetBar.Controls.ListViewEx();
            this.columnHeaderUsername = new System.Windows.Forms.ColumnHeader();
            this.buttonXDelete = new DevComponents.DotNetBar.ButtonX();
            this.buttonXResetPassword = new DevComponents.DotNetBar.ButtonX();
            this.labelInfo = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // buttonXClose
            // 
            this.buttonXClose.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonXClose.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonXClose.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.buttonXClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.buttonXClose.Location = new System.Drawing.Point(506, 277);
            this.buttonXClose.Name = "buttonXClose";
            this.buttonXClose.Size = new System.Drawing.Size(75, 23);
            this.buttonXClose.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.buttonXClose.TabIndex = 1;
            this.buttonXClose.Text = "Close";
            // 
            // listViewExUsers
            // 
            this.listViewExUsers.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            // 
            // 
            // 
            this.listViewExUsers.Border.Class = "ListViewBorder";
            this.listViewExUsers.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square;
            this.listViewExUsers.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeaderUsername});
            this.listViewExUsers.FullRowSelect = true;
            listViewGroup27.Header = "DomainAccount";
            listViewGroup27.Name = "listViewGroupDomainAccount";
            listViewGroup28.Header = "Internal User";
            listViewGroup28.Name = "listViewGroupInternalUser";
            listViewGroup29.Header = "Local Account";
            listViewGroup29.Name = "listViewGroupLocalAccount";
            this.listViewExUsers.Groups.AddRange(new System.Windows.Forms.ListViewGroup[] {
            listViewGroup27,
            listViewGroup28,
            listViewGroup29});
            this.listViewExUsers.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
            this.listViewExUsers.Location = new System.Drawing.Point(12, 32);
            this.listViewExUsers.Name = "listViewExUsers";
            this.listViewExUsers.Size = new System.Drawing.Size(569, 237);
            this.listViewExUsers.TabIndex = 2;
            this.listViewExUsers.UseCompatibleStateImageBehavior = false;
            this.listViewExUsers.View = System.Windows.Forms.View.Details;
            this.listViewExUsers.SelectedIndexChanged += new System.EventHandler(this.listViewExUsers_SelectedIndexChanged);
            // 
            // columnHeaderUsername
            // 
            this.columnHeaderUsername.Text = "Username";
            this.columnHeaderUsername.Width = 300;
            // 
            // buttonXDelete
            // 
            this.buttonXDelete.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonXDelete.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.buttonXDelete.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.buttonXDelete.Location = new System.Drawing.Point(12, 277);
            this.buttonXDelete.Name = "buttonXDelete";
            this.buttonXDelete.Size = new System.Drawing.Size(100, 23);
            this.buttonXDelete.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.buttonXDelete.TabIndex = 3;
            this.buttonXDelete.Text = "Delete...";
            this.buttonXDelete.Click += new System.EventHandler(this.buttonXDelete_Click);
            // 
            // buttonXResetPassword
            // 
            this.buttonXResetPassword.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonXResetPassword.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.buttonXResetPassword.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.buttonXResetPassword.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.buttonXResetPassword.Location = new System.Drawing.Point(118, 277);
            this.buttonXResetPassword.Name = "buttonXResetPassword";
            this.buttonXResetPassword.Size = new System.Drawing.Size(150, 23);
            this.buttonXResetPassword.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.buttonXResetPassword.TabIndex = 4;
            this.buttonXResetPassword.Text = "Reset password";
            this.buttonXResetPassword.Click += new System.EventHandler(this.buttonXResetPassword_Click);
            // 
            // labelInfo
            // 
            this.labelInfo.AutoSize = true;
            this.labelInfo.Location = new System.Drawing.Point(12, 9);
            this.labelInfo.Name = "labelInfo";
            this.labelInfo.Size = new System.Drawing.Size(76, 13);
            this.labelInfo.TabIndex = 5;
            this.labelInfo.Text = "List of all users";
            // 
            // UsersAdministrationDialog
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.buttonXClose;
            this.ClientSize = new System.Drawing.Size(593, 310);
            this.Controls.Add(this.labelInfo);
            this.Controls.Add(this.buttonXResetPassword);
            this.Controls.Add(this.buttonXDelete);
            this.Controls.Add(this.listViewExUsers);
            this.Controls.Add(this.buttonXClose);
            this.DoubleBuffered = true;
            this.HelpButton = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "UsersAdministrationDialog";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "User Administration";
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
    }
}
