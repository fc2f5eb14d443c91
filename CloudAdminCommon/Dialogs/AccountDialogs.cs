/*
 * Holds two small dialogs built in code. DialogLocalAccountInfo takes one line of text. In
 * local-account mode its AccountInfo property splits that text into computer and name and looks up
 * the SID; otherwise only Username is meaningful. SecurityGlobalAssignments shows two rights as
 * check boxes, checked from the group's global assignments (item Guid.Empty), and writes the
 * checked set back only when the dialog closes with OK.
 */
using System;
using System.Security.Principal;
using System.Windows.Forms;
using CloudAdminAPI.Security;
using CloudAdminCommon.Access;
using CloudAdminCommon.Security;

namespace CloudAdminCommon.Dialogs.BrowseAD
{
    /// <summary>
    /// A local account: its name, computer and SID.
    /// </summary>
    public class AccountInfo
    {
        public string DisplayName = string.Empty;
        public string Domain = string.Empty;
        public string Sid = string.Empty;
    }

    /// <summary>
    /// Asks for a local account (COMPUTER\name) or the name of an internal user.
    /// </summary>
    public class DialogLocalAccountInfo : Form
    {
        private readonly TextBox m_TextBox = new TextBox { Dock = DockStyle.Top };
        private readonly bool m_LocalAccount;

        public DialogLocalAccountInfo(bool localAccount)
        {
            m_LocalAccount = localAccount;
            // The title shows "MACHINE\" in local-account mode, and the Add caption otherwise.
            Text = localAccount ? Environment.MachineName + "\\" : CloudAdminResources.Resources.ButtonAdd;
            Size = new System.Drawing.Size(360, 110);
            StartPosition = FormStartPosition.CenterParent;
            var buttonOK = new Button { Text = CloudAdminResources.Resources.ButtonOK, DialogResult = DialogResult.OK, Dock = DockStyle.Right };
            var buttonCancel = new Button { Text = CloudAdminResources.Resources.ButtonCancel, DialogResult = DialogResult.Cancel, Dock = DockStyle.Right };
            var buttons = new Panel { Dock = DockStyle.Bottom, Height = 28 };
            buttons.Controls.Add(buttonOK);
            buttons.Controls.Add(buttonCancel);
            Controls.Add(m_TextBox);
            Controls.Add(buttons);
            AcceptButton = buttonOK;
            CancelButton = buttonCancel;
        }

        public string Username
        {
            // The text is trimmed, so surrounding spaces never reach the split or the SID lookup.
            get { return m_TextBox.Text.Trim(); }
            set { m_TextBox.Text = value; }
        }

        /// <summary>
        /// The account typed as COMPUTER\name (a name alone: on this computer), with its SID where the
        /// system knows the account; null when the text isn't an account name.
        /// </summary>
        public AccountInfo AccountInfo
        {
            get
            {
                string[] parts = Username.Split('\\');
                // Returns null outside local-account mode, when the text has more than one
                // backslash, or when the name part is empty. For example, "PC\" splits into "PC"
                // and "" and gives null, and an empty text gives null as well.
                if (!m_LocalAccount || parts.Length > 2 || parts[parts.Length - 1].Length == 0)
                    return null;
                // "bob" gives DisplayName bob on this computer's name, and "SRV\bob" gives Domain
                // SRV.
                var info = new AccountInfo { DisplayName = parts[parts.Length - 1], Domain = parts.Length == 2 ? parts[0] : Environment.MachineName };
                try
                {
                    // Translate throws for an account the system cannot map. The catch keeps Sid
                    // as an empty string and still returns the name and domain.
                    info.Sid = new NTAccount(info.Domain, info.DisplayName).Translate(typeof(SecurityIdentifier)).Value;
                }
                catch (Exception)
                {
                }
                return info;
            }
        }
    }

    /// <summary>
    /// Edits the global rights of a security group.
    /// </summary>
    public class SecurityGlobalAssignments : Form
    {
        private readonly CheckedListBox m_Idents = new CheckedListBox { Dock = DockStyle.Fill, CheckOnClick = true };

        public SecurityGlobalAssignments(Guid groupId, string groupName)
        {
            Text = groupName;
            Size = new System.Drawing.Size(320, 240);
            StartPosition = FormStartPosition.CenterParent;
            // The group's current global rights are read once, and each right in the fixed list
            // starts checked when it is already present.
            var current = DataAccessor.SecurityAssignmentsGroupItemGet(groupId, Guid.Empty);
            foreach (string ident in new[] { SecurityIdents.UserAccountsAdmin, SecurityIdents.SyncRun })
                m_Idents.Items.Add(ident, current.Contains(ident));
            var buttonOK = new Button { Text = CloudAdminResources.Resources.ButtonOK, DialogResult = DialogResult.OK, Dock = DockStyle.Right };
            var buttonCancel = new Button { Text = CloudAdminResources.Resources.ButtonCancel, DialogResult = DialogResult.Cancel, Dock = DockStyle.Right };
            var buttons = new Panel { Dock = DockStyle.Bottom, Height = 28 };
            buttons.Controls.Add(buttonOK);
            buttons.Controls.Add(buttonCancel);
            Controls.Add(m_Idents);
            Controls.Add(buttons);
            AcceptButton = buttonOK;
            CancelButton = buttonCancel;
            // Saving runs in FormClosing, so it covers every way of closing the form. The check
            // below limits it to OK, so Cancel or the close box saves nothing.
            FormClosing += (s, e) =>
            {
                if (DialogResult != DialogResult.OK)
                    return;
                var assignments = new SecurityGroupAssignments { GroupId = groupId, ItemId = Guid.Empty, GroupName = groupName };
                foreach (string ident in m_Idents.CheckedItems)
                    assignments.SecurityIdents.Add(ident);
                // Only the checked rights are passed. A right that was unchecked is simply missing
                // from the list.
                DataAccessor.SecurityIdentsOfGroupSet(assignments);
            };
        }
    }
}
