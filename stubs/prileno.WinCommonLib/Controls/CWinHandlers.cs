// Stand-in for the maker's shared library prileno.WinCommonLib (shared text box event handlers); written from the callers in this program.
using System;
using System.Windows.Forms;

namespace prileno.WinCommonLib.Controls
{
    public static class CWinHandlers
    {
        /// <summary>Enter handler: selects the whole text of the text box.</summary>
        public static void TextboxSelect(object sender, EventArgs e)
        {
            TextBoxBase textBox = sender as TextBoxBase;
            if (textBox != null)
            {
                textBox.SelectAll();
            }
        }

        /// <summary>KeyPress handler for MAC addresses: lets through hex digits, ':', '-' and control keys.</summary>
        public static void MacAddressTextbox_KeyPress(object sender, KeyPressEventArgs e)
        {
            char key = e.KeyChar;
            bool hex = (key >= '0' && key <= '9') || (key >= 'a' && key <= 'f') || (key >= 'A' && key <= 'F');
            e.Handled = !(hex || key == ':' || key == '-' || char.IsControl(key));
        }
    }
}
