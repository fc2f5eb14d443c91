/*
 * Lists messages with their time and text in two columns, and inserts each new one at the top so
 * the newest is always first. A null message is ignored.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using prileno.vRDCommonLib;

namespace prileno.vRDControls.DockControls
{
    /// <summary>
    /// The messages of the module, newest first.
    /// </summary>
    public class MessagesControl : UserControl, IFloatExtension
    {
        private readonly ListView m_List = new ListView { Dock = DockStyle.Fill, View = View.Details, FullRowSelect = true };

        public MessagesControl()
        {
            m_List.Columns.Add(string.Empty, 130);
            m_List.Columns.Add(string.Empty, 400);
            Controls.Add(m_List);
        }

        public Icon FloatWindowIcon { get; set; }

        public void AddMessage(vRDMessage message)
        {
            if (message != null)
            {
                // Inserting at index 0 places the row above all earlier ones.
                m_List.Items.Insert(0, new ListViewItem(new string[] { message.Date.ToString("G"), message.Text }));
            }
        }
    }
}
