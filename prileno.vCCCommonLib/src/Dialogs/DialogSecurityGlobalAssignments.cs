/*
 * Lists every global security type the modules report as a checked list and ticks those already
 * assigned to the group. The group's assignments are read under data id -1. When the dialog closes
 * with OK, the FormClosing handler collects the idents of all checked types and writes them as the
 * group's global idents. Any other way of closing writes nothing.
 */
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using prileno.vCCAPI.Resources;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.ModuleAccess;
using prileno.vCCCommonLib.Security;

namespace prileno.vCCCommonLib.Dialogs
{
    /// <summary>
    /// Edits the global rights (the modules' GlobalSecurity idents) of a security group.
    /// </summary>
    public class DialogSecurityGlobalAssignments : Form
    {
        private readonly CheckedListBox checkedListBoxIdents = new CheckedListBox { Dock = DockStyle.Fill, CheckOnClick = true };

        public DialogSecurityGlobalAssignments(int groupId, string groupName)
        {
            Text = groupName;
            Size = new System.Drawing.Size(360, 300);
            StartPosition = FormStartPosition.CenterParent;
            // The data id -1 selects the group's global assignments, the same id the save below
            // uses.
            List<string> current = SecurityDb.GetSecurityAssignmentsForGroup(groupId, -1);
            ArrayList types = ModuleAccessor.GetGlobalSecurityTypes();
            foreach (ItemSecurityType type in types)
                checkedListBoxIdents.Items.Add(type, current.Contains(type.SecurityIdent));
            Button buttonOK = new Button { Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.OK), DialogResult = DialogResult.OK, Dock = DockStyle.Right };
            Button buttonCancel = new Button { Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Cancel), DialogResult = DialogResult.Cancel, Dock = DockStyle.Right };
            Panel panelButtons = new Panel { Dock = DockStyle.Bottom, Height = 28 };
            panelButtons.Controls.Add(buttonOK);
            panelButtons.Controls.Add(buttonCancel);
            Controls.Add(checkedListBoxIdents);
            Controls.Add(panelButtons);
            AcceptButton = buttonOK;
            CancelButton = buttonCancel;
            FormClosing += (sender, e) =>
            {
                // Cancel, Escape or closing the window leave DialogResult other than OK, so
                // nothing is saved.
                if (DialogResult != DialogResult.OK)
                    return;
                SecurityGroupAssignments assignments = new SecurityGroupAssignments { GroupId = groupId, GroupName = groupName, DataId = -1, SecurityIdents = new List<string>() };
                // Only the types checked at closing time are written, so unticking an ident
                // removes it from what is passed to UpdateGlobalSecurityIdentsOfGroup.
                foreach (ItemSecurityType type in checkedListBoxIdents.CheckedItems)
                    assignments.SecurityIdents.Add(type.SecurityIdent);
                SecurityDb.UpdateGlobalSecurityIdentsOfGroup(assignments);
            };
        }
    }
}
