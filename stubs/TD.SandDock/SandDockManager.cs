// Stand-in for TD.SandDock (a commercial docking library that no registry serves): plain Windows Forms doing the work the program relies on.
using System.ComponentModel;

namespace TD.SandDock
{
    /// <summary>Keeps the dock windows of one form.</summary>
    public class SandDockManager : Component
    {
    }
}
