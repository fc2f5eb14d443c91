/*
 * Shows a fixed hint text with a checkbox and a close button. On closing with the box checked, it
 * stores a HideHints setting for the current user through UserSettingsDb.
 */
using System;
using System.Windows.Forms;
using prileno.vCCAPI.User;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Database;
using prileno.vCCCommonLib.Factory;

namespace prileno.vCCDesktopFrontend.Dialogs
{
    /// <summary>
    /// The hints at the start of the desktop; they can be turned off for the user.
    /// </summary>
    public class DialogHints : Form
    {
        private Label labelHints = new Label();
        private CheckBox checkBoxHide = new CheckBox();
        private Button buttonClose = new Button();

        public DialogHints()
        {
            Text = GetResources.Res("DialogHints.Title");
            Size = new System.Drawing.Size(420, 260);
            StartPosition = FormStartPosition.CenterParent;
            labelHints.Dock = DockStyle.Fill;
            labelHints.Text = GetResources.Res("DialogHints.Text");
            checkBoxHide.Dock = DockStyle.Bottom;
            checkBoxHide.Text = GetResources.Res("DialogHints.HideHints");
            buttonClose.Dock = DockStyle.Bottom;
            buttonClose.Text = GetResources.Res("ButtonClose");
            buttonClose.Click += new EventHandler(buttonClose_Click);
            // Controls added later are docked first. The button therefore takes the bottom edge,
            // the checkbox sits above it, and the label fills the rest.
            Controls.Add(labelHints);
            Controls.Add(checkBoxHide);
            Controls.Add(buttonClose);
        }

        private void buttonClose_Click(object sender, EventArgs e)
        {
            // An unchecked box saves nothing, so any HideHints setting stored earlier is left as
            // it is.
            if (checkBoxHide.Checked)
            {
                UserSetting setting = new UserSetting();
                // The value 1 in UserSetting1 is what gets stored for HideHints. The setting is
                // keyed by the full name of the current user identity.
                setting.UserSetting1 = 1;
                UserSettingsDb.SaveUserSettings(vCCUser.GetUserIdentity().FullName, UserSettingTypes.HideHints, setting);
            }
            Close();
        }
    }
}
