/*
 * Edits a domain, a username and a password in three labelled text boxes placed at fixed
 * positions. The caller may set DomainInfoData to fill the boxes. OK copies the entries back into
 * that same object and closes with OK, while Cancel closes without touching it.
 */
using System;
using System.Windows.Forms;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.Factory;

namespace prileno.vCCDesktopFrontend.Dialogs
{
    /// <summary>
    /// Edits one non-trusted domain: the domain and the account used for it.
    /// </summary>
    public class DialogNonTrustedDomain : Form
    {
        /// <summary>
        /// Starts as a fresh DomainInfo. Without a call to the setter, OK fills this new object,
        /// and the caller reads it back through the getter.
        /// </summary>
        private DomainInfo m_DomainInfo = new DomainInfo();
        private TextBox textBoxDomain = new TextBox();
        private TextBox textBoxUsername = new TextBox();
        private TextBox textBoxPassword = new TextBox();
        private Button buttonOK = new Button();
        private Button buttonCancel = new Button();

        public DialogNonTrustedDomain()
        {
            Text = GetResources.Res("DialogNonTrustedDomain.Title");
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new System.Drawing.Size(330, 140);
            // The third argument is the top edge of each row. The rows are 28 pixels apart, at 12,
            // 40 and 68, which leaves room for the buttons at 104.
            AddRow(GetResources.Res("DialogNonTrustedDomains_ListViewColumn_Domain"), textBoxDomain, 12);
            AddRow(GetResources.Res("DialogNonTrustedDomains_ListViewColumn_Username"), textBoxUsername, 40);
            AddRow(GetResources.Res("Password"), textBoxPassword, 68);
            textBoxPassword.UseSystemPasswordChar = true;
            buttonOK.Text = GetResources.Res("OK");
            buttonOK.SetBounds(160, 104, 75, 23);
            buttonOK.Click += new EventHandler(buttonOK_Click);
            buttonCancel.Text = GetResources.Res("Cancel");
            buttonCancel.SetBounds(243, 104, 75, 23);
            buttonCancel.DialogResult = DialogResult.Cancel;
            Controls.Add(buttonOK);
            Controls.Add(buttonCancel);
            AcceptButton = buttonOK;
            CancelButton = buttonCancel;
        }

        /// <summary>
        /// The domain shown; OK writes the entries back into it.
        /// </summary>
        public DomainInfo DomainInfoData
        {
            get { return m_DomainInfo; }
            set
            {
                // The object itself is kept, not a copy, so the changes OK makes are visible to
                // whoever passed it in.
                m_DomainInfo = value;
                textBoxDomain.Text = value.Domain;
                textBoxUsername.Text = value.Username;
                textBoxPassword.Text = value.Password;
            }
        }

        private void AddRow(string label, TextBox textBox, int top)
        {
            Label caption = new Label();
            caption.Text = label;
            // The caption sits 3 pixels below its text box to line up with the text. For the row
            // at 12, the label starts at y 15 and the box at y 12. The labels are 100 wide from x
            // 12, and the boxes start at x 118.
            caption.SetBounds(12, top + 3, 100, 20);
            textBox.SetBounds(118, top, 200, 20);
            Controls.Add(caption);
            Controls.Add(textBox);
        }

        private void buttonOK_Click(object sender, EventArgs e)
        {
            // An empty domain keeps the dialog open without a message and copies nothing. Username
            // and password may be left empty.
            if (string.IsNullOrEmpty(textBoxDomain.Text))
                return;
            m_DomainInfo.Domain = textBoxDomain.Text;
            m_DomainInfo.Username = textBoxUsername.Text;
            m_DomainInfo.Password = textBoxPassword.Text;
            DialogResult = DialogResult.OK;
        }
    }
}
