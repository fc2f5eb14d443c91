/*
 * Builds a fixed-size password dialog in code, with masked boxes for the old, new and confirmed
 * password and OK/Cancel buttons. The caller may fill the old box with SetPwd, sets AllowEmptyPwd,
 * shows the dialog and reads NewPassword after an OK result. Cancel closes through its
 * DialogResult. OK closes only after buttonOK_Click has checked that the new and confirmed entries
 * are equal and, when empty passwords are not allowed, that the new one is not empty.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using prileno.vCCAPI.Resources;
using prileno.vCCCommonLib.Configuration;

namespace prileno.vCCCommonLib.Dialogs
{
    /// <summary>
    /// Asks for a new password twice; OK only when both entries match (and are not empty
    /// unless AllowEmptyPwd).
    /// </summary>
    public class DialogChangePwd : Form
    {
        /// <summary>
        /// Filled only by SetPwd; nothing else in the dialog reads this box.
        /// </summary>
        private TextBox textBoxOld;
        private TextBox textBoxNew;
        private TextBox textBoxConfirm;
        private Button buttonOK;
        private Button buttonCancel;

        public DialogChangePwd()
        {
            Text = GetResources.Res("DialogChangePwd.Title");
            ClientSize = new Size(340, 150);
            StartPosition = FormStartPosition.CenterParent;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MinimizeBox = false;
            MaximizeBox = false;

            // The rows sit 30 pixels apart, at tops 12, 42 and 72.
            textBoxOld = AddRow(GetResources.Res("DialogChangePwd.OldPassword.Text"), 12);
            textBoxNew = AddRow(GetResources.Res("DialogChangePwd.NewPassword.Text"), 42);
            textBoxConfirm = AddRow(GetResources.Res("DialogChangePwd.ConfirmPassword.Text"), 72);
            // OK has no DialogResult of its own, so a click does not close the dialog until
            // buttonOK_Click has checked the entries.
            buttonOK = new Button { Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.OK), Location = new Point(172, 112) };
            buttonCancel = new Button { Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Cancel), DialogResult = DialogResult.Cancel, Location = new Point(253, 112) };
            buttonOK.Click += buttonOK_Click;
            Controls.AddRange(new Control[] { buttonOK, buttonCancel });
            // Pressing Enter goes through the same check as clicking OK.
            AcceptButton = buttonOK;
            CancelButton = buttonCancel;
        }

        private TextBox AddRow(string label, int top)
        {
            // Every row is a masked password box placed at x 150; its label is drawn 3 pixels
            // lower so the text lines up with the box.
            TextBox box = new TextBox { UseSystemPasswordChar = true, Location = new Point(150, top), Width = 178 };
            Controls.Add(new Label { Text = label, Location = new Point(12, top + 3), AutoSize = true });
            Controls.Add(box);
            return box;
        }

        /// <summary>
        /// True by default, so an empty new password is accepted unless the caller sets this to
        /// false.
        /// </summary>
        public bool AllowEmptyPwd { get; set; } = true;

        /// <summary>
        /// Shows the current password in the old password field.
        /// </summary>
        public void SetPwd(string password)
        {
            textBoxOld.Text = password;
        }

        public string NewPassword
        {
            // The text is returned as typed, without trimming.
            get { return textBoxNew.Text; }
        }

        private void buttonOK_Click(object sender, EventArgs e)
        {
            // Equality is checked first, so two empty boxes pass here and are stopped only by the
            // next check when AllowEmptyPwd is false.
            if (textBoxNew.Text != textBoxConfirm.Text)
            {
                MessageBox.Show(this, GetResources.ResError("DialogChangePwd.NotEqual.Text"), Text, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            if (!AllowEmptyPwd && textBoxNew.Text.Length == 0)
            {
                MessageBox.Show(this, GetResources.ResError("DialogChangePwd.Empty.Text"), Text, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            // Reached only after both checks pass; setting OK here is what lets the caller tell a
            // confirmed change from a cancel.
            DialogResult = DialogResult.OK;
            Close();
        }
    }
}
