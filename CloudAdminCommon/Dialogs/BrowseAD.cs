/*
 * Provides directory search dialogs: BrowseADDialog builds the shared layout, and its Search
 * method queries one domain with LdapSearchFilter and fills ListViewResults with
 * SecurityListViewItem rows. Subclasses change only the title and the filter, plus how a choice is
 * read back. DialogUsersAndGroups moves the chosen rows into a hidden list when the dialog closes
 * with OK. DialogSelectActiveDirectoryOU reads the distinguished name of the selected row directly
 * from the results. Nothing is searched until the search button calls Search.
 */
using System;
using System.Net.NetworkInformation;
using System.Security.Principal;
using System.Windows.Forms;
using CommonHelper.Directory;
using prileno.WinCommonLibC.Controls;

namespace CloudAdminCommon.Dialogs.BrowseAD
{
    /// <summary>
    /// Kinds of directory object the browse dialog offers.
    /// </summary>
    public enum ADBrowseType
    {
        Users,
        Group
    }

    /// <summary>
    /// Searches the directory of a domain (default: the computer's) with LdapSearchFilter and lists what it finds.
    /// </summary>
    public class BrowseADDialog : Form
    {
        /// <summary>
        /// Protected so that subclasses can set the selection mode and read the selection; the
        /// domain box starts with the computer's domain name.
        /// </summary>
        protected readonly TextBox TextBoxDomain = new TextBox { Dock = DockStyle.Fill };
        protected readonly ListView ListViewResults = new ListView { Dock = DockStyle.Fill, View = View.Details, FullRowSelect = true, MultiSelect = false };

        public string LdapSearchFilter { get; set; }

        public BrowseADDialog()
        {
            Size = new System.Drawing.Size(520, 400);
            StartPosition = FormStartPosition.CenterParent;
            // The second column, Path, is filled from the DistinguishedName sub-item that Search
            // adds; the first column shows the item Text.
            ListViewResults.Columns.Add("Name", 160);
            ListViewResults.Columns.Add("Path", 320);
            var buttonSearch = new Button { Text = "...", Dock = DockStyle.Right, Width = 40 };
            buttonSearch.Click += (s, e) => Search();
            var top = new Panel { Dock = DockStyle.Top, Height = 24 };
            top.Controls.Add(TextBoxDomain);
            // The text box fills the panel and is added before the right-docked button, so the
            // button takes its 40 pixels first and the box gets the rest.
            top.Controls.Add(buttonSearch);
            // Because these buttons have a DialogResult, a click closes a modally shown dialog
            // with that result, with no click handler needed.
            var buttonOK = new Button { Text = CloudAdminResources.Resources.ButtonOK, DialogResult = DialogResult.OK, Dock = DockStyle.Right };
            var buttonCancel = new Button { Text = CloudAdminResources.Resources.ButtonCancel, DialogResult = DialogResult.Cancel, Dock = DockStyle.Right };
            var bottom = new Panel { Dock = DockStyle.Bottom, Height = 28 };
            bottom.Controls.Add(buttonOK);
            bottom.Controls.Add(buttonCancel);
            // The list is added before the two panels, so the panels dock first and the list fills
            // the space between them.
            Controls.Add(ListViewResults);
            Controls.Add(top);
            Controls.Add(bottom);
            AcceptButton = buttonOK;
            CancelButton = buttonCancel;
            // Empty on a computer outside a domain, in which case Search returns without querying
            // until a domain is typed.
            TextBoxDomain.Text = IPGlobalProperties.GetIPGlobalProperties().DomainName;
        }

