/*
 * Builds a fixed-size dialog in code. It lists each security group from SecurityDb that none of
 * the given assignments already uses, and several groups can be selected at once. OK and Cancel
 * close the form through their DialogResult, and Enter and Escape do the same. The caller then
 * reads SelectedItems.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using prileno.vCCAPI.Resources;
using prileno.vCCCommonLib.Configuration;

namespace prileno.vCCCommonLib.Security
{
    /// <summary>
    /// Lets the user pick security groups that are not yet assigned to an item.
    /// </summary>
    public class DialogSelectSecurityGroup : Form
    {
        private ListBox listBoxGroups;
        private Button buttonOK;
        private Button buttonCancel;

        /// <summary>
        /// activeAssignments must not be null. The groups are read from the database each time the
        /// dialog is built.
        /// </summary>
        public DialogSelectSecurityGroup(List<SecurityGroupAssignments> activeAssignments)
        {
            Text = GetResources.Res("DialogSelectSecurityGroup.Title");
            ClientSize = new Size(320, 300);
            StartPosition = FormStartPosition.CenterParent;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MinimizeBox = false;
            MaximizeBox = false;

            // MultiExtended allows selection with Shift and Ctrl. Each group is shown by its
            // ToString.
            listBoxGroups = new ListBox { SelectionMode = SelectionMode.MultiExtended, Location = new Point(12, 12), Size = new Size(296, 240) };
            buttonOK = new Button { Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.OK), DialogResult = DialogResult.OK, Location = new Point(152, 262) };
            buttonCancel = new Button { Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Cancel), DialogResult = DialogResult.Cancel, Location = new Point(233, 262) };
            Controls.AddRange(new Control[] { listBoxGroups, buttonOK, buttonCancel });
            AcceptButton = buttonOK;
            CancelButton = buttonCancel;

            foreach (SecurityGroup group in SecurityDb.GetAllSecurityGroups())
            {
                // A group is left out when any assignment has its id. Assignments for groups 3 and
                // 7 hide those two groups and list all the rest.
                if (!activeAssignments.Exists(a => a.GroupId == group.GroupId))
                {
                    listBoxGroups.Items.Add(group);
                }
            }
        }

        /// <summary>
        /// The groups selected when the dialog was closed with OK.
        /// </summary>
        public List<SecurityGroup> SelectedItems
        {
            get
            {
                // This reads the list box as it is at the moment, so it works at any time, not
                // only after OK. It gives an empty list when nothing is selected.
                List<SecurityGroup> items = new List<SecurityGroup>();
                foreach (SecurityGroup group in listBoxGroups.SelectedItems)
                {
                    items.Add(group);
                }
                return items;
            }
        }
    }
}
