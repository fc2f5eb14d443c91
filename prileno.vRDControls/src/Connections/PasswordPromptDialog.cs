using System.Windows.Forms;
using prileno.vRDCommonLib.Params;
using prileno.vRDControls.Properties;
using prileno.vSIT2;

namespace prileno.vRDCommonLib
{
    /// <summary>
    /// Asks for the user name and password of credentials that keep no password.
    /// </summary>
    public class PasswordPromptDialog : Form
    {
        private readonly TextBox m_UserName = new TextBox { Width = 200 };
        /// <summary>
        /// The password is masked with the system password character.
        /// </summary>
        private readonly TextBox m_Password = new TextBox { Width = 200, UseSystemPasswordChar = true };

        public PasswordPromptDialog(CredentialsParams creds)
        {
            Text = Resources.QuickConnect_UsernamePwd_Title;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            AutoSize = true;
            Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK };
            Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
            FlowLayoutPanel panel = new FlowLayoutPanel { FlowDirection = FlowDirection.TopDown, AutoSize = true, Dock = DockStyle.Fill };
            panel.Controls.AddRange(new Control[] { new Label { Text = Resources.QuickConnect_UsernamePwd_Info, AutoSize = true },
                new Label { Text = Resources.QuickConnect_UsernamePwd_Username, AutoSize = true }, m_UserName,
                new Label { Text = Resources.QuickConnect_UsernamePwd_Password, AutoSize = true }, m_Password, ok, cancel });
            Controls.Add(panel);
            // Enter acts as OK and Escape as Cancel.
            AcceptButton = ok;
            CancelButton = cancel;
            m_UserName.Text = creds.Domain + (creds.Domain != "" ? @"\" : "") + creds.UserName;
        }

        /// <summary>
        /// Asks for the password of the connection's credentials and puts what is given into a
        /// copy of them for this connect; false when the user cancels.
        /// </summary>
        public static bool Prompt(ConnectionParams connParams)
        {
            using (PasswordPromptDialog dialog = new PasswordPromptDialog(connParams.Credentials))
            {
                // Any result but OK, including closing the window, counts as cancel.
                if (dialog.ShowDialog() != DialogResult.OK)
                    return false;
                CredentialsParams creds = (CredentialsParams)connParams.Credentials.Clone();
                // "corp\ann" gives Domain "corp" and UserName "ann"; "ann" gives an empty domain;
                // "a\b\c" gives Domain "a" and UserName "c".
                string[] user = dialog.m_UserName.Text.Split('\\');
                creds.Domain = user.Length > 1 ? user[0] : string.Empty;
                creds.UserName = user[user.Length - 1];
                // Stored through vSecureIT2.SetClearTextPassword, the counterpart of the
                // GetClearTextPassword that the SSH control reads with.
                creds.Password = vSecureIT2.SetClearTextPassword(dialog.m_Password.Text);
                // Cleared on the copy, so nothing prompts again during this connect.
                creds.PasswordPrompt = false;
                connParams.Credentials = creds;
                return true;
            }
        }
    }
}
