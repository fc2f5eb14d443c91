// Stand-in for TD.SandDock (a commercial docking library that no registry serves): plain Windows Forms doing the work the program relies on.
using System.Windows.Forms;

namespace TD.SandDock
{
    /// <summary>A panel holding docked windows.</summary>
    public class DockContainer : Panel
    {
    }
}
