// Stand-in for the maker's shared library prileno.WinCommonLibC (global keyboard hook): a system-wide hook can't be had, so the key presses of this program's own windows are reported.
using System.Windows.Forms;

namespace prileno.WinCommonLibC.UserActivityMonitor
{
    public static class HookManager
    {
        private const int WM_KEYDOWN = 0x100;
        private const int WM_SYSKEYDOWN = 0x104;

        private static KeyEventHandler s_KeyDown;
        private static readonly KeyFilter s_Filter = new KeyFilter();

        /// <summary>
        /// Raised for every key pressed while one of the program's windows has the focus.
        /// </summary>
        public static event KeyEventHandler KeyDown
        {
            add
            {
                if (s_KeyDown == null)
                {
                    Application.AddMessageFilter(s_Filter);
                }
                s_KeyDown += value;
            }
            remove
            {
                s_KeyDown -= value;
                if (s_KeyDown == null)
                {
                    Application.RemoveMessageFilter(s_Filter);
                }
            }
        }

        private class KeyFilter : IMessageFilter
        {
            public bool PreFilterMessage(ref Message m)
            {
                KeyEventHandler handler = s_KeyDown;
                if (handler != null && (m.Msg == WM_KEYDOWN || m.Msg == WM_SYSKEYDOWN))
                {
                    KeyEventArgs args = new KeyEventArgs((Keys)(long)m.WParam | Control.ModifierKeys);
                    handler(null, args);
                    return args.Handled;
                }
                return false;
            }
        }
    }
}
