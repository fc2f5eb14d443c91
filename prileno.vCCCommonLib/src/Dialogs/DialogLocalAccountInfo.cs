/*
 * Asks for an account name in a single text box. In local-account mode the AccountInfo property
 * splits the trimmed text at backslashes into domain and name, defaults the domain to this
 * computer, and tries to resolve a SID. When localAccount is false, AccountInfo is always null and
 * only Username is useful.
 */
using System;
using System.Drawing;
using System.Security.Principal;
using System.Windows.Forms;
using prileno.vCCAPI.Resources;
using prileno.vCCCommonLib.Factory;

namespace prileno.vCCCommonLib.Dialogs
{
    /// <summary>
    /// Asks for a local account (COMPUTER\name, a name alone: on this computer) or, with
    /// localAccount false, for a plain username.
    /// </summary>
    public class DialogLocalAccountInfo : Form
    {
        private readonly TextBox textBoxName = new TextBox();
        /// <summary>
        /// Decides whether AccountInfo builds a result at all.
        /// </summary>
        private readonly bool m_LocalAccount;

        public DialogLocalAccountInfo(bool localAccount)
        {
            m_LocalAccount = localAccount;
            // In local mode the window title shows this computer's name followed by a backslash;
            // otherwise the title is empty.
            Text = localAccount ? Environment.MachineName + "\\" : string.Empty;
            ClientSize = new Size(360, 75);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            textBoxName.Location = new Point(12, 12);
            textBoxName.Width = 336;
            // OK closes through its DialogResult without checking the text; validation happens
            // only when AccountInfo is read.
            Button buttonOK = new Button { Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.OK), DialogResult = DialogResult.OK, Location = new Point(192, 42) };
            Button buttonCancel = new Button { Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Cancel), DialogResult = DialogResult.Cancel, Location = new Point(273, 42) };
            Controls.AddRange(new Control[] { textBoxName, buttonOK, buttonCancel });
            AcceptButton = buttonOK;
            CancelButton = buttonCancel;
        }

        public string Username
        {
            // Leading and trailing spaces are removed, and AccountInfo splits this trimmed value.
            get { return textBoxName.Text.Trim(); }
        }

        /// <summary>
        /// The account typed, with its SID where the system knows it; null when the text is no
        /// account name.
        /// </summary>
        public AccountInfo AccountInfo
        {
            get
            {
                string[] parts = Username.Split('\\');
                if (!m_LocalAccount || parts.Length > 2 || parts[parts.Length - 1].Length == 0)
                    return null;
                AccountInfo info = new AccountInfo { DisplayName = parts[parts.Length - 1], Domain = parts.Length == 2 ? parts[0] : Environment.MachineName, Sid = string.Empty };
                try
                {
                    // Any failure to translate, such as an unknown account, leaves Sid as an empty
                    // string, and the info is still returned.
                    info.Sid = new NTAccount(info.Domain, info.DisplayName).Translate(typeof(SecurityIdentifier)).Value;
                }
                catch (Exception)
                {
                }
                return info;
            }
        }
    }
}
