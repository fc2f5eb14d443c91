// Stand-in for the maker's shared library prileno.WinCommonLib (tool strip helpers); written from the callers in this program.
using System.Windows.Forms;

namespace prileno.WinCommonLib.Controls
{
    public static class CHelpTools
    {
        /// <summary>Disables every item, also those in drop-down menus.</summary>
        public static void DisableAllToolstripItems(ToolStripItemCollection items)
        {
            foreach (ToolStripItem item in items)
            {
                item.Enabled = false;
                ToolStripDropDownItem dropDown = item as ToolStripDropDownItem;
                if (dropDown != null)
                {
                    DisableAllToolstripItems(dropDown.DropDownItems);
                }
            }
        }
    }
}
