using System;
using System.Drawing;
using CloudAdminAPI.Interfaces;

namespace CloudAdminAPI.Access
{
    /// <summary>
    /// Access to the desktop window.
    /// </summary>
    public static class DesktopAccessor
    {
        /// <summary>
        /// Calls from panels and plug-ins to the desktop window, which handles them through the events.
        /// </summary>
        public static class DesktopInterface
        {
            /// <summary>Raised to have the desktop reload the children of the item's node.</summary>
            public static event Action<IBaseItem> NodeChildsRefreshing;

            /// <summary>Raised to switch the desktop's Del shortcut on or off (off while a text box has the focus).</summary>
            public static event Action<bool> DelShortcutChanging;

            public static void RefreshNodeChilds(IBaseItem item)
            {
                NodeChildsRefreshing?.Invoke(item);
            }

            public static void SetDelShortcut(bool enabled)
            {
                DelShortcutChanging?.Invoke(enabled);
            }
        }

        /// <summary>
        /// A dock panel that shows an icon when it floats.
        /// </summary>
        public interface IFloatExtension
        {
            Icon FloatWindowIcon { get; }
        }
    }
}
