/*
 * Dialog that asks for a message title and text, which the caller reads through MessageTitle and
 * Message once it closes. OK and Cancel only set the dialog result, and nothing is validated, so
 * either text may be empty.
 */
using System.Windows.Forms;

namespace prileno.vRDControls.Dialogs
{
    /// <summary>
    /// Asks for the title and the text of a message to the users of sessions.
    /// </summary>
    public class SendMessageDialog : Form
    {
        private readonly TextBox m_Title = new TextBox { Dock = DockStyle.Top };
        private readonly TextBox m_Message = new TextBox { Dock = DockStyle.Fill, Multiline = true };

        public SendMessageDialog()
        {
            Text = "Send message";
            Width = 400;
            Height = 250;
            StartPosition = FormStartPosition.CenterParent;
            FlowLayoutPanel buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, AutoSize = true };
            Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK };
            Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
            buttons.Controls.AddRange(new Control[] { cancel, ok });
            // The fill box is added before the top and bottom controls, so it takes the space they
            // leave.
            Controls.Add(m_Message);
            Controls.Add(m_Title);
            Controls.Add(buttons);
            AcceptButton = ok;
            CancelButton = cancel;
        }

        /// <summary>
        /// Reads the text box directly, so the value is the text at the time of the call.
        /// </summary>
        public string MessageTitle
        {
            get { return m_Title.Text; }
        }

        public string Message
        {
            get { return m_Message.Text; }
        }
    }
}
