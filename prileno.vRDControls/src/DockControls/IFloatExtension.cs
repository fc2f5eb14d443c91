using System.Drawing;
using System.Windows.Forms;

namespace prileno.vRDControls.DockControls
{
    /// <summary>
    /// Content of a dock window that gives its floating window an icon.
    /// </summary>
    public interface IFloatExtension
    {
        Icon FloatWindowIcon { get; }
    }

    /// <summary>
    /// Content of a dock window that brings its own context menu.
    /// </summary>
    public interface IDockContextMenu
    {
        ContextMenuStrip ContextMenuStrip { get; }
    }
}