        /// <summary>
        /// Lists the objects of the domain that match the filter; a domain that can't be reached lists nothing.
        /// </summary>
        public void Search()
        {
            // Clearing first means an empty domain or a failed query never leaves the results of
            // an earlier search in the list.
            ListViewResults.Items.Clear();
            string domain = TextBoxDomain.Text.Trim();
            if (domain.Length == 0)
                return;
            try
            {
                DirProvider dp = GetDirProvider.GetProvider(domain);
                // A dotted domain becomes a base DN by replacing each dot: "example.com" gives
                // "DC=example,DC=com".
                string baseDn = "DC=" + domain.Replace(".", ",DC=");
                // The search returns a count; when it is above zero, the provider's current object
                // is the first hit, so the do-while reads a hit before SetNextSearchObject
                // advances, and it stops when that returns false.
                if (dp.SearchDirObject(LdapSearchFilter, baseDn, DirSearchType.SubTree, new[] { "Name", "distinguishedName", "objectSid", "displayName" }, true) > 0)
                {
                    do
                    {
                        // The SID arrives in binary form and is turned into its string form
                        // (starting "S-1-") from offset 0; an object without one gets an empty
                        // string.
                        byte[] sid = dp.GetByteArrayForSearchObject("objectSid");
                        var item = new SecurityListViewItem
                        {
                            Text = dp.GetStringForSearchObject("Name"), Domain = domain, DistinguishedName = dp.GetStringForSearchObject("distinguishedName"),
                            DisplayName = dp.GetStringForSearchObject("displayName"), Sid = sid == null ? string.Empty : new SecurityIdentifier(sid, 0).Value
                        };
                        item.SubItems.Add(item.DistinguishedName);
                        ListViewResults.Items.Add(item);
                    } while (dp.SetNextSearchObject());
                }
            }
            catch (Exception ex)
            {
                // Any failure is shown with the dialog's title; rows added before the failure stay
                // listed.
                MessageBox.Show(this, ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
    }

    /// <summary>
    /// Picks users or groups of the directory.
    /// </summary>
    public class DialogUsersAndGroups : BrowseADDialog
    {
        /// <summary>
        /// A list that is never shown; it only carries the items chosen at the last OK close.
        /// </summary>
        private readonly ListView m_Selected = new ListView();

        public DialogUsersAndGroups(ADBrowseType browseType, bool multiSelect, SecurityObjectDisplayType displayType)
        {
            Text = browseType.ToString();
            ListViewResults.MultiSelect = multiSelect;
            // Computer accounts also carry objectClass user, so the user filter excludes
            // objectClass computer explicitly.
            LdapSearchFilter = browseType == ADBrowseType.Group ? "(objectClass=group)" : "(&(objectClass=user)(!(objectClass=computer)))";
            FormClosing += (s, e) =>
            {
                // Emptied on every close, so a Cancel leaves no selection from an earlier OK.
                m_Selected.Items.Clear();
                if (DialogResult == DialogResult.OK)
                    foreach (ListViewItem item in new System.Collections.ArrayList(ListViewResults.SelectedItems))
                    {
                        // The selection is copied into an ArrayList first because removing items
                        // changes SelectedItems during the loop. Each item is removed before it is
                        // added, since a ListViewItem can belong to only one ListView at a time.
                        ListViewResults.Items.Remove(item);
                        m_Selected.Items.Add(item);
                    }
            };
        }

        /// <summary>
        /// The objects selected when the dialog closed with OK (SecurityListViewItem).
        /// </summary>
        public ListView ListViewSelectedItems => m_Selected;
    }
}

namespace CloudAdminCommon.Dialogs
{
    using CloudAdminCommon.Dialogs.BrowseAD;

    /// <summary>
    /// Picks an organizational unit or container of the directory.
    /// </summary>
    public class DialogSelectActiveDirectoryOU : BrowseADDialog
    {
        public DialogSelectActiveDirectoryOU()
        {
            Text = "OU";
            // The filter also matches builtInDomain objects along with OUs and containers.
            LdapSearchFilter = "(|(objectClass=organizationalUnit)(objectClass=Container)(objectClass=builtInDomain))";
        }

        /// <summary>
        /// Distinguished name of the object selected, or an empty string.
        /// </summary>
        public string SelectedDirectoryPath =>
            ListViewResults.SelectedItems.Count == 0 ? string.Empty : ((SecurityListViewItem)ListViewResults.SelectedItems[0]).DistinguishedName;
    }
}
