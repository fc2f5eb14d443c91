/*
 * Declares the toolbar callback signature and the enums for toolbar items and lock states; a
 * callback gets an item, an enable flag and an extra tag.
 */
using System.Resources;
using System.Windows.Forms;

namespace prileno.vCCDesktopFrontend.Controls
{
    public delegate void CustomizeToolbar(ToolbarItems item, bool enable, object extraTag);
    public enum LockAction
    {
        Lock,
        Unlock,
        Reverse
    }
    public enum LockDisplayType
    {
        Lock,
        Unlock,
        Nothing
    }
    public enum ToolbarItems
    {
        New = 1,
        Save,
        Delete = 0,
        Print = 3,
        Help,
        Find,
        Lock,
        Unlock,
        RefreshView,
        Export,
        RefreshObject = 11,
        ExpertMode,
        Import,
        History,
        /// <summary>
        /// Starts a second range, so Rename through Cut take 101 to 105.
        /// </summary>
        Rename = 101,
        Copy,
        Paste,
        Permissions,
        Cut
    }
}
